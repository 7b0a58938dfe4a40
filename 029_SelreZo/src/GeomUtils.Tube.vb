' Builds or rebuilds a tube shape inside a parent object. The parent's first history component
' supplies an extrude shape, which is sized to a D by D box of the given length and named "Steel".
' Its profile is emptied and refilled with two concentric circles whose radii differ by the wall
' thickness. The function then makes the size box show its handles, sets the shape to move in
' space, and refreshes the size box. Option Strict Off lets the code make late-bound calls on the
' plain Object references it receives from the library.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices.Marshal

Imports EventHandlerTypes = DordaTra.EventHandlerTypes
Imports PathElementTypes = DordaTra.PathElementTypes
Imports EyeEventTypes = DordaTra.EyeEventTypes
Imports EyeInspectSetComponentVariables = DordaTra.EyeInspectSetComponentVariables
Imports EyeInspectSetTypes = DordaTra.EyeInspectSetTypes
Imports EyePassThroughActions = DordaTra.EyePassThroughActions
Imports EyeFrameworkTypes = DordaTra.EyeFrameworkTypes
Imports EyeInspectSetViewOptions = DordaTra.EyeInspectSetViewOptions
Imports EyeInspectSetViewTypes = DordaTra.EyeInspectSetViewTypes
Imports EyeFactoryTypes = DordaTra.EyeFactoryTypes
Imports EyeImportFileFormats = DordaTra.EyeImportFileFormats
Imports EyeBOMColMode = DordaTra.EyeBOMColMode
Imports EyeBOMExportMode = DordaTra.EyeBOMExportMode
Imports EyeBOMNode = DordaTra.EyeBOMNode
Imports EyeBOMNodeValType = DordaTra.EyeBOMNodeValType
Imports EyeBOMPosFormat = DordaTra.EyeBOMPosFormat
Imports EyeBOMStyle = DordaTra.EyeBOMStyle
Imports EyeBOMValueType = DordaTra.EyeBOMValueType
Imports EyeParamColorSetParams = DordaTra.EyeParamColorSetParams
Imports EyeParamTypes = DordaTra.EyeParamTypes
Imports EyeImageTypes = DordaTra.EyeImageTypes
Imports EyeViewRotation = DordaTra.EyeViewRotation
Imports EyeCameraTypes = DordaTra.EyeCameraTypes
Imports EyeClippingOptions = DordaTra.EyeClippingOptions
Imports EyeAxisSets = DordaTra.EyeAxisSets
Imports EyeResultsViewModes = DordaTra.EyeResultsViewModes
Imports EyeViewModes = DordaTra.EyeViewModes
Imports EyeViewReflectionTypes = DordaTra.EyeViewReflectionTypes
Imports EyeViewSectionTypes = DordaTra.EyeViewSectionTypes
Imports EyeViewShadowCalculations = DordaTra.EyeViewShadowCalculations
Imports EyeViewShadowQuality = DordaTra.EyeViewShadowQuality
Imports EyeViewShadowTypes = DordaTra.EyeViewShadowTypes
Imports EyeViewVisualStyles = DordaTra.EyeViewVisualStyles
Imports EyeImageTransparency = DordaTra.EyeImageTransparency
Imports EyeInspectionTypes = DordaTra.EyeInspectionTypes
Imports EyeTreeEventsTypes = DordaTra.EyeTreeEventsTypes
Imports EyeTreeViewModes = DordaTra.EyeTreeViewModes
Imports EyeLinkDblClickActions = DordaTra.EyeLinkDblClickActions
Imports EyeLinkDisplayTypes = DordaTra.EyeLinkDisplayTypes
Imports EyeMoveBehaviorTypes = DordaTra.EyeMoveBehaviorTypes
Imports EyeMoveBaseVariables = DordaTra.EyeMoveBaseVariables
Imports EyeMoveTranslateVariables = DordaTra.EyeMoveTranslateVariables
Imports EyeMoveRotateVariables = DordaTra.EyeMoveRotateVariables
Imports EyeBehaviorComponentVariables = DordaTra.EyeBehaviorComponentVariables
Imports EyeAccessoryComponentVariables = DordaTra.EyeAccessoryComponentVariables
Imports EyePartComponentVariables = DordaTra.EyePartComponentVariables
Imports EyePartBoundaryComponentVariables = DordaTra.EyePartBoundaryComponentVariables
Imports EyeColorErrors = DordaTra.EyeColorErrors
Imports EyeColorParams = DordaTra.EyeColorParams
Imports EyeUnits = DordaTra.EyeUnits
Imports EyeAccessoryBoundaryComponentVariables = DordaTra.EyeAccessoryBoundaryComponentVariables
Imports EyeMassBoundaryComponentVariables = DordaTra.EyeMassBoundaryComponentVariables
Imports EyeMassComponentVariables = DordaTra.EyeMassComponentVariables
Imports EyeSensorComponentVariables = DordaTra.EyeSensorComponentVariables
Imports EyeSensorBoundaryComponentVariables = DordaTra.EyeSensorBoundaryComponentVariables
Imports EyeGeometryTypes = DordaTra.EyeGeometryTypes
Imports ActiveDoc = DordaTra.ActiveDoc
Imports EyeSizeboxComponentVariables = DordaTra.EyeSizeboxComponentVariables
Imports EyeSizeboxDisplayTypes = DordaTra.EyeSizeboxDisplayTypes
Imports EyeShapeComponentVariables = DordaTra.EyeShapeComponentVariables
Imports EyeShapeComponentTypes = DordaTra.EyeShapeComponentTypes
Imports EyeShapeTypes = DordaTra.EyeShapeTypes
Imports EyeComponentProfileVariables = DordaTra.EyeComponentProfileVariables
Imports EyeComponentProfileElements = DordaTra.EyeComponentProfileElements
Imports EyeComponentProfileTypes = DordaTra.EyeComponentProfileTypes
Imports EyeComponentVariables = DordaTra.EyeComponentVariables
Imports EyeVariableTypes = DordaTra.EyeVariableTypes
Imports EyeVariables = DordaTra.EyeVariables
Imports EyeValueTypes = DordaTra.EyeValueTypes
Imports EyeValues = DordaTra.EyeValues
Imports EyeShapes = DordaTra.EyeShapes
Imports EyeProfileComponentVariables = DordaTra.EyeProfileComponentVariables

