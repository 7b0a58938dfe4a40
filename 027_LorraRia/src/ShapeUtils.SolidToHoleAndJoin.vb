' Converts selected solid shapes between additive and subtractive operations, and places a
' drag-and-drop join of selected parts behind a licence check. The drop handler first resolves the
' host application object from the drag-drop hook. It then verifies either an add-in licence or a
' licence file, and only on success hands the hook to the selection routine. That routine reads
' the page's selected tree shapes and passes them to JoinShapes with the hook's right-button
' state. The solid-to-hole conversion works on each selected shape, or on an unlinked copy of it,
' and switches the operation type of its first sweep component.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports IPROMain
Imports IPROLibrary
Imports interop.ICApiIronCAD
Imports DordaTra
Imports SelreZo
Imports IPROSteels
Imports IPROFasteners
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics4.Win.UltraWinTree
Imports Infragistics4.Win.UltraWinToolbars
Imports Infragistics4.Win.UltraWinTabControl
Imports Infragistics4.Win.UltraWinGrid.ExcelExport
Imports System.Windows.Forms
Imports System.Math
Imports Infragistics4.Win.UltraWinDataSource
Imports ICADGDATALib

Partial Public Class ShapeUtils

    ''' <summary>
    ''' Walks the collection from 1 to Count, so it expects a one-based collection, and an empty one
    ''' does nothing. With bCopy True, each shape is copied and the copy unlinked, so only the copy
    ''' is changed. The copy is made even for shape types the chain below does not handle.
    ''' </summary>
    Private Sub TransformShapesSolidToHole(ByVal objShapesSelected As Object, ByVal bCopy As Boolean)

        Dim i As Integer, j As Integer
        Dim objShape As Object, objShape2 As Object, objComponent As Object

        For i = 1 To objShapesSelected.Count
           
            ' Reset on each pass so the Nothing check below applies to the current shape only.
            objShape2 = Nothing
            If bCopy = True Then
                objShape = objShapesSelected.Item(i)
                objShape2 = objShape.Copy(0)
                objShape2.Unlink()
            Else
                objShape2 = objShapesSelected.Item(i)
            End If

            If Not objShape2 Is Nothing Then

                ' Every handled type gets the same treatment. The first sweep component's
                ' operation type is read: a value of 0 is replaced with triSubtract, and any other
                ' value with triUnite. Update is then called on the shape. Shapes of any other
                ' type are left as they are.
                If objShape2.Type = EyeShapeTypes.triProfileShape Or objShape2.Type = EyeShapeTypes.triProfileShape Or objShape2.Type = EyeShapeTypes.triBrepShape Then
                    objComponent = objShape2.Components(EyeShapeComponentTypes.triSweep).Item(1)
                    j = (objComponent.Variable(EyeSolidComponentVariables.triOperationType)).value
                    If j = 0 Then
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
                    Else
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triUnite
                    End If
                    objShape2.Update()
                ElseIf objShape2.Type = EyeShapeTypes.triComplexShape Then
                    objComponent = objShape2.Components(EyeShapeComponentTypes.triSweep).Item(1)
                    j = (objComponent.Variable(EyeSolidComponentVariables.triOperationType)).value
                    If j = 0 Then
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
                    Else
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triUnite
                    End If
                    objShape2.Update()
                ElseIf objShape2.Type = EyeShapeTypes.triExtrudeShape Then
                    objComponent = objShape2.Components(EyeShapeComponentTypes.triSweep).Item(1)
                    j = (objComponent.Variable(EyeSolidComponentVariables.triOperationType)).value
                    If j = 0 Then
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
                    Else
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triUnite
                    End If
                    objShape2.Update()
                ElseIf objShape2.Type = EyeShapeTypes.triTurnShape Then
                    objComponent = objShape2.Components(EyeShapeComponentTypes.triSweep).Item(1)
                    j = (objComponent.Variable(EyeSolidComponentVariables.triOperationType)).value
                    If j = 0 Then
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
                    Else
                        objComponent.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triUnite
                    End If
                    objShape2.Update()
                End If
            End If
        Next

    End Sub

    'Join Solids
    Public Sub OnDragDropJoinShapes(ByVal pDragDropHook As Object)

        Dim objLic As New IPROLic
        Dim bLicensed As Boolean, ic As IZBaseApp
        Dim iError As Long
        Dim iRet As Long

        iRet = 0
        iError = 0
        bLicensed = False

        ' ic starts as Nothing so the second lookup runs when the first is missing or throws. Both
        ' lookups swallow errors, so ic can still be Nothing when it reaches the add-in licence
        ' check.
        ic = Nothing
        Try
            ic = pDragDropHook.application.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If ic Is Nothing Then ic = pDragDropHook.application.ZInovateApp
        Catch ex As Exception

        End Try

        ' In the add-in build the licence is checked against the host application. Only a Full
        ' result sets bLicensed, and any other result leaves it False.
        If objLic.IsIronCADAddinVersion() = True Then
            objLic.SilentMode = False
            Select Case objLic.VerifyIronCADAddInLicense(ic)
                Case IPROLic.LicenseAddinType.Full
                    bLicensed = True
                Case IPROLic.LicenseAddinType.Full
                    bLicensed = True
                Case IPROLic.LicenseAddinType.Full
                    bLicensed = True
            End Select
        Else
            objLic.SilentMode = False
            ' Otherwise the licence file in the application folder is verified. The check passes
            ' only when iRet minus iError equals the fixed expected value, so any other return
            ' leaves the handler unlicensed.
            iRet = objLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", iError)
            If (iRet - iError) <> &HE5D3E1& Then
                bLicensed = False
            Else
                bLicensed = True
            End If
        End If
        objLic = Nothing

        ' An unlicensed check ends the handler here without joining anything.
        If bLicensed = False Then
            Exit Sub
        End If
        JoinSelected(pDragDropHook)

    End Sub

    ''' <summary>The join drop behind its licence check: the selected parts joined into one.</summary>
    Private Sub JoinSelected(ByVal pDragDropHook As Object)

        Dim page As Object, aSelectedItems As Object

        ' The selection comes from the hook's page and is limited to shapes selected in the scene
        ' tree.
        page = pDragDropHook.page
        aSelectedItems = page.SelectedItems(EyeSelectedItemsTypes.triTreeShape)

        ' An empty selection, or one whose first item is not a compound shape, ends the join with
        ' no change.
        If aSelectedItems.Count > 0 Then
            ' Only the first top-level item is type-checked, so a mixed selection starting with a
            ' part is passed whole to JoinShapes.
            If aSelectedItems.Item(1).Type = EyeShapeTypes.triCompoundShape Then
                ' The hook's right-button state is passed unchanged as JoinShapes' second
                ' argument.
                Call JoinShapes(aSelectedItems, pDragDropHook.RightButtonDown)
            Else
                Exit Sub
            End If
        Else
            Exit Sub
        End If

    End Sub

End Class
