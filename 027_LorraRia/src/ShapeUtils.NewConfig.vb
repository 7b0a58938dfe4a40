' Builds a named configuration that shows only the selected parts or assemblies of the active
' scene, or the part under a drag-drop hit, and then returns the document to its earlier
' suppression states. Each drag-drop handler first gets the host application object and passes a
' license check. It then records every suppressed element with markShapesVisibility, suppresses
' the top-level elements, unsuppresses the chosen ones, creates the configuration, and finally
' calls restoreDisplayStatus with the recorded list. That Id list is the only state shared between
' these steps, and it must be filled before anything is suppressed. A separate recursive routine
' walks shape collections to set a flag variable on some group shapes and to switch their kernel
' type; Option Strict Off lets the Object-typed hook and shape arguments be used late-bound.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports interop.ICApiIronCAD
Imports System.IO
Imports System.Globalization
Imports DordaTra

Imports MarinaReportes
Imports TSHAREDLib
Imports ICADPARTSLib
Imports ICADSHAPESLib
Imports ICADSELECTLib
Imports ICADAPPLICATIONLib
Imports ICADVIEWSLib
Imports ICADUTILSLib
Imports ICADDRAWINGLib



Imports System
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Threading.Thread

Imports XACTLib
Imports System.Windows.Forms.Control
Imports System.Security
Imports XTLib
Imports Microsoft.Vbe.Interop

Imports Microsoft.VisualBasic
Imports System.IO.DirectoryInfo
Imports System.Drawing.Size
Imports System.Windows.Forms.Application
Imports System.Drawing.Point
Imports CultureInfo = System.Globalization.CultureInfo

Imports CCOMGlobals
Imports Microsoft.Win32

