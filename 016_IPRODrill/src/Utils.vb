' Reads the UI language and install folder from the current user's registry, and computes shape
' transforms by walking a scene tree. The global-matrix routines start from a shape's own matrix.
' They then go up the Parent chain, multiplying in each ancestor's sizebox-to-parent matrix until
' a node reports a zero tsid or SystemID. On Error Resume Next lets a failed property read end or
' skip a step instead of raising. SizeboxToParentTransform and PositionTransform build
' CX.ICMatrix4d values from raw shape data, converting units through CX.UnitUtils. Smaller helpers
' read or unlock position variables, tag a shape with ID data and mirror a matrix along one axis.
Imports System.Globalization
Imports System.Threading
Imports CX = ICAOCommon

Module Utils
    ''' <summary>
    ''' Applies the culture name stored under the current user's software key as the thread's UI
    ''' culture. Any error, such as a non-string value or an unknown culture name, is swallowed and
    ''' the culture stays unchanged.
    ''' </summary>
    Public Sub setActiveLanguage()
        Dim sLang As String = ""

        Try
            Dim myReg As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If Not (myReg Is Nothing) Then
                ' A missing value comes back as Nothing, which VB compares equal to "", so the
                ' culture is left alone in that case too.
                sLang = myReg.GetValue("Language")
                myReg.Close()
            End If

            'change the culture information of the current thread
            If Not (sLang = "") Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(sLang)
            End If
      Catch ex As Exception
      End Try
    End Sub

    ''' <summary>
    ''' Opens Software, then the vendor key, then the product key one level at a time and reads
    ''' ApplDir. Unlike setActiveLanguage, it has no error handler.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim myReg As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim AppFolder As String = Nothing

        If Not (myReg Is Nothing) Then
            Dim softwareKey As Microsoft.Win32.RegistryKey = myReg
            myReg = myReg.OpenSubKey("Prirevo")
            ' The child key returned by OpenSubKey stays usable after its parent is closed, so
            ' each parent is released as soon as the next level is opened.
            softwareKey.Close()
            If Not (myReg Is Nothing) Then
                Dim vendorKey As Microsoft.Win32.RegistryKey = myReg
                myReg = myReg.OpenSubKey("IronPROXT")
                vendorKey.Close()
                If Not (myReg Is Nothing) Then
                    AppFolder = myReg.GetValue("ApplDir")
                    myReg.Close()
                End If
            End If
        End If

        ' Both a missing key (AppFolder still Nothing) and an empty value compare equal to ""
        ' here, so either falls back to the fixed default folder.
        If (AppFolder = "") Then
            AppFolder = "C:\IronPROXT\"
        End If

        Return AppFolder
    End Function


  ''' <summary>
  ''' Starts from CX.ICShape's PositionTransform of the shape and multiplies in each ancestor's
  ''' SizeboxToParentTransform. A single ICShape is reused by reassigning its Shape on every step.
  ''' </summary>
  Public Function GetGlobalMtrxOfShapeOLD(ByVal objTreeShape) As CX.ICMatrix4d

    Dim shape As New CX.ICShape
    shape.Shape = objTreeShape.InstanceShape
    Dim shapeMat As CX.ICMatrix4d = shape.PositionTransform

    Dim objParent As Object = objTreeShape
    ' Walk the tree to root multiplying the parent transformations
    On Error Resume Next
    Dim tsid As Object = 0
    Do
      objParent = objParent.Parent
      ' Resetting tsid to 0 before the read means a failed read ends the walk instead of reusing
      ' the previous node's id.
      tsid = 0
      tsid = objParent.tsid
      If (tsid <> 0) Then
        If (Err.Number = 0) Then
          shape.Shape = objParent.InstanceShape
          Dim shapmat2 As CX.ICMatrix4d = shape.SizeboxToParentTransform

          ' Multiply by the parent's matrix
          shapeMat.MultiplySelfByMatrix(shapmat2)

        End If
      Else
        Exit Do
      End If
    Loop While (tsid <> 0) Or Err.Number <> 0
    On Error GoTo 0
    GetGlobalMtrxOfShapeOLD = shapeMat
  End Function

  ''' <summary>
  ''' Returns the raw X, Y and Z of the shape's first position component through the ByRef
  ''' arguments, without unit conversion.
  ''' </summary>
  Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
    Dim myPos As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
    X = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value ' Position X
    Y = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value ' Position Y
    Z = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value ' Position Z
  End Sub

  ''' <summary>
  ''' Returns the rotation axis components and rotation angle of the first position component as
  ''' stored, so the angle is not converted to radians here.
  ''' </summary>
  Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
    Dim myPos As Object = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
    RotX = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value ' Rotation X
    RotY = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value ' Rotation Y
    RotZ = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value ' Rotation Z
    RotAngle = myPos.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value ' Rotation Angle
  End Sub

  ''' <summary>
  ''' Same walk as GetGlobalMtrxOfShape, but the starting matrix is the shape's own
  ''' SizeboxToParentTransform rather than its PositionTransform.
  ''' </summary>
  Public Function GetGlobalMtrxOfShape1(ByVal objTreeShape) As CX.ICMatrix4d

    Dim m4dRet As CX.ICMatrix4d
    Dim shapeMat As CX.ICMatrix4d = SizeboxToParentTransform(objTreeShape.InstanceShape)

    Dim objParent As Object = objTreeShape
    ' Walk the tree to root multiplying the parent transformations
    On Error Resume Next
    Dim tsid As Object = 0
    Do
      ' Clearing Err at the top of each pass keeps an error from one step from influencing the
      ' next pass's checks.
      Err.Clear()
      objParent = objParent.Parent
      tsid = 0
      tsid = objParent.tsid
      If (tsid <> 0) Then
        If (Err.Number = 0) Then
          m4dRet = SizeboxToParentTransform(objParent.InstanceShape)

          ' Multiply by the parent's matrix
          shapeMat.MultiplySelfByMatrix(m4dRet)
        End If
      Else
        Exit Do
      End If
    Loop While (tsid <> 0) Or Err.Number <> 0
    On Error GoTo 0
    GetGlobalMtrxOfShape1 = shapeMat
  End Function

  ''' <summary>
  ''' The result is the shape's position matrix multiplied in place by the parent's, then the
  ''' grandparent's, sizebox matrices. The first ancestor whose tsid reads 0, or whose read fails
  ''' and leaves tsid at 0, ends the walk without contributing.
  ''' </summary>
  Public Function GetGlobalMtrxOfShape(ByVal objTreeShape) As CX.ICMatrix4d

    Dim m4dRet As CX.ICMatrix4d
    Dim shapeMat As CX.ICMatrix4d = PositionTransform(objTreeShape.InstanceShape)

    Dim objParent As Object = objTreeShape
    ' Walk the tree to root multiplying the parent transformations
    On Error Resume Next
    Dim tsid As Object = 0
    Do
      Err.Clear()
      objParent = objParent.Parent
      tsid = 0
      tsid = objParent.tsid
      If (tsid <> 0) Then
        If (Err.Number = 0) Then
          m4dRet = SizeboxToParentTransform(objParent.InstanceShape)

          ' Multiply by the parent's matrix
          shapeMat.MultiplySelfByMatrix(m4dRet)
        End If
      Else
        Exit Do
      End If
    Loop While (tsid <> 0) Or Err.Number <> 0
    On Error GoTo 0
    GetGlobalMtrxOfShape = shapeMat
  End Function

  ''' <summary>
  ''' Copies the 16 local-to-parent values row by row into a 4x4 matrix. Only entries 12 to 14 are
  ''' converted from meters to millimeters through the shape's page; for example, 0.25 becomes 250.
  ''' </summary>
  Private Function SizeboxToParentTransform(ByVal objShape) As CX.ICMatrix4d
    Dim dManyValues(15) As Double
    Dim dmatrix(3, 3) As Double
    Dim uuUnit As New CX.UnitUtils
    Dim ICM As New CX.ICMatrix4d
    Dim objPage As Object

    ' With no shape, the jump skips the fill and returns the newly constructed ICMatrix4d
    ' unchanged.
    If objShape Is Nothing Then
      GoTo ERROR_IN_SIZEBOXTOPARENTTRANSFORM
    End If

    ' The page is passed to ConvertUnits for the three converted entries.
    objPage = objShape.Page
    objShape.GetLocalToParentXform(dManyValues)
    dmatrix(0, 0) = dManyValues(0)
    dmatrix(0, 1) = dManyValues(1)
    dmatrix(0, 2) = dManyValues(2)
    dmatrix(0, 3) = dManyValues(3)
    dmatrix(1, 0) = dManyValues(4)
    dmatrix(1, 1) = dManyValues(5)
    dmatrix(1, 2) = dManyValues(6)
    dmatrix(1, 3) = dManyValues(7)
    dmatrix(2, 0) = dManyValues(8)
    dmatrix(2, 1) = dManyValues(9)
    dmatrix(2, 2) = dManyValues(10)
    dmatrix(2, 3) = dManyValues(11)
    dmatrix(3, 0) = uuUnit.ConvertUnits(objPage, dManyValues(12), CX.UnitUtils.ICUnit.UNIT_METERS, CX.UnitUtils.ICUnit.UNIT_MILLIMETERS)
    dmatrix(3, 1) = uuUnit.ConvertUnits(objPage, dManyValues(13), CX.UnitUtils.ICUnit.UNIT_METERS, CX.UnitUtils.ICUnit.UNIT_MILLIMETERS)
    dmatrix(3, 2) = uuUnit.ConvertUnits(objPage, dManyValues(14), CX.UnitUtils.ICUnit.UNIT_METERS, CX.UnitUtils.ICUnit.UNIT_MILLIMETERS)
    dmatrix(3, 3) = dManyValues(15)

    ICM.SetMatrix(dmatrix)

ERROR_IN_SIZEBOXTOPARENTTRANSFORM:
    SizeboxToParentTransform = ICM
  End Function

  ''' <summary>
  ''' Builds a rotation about the stored axis, passing through the stored X, Y, Z point. Lengths are
  ''' used as stored, while the angle is converted from degrees to radians; for example, 90 becomes
  ''' about 1.5708.
  ''' </summary>
  Private Function PositionTransform(ByVal objShape) As CX.ICMatrix4d
    Dim dPositions(6) As Double
    Dim ICM As New CX.ICMatrix4d
    Dim objPage As Object, vPos As CX.ICVector4d, vAxis As CX.ICVector4d
    Dim objVar As Object, uuUnit As CX.UnitUtils


    objVar = objShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
    ' When there is no first position component, the freshly constructed matrix is returned as is.
    If (objVar Is Nothing) Then
      'smart insert sections do not have eyePostionAndAnchor components
      PositionTransform = ICM
      Exit Function
    End If
    uuUnit = New CX.UnitUtils
    uuUnit.Page = objShape.Page

    dPositions(0) = objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
    dPositions(1) = objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
    dPositions(2) = objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
    dPositions(3) = objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
    dPositions(4) = objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
    dPositions(5) = objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
    ' The angle conversion is given Nothing rather than a page.
    dPositions(6) = uuUnit.ConvertUnits(Nothing, objVar.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value, CX.UnitUtils.ICUnit.UNIT_DEGREES, CX.UnitUtils.ICUnit.UNIT_RADIANS)
    vPos = New CX.ICVector4d
    vAxis = New CX.ICVector4d
    vPos.SetPosition(dPositions(0), dPositions(1), dPositions(2))
    vAxis.SetPosition(dPositions(3), dPositions(4), dPositions(5))
    ICM.SetRotationFromPointAxisAndAngle(vPos, vAxis, dPositions(6))

    uuUnit = Nothing
    vPos = Nothing
    vAxis = Nothing
    PositionTransform = ICM
  End Function

  ''' <summary>
  ''' Reads the mirror variable of the tree shape's instance shape and returns it as a Long.
  ''' </summary>
  Private Function isShapeMirrored(ctShape) As Long
    Dim objPS As Object
    objPS = ctShape.InstanceShape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
    isShapeMirrored = objPS.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triMirror).value
  End Function

  ''' <summary>
  ''' Returns the anchor transform computed by CX.ICShape for the given instance shape.
  ''' </summary>
  Public Function GetAnchorMtrx(ByVal shape) As CX.ICMatrix4d
    Dim shapeEx As New CX.ICShape
    shapeEx.Shape = shape
    GetAnchorMtrx = shapeEx.AnchorTransform

    Dim varAnchor As Object
    varAnchor = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
  End Function

  ''' <summary>
  ''' Uses CX.ICShape's SizeboxToParentTransform, not the local helper of the same name, so no
  ''' meter-to-millimeter conversion is done here.
  ''' </summary>
  Public Function GetShapeMtrx(ByVal shape) As CX.ICMatrix4d
    Dim shapeEx As New CX.ICShape
    shapeEx.Shape = shape
    GetShapeMtrx = shapeEx.SizeboxToParentTransform
  End Function

  ''' <summary>
  ''' Performs the same parent walk as GetGlobalMtrxOfShape, but stops on InstanceShape.SystemID
  ''' rather than tsid. It returns only the translation part of the combined matrix.
  ''' </summary>
  Public Sub GetShapeGlobalPosition(ByVal objTShape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
    Dim shapeEx As New CX.ICShape
    shapeEx.Shape = objTShape.InstanceShape

    Dim shapeMatGlobal As CX.ICMatrix4d = shapeEx.PositionTransform

    Dim objParent As Object = objTShape
    On Error Resume Next
    Do
      Err.Clear()
      objParent = objParent.Parent
      If (objParent.InstanceShape.SystemID <> 0) Then
        ' When an error occurs on a node whose SystemID is nonzero, the walk ends and that node's
        ' matrix is not included.
        If (Err.Number = 0) Then
          shapeEx.Shape = objParent.InstanceShape
          Dim shapeMat As CX.ICMatrix4d = shapeEx.SizeboxToParentTransform

          ' Multiply the shape's transform by the parent's transform.
          shapeMatGlobal.MultiplySelfByMatrix(shapeMat)
        Else
          Exit Do
        End If
      End If
    Loop While (objParent.InstanceShape.SystemID <> 0) Or Err.Number <> 0

    On Error GoTo 0
    shapeMatGlobal.GetTranslation(dx, dy, dz)
  End Sub

  ''' <summary>
  ''' Sets Lock to False on the same seven position and rotation variables, first in the first
  ''' anchor component and then in the first position component.
  ''' </summary>
  Public Sub ClearShapeExpressionPosition(ByVal shape)
    Dim objVariable As Object
    objVariable = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = False   ' Position X
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = False   ' Position Y
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = False   ' Position Z
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = False   ' Rotation X
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = False   ' Rotation Y
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = False   ' Rotation Z
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = False   ' Rotation Angle

    objVariable = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Lock = False   ' Position X
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Lock = False   ' Position Y
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Lock = False   ' Position Z
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Lock = False   ' Rotation X
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Lock = False   ' Rotation Y
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Lock = False   ' Rotation Z
    objVariable.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Lock = False   ' Rotation Angle

  End Sub

  ''' <summary>
  ''' Prepends each ancestor's SystemName to build a dotted path. For shape H1 under P (id 5) under
  ''' R (id 0), the first pass gives "P.H1" and moves to R. R's id of 0 then ends the loop, so the
  ''' result is "P.H1".
  ''' </summary>
  Public Function GetShapeSystemPath(ByVal objShape) As String
    Dim oSceneUtils As New CX.SceneUtils
    Dim sPath As String = objShape.SystemName

    Dim objTmp As Object = oSceneUtils.GetShapeParent(objShape)
    Do
      sPath = objTmp.SystemName + "." + sPath
      ' If the first parent already has a SystemID of 0 or less, it is still prepended once,
      ' because the loop body runs before the test.
      If objTmp.SystemID > 0 Then objTmp = oSceneUtils.GetShapeParent(objTmp)
    Loop While (objTmp.SystemID > 0)
    oSceneUtils = Nothing

    GetShapeSystemPath = sPath
  End Function

  ''' <summary>
  ''' Reuses the first variable component, or adds one when the shape has none, so repeated calls
  ''' overwrite the same slots. Name slots 0 to 2 get two fixed tags and the parent path; number
  ''' slot 0 gets the TSID.
  ''' </summary>
  Public Sub SetIDData(ByVal objShape As Object, ByVal strParentPath As String, ByVal iShapeTSID As Integer)
    Dim objIDVariable As Object
    If (objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Count = 0) Then
      objIDVariable = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Add
    Else
      objIDVariable = objShape.Components(DordaTra.EyeShapeComponentTypes.triVariable).Item(1)
    End If
    objIDVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 0).Value = "IPRODrill"
    objIDVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 1).Value = "PRODrillHole"
    objIDVariable.Variable(DordaTra.EyeVariableComponentVariables.triName, 2).Value = strParentPath
    objIDVariable.Variable(DordaTra.EyeVariableComponentVariables.triNumber, 0).Value = iShapeTSID
  End Sub

    ''' <summary>
    ''' Modes 1, 2 and 3 put -1 on the X, Y or Z diagonal entry respectively, with 1 on the rest of
    ''' the diagonal.
    ''' </summary>
    Public Sub mirrorTheMatrix(ByVal pMatrix As CX.ICMatrix4d, ByVal iMode As Long)
        Dim tmpMatrix As New CX.ICMatrix4d
        tmpMatrix.Zero()

        Select Case iMode
            Case 1
                tmpMatrix.Value(0, 0) = -1
                tmpMatrix.Value(1, 1) = 1
                tmpMatrix.Value(2, 2) = 1
                tmpMatrix.Value(3, 3) = 1
            Case 2
                tmpMatrix.Value(0, 0) = 1
                tmpMatrix.Value(1, 1) = -1
                tmpMatrix.Value(2, 2) = 1
                tmpMatrix.Value(3, 3) = 1
            Case 3
                tmpMatrix.Value(0, 0) = 1
                tmpMatrix.Value(1, 1) = 1
                tmpMatrix.Value(2, 2) = -1
                tmpMatrix.Value(3, 3) = 1
        End Select

        ' MultiplySelfByMatrix changes pMatrix in place, so the caller's matrix object is modified
        ' even though it is passed ByVal.
        pMatrix.MultiplySelfByMatrix(tmpMatrix)

    End Sub

End Module
