Option Strict Off
Option Explicit On

Imports System
Imports System.Globalization

Imports Microsoft.Win32
Imports DordaTra


Imports ICAOCommon.SceneUtils

Friend Module Utils

    ''' <summary>
    ''' setActiveLanguage() Sets the text language by seaching on
    ''' registry the current active language and use the given name to point 
    ''' to the resource of that language
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setActiveLanguage()
        Dim strLanguage As String = ""

        Dim key As Microsoft.Win32.RegistryKey

        Try
            'reads default registry value
            key = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If key IsNot Nothing Then
                ' CStr of a missing value gives Nothing, and VB treats Nothing as equal to "", so
                ' the test below also skips it.
                strLanguage = CStr(key.GetValue("Language"))
                key.Close()
            End If

            If strLanguage <> "" Then

                ' An unknown culture name throws here and is swallowed, so the current UI culture
                ' stays unchanged.
                System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(strLanguage)

            End If
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gets the software installation folder from the registry
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAppFolder() As String

        Dim key As Microsoft.Win32.RegistryKey
        Dim strFolder As String = Nothing

        key = My.Computer.Registry. _
        CurrentUser.OpenSubKey("Software")
        If Not (key Is Nothing) Then
            Dim parentKey As Microsoft.Win32.RegistryKey = key
            key = key.OpenSubKey("Prirevo")
            parentKey.Close()
            If Not (key Is Nothing) Then
                parentKey = key
                key = key.OpenSubKey("IronPROXT")
                parentKey.Close()
                If Not (key Is Nothing) Then
                    strFolder = CStr(key.GetValue("ApplDir"))
                    key.Close()
                End If
            End If
        End If
        ' This also catches Nothing, from a missing key or value.
        If strFolder = "" Then
            'This is the default value
            strFolder = "C:\IronPROXT\"
        End If
        Return strFolder
    End Function

    ''' <summary>
    ''' Gets the template folder from the registry
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetTemplateFolder() As String

        Dim appRegKey As RegistryKey
        Dim strTemplateFolder As String = ""
        Try
            appRegKey = My.Computer.Registry. _
            CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not appRegKey Is Nothing Then
                strTemplateFolder = CStr(appRegKey.GetValue( _
                "TemplateDir"))
                appRegKey.Close()
            End If
        Catch ex As Exception
            ' A missing key returns Nothing rather than "", so callers must handle both.
            Return ""
        End Try
        Return strTemplateFolder

    End Function

    ''' <summary>
    ''' Gets the shape X, Y and Z when called through the DnD architecture
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="X"></param>
    ''' <param name="Y"></param>
    ''' <param name="Z"></param>
    ''' <remarks></remarks>
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)

        ' Late bound through Option Strict Off, so a shape without a position component fails only
        ' at run time; Item(1) takes the first component of that type.
        Dim EyeComp = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        ' These are the rotated position values, the same ones SetShapePosition writes, so a read
        ' after a write returns what was set.
        X = EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        Y = EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        Z = EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value

    End Sub

    ''' <summary>
    ''' Sets the shape X, Y and Z when called through the DnD architecture
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="X"></param>
    ''' <param name="y"></param>
    ''' <param name="z"></param>
    ''' <remarks></remarks>
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim EyeComp = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    ''' <summary>
    ''' Sets the shape Rotation when called through the DnD architecture
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="RotX"></param>
    ''' <param name="RotY"></param>
    ''' <param name="RotZ"></param>
    ''' <param name="RotAngle"></param>
    ''' <remarks></remarks>
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim EyeComp = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)

        ' The rotation is written as an axis direction followed by an angle, one variable at a
        ' time.
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub

    ''' <summary>
    ''' Sets the shape Anchor Position when called through the DnD architecture
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="X"></param>
    ''' <param name="y"></param>
    ''' <param name="z"></param>
    ''' <remarks></remarks>
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        ' The anchor component is read with the same variable IDs as the position component, since
        ' one enumeration serves both.
        Dim EyeComp = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        EyeComp.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    ''' <summary>
    ''' Gets the shape path when called through the DnD architecture
    ''' </summary>
    ''' <param name="objShape"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetShapePathName(ByVal objShape) As String

        Dim G_ICADSceneUtils As New ICAOCommon.SceneUtils()
        Dim strPathName As String = objShape.Name

        ' The walk starts at the parent, so the result always contains at least the parent's name
        ' and the shape's own name.
        Dim oShape = G_ICADSceneUtils.GetShapeParent(objShape)
        'get the parent shape
        Do
            ' The name is added before SystemID is tested, so the ancestor that ends the walk is
            ' still in the path. If a part Bolt sits in Asm, whose parent Root has SystemID 0, the
            ' result is Root\Asm\Bolt.
            strPathName = oShape.Name + "\" + strPathName
            ' GetShapeParent is never called on the ancestor that ends the walk.
            If (oShape.SystemID > 0) Then
                oShape = G_ICADSceneUtils.GetShapeParent(oShape)
            End If
        Loop While (oShape.SystemID > 0)
        G_ICADSceneUtils = Nothing

        GetShapePathName = strPathName

    End Function

End Module