Partial Public Class ShapeUtils

    ''' <summary>
    ''' Walks a 1-based shape collection. Each group shape has its first variable component checked
    ''' and its kernel type set to ACIS, while compound shapes are descended into through their
    ''' ChildShapes and other types are left alone. A Nothing collection does nothing.
    ''' </summary>
    Private Sub ConvertFormetalAssemblies(ByVal cShapes As Object)
        If Not cShapes Is Nothing Then
            Try
                Dim cshape, componente As Object
                Dim ind As Integer
                ' Count and Item are resolved at run time. An exception at any item stops the rest
                ' of this level and is shown in a message box, while shapes already handled keep
                ' their changes.
                For ind = 1 To cShapes.Count
                    If cShapes.Item(ind).InstanceShape.Type = EyeShapeTypes.triGroupShape Then
                        cshape = cShapes.Item(ind).InstanceShape
                        ' Only the first variable component is read; a group shape without
                        ' variables goes straight to the kernel change.
                        If cshape.Components(EyeShapeComponentTypes.triVariable).Count > 0 Then
                            componente = cshape.Components(EyeShapeComponentTypes.triVariable).Item(1)
                            Dim tipoShape As String = componente.Variable(EyeVariableComponentVariables.triName, 1).Value()
                            If tipoShape <> "" Then
                                ' VB's Or and And evaluate both sides, so number variable 0 is
                                ' read even when the name is "Steel". Example: "ProfilU" with
                                ' number 0 sets the flag, "ProfilU" with number 3 does not, and
                                ' "Steel" always sets it.
                                If tipoShape = "Steel" Or (tipoShape.StartsWith("Profil") And componente.Variable(EyeVariableComponentVariables.triNumber, 0).Value() = 0) Then
                                    ' Writes 1 into number variable 4 and never resets it, so
                                    ' running the routine twice gives the same result.
                                    componente.Variable(EyeVariableComponentVariables.triNumber, 4).Value = 1
                                End If
                            End If
                        End If

                        ' Runs for every group shape, whether or not the variable check matched.
                        cshape.kerneltype = EyeShapeKernelTypes.triACIS
                    Else
                        If cShapes.Item(ind).InstanceShape.Type = EyeShapeTypes.triCompoundShape Then
                            ' Recursion reaches nested compounds at any depth. Each level has its
                            ' own Try, so a failure inside a child collection is reported there
                            ' and the parent loop continues.
                            Call Me.ConvertFormetalAssemblies(cShapes.Item(ind).ChildShapes)
                        End If
                    End If
                Next ind
            Catch exc As Exception
                MessageBox.Show(exc.ToString)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Handles a drop by creating a configuration that shows only the selected elements, or the hit
    ''' part. An existing configuration of the same name is kept by choosing a numbered name. Exits
    ''' without action when no license is found, when Utils.areThereUnfoldeedParts returns True, or
    ''' when nothing is selected and there is no hit element.
    ''' </summary>
    Public Sub OnDragDropCreateNewConfig(ByVal pDragDropHook)

        Dim PLIC As New IPROMain.IPROLic
        'Los addins DLLs (del tipo 2) funcionan también en modo Inovate y ahora corresponden al nuevo tipo de licencia
        Dim iCadApp As IZBaseApp
        Dim licencia As Long = 0
        Dim licencia2 As Long = 0
        Dim bHayLicencia As Boolean = False

        'Decidimos si ejecutar IronCAD o Inovate. (si ejecutar el addin DLL o el EXE)
        Dim iCadApplication As Object = pDragDropHook.application

        iCadApp = Nothing
        ' If the late-bound application has no ZIronCADApp, the exception is swallowed and
        ' ZInovateApp is tried next. If both fail, iCadApp stays Nothing and the main block is
        ' skipped.
        Try
            iCadApp = CType(iCadApplication.ZIronCADApp, IZBaseApp)
        Catch exc As Exception
            'DO NOTHING
        End Try
        'Primero intento obtener IronCAD
        '==================== PRIMER PASO: OBTENER LICENCIAS y marcar las otras herramientas ========================


        Try
            'Si es nula, significa que estoy en INOVATE
            If iCadApp Is Nothing Then
                iCadApp = CType(iCadApplication.ZInovateApp, IZBaseApp)
            End If
        Catch exc As Exception
            'DO NOTHING
        End Try

        ' There are two license paths. The add-in build asks the host for its license and counts
        ' only a Full result. Otherwise a license file in the application folder is checked.
        If PLIC.IsIronCADAddinVersion() Then
            PLIC.SilentMode = False 'Muestro error si hubiere
            Select Case PLIC.VerifyIronCADAddInLicense(iCadApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bHayLicencia = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bHayLicencia = True
            End Select
        Else
            'Tengo que obtener la licencia XT aca llamando al dispatcher que corresponde dentro de las envolventes
            'corresponde a las tools y lamar a la DLL correspondiente
            'Asi que necesito primero ver en que aplicación estoy , si en IronCAD
            'o en Inovate , y ahí recién ver cual uso ...
            PLIC.SilentMode = False 'Muestro error si hubiere
            licencia = PLIC.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", licencia2)
            ' verifyLicense returns one value and fills licencia2 by reference. The license counts
            ' only when their difference equals the fixed constant, so any other pair, including
            ' both zero, leaves bHayLicencia False.
            If licencia - licencia2 <> 15061985 Then
                bHayLicencia = False
            Else
                bHayLicencia = True
            End If
        End If
        PLIC = Nothing

        'Si no hubiera licencia para nada entonces  salgo 
        If Not bHayLicencia Then Exit Sub

        'Si quiero una parte que se componga de otra parte

        Try
            If iCadApp IsNot Nothing Then
                Dim cIZSceneDoc As IZSceneDoc = CType(iCadApp.ActiveDoc, IZSceneDoc)
                ' Returning here happens before any suppression state has been touched.
                If Utils.areThereUnfoldeedParts(cIZSceneDoc) Then Exit Sub
                ' Both arrays start with one slot holding 0. Ids found later are appended after
                ' it, so index 0 is overwritten only in the hit-element branch.
                Dim iSuppressedList(0), iPartList(0) As Integer
                Dim cIZelemSel As IZElement = Nothing
                Dim cSelSet As IZArray = cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray()
                Dim lCount As Long
                cSelSet.Count(lCount)
                ' With a selection, the selected elements are isolated; with an empty selection,
                ' the element under the drop point is used instead.
                If lCount > 0 Then
                    cSelSet.Get(0, cIZelemSel)
                    Dim strName As String = cIZelemSel.Name
                    Dim indice As Integer
                    ' Only the first selected element's type is tested. If it is an assembly or
                    ' one of the part kinds, every selected Id is collected whatever its own type;
                    ' otherwise nothing happens.
                    If cIZelemSel.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or _
                            cIZelemSel.Type = eZElementType.Z_ELEMENT_PART Or _
                            cIZelemSel.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                            cIZelemSel.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                        For indice = 0 To lCount - 1
                            cSelSet.Get(indice, cIZelemSel)
                            ' Grows the list by one slot per element. For selected Ids 5, 8 and 9,
                            ' the list ends as {0, 5, 8, 9}.
                            Array.Resize(iPartList, iPartList.Length + 1)
                            iPartList(iPartList.Length - 1) = cIZelemSel.Id
                        Next

                        ' The current suppressed set must be recorded before SuppressElements
                        ' changes any state, because restoreDisplayStatus later rebuilds
                        ' visibility from this list alone.
                        markShapesVisibility(cIZSceneDoc, iSuppressedList)
                        ' Suppressing the top level and then unsuppressing the listed Ids leaves
                        ' only those elements visible for the configuration; Redraw refreshes the
                        ' view before it is created.
                        SuppressElements(cIZSceneDoc)
                        UnSuppressElements(cIZSceneDoc, iPartList)
                        cIZSceneDoc.Redraw()

                        Dim cIZCfgMgr As IZConfigurationMgr
                        Dim cIZCfg As IZConfiguration
                        Dim i As Integer
                        cIZCfgMgr = cIZSceneDoc.ConfigurationMgr

                        'agrego el file a la config activa 
                        Try
                            cIZCfg = Nothing
                            ' A missing name may either return Nothing or throw. The empty Catch,
                            ' with cIZCfg cleared just before, treats both cases as not found.
                            Try
                                cIZCfg = cIZCfgMgr.GetConfigurationByName(strName)
                            Catch eSomeExc As Exception
                            End Try
                            If cIZCfg Is Nothing Then
                                cIZCfg = cIZCfgMgr.CreateConfiguration(strName, True, False, True)
                            Else
                                ' When the name is taken, strName_1 through strName_9 are tried
                                ' and the first free one is created. Example: if "Base" and
                                ' "Base_1" exist, "Base_1" is found, indice becomes 2, and
                                ' "Base_2" is created. If all nine exist, the loop ends without
                                ' creating anything or telling the user.
                                indice = 1
                                Do
                                    Try
                                        cIZCfg = Nothing
                                        cIZCfg = cIZCfgMgr.GetConfigurationByName(strName & "_" & indice)
                                    Catch eSomeExc As Exception
                                    End Try
                                    If cIZCfg Is Nothing Then
                                        cIZCfg = cIZCfgMgr.CreateConfiguration(strName & "_" & indice, True, False, True)
                                        Exit Do
                                    End If
                                    indice = indice + 1
                                Loop While indice < 10
                            End If
                        Catch eSomeExc As Exception
                            MsgBox(eSomeExc.Message)
                        End Try

                        ' Runs even when configuration creation failed, since the inner Catch only
                        ' shows a message. This returns the document to the states recorded before
                        ' isolation.
                        restoreDisplayStatus(cIZSceneDoc, iSuppressedList)
                        cIZSceneDoc.Redraw()


                    End If
                Else
                    'Aca debería fijarme si hay un Hit Element....
                    If pDragDropHook.HitElement Is Nothing Then
                        ' With no selection and no element under the drop point, there is nothing
                        ' to isolate.
                        Exit Sub
                    End If
                    Dim hitPart As Object = pDragDropHook.HitElement.Part(True) 'True para que seleccione un componente o un ensamble en vez de partes primitivas
                    Dim nPartTSID As Long = hitPart.tsid
                    Dim sPartName As String
                    sPartName = hitPart.instanceshape.name

                    ' The hit part's TSID replaces the 0 in the list's only slot, so
                    ' UnSuppressElements receives exactly one Id.
                    iPartList(0) = nPartTSID

                    markShapesVisibility(cIZSceneDoc, iSuppressedList)
                    SuppressElements(cIZSceneDoc)
                    UnSuppressElements(cIZSceneDoc, iPartList)
                    cIZSceneDoc.Redraw()

                    Dim cIZCfgMgr As IZConfigurationMgr
                    Dim cIZCfg As IZConfiguration
                    Dim i As Integer
                    cIZCfgMgr = cIZSceneDoc.ConfigurationMgr

                    'agrego el file a la config activa 
                    Try
                        cIZCfg = Nothing
                        Try
                            cIZCfg = cIZCfgMgr.GetConfigurationByName(sPartName)
                        Catch eSomeExc As Exception
                        End Try
                        If cIZCfg Is Nothing Then
                            cIZCfg = cIZCfgMgr.CreateConfiguration(sPartName, True, False, True)
                        Else
                            ' Uses the same numbering rule as the selection branch, up to suffix
                            ' 9, with i as the counter.
                            i = 1
                            Do

                                Try
                                    cIZCfg = Nothing
                                    cIZCfg = cIZCfgMgr.GetConfigurationByName(sPartName & "_" & i)
                                Catch eSomeExc As Exception
                                End Try
                                If cIZCfg Is Nothing Then
                                    cIZCfg = cIZCfgMgr.CreateConfiguration(sPartName & "_" & i, True, False, True)
                                    Exit Do
                                End If
                                i = i + 1
                            Loop While i < 10
                        End If

                    Catch eSomeExc As Exception
                        MsgBox(eSomeExc.Message)
                    End Try

                    restoreDisplayStatus(cIZSceneDoc, iSuppressedList)
                    cIZSceneDoc.Redraw()

                End If
            End If
        Catch
            ' Any exception that escapes the inner handlers ends here, including one from the
            ' late-bound hit element or from the suppression steps. restoreDisplayStatus is not
            ' called on this path, so states changed before the failure stay as they are.
            MsgBox("La actualizacion fue interrumpida por un usuario, Por favor intente nuevamente")
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as OnDragDropCreateNewConfig except when the name clashes. In that
    ''' case the existing configuration is removed and created again under the same name, so its
    ''' content is replaced by the current isolation. CreateConfiguration is also called with its
    ''' last argument False instead of True.
    ''' </summary>
    Public Sub OnDragDropCreateNewConfigResetExisting(ByVal pDragDropHook)

        Dim PLIC As New IPROMain.IPROLic
        'Los addins DLLs (del tipo 2) funcionan también en modo Inovate y ahora corresponden al nuevo tipo de licencia
        Dim iCadApp As IZBaseApp
        Dim licencia As Long = 0
        Dim licencia2 As Long = 0
        Dim bHayLicencia As Boolean = False

        'Decidimos si ejecutar IronCAD o Inovate. (si ejecutar el addin DLL o el EXE)
        Dim iCadApplication As Object = pDragDropHook.application

        iCadApp = Nothing
        Try
            iCadApp = CType(iCadApplication.ZIronCADApp, IZBaseApp)
        Catch exc As Exception
            'DO NOTHING
        End Try
        'Primero intento obtener IronCAD
        '==================== PRIMER PASO: OBTENER LICENCIAS y marcar las otras herramientas ========================


        Try
            'Si es nula, significa que estoy en INOVATE
            If iCadApp Is Nothing Then
                iCadApp = CType(iCadApplication.ZInovateApp, IZBaseApp)
            End If
        Catch exc As Exception
            'DO NOTHING
        End Try
        If PLIC.IsIronCADAddinVersion() Then
            PLIC.SilentMode = False 'Muestro error si hubiere
            Select Case PLIC.VerifyIronCADAddInLicense(iCadApp)
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bHayLicencia = True
                Case IPROMain.IPROLic.LicenseAddinType.Full
                    bHayLicencia = True
            End Select
        Else
            'Tengo que obtener la licencia XT aca llamando al dispatcher que corresponde dentro de las envolventes
            'corresponde a las tools y lamar a la DLL correspondiente
            'Asi que necesito primero ver en que aplicación estoy , si en IronCAD
            'o en Inovate , y ahí recién ver cual uso ...
            PLIC.SilentMode = False 'Muestro error si hubiere
            ' Uses the same acceptance rule as the other handler: the two returned values must
            ' differ by exactly the fixed constant.
            licencia = PLIC.verifyLicense(Utils.GetAppFolder & "\" & "IronPROXT.lic", "", licencia2)
            If licencia - licencia2 <> 15061985 Then
                bHayLicencia = False
            Else
                bHayLicencia = True
            End If
        End If
        PLIC = Nothing

        'Si no hubiera licencia para nada entonces  salgo 
        If Not bHayLicencia Then Exit Sub

        'Si quiero obtener lo seleccionado

        Try
            If iCadApp IsNot Nothing Then
                Dim cIZSceneDoc As IZSceneDoc = CType(iCadApp.ActiveDoc, IZSceneDoc)
                If Utils.areThereUnfoldeedParts(cIZSceneDoc) Then Exit Sub
                Dim iSuppressedList(0), iPartList(0) As Integer
                Dim cIZelemSel As IZElement = Nothing
                Dim cSelSet As IZArray = cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray()
                Dim lCount As Long
                cSelSet.Count(lCount)
                If lCount > 0 Then
                    cSelSet.Get(0, cIZelemSel)
                    Dim strName As String = cIZelemSel.Name
                    Dim indice As Integer
                    If cIZelemSel.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or _
                            cIZelemSel.Type = eZElementType.Z_ELEMENT_PART Or _
                            cIZelemSel.Type = eZElementType.Z_ELEMENT_FACET_PART Or _
                            cIZelemSel.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                        For indice = 0 To lCount - 1
                            cSelSet.Get(indice, cIZelemSel)
                            Array.Resize(iPartList, iPartList.Length + 1)
                            iPartList(iPartList.Length - 1) = cIZelemSel.Id
                        Next

                        markShapesVisibility(cIZSceneDoc, iSuppressedList)
                        SuppressElements(cIZSceneDoc)
                        UnSuppressElements(cIZSceneDoc, iPartList)
                        cIZSceneDoc.Redraw()

                        Dim cIZCfgMgr As IZConfigurationMgr
                        Dim cIZCfg As IZConfiguration
                        Dim i As Integer
                        cIZCfgMgr = cIZSceneDoc.ConfigurationMgr

                        'agrego el file a la config activa 
                        Try
                            cIZCfg = Nothing
                            Try
                                cIZCfg = cIZCfgMgr.GetConfigurationByName(strName)
                            Catch eSomeExc As Exception
                            End Try
                            If cIZCfg Is Nothing Then
                                cIZCfg = cIZCfgMgr.CreateConfiguration(strName, True, False, False)
                            Else
                                ' The Id is read from the looked-up configuration before Remove,
                                ' because that lookup result is the only handle to it. The new
                                ' configuration then reuses the bare name, with no numbered
                                ' suffix.
                                i = cIZCfg.Id
                                cIZCfgMgr.Remove(i)
                                cIZCfg = cIZCfgMgr.CreateConfiguration(strName, True, False, False)
                            End If
                        Catch eSomeExc As Exception
                            MsgBox(eSomeExc.Message)
                        End Try

                        restoreDisplayStatus(cIZSceneDoc, iSuppressedList)
                        cIZSceneDoc.Redraw()


                    End If
                Else
                    'Aca debería fijarme si hay un Hit Element....
                    If pDragDropHook.HitElement Is Nothing Then
                        Exit Sub
                    End If
                    Dim hitPart As Object = pDragDropHook.HitElement.Part(True) 'True para que seleccione un componente o un ensamble en vez de partes primitivas
                    Dim nPartTSID As Long = hitPart.tsid
                    Dim sPartName As String
                    sPartName = hitPart.instanceshape.name

                    iPartList(0) = nPartTSID

                    markShapesVisibility(cIZSceneDoc, iSuppressedList)
                    SuppressElements(cIZSceneDoc)
                    UnSuppressElements(cIZSceneDoc, iPartList)
                    cIZSceneDoc.Redraw()

                    Dim cIZCfgMgr As IZConfigurationMgr
                    Dim cIZCfg As IZConfiguration
                    Dim i As Integer
                    cIZCfgMgr = cIZSceneDoc.ConfigurationMgr

                    'agrego el file a la config activa 
                    Try
                        cIZCfg = Nothing
                        Try
                            cIZCfg = cIZCfgMgr.GetConfigurationByName(sPartName)
                        Catch eSomeExc As Exception
                        End Try
                        If cIZCfg Is Nothing Then
                            cIZCfg = cIZCfgMgr.CreateConfiguration(sPartName, True, False, False)
                        Else
                            ' Replaces the configuration the same way as the selection branch,
                            ' using the hit part's instance shape name.
                            i = cIZCfg.Id
                            cIZCfgMgr.Remove(i)
                            cIZCfg = cIZCfgMgr.CreateConfiguration(sPartName, True, False, False)
                        End If

                    Catch eSomeExc As Exception
                        MsgBox(eSomeExc.Message)
                    End Try

                    restoreDisplayStatus(cIZSceneDoc, iSuppressedList)
                    cIZSceneDoc.Redraw()
                End If
            End If
        Catch
            MsgBox("La actualizacion fue interrumpida por un usuario, Por favor intente nuevamente")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Walks the scene's top-level elements and hands each to restoreDisplayStatusElement, which
    ''' recurses into assemblies.
    ''' </summary>
    Private Sub restoreDisplayStatus(ByVal cIZSceneDoc As IZSceneDoc, ByVal iSuppressedList() As Integer)

        Dim parent1 As IZElement = cIZSceneDoc.GetFirstChild()
        Do While Not parent1 Is Nothing
            restoreDisplayStatusElement(parent1, iSuppressedList)
            parent1 = cIZSceneDoc.GetNextChild()
        Loop
    End Sub

    ''' <summary>
    ''' Rebuilds one element's suppression from the saved list. Unlisted Ids are unsuppressed and
    ''' listed Ids are suppressed again, matching the state before isolation. Example: with list {0,
    ''' 12}, element 12 ends suppressed and element 40 ends unsuppressed, even if isolation left it
    ''' suppressed.
    ''' </summary>
    Private Sub restoreDisplayStatusElement(ByVal cIZelem As IZElement, ByVal iSuppressedList() As Integer)

        Dim child As IZElement
        If Not (cIZelem Is Nothing) Then
            If (Array.IndexOf(iSuppressedList, cIZelem.Id) < 0) Then
                ' A sheet metal part that is not in the list is unsuppressed only when folded; an
                ' unfolded one keeps whatever state isolation left.
                If (cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART) Then
                    Dim cIZSMPart As IZSheetMetalPart = CType(cIZelem, IZSheetMetalPart)
                    If cIZSMPart.IsFolded = True Then
                        cIZelem.SetSuppressState(False)
                    End If
                Else
                    cIZelem.SetSuppressState(False)
                End If
            Else
                cIZelem.SetSuppressState(True)
            End If
            ' Children of an assembly are visited whether or not the assembly itself is
            ' suppressed. The recursive call walks each child with its own
            ' GetFirstChild/GetNextChild pair before this loop asks for the next sibling.
            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                child = cIZelem.GetFirstChild()
                Do While Not child Is Nothing
                    restoreDisplayStatusElement(child, iSuppressedList)
                    child = cIZelem.GetNextChild()
                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' ByRef is needed because Array.Resize in the traversal replaces the array object; without it,
    ''' the caller's list would keep only its starting slot.
    ''' </summary>
    Private Sub markShapesVisibility(ByVal cIZSceneDoc As IZSceneDoc, ByRef iSuppressedList() As Integer)

        Dim parent1 As IZElement = cIZSceneDoc.GetFirstChild()
        Do While Not parent1 Is Nothing
            traverseAssemblyAndMarkShapesVisibility(parent1, iSuppressedList)
            parent1 = cIZSceneDoc.GetNextChild()
        Loop
    End Sub

    ''' <summary>
    ''' Appends the Id of every element that reports Z_SUPPRESSED, depth-first over assemblies. For
    ''' a suppressed assembly 7 that contains suppressed part 15, a list of {0} becomes {0, 7, 15}.
    ''' </summary>
    Private Sub traverseAssemblyAndMarkShapesVisibility(ByVal cIZelem As IZElement, ByRef iSuppressedList() As Integer)

        Dim child As IZElement
        If Not (cIZelem Is Nothing) Then
            If cIZelem.GetStateStatus(eZElementState.Z_SUPPRESSED) Then

                Array.Resize(iSuppressedList, iSuppressedList.Length + 1)
                iSuppressedList(iSuppressedList.Length - 1) = cIZelem.Id

            End If

            ' Descends even into suppressed assemblies, so nested suppression states are all
            ' recorded.
            If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                child = cIZelem.GetFirstChild()
                Do While Not child Is Nothing
                    traverseAssemblyAndMarkShapesVisibility(child, iSuppressedList)
                    child = cIZelem.GetNextChild()
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Suppresses only the scene's top-level elements. Nested elements keep their own states, which
    ''' restoreDisplayStatus later sets from the saved list.
    ''' </summary>
    Private Sub SuppressElements(ByVal cIZSceneDoc As IZSceneDoc)

        Dim parent1 As IZElement
        parent1 = cIZSceneDoc.GetFirstChild()
        Do While Not parent1 Is Nothing
            parent1.SetSuppressState(True)
            parent1 = cIZSceneDoc.GetNextChild()
        Loop
    End Sub

End Class