Partial Module GeomUtils

    ''' <summary>
    ''' Returns the configured shape as an Object, since no return type is declared. dblD is the
    ''' outer diameter, dblS the wall thickness and dblLen the extrusion length. Parent must expose
    ''' at least one history component.
    ''' </summary>
    Public Function CreateTubo(ByVal Parent As Object, dblD As Double, _
                            dblS As Double, dblLen As Double)

        Dim Steel As Object
        Dim i As Integer
        Dim Comp As Object
        Dim ShapeComp As Object
        Dim ShapeComps As Object
        Dim x As Double, y As Double, z As Double

        Dim Sizebox As Object
        Dim bevel As Object

        Steel = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        ' Only the first history component is used. If it already holds shapes, the first one is
        ' reused, so calling this again reshapes the same tube instead of adding another.
        Comp = Parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        If Comp.Shapes.Count = 0 Then
            Sizebox = Comp.Shapes(EyeShapeTypes.triExtrudeShape).Add
        Else
            Sizebox = Comp.Shapes.Item(1)
        End If

        ' The box is dblD by dblD across and dblLen long, which matches the outer circle's
        ' diameter.
        InitializeSizebox(Sizebox, dblD, dblD, dblLen)

        ' Only the current z is kept. x and y are reset to 0 on the next line, so the tube keeps
        ' its height while moving to the origin in plan.
        GetShapePosition(Sizebox, x, y, z)
        SetShapePosition(Sizebox, 0#, 0#, z)
        ' The anchor sits at the middle of the D by D footprint. For example, dblD = 60 puts it at
        ' (30, 30, 0).
        SetShapeAnchorPosition(Sizebox, dblD / 2, dblD / 2, 0.0#)

        Sizebox.name = "Steel"

        ShapeComps = Sizebox.Components(EyeShapeComponentTypes.triProfile).Item(1)

        ShapeComp = ShapeComps.Profile

        ' The profile origin is moved to the same centre, so circles drawn at (0, 0) land in the
        ' middle of the box.
        SetShapePosition(ShapeComp, dblD / 2, dblD / 2, 0#)

        'remove first region in profile
        For i = 1 To ShapeComp.Components(EyeShapeComponentTypes.triPath).Count
            ' Count is read once before the loop starts, and Item(1) is removed each pass, so
            ' every existing path is cleared without skipping any as the indices shift. An empty
            ' profile runs no passes.
            ShapeComp.Components(EyeShapeComponentTypes.triPath).Remove(ShapeComp.Components(EyeShapeComponentTypes.triPath).Item(1))
        Next i

        ' Each Add creates a separate path. The inner circle goes in first and the outer circle
        ' second.
        bevel = ShapeComp.Components(EyeShapeComponentTypes.triPath).Add

        bevel.SetStartPoint(0, 0)
        ' Inner radius is dblD / 2 - dblS. With dblD = 60 and dblS = 5 this gives 25, against an
        ' outer radius of 30. A dblS of 30 or more makes this radius zero or negative.
        bevel.AddEllipse(0, 0, dblD / 2 - dblS)

        bevel = ShapeComp.Components(EyeShapeComponentTypes.triPath).Add

        bevel.AddEllipse(0, 0, dblD / 2)


        Dim Var_ As Object
        Var_ = Sizebox.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        ' Setting the value to 0 means the height handles are not hidden, so the length stays
        ' editable alongside the footprint.
        Var_.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        Var_.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles

        Dim b As Object
        ' The behaviour component is created only when missing, so a reused shape keeps its single
        ' existing behaviour.
        If Sizebox.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            b = Sizebox.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            b = Sizebox.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If
        b.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = EyeMoveBehaviorTypes.triMoveInSpace

        ' Update runs before ResetSizeBox, so the reset follows the rebuilt profile and new size.
        Sizebox.Update()
        Sizebox.ResetSizeBox()

        CreateTubo = Sizebox

    End Function

End Module
