Option Strict Off
Option Explicit On 
Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports ICAOCommon.UnitUtils.ICUnit
Imports ICAOCommon.ICSurfaceFinish
Imports interop.ICApiIronCAD
Imports ICAOCommon.ICMatrix4d
Imports DordaTra
Imports DordaTra.EyeEventActions
Imports DordaTra.EyeMoveBehaviorTypes
Imports Infragistics.Win
Imports Infragistics.Win.ValueListItem
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.Misc
Imports System.Drawing
REM =====================================================================================================================================
REM Nom : UTILS
REM ID Form : BT224    
REM Numéro de version : V6R2010
REM Date de création : 01/01/2009
REM =====================================================================================================================================

REM ----------------------------------------------------------------------------------------------------------------------------------
REM Module UTILS
REM ----------------------------------------------------------------------------------------------------------------------------------
Module Utils

    REM =====================================================================================================================================
    REM Nom : GLOBAL.Win32.TCHAR Constants    
    REM Numéro de version : V6R2010
    REM Date de création : 01/01/2009   
    REM =====================================================================================================================================
#Region "Global.Win32.TCHAR Constants"

    Public Const FILE_MATERIAL As String = "CustomProfiles.dat"

#End Region

    REM ----------------------------------------------------------------------------------------------------------------------------------
    REM Code relatif au IPROTranslator
    REM ----------------------------------------------------------------------------------------------------------------------------------

    Public Sub setActiveLanguage()

        ' This sets the UI culture of the calling thread only. A missing key or value leaves the
        ' culture unchanged. An unknown culture name throws in CultureInfo and is silently
        ' ignored.
        Dim langIPRO As String = ""
        Dim regKeyAppRoot As Microsoft.Win32.RegistryKey

        Try
            regKeyAppRoot = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            If (regKeyAppRoot IsNot Nothing) Then

                langIPRO = regKeyAppRoot.GetValue("Language")
                regKeyAppRoot.Close()

            End If

            If (langIPRO <> "") Then
                Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(langIPRO)
            End If

        Catch ex As Exception

        End Try

    End Sub

    REM =====================================================================================================================================
    REM Nom : IsICVellavik
    REM Numéro de version : V5B.3.3R10
    REM Date de création : 01/08/2002
    REM Description : Indique si la version installée (NameVersion) est une version PL.
    REM =====================================================================================================================================
    Public Function IsICVellavik() As Boolean

        ' This reads from LocalMachine, while the other folder settings here come from
        ' CurrentUser. A missing NameVersion value makes EndsWith throw, and the function returns
        ' False.
        Dim regKeyAppRoot As Microsoft.Win32.RegistryKey
        Dim strNameVersion As String

        IsICVellavik = False
        Try
            regKeyAppRoot = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If (regKeyAppRoot IsNot Nothing) Then
                strNameVersion = regKeyAppRoot.GetValue("NameVersion")
                regKeyAppRoot.Close()
                If strNameVersion.EndsWith("PL") Then
                    IsICVellavik = True
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

    REM =====================================================================================================================================
    REM Nom : GetLibraryFolder
    REM Numéro de version : V5B.3.3R10
    REM Date de création : 01/08/2002
    REM Description : Retourne le dossier des lib (bases de données) dans Iron CAD à partir du registry.
    REM =====================================================================================================================================
    Public Function GetLibraryFolder() As String


        ' This returns "" when the key is missing or reading fails, and Nothing when the key
        ' exists without an IPROLibraryDir value.
        Dim strLib As String = ""
        Dim regKeyAppRoot As Microsoft.Win32.RegistryKey

        Try

            regKeyAppRoot = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If (regKeyAppRoot IsNot Nothing) Then
                strLib = regKeyAppRoot.GetValue("IPROLibraryDir")
                regKeyAppRoot.Close()
            End If
        Catch ex As Exception
            Return ""
        End Try

        GetLibraryFolder = strLib
    End Function

    REM =====================================================================================================================================
    REM Nom : GetPrefsFolder
    REM Numéro de version : V5B.3.3R10
    REM Date de création : 01/08/2002
    REM Description : Retourne le dossier des préférences dans Iron CAD.
    REM =====================================================================================================================================
    Public Function GetPrefsFolder() As String

        Dim strDir As String = ""
        Dim regKeyAppRoot As Microsoft.Win32.RegistryKey
        ' There is no Try here, so registry access errors reach the caller.
        regKeyAppRoot = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (regKeyAppRoot IsNot Nothing) Then
            strDir = regKeyAppRoot.GetValue("PrefsDir")
            regKeyAppRoot.Close()
            ' Only the literal, case-sensitive token %APPDATA% is expanded. Other environment
            ' variables are left as written.
            If strDir IsNot Nothing AndAlso strDir.Contains("%APPDATA%") Then
                Dim strAppDataDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                strDir = strDir.Replace("%APPDATA%", strAppDataDir)
            End If
        End If

        ' VB compares Nothing as equal to "", so a missing value also falls back to the default
        ' folder. That fallback has no trailing backslash.
        If (strDir = "") Then
            strDir = "C:\IronPROXT\Prefs"
        End If

        Return strDir

    End Function

    REM =====================================================================================================================================
    REM Nom : GetAppFolder
    REM Numéro de version : V5B.3.3R10
    REM Date de création : 01/08/2002
    REM Description : Retourne le dossier de l'application dans Iron CAD.
    REM =====================================================================================================================================
    Public Function GetAppFolder() As String

        Dim regKeyMachineApp As Microsoft.Win32.RegistryKey
        Dim regKeyParent As Microsoft.Win32.RegistryKey
        Dim strDirApp As String = Nothing

        ' Each key level may be missing. strDirApp then stays Nothing, and the comparison below
        ' treats it as empty, so the fallback applies. That fallback does end with a backslash.
        regKeyMachineApp = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        If (regKeyMachineApp IsNot Nothing) Then
            regKeyParent = regKeyMachineApp
            regKeyMachineApp = regKeyMachineApp.OpenSubKey("Prirevo")
            regKeyParent.Close()

            If (regKeyMachineApp IsNot Nothing) Then
                regKeyParent = regKeyMachineApp
                regKeyMachineApp = regKeyMachineApp.OpenSubKey("IronPROXT")
                regKeyParent.Close()

                If (regKeyMachineApp IsNot Nothing) Then
                    strDirApp = regKeyMachineApp.GetValue("ApplDir")
                    regKeyMachineApp.Close()
                End If
            End If
        End If

        If (strDirApp = "") Then
            strDirApp = "C:\IronPROXT\"
        End If

        Return strDirApp

    End Function

    REM =====================================================================================================================================
    REM Nom : GetMaterialFolder
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Retourne le dossier des matériaux dans Iron CAD.
    REM =====================================================================================================================================
    Public Function GetMaterialFolder() As String

        Dim strMaterialPath As String = ""
        Dim regMachineApp As Microsoft.Win32.RegistryKey

        ' There is no fallback. This returns "" when the key is missing and Nothing when the value
        ' is missing.
        regMachineApp = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (regMachineApp IsNot Nothing) Then
            strMaterialPath = regMachineApp.GetValue("MaterialDir")
            regMachineApp.Close()
        End If

        GetMaterialFolder = strMaterialPath

    End Function

    REM =====================================================================================================================================
    REM Nom : InitializeSizebox
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Initialisation des propriétés de la sizebox eyeshape
    REM =====================================================================================================================================
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)

        Dim sizebox
        ' This uses the first sizebox component and throws if the shape has none. lung, Width and
        ' alt map to X, Y and Z. The three ratios are reset to 1.
        sizebox = shape.Components(DordaTra.EyeShapeComponentTypes.triSizeBox).Item(1)

        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triLength).Value = lung
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triWidth).Value = Width
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeight).Value = alt
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triLengthFixedPt).Value = 1
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triWidthFixedPt).Value = 1
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triHeightFixedPt).Value = 1
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triDisplayType).Value = DordaTra.EyeSizeboxDisplayTypes.triBoxAndHandles
        sizebox.Variable(DordaTra.EyeSizeboxComponentVariables.triLinkHandles).Value = DordaTra.EyeSizeboxLinkHandles.triLinkLengthWidthHeight

    End Sub

    REM =====================================================================================================================================
    REM Nom : SetShapeAnchorRotation
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position du point de recuperation de la piece
    REM =====================================================================================================================================
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim PositionAnchorComponent3
        ' This writes the rotation of the anchor component. SetShapeRotation writes the rotation
        ' of the translation component instead.
        PositionAnchorComponent3 = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)
        PositionAnchorComponent3.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        PositionAnchorComponent3.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        PositionAnchorComponent3.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        PositionAnchorComponent3.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub

    REM =====================================================================================================================================
    REM Nom : SetShapePosition
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position de la piece
    REM =====================================================================================================================================
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim PositionComponent
        ' This writes the translation component, which GetShapePosition reads. The anchor position
        ' is handled by the SetShapeAnchorPosition routines.
        PositionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    REM =====================================================================================================================================
    REM Nom : GetShapePosition
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position de la piece
    REM =====================================================================================================================================
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)

        Dim positionComponent
        positionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        X = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        Y = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        Z = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value

    End Sub

    REM =====================================================================================================================================
    REM Nom : GetShapeRotation
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Rotation de la piece
    REM =====================================================================================================================================
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)

        Dim positionComponent
        ' This reads the translation component, so it pairs with SetShapeRotation, not
        ' SetShapeAnchorRotation.
        positionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        RotX = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value
        RotY = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value
        RotZ = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value
        RotAngle = positionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value

    End Sub

    REM =====================================================================================================================================
    REM Nom : SetShapeAnchorPosition
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position du point de recuperation de la piece
    REM =====================================================================================================================================
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)

        Dim PositionAnchorComponent2
        PositionAnchorComponent2 = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = X
        PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y
        PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    REM =====================================================================================================================================
    REM Nom : GetShapeAnchorPosition
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position du point de recuperation de la piece
    REM =====================================================================================================================================
    Public Sub GetShapeAnchorPosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        Dim PositionAnchorComponent2
        PositionAnchorComponent2 = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)
        X = PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value
        y = PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value
        z = PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value
    End Sub


    REM =====================================================================================================================================
    REM Nom : SetShapeRotation
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Rotation de la piece
    REM =====================================================================================================================================
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim PositionComponent
        PositionComponent = shape.Components(DordaTra.EyeShapeComponentTypes.triPosition).Item(1)
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotX).Value = RotX
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotY).Value = RotY
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotZ).Value = RotZ
        PositionComponent.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triRotAngle).Value = RotAngle

    End Sub

    REM =====================================================================================================================================
    REM Nom : SetShapeAnchorPositionX
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position du point de recuperation de la piece
    REM =====================================================================================================================================
    Public Sub SetShapeAnchorPositionX(ByVal shape As Object, ByVal x As Double)

        ' Only X is written. Y and Z of the anchor keep their values.
        Dim PositionAnchorComponent2
        PositionAnchorComponent2 = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triX).Value = x

    End Sub
    REM =====================================================================================================================================
    REM Nom : SetShapeAnchorPositionY
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position du point de recuperation de la piece
    REM =====================================================================================================================================
    Public Sub SetShapeAnchorPositionY(ByVal shape As Object, ByVal y As Double)

        Dim PositionAnchorComponent2
        PositionAnchorComponent2 = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triY).Value = y

    End Sub

    REM =====================================================================================================================================
    REM Nom : SetShapeAnchorPositionZ
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Position du point de recuperation de la piece
    REM =====================================================================================================================================
    Public Sub SetShapeAnchorPositionZ(ByVal shape As Object, ByVal z As Double)

        Dim PositionAnchorComponent2
        PositionAnchorComponent2 = shape.Components(DordaTra.EyeShapeComponentTypes.triAnchor).Item(1)

        PositionAnchorComponent2.Variable(DordaTra.EyePositionAndAnchorComponentVariables.triZ).Value = z

    End Sub

    REM =====================================================================================================================================
    REM Nom : PageUnitsToCent
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Convertion des valeurs de la page
    REM =====================================================================================================================================
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double

        '--- recuperation des unites
        Dim UnitUtilsObject As UnitUtils
        UnitUtilsObject = New UnitUtils

        PageUnitsToCent = UnitUtilsObject.ConvertUnits(objPage, dblValue, UNIT_PAGEUNITS, UNIT_CENTIMETERS)

        UnitUtilsObject = Nothing

    End Function
    REM =====================================================================================================================================
    REM Nom : InchesToPageUnits
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Convertion des valeurs en pouces en unite de la page
    REM =====================================================================================================================================
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double

        '--- recuperation des unites
        Dim UnitUtilsObject As UnitUtils
        UnitUtilsObject = New UnitUtils

        InchesToPageUnits = UnitUtilsObject.ConvertUnits(objPage, dblValue, UNIT_INCHES, UNIT_PAGEUNITS)

    End Function
    '------------------------------------------------------------------------------------
    '-- Method		:	ResetSurfaceFinish
    '-- Inputs		:	objShape IZShape
    '-- Outputs   	:	None
    '-- Return	    :	None	
    '-- Description	:	Reset surfaceFinish
    '-- Date			:	01/08/2008
    '------------------------------------------------------------------------------------
    Public Sub ResetSurfaceFinish(ByVal objShape As Object)

        Dim oSurfaceFinish As New ICAOCommon.ICSurfaceFinish

        oSurfaceFinish.Shape = objShape

        oSurfaceFinish.AssignDefaults()

        oSurfaceFinish = Nothing

    End Sub

    REM =====================================================================================================================================
    REM Nom : XformIZElementToTShape
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Perform the convertion from an IZElement into a TShape object
    REM =====================================================================================================================================
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object

        ' This converts the element by routing it through the selection. It selects the element
        ' with the low-level selection manager, then reads it back as a shape from the page's
        ' SelectedItems. The user's selection is saved first and put back afterwards.
        Dim cIZSelArray As interop.ICApiIronCAD.IZArray = Nothing
        Dim i As Integer
        Dim cIZElemNext As interop.ICApiIronCAD.IZElement = Nothing
        Dim cIZSelMgr As interop.ICApiIronCAD.IZSelectionMgr
        Dim lCount As Long
        Dim objElem As Object = Nothing

        Dim ZDoc As interop.ICApiIronCAD.IZSceneDoc = cIZElem.OwningDoc

        Try
            cIZSelMgr = ZDoc.SelectionMgr
            If Not (cIZSelMgr Is Nothing) Then
                '-- Save the user's selection
                cIZSelArray = cIZSelMgr.GetSelectedElementsZArray
            End If

            ' If the document has no selection manager, this call throws. The Catch below then
            ' returns Nothing.
            cIZSelMgr.RemoveAllFromSelection()
            cIZSelMgr.AddElementToSelection(cIZElem, True)

            Dim itm = objPage.SelectedItems(EyeSelectedItemsTypes.triShape)
            If (itm.Count > 0) Then
                objElem = itm.item(1)
            End If

            '-- reset selection

            cIZSelMgr.RemoveAllFromSelection()

            ' Count fills lCount through its argument, and Get is zero-based, unlike the one-based
            ' shape collections.
            cIZSelArray.Count(lCount)
            If lCount > 0 Then
                For i = 0 To lCount - 1
                    cIZSelArray.Get(i, cIZElemNext)
                    cIZSelMgr.AddElementToSelection(cIZElemNext, True)
                Next i
            End If
        Catch exc As Exception
        End Try
        ' The result is Nothing when no shape ends up selected or when any step above throws.
        Return objElem
    End Function
    REM =====================================================================================================================================
    REM Nom : XformShapeToIZElement
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Conversion d'un objet shape en objet IZElement.
    REM =====================================================================================================================================
    Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement

        ' Errors while searching the tree propagate to the caller. From the On Error Resume Next
        ' below onward, errors are ignored and the result stays Nothing.
        On Error GoTo 0
        Dim treeShape As Object
        XformShapeToIZElement = Nothing
        treeShape = XFormShapeToTreeShape(objShape.application.activepage.shape.childshapes, objShape)
        If Not treeShape Is Nothing Then
            Dim tsid As Long = treeShape.tsid
            On Error Resume Next
            ' This tries the IronCAD application object first, then falls back to ZInovateApp.
            Dim app As Object = objShape.Application.ZIronCADApp
            If app Is Nothing Then
                app = objShape.Application.ZInovateApp
            End If
            If app Is Nothing Then Exit Function
            Dim iapp As interop.ICApiIronCAD.IZBaseApp = app
            Dim pZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = iapp.ActiveDoc
            Dim pZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility
            ' create IZElement object 
            pZSceneDocUtility = pZSceneDoc

            ' A tree shape id of zero or less gives Nothing.
            If tsid > 0 Then XformShapeToIZElement = pZSceneDocUtility.GetElementById(tsid)
        End If
    End Function

    REM =====================================================================================================================================
    REM Nom : XFormShapeToTreeShape
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Recherche récursive du shape 
    REM =====================================================================================================================================
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object

        ' This is a depth-first search in collection order, using one-based indexes. It matches on
        ' the identity of InstanceShape (Is), not on name or value.
        Dim result As Object = Nothing
        If pChildShapes Is Nothing Then Return result ' trivial case
        Dim count As Long = pChildShapes.Count
        Dim i As Long = 1
        While i <= count
            Dim childShape As Object = pChildShapes.Item(i)
            If childShape.InstanceShape Is pShape Then
                Return pChildShapes.Item(i)

            Else
                If Not (result Is Nothing) Then
                    Exit While
                End If


                Dim curTreeShape As Object = pChildShapes.Item(i)
                ' retrieve equivalent ICAssShape if applicable
                If (curTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triGroupShape) Or (curTreeShape.InstanceShape.Type = DordaTra.EyeShapeTypes.triCompoundShape) Then

                    result = XFormShapeToTreeShape(curTreeShape.ChildShapes, pShape)
                    If Not result Is Nothing Then
                        Exit While
                    End If

                End If
            End If
            i = i + 1
        End While
        Return result
    End Function
    Public Function XFormShapeToTreeShapeBYSelection(ByVal objShape As Object) As Object

        Dim result As Object = Nothing

        'Selectionne la piece dans l'arbre
        Dim ShapeName As String
        Dim uniqueName As String
        ShapeName = objShape.name
        ' The shape is renamed to a fresh GUID so that the path built next matches only this
        ' shape, even when siblings share its name. The original name is put back right after
        ' SelectItem.
        objShape.name = Guid.NewGuid().ToString()
        uniqueName = GetShapePathName(objShape)

        objShape.application.activepage.SelectItem(uniqueName, DordaTra.EyeSelectActionType.triSelectOnly)

        objShape.name = ShapeName

        Try
            ' Item(1) throws when the path matched nothing. The Catch then leaves the result as
            ' Nothing.
            result = objShape.application.activepage.SelectedItems(DordaTra.EyeSelectedItemsTypes.triShape).Item(1)
        Catch ex As Exception

        End Try

        Return result

    End Function

    Public Function GetShapePathName(ByVal objShape As Object) As String

        Dim uName As String
        Dim objShapeParent As Object
        Dim IdParent As Long

        Dim SceneUtilsObject As ICAOCommon.SceneUtils
        SceneUtilsObject = New ICAOCommon.SceneUtils

        ' This builds the path from the outermost named ancestor down to the shape, joined with
        ' vbCr. For example, a shape "Beam" inside "Frame" gives "Frame" & vbCr & "Beam".
        ' Ancestors with a SystemID of 0 or less are not included.
        uName = objShape.name
        objShapeParent = objShape
        Do
            ' IdParent is reset on each pass, so a Nothing parent also ends the loop.
            IdParent = 0

            objShapeParent = SceneUtilsObject.GetShapeParent(objShapeParent)

            If Not objShapeParent Is Nothing Then
                IdParent = objShapeParent.SystemID
                If IdParent > 0 Then
                    uName = objShapeParent.Name & vbCr & uName
                End If
            End If

        Loop Until IdParent <= 0

        GetShapePathName = uName

        SceneUtilsObject = Nothing

    End Function

    Private lastUniqueID As Long
    Private ReadOnly uniqueIDLock As New Object

    Public Function GenerateUniqueID() As Long

        ' Ticks count 100-nanosecond units, so dividing by 60 makes the ID step once every 6
        ' microseconds. Two calls within that span get the previous ID plus 1. The division is
        ' floating point, and CLng rounds the result to the nearest whole number. For example,
        ' 6,000,000 ticks give 100,000.
        SyncLock uniqueIDLock
            lastUniqueID = Math.Max(CLng(DateTime.Now.Ticks / 60), lastUniqueID + 1)
            Return lastUniqueID
        End SyncLock
    End Function

    Public Function GetUniqueIDOfComponent(ByVal objShape As Object) As Long

        GetUniqueIDOfComponent = -1
        ' This returns -1 when the shape has no variable component. Otherwise it returns the first
        ' component's value at index 6 (where SetData stores the ID), converted to Long at run time.
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
            Dim vc As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            GetUniqueIDOfComponent = vc.Variable(EyeVariableComponentVariables.triNumber, 6).Value
        End If

    End Function

    Public Function GetValueInSystemUnits(ByRef objPage As Object, ByVal Value As Double) As Double

        Dim unitUtils As New UnitUtils
        ' The input is treated as millimetres.
        GetValueInSystemUnits = unitUtils.ConvertUnits(objPage, Value, UNIT_MILLIMETERS, UNIT_SYSTEM_LENGTH_UNITS)
        unitUtils = Nothing

    End Function

    Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICMatrix4d
        Dim ICshape As New ICAOCommon.ICShape
        Dim sceneUtilsObject As New ICAOCommon.SceneUtils
        Dim ShapeTemp As Object
        ICshape.Shape = objShape
        ' This starts from the shape's own PositionTransform, then multiplies in the
        ' SizeboxToParentTransform of each ancestor. The parent is fetched before the multiply, so
        ' the shape's own SizeboxToParentTransform is skipped unless its SystemID is 0. The last
        ' multiply uses the first ancestor whose SystemID is 0. Every parent chain must reach such
        ' a shape, because a Nothing parent throws on SystemID.
        GetGlobalMtrxOfShape = ICshape.PositionTransform
        ShapeTemp = objShape
        Do
            If ShapeTemp.SystemID <> 0 Then
                ShapeTemp = sceneUtilsObject.GetShapeParent(ShapeTemp)
                ICshape.Shape = ShapeTemp
            End If
            GetGlobalMtrxOfShape.MultiplySelfByMatrix(ICshape.SizeboxToParentTransform)
        Loop While ShapeTemp.SystemID <> 0
        sceneUtilsObject = Nothing
        ICshape = Nothing

    End Function

    Public Function GetAnchorMtrx(ByVal shape As Object) As ICMatrix4d
        Dim oShape As New ICAOCommon.ICShape
        oShape.Shape = shape
        GetAnchorMtrx = oShape.AnchorTransform
        oShape = Nothing

    End Function

    Public Sub ResetInteractor(ByVal objPage As Object)

        '** reset the interactor module
        On Error Resume Next
        ' All errors in this routine are ignored. It does nothing when no application object or
        ' active document is found.
        Dim ZApp As Object = objPage.Application.ZIronCADApp
        If ZApp Is Nothing Then
            ZApp = objPage.Application.ZInovateApp
        End If
        If ZApp Is Nothing Then Exit Sub
        Dim pZBaseApp As interop.ICApiIronCAD.IZBaseApp = ZApp

        Dim pZIronCADSceneDoc As interop.ICApiIronCAD.IZSceneDoc = pZBaseApp.ActiveDoc

        If (pZIronCADSceneDoc Is Nothing) Then
            Exit Sub
        End If

        Dim pSelMgr As interop.ICApiIronCAD.IZSelectionMgr = pZIronCADSceneDoc.SelectionMgr

        If Not pSelMgr Is Nothing Then

            Dim pInteractor As interop.ICApiIronCAD.IZInteractor
            pInteractor = pSelMgr.CreateInteractor()

            If (Not pInteractor Is Nothing) Then
                ' A new interactor is started and stopped straight away, so nothing is left
                ' running afterwards.
                pInteractor.Start()
                pInteractor.Stop()
                pInteractor = Nothing
                pSelMgr = Nothing
            End If
        End If

        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' This sets the start event action to ignore on the shape and on every shape returned by
    ''' Links(True). Shapes without a behavior component are skipped, and none is added. Earlier
    ''' actions are overwritten, not kept.
    ''' </summary>
    Public Sub DisableUpdateEvent(ByVal objShape As Object)

        Dim oVariableComponent As Object
        Dim Links As Object

        '** save event action of shape
        If (objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count > 0) Then

            oVariableComponent = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
            oVariableComponent.Variable(EyeBehaviorComponentVariables.triPreUpdateEvent).Value = triDefault
            oVariableComponent.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = triDefault
        End If

        Links = objShape.Links(True)

        If Not (Links Is Nothing) Then
            If Links.Count > 0 Then
                Dim ii As Long
                For ii = 1 To Links.Count
                    ' change the event of linkeds shapes
                    If (Links.Item(ii).Components(EyeShapeComponentTypes.triUIBehavior).Count > 0) Then

                        oVariableComponent = Links.Item(ii).Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
                        oVariableComponent.Variable(EyeBehaviorComponentVariables.triPreUpdateEvent).Value = triDefault
                        oVariableComponent.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = triDefault
                    End If
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' This sets apply-update-rules on the shape itself only. Linked shapes changed by
    ''' DisableUpdateEvent keep the ignore action.
    ''' </summary>
    Public Sub EnableUpdateEvent(ByVal objShape As Object)

        Dim oVariableComponent As Object


        '** save event action of shape
        If (objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count > 0) Then

            oVariableComponent = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
            oVariableComponent.Variable(EyeBehaviorComponentVariables.triPreUpdateEvent).Value = triExecuteAddOn
            oVariableComponent.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = triExecuteAddOn


        End If

    End Sub

    REM -------------------------------------------------------------------------------------
    REM Set the configuration of shape
    REM -------------------------------------------------------------------------------------
    Public Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)

        Dim Component As Object
        '*** Set Start Event Action link's compoennt
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count = 0 Then
            Component = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Add
        Else
            Component = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
        End If

        Component.Variable(EyeBehaviorComponentVariables.triPostUpdateEvent).Value = triExecuteAddOn
        Component.Variable(EyeBehaviorComponentVariables.triPreUpdateEvent).Value = triExecuteAddOn
        Component.Variable(EyeBehaviorComponentVariables.triUpdateEvent).Value = triExecuteAddOn
        Component.Variable(EyeBehaviorComponentVariables.triMoveControl).Value = triMoveInSpace

        '*** Set add-on component
        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count <> 0 Then
            Component = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
        Else
            Component = objShape.Components(EyeShapeComponentTypes.triAddOn).Add
        End If

        Component.Variable(EyeAddOnComponentVariables.triClassID).Value = strClassID

    End Sub

    Public Sub ResetShapeBehavior(ByVal objShape As Object)

        'remove behavior and add-on components
        Dim Component As Object

        ' Only the first behavior component and the first add-on component are removed. Any
        ' further ones stay on the shape.
        If objShape.Components(EyeShapeComponentTypes.triUIBehavior).Count > 0 Then
            Component = objShape.Components(EyeShapeComponentTypes.triUIBehavior).Item(1)
            objShape.Components(EyeShapeComponentTypes.triUIBehavior).remove(Component)
        End If

        If objShape.Components(EyeShapeComponentTypes.triAddOn).Count > 0 Then
            Component = objShape.Components(EyeShapeComponentTypes.triAddOn).Item(1)
            objShape.Components(EyeShapeComponentTypes.triAddOn).remove(Component)
        End If

    End Sub


    Public Sub ConvertArrayFromMMToScene(ByVal objPage As Object, ByVal dblFromArray() As Double, ByRef dblToArray() As Double)

        Dim i As Long
        Dim nbe, nbs As Long
        nbe = LBound(dblFromArray)
        nbs = UBound(dblFromArray)

        ' The output array gets indices 0 to UBound+1, but only indices 1 to UBound-1 are
        ' converted. For an input of 0..5, the output is 0..6, with 1..4 converted and 0, 5 and 6
        ' left at 0. Inputs with fewer than three elements give an all-zero array.
        ReDim dblToArray(nbs + 1)
        For i = 1 To nbs - 1

            dblToArray(i) = ConvertMMtoScene(objPage, dblFromArray(i))

        Next

    End Sub

    ''' <summary>
    ''' The millimetre scale factor is computed on the first call to ConvertMMtoScene and cached for
    ''' the rest of the session. Every later call reuses that first page's factor, even when it is
    ''' passed a different page. For example, with a cached factor of 0.1, a value of 25 gives 2.5.
    ''' </summary>
    Dim dblMMScale As Double
    Dim blnmmScale As Boolean
    Public Function ConvertMMtoScene(ByVal objPage As Object, ByVal value As Double) As Double

        Dim UnitUtilsObject As UnitUtils
        UnitUtilsObject = New UnitUtils

        ' Only the first call reaches ConvertUnits. The UnitUtils object created above is unused
        ' on every later call.
        If blnmmScale = False Then
            dblMMScale = UnitUtilsObject.ConvertUnits(objPage, 1, UNIT_MILLIMETERS, UNIT_PAGEUNITS)
            blnmmScale = True
        End If

        ConvertMMtoScene = value * dblMMScale
        UnitUtilsObject = Nothing

    End Function
    REM =====================================================================================================================================
    REM Nom : SelectShapeInScene
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Selection du shape dans l'arbre
    REM =====================================================================================================================================
    Public Sub SelectShapeInScene(ByVal objShape As Object)

        ' The tree shape comes from the selection-based lookup, which briefly renames objShape. It
        ' is then selected again, and Update refreshes the page.
        Dim treeShape As Object = XFormShapeToTreeShapeBYSelection(objShape)

        If Not treeShape Is Nothing Then
            objShape.Page.SelectItem(treeShape, DordaTra.EyeSelectActionType.triSelectOnly)
            objShape.Page.Update()
        End If

    End Sub


    REM =====================================================================================================================================
    REM Nom : isAnIronPROSteel
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Teste si le shape est un CustomSteel
    REM =====================================================================================================================================
    Public Function isAnIronPROSteel(ByVal objShape As Object) As Boolean

        ' This is True only for a model shape whose first variable component has the key
        ' "CustomSteel" at index 1. The comparison is exact and case-sensitive.
        isAnIronPROSteel = False

        If objShape.Type = EyeShapeTypes.triCompoundShape Then

            Dim Variable As Object
            If objShape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                Variable = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)

                If Variable.Variable(EyeVariableComponentVariables.triName, 1).Value = "CustomSteel" Then
                    isAnIronPROSteel = True
                End If
            End If

        End If

    End Function

    REM =====================================================================================================================================
    REM Nom : CalcPointDistance
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : calcul la distance entre 2 points
    REM =====================================================================================================================================
    Public Function CalcPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double

        Dim diffX As Double = dblX1 - dblX2
        Dim diffY As Double = dblY1 - dblY2
        Dim diffZ As Double = dblZ1 - dblZ2

        ' For example, the points (0,0,0) and (3,4,12) give 13.
        CalcPointDistance = System.Math.Sqrt(System.Math.Pow(diffX, 2) + System.Math.Pow(diffY, 2) + System.Math.Pow(diffZ, 2))

    End Function

    REM =====================================================================================================================================
    REM Nom : removeJTAttach
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : Supprimer si existe les attach back
    REM =====================================================================================================================================
    Public Sub removeJTAttach(ByVal objShapeSteel As Object)

        Dim SceneUtilsObject As ICAOCommon.SceneUtils
        SceneUtilsObject = New ICAOCommon.SceneUtils

        If Not objShapeSteel Is Nothing Then

            ' The shape needs at least one feature folder component, because Item(1) throws
            ' otherwise. The count is read once, before any deletion.
            Dim intNbJoins As Integer = objShapeSteel.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Count

            Dim lngCleatType As Long
            Dim shpAttTemp, varComp As Object

            ' The loop walks the feature folder from the last item to the first. Deleting an item
            ' then only shifts items that have already been visited. Counting upward would skip
            ' the item that follows each deleted one.
            While intNbJoins >= 1

                shpAttTemp = objShapeSteel.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(intNbJoins)

                If shpAttTemp.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then

                    'Recuperation du  component Attachement
                    varComp = shpAttTemp.Components(EyeShapeComponentTypes.triVariable).Item(1)

                    ' The key is read at variable index 0 here. isAnIronPROSteel reads its key at
                    ' index 1.
                    If varComp.Variable(EyeVariableComponentVariables.triName, 0).Value = "PROJoinTarget" Then
                        'Recuperation de la variable qui contient le type du cleat
                        lngCleatType = varComp.Variable(EyeVariableComponentVariables.triNumber, 5).Value
                        ' Only joins whose value at index 5 is 1 or 2 are deleted. Joins of any
                        ' other value are kept.
                        If lngCleatType = 1 Or lngCleatType = 2 Then
                            'suppression de l'attachement
                            SceneUtilsObject.DeleteShape(shpAttTemp)
                        End If

                    End If
                End If

                intNbJoins = intNbJoins - 1

            End While

        End If

        SceneUtilsObject = Nothing

    End Sub

    REM =====================================================================================================================================
    REM Nom : GetStartCutAngleName
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne le nom de l'attribut
    REM =====================================================================================================================================
    Public Function GetStartCutAngleName() As String

        ' The attribute name comes from the registry when it is set there. Otherwise it falls back
        ' to the English default, and a missing value counts as empty.
        Dim strValue As String = ""
        Dim Reg As Microsoft.Win32.RegistryKey
        Reg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Profil\\Names")

        If (Reg IsNot Nothing) Then strValue = Reg.GetValue("StartCutAngle") : Reg.Close()
        If strValue = "" Then strValue = "Start Cut Angle"

        Return strValue

    End Function


    REM =====================================================================================================================================
    REM Nom : GetEndCutAngleName
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne le nom de l'attribut
    REM =====================================================================================================================================
    Public Function GetEndCutAngleName() As String

        Dim strValue As String = ""
        Dim Reg As Microsoft.Win32.RegistryKey

        Reg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Profil\\Names")
        If (Reg IsNot Nothing) Then
            strValue = Reg.GetValue("EndCutAngle")
            Reg.Close()
        End If
        If strValue = "" Then
            strValue = "End Cut Angle"
        End If
        Return strValue

    End Function


    REM =====================================================================================================================================
    REM Nom : GetStartOrientationCutAngleName
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne le nom de l'attribut
    REM =====================================================================================================================================
    Public Function GetStartOrientationCutAngleName() As String

        Dim strValue As String = ""
        Dim Reg As Microsoft.Win32.RegistryKey

        Reg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Profil\\Names")
        If (Reg IsNot Nothing) Then
            strValue = Reg.GetValue("StartOrientationCutAngle")
            Reg.Close()
        End If
        If strValue = "" Then
            strValue = "Start Orientation Cut Angle"
        End If
        Return strValue

    End Function


    REM =====================================================================================================================================
    REM Nom : GetEndOrientationCutAngleName
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne le nom de l'attribut
    REM =====================================================================================================================================
    Public Function GetEndOrientationCutAngleName() As String

        Dim strValue As String = ""
        Dim Reg As Microsoft.Win32.RegistryKey
        Reg = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Profil\\Names")
        If Not Reg Is Nothing Then
            strValue = Reg.GetValue("EndOrientationCutAngle")
            Reg.Close()
        End If
        ' As above, a missing or empty value gives the English default.
        If strValue = "" Then strValue = "End Orientation Cut Angle"
        Return strValue

    End Function
    REM =====================================================================================================================================
    REM Nom : ConverArrayToSceneUnit
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM =====================================================================================================================================
    Public Sub ConverArrayToSceneUnit(ByVal objPage As Object, ByVal strFromArray() As String, ByRef strToArray() As String, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit)

        Dim i As Long
        Dim nbe, nbs As Long
        nbe = LBound(strFromArray)
        nbs = UBound(strFromArray)
        ' The output array gets indices 0 to UBound+1, and only indices 1 to UBound-2 are filled.
        ' For an input of 0..5, indices 1..3 are converted and the rest stay Nothing.
        ReDim strToArray(nbs + 1)
        For i = 1 To nbs - 2
            ' Val reads only a dot as the decimal separator and stops at the first character it
            ' cannot parse, so "1,5" reads as 1. ToString follows the current culture, and the
            ' Replace turns its comma back into a dot so the text round-trips through Val. For
            ' example, 12.5 under a comma-decimal culture gives "12,5", which becomes "12.5".
            strToArray(i) = ConvertToSceneUnit(objPage, Val(strFromArray(i)), iUnit).ToString.Replace(",", ".")
        Next

    End Sub

    REM =====================================================================================================================================
    REM Nom : ConvertToSceneUnit
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne la valeur convertie
    REM =====================================================================================================================================
    Public Function ConvertToSceneUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double

        Dim UnitUtilsObject As UnitUtils
        UnitUtilsObject = New UnitUtils

        ' ConvertFromPageUnitToUnit passes the same two units in the opposite order.
        ConvertToSceneUnit = UnitUtilsObject.ConvertUnits(objPage, value, iUnit, UNIT_PAGEUNITS)

        UnitUtilsObject = Nothing

    End Function

    REM =====================================================================================================================================
    REM Nom : ConvertFromPageUnitToUnit
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne la valeur convertie
    REM =====================================================================================================================================
    Public Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As UnitUtils.ICUnit) As Double

        Dim UnitUtilsObject As UnitUtils
        UnitUtilsObject = New UnitUtils

        ConvertFromPageUnitToUnit = UnitUtilsObject.ConvertUnits(objPage, value, UNIT_PAGEUNITS, iUnit)

        UnitUtilsObject = Nothing

    End Function
    REM =====================================================================================================================================
    REM Nom : GetMatrix4dFromArray
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne la matrice equivalente a partir d'un tableau de flottants 
    REM =====================================================================================================================================
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d

        Dim theMtx(3, 3) As Double
        Dim translation As New ICAOCommon.UnitUtils
        Dim oMtx As New ICAOCommon.ICMatrix4d

        ' Page is set on the converter before the conversions below, which pass Nothing as their
        ' page argument.
        translation.Page = objPage

        theMtx(0, 0) = mtx(0) : theMtx(0, 1) = mtx(1) : theMtx(0, 2) = mtx(2) : theMtx(0, 3) = mtx(3)
        theMtx(1, 0) = mtx(4) : theMtx(1, 1) = mtx(5) : theMtx(1, 2) = mtx(6) : theMtx(1, 3) = mtx(7)
        theMtx(2, 0) = mtx(8) : theMtx(2, 1) = mtx(9) : theMtx(2, 2) = mtx(10) : theMtx(2, 3) = mtx(11)
        ' Only entries 12 to 14 are converted as lengths, into row 3, columns 0 to 2. The other
        ' thirteen entries are copied unchanged. mtx must hold at least 16 values, read row by
        ' row.
        theMtx(3, 0) = translation.ConvertUnits(Nothing, mtx(12), UNIT_SYSTEM_LENGTH_UNITS, UNIT_PAGEUNITS)
        theMtx(3, 1) = translation.ConvertUnits(Nothing, mtx(13), UNIT_SYSTEM_LENGTH_UNITS, UNIT_PAGEUNITS)
        theMtx(3, 2) = translation.ConvertUnits(Nothing, mtx(14), UNIT_SYSTEM_LENGTH_UNITS, UNIT_PAGEUNITS)
        theMtx(3, 3) = mtx(15)
        oMtx.SetMatrix(theMtx)

        Return oMtx

    End Function

    REM =====================================================================================================================================
    REM Nom : SetLockPosition
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : verrouille la position de la piece (sauf Z)
    REM =====================================================================================================================================
    Public Sub SetLockPosition(ByVal shape As Object)

        Dim PositionComponent
        PositionComponent = shape.Components(EyeShapeComponentTypes.triPosition).Item(1)

        ' X, Y and the rotation stay locked. Z is explicitly unlocked so the part can still be
        ' moved along Z. This applies to the translation component, not the anchor.
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triX).Lock = True
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triY).Lock = True
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triZ).Lock = False
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triRotX).Lock = True
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triRotY).Lock = True
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triRotZ).Lock = True
        PositionComponent.Variable(EyePositionAndAnchorComponentVariables.triRotAngle).Lock = True


    End Sub

    REM =====================================================================================================================================
    REM Nom : GetConnectorIndexByName
    REM Numéro de version : V6R2010
    REM Date de création : 01/08/2002
    REM Description : retourne l'index du connecteur à partir d'un nom
    REM =====================================================================================================================================
    Public Function GetConnectorIndexByName(ByVal cIZConnMgr As interop.ICApiIronCAD.IZConnectorMgr, ByVal strNameToSearch As String) As Integer

        ' This returns the zero-based index of the first connector whose name matches exactly, or
        ' -1 if none matches. GetConnectorsCount is read once, when the loop starts.
        Dim Index As Integer = -1
        Dim strTemp As String
        Dim i As Integer
        For i = 0 To cIZConnMgr.GetConnectorsCount - 1
            strTemp = cIZConnMgr.GetConnectorNameByIndex(i)
            If (strTemp = strNameToSearch) Then
                Index = i
                ' The first match wins, so duplicate connector names always resolve to the lowest
                ' index.
                Exit For
            End If
        Next
        Return Index

    End Function

End Module
