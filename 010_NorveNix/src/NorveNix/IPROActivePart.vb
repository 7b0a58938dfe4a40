' Responds to host CAD events on table-driven parts and keeps their parameters, BOM fields and
' custom properties in step with a table row or with Excel cells. A drop starts a short timer. Its
' handler matches the part's "key" parameters against the element's attribute table, applies the
' matching row, may open the selection dialog, adds an extension object and ray-casts for parts to
' drill. A double-click reopens the selection dialog. Drag-drop commands edit or refresh
' Excel-driven fields and walk assemblies recursively. DropHook must set the shape, hit-shape and
' application fields before the timer handler reads them.
Imports interop.ICApiIronCAD
Imports IPROGetICOpenDialogs.GetICOpenWindows
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports IPROMain
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Infragistics.Documents.Excel
Imports System.IO

Namespace NorveNix
''' <summary>
''' The fixed GUID and ProgId let the host create this class by name through COM.
''' ClassInterfaceType.None means no class interface is generated for it, so its public members are
''' reached by the host through late binding.
''' </summary>
<Guid("FA748AB7-1C1B-4F4A-B29B-7779DD4C786A")> _
<ProgId("NorveNix.IPROActivePart")> _
<ClassInterface(ClassInterfaceType.None)> _
Public Class IPROActivePart

    ''' <summary>
    ''' Holds the dropped or edited shape. DropHook and UpdateParamsUsingKey set it. OnTimedEvent,
    ''' GetKeyParameters and UpdateShapeUsingKey read it, so it must be set before any of those run.
    ''' </summary>
    Private m_objShape As Object
    ''' <summary>
    ''' Holds the API element resolved from m_objShape. UpdateShapeUsingKey writes BOM part number,
    ''' BOM description, name and custom properties through it.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Holds the instance shape of the part under the cursor at drop time, or Nothing when the drop
    ''' hit no element. OnTimedEvent uses it only to decide whether drop behavior 1 opens the
    ''' dialog.
    ''' </summary>
    Private m_objHitShape As Object
    ''' <summary>
    ''' Holds the host application object. Each entry point fetches it from ZIronCADApp and falls
    ''' back to ZInovateApp, so the same code serves whichever of the two members the host exposes.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Sets how many decimals key parameter values are rounded to before they are compared with
    ''' table cells. OnTimedEvent takes it from the host's dialog precision, and
    ''' UpdateParamsUsingKey fixes it at 3.
    ''' </summary>
    Private m_iPrecision As Integer
    ''' <summary>
    ''' Holds the page set by OnDragDropUpdateExcelDrivedParameters. UpdateLibraryElement resolves
    ''' its tree shape on this page, so library elements can only be refreshed after that command
    ''' has run.
    ''' </summary>
    Private m_objPage As Object

    ''' <summary>
    ''' Reopens the data-selection dialog in edit mode for an existing shape. Nothing happens unless
    ''' the license check passes and the host process has no dialog open.
    ''' </summary>
    Public Sub DblClick(ByVal objShape As Object, ByVal x As Long, ByVal Y As Long)
        Dim bVerified As Boolean
        Dim cIPROLic As New IPROLic
        Dim lVal1 As Long = 0
        Dim lVal2 As Long = 0
        Dim iProcID As Integer
        Dim cICDialogsClosed As IPROGetICOpenDialogs.GetICOpenWindows
        Dim objInovateApp As Object
        Dim objApp As Object
        Dim iHWND As Int32
        Dim hwndpar As Win32HWNDWrapper
        Dim cDialog As dlgSelectData

        ' The field is cleared first so an application object from an earlier call is never
        ' reused. Each late-bound property read sits in its own Try, so a missing ZIronCADApp
        ' member simply leads to the ZInovateApp attempt.
        m_cIZBaseApp = Nothing
        objApp = objShape.application
        Try
            m_cIZBaseApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        ' In the add-in build the host's license decides: Trial and Full verify, and any other
        ' result leaves bVerified at its default False. Otherwise verifyLicense reads the license
        ' file, returns one number and fills lVal2 by reference. The check passes only when their
        ' difference equals the fixed constant.
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            Select Case cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROLic.LicenseAddinType.Trial
                    bVerified = True
                Case IPROLic.LicenseAddinType.Full
                    bVerified = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lVal1 = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lVal2)
            If lVal1 - lVal2 <> 15061985 Then
                bVerified = False
            Else
                bVerified = True
            End If
        End If
        If bVerified = True Then
            ' The process id lets AreAllDialogsClosed inspect the host's own windows. If any host
            ' dialog is still open, the double-click is ignored instead of stacking the selection
            ' form on it.
            iProcID = m_cIZBaseApp.GetProcessID
            cICDialogsClosed = New IPROGetICOpenDialogs.GetICOpenWindows
            If cICDialogsClosed.AreAllDialogsClosed(iProcID) = True Then
                Cursor.Current = Cursors.WaitCursor
                iHWND = objApp.hwnd
                ' The host's window handle is wrapped so it can act as the owner of the form. Show
                ' returns at once, so the dialog is modeless and owned by the host window.
                hwndpar = New Win32HWNDWrapper(New IntPtr(iHWND))
                cDialog = New dlgSelectData
                cDialog.Shape = objShape
                ' OnEdit is set only on this path. The drop path in OnTimedEvent opens the same
                ' dialog without it, so the form can tell editing an existing part from placing a
                ' new one.
                cDialog.OnEdit = True
                cDialog.Show(hwndpar)
                Cursor.Current = Cursors.WaitCursor
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when a shape is dropped into the scene. If host dialogs are open, the dropped shape is
    ''' deleted at once, before any license check. Otherwise the shape and any hit part are recorded
    ''' in fields. After a passed license, a one-shot 150 ms timer hands the real work to
    ''' OnTimedEvent after this hook has returned.
    ''' </summary>
    Public Sub DropHook(ByVal objShape As Object, ByVal pDragDropHook As Object)
        Dim bVerified As Boolean
        Dim cIPROLic As New IPROMain.IPROLic
        Dim iProcID As Integer
        Dim lVal1 As Long = 0
        Dim lVal2 As Long = 0
        Dim cICDialogsClosed As IPROGetICOpenDialogs.GetICOpenWindows
        Dim objInovateApp As Object
        Dim objApp As Object
        Dim cSceneUtils As ICAOCommon.SceneUtils
        Dim eLicAdd As IPROLic.LicenseAddinType
        Dim objHitElement As Object
        Dim objTmr As Timer

        bVerified = False
        objApp = objShape.application
        m_cIZBaseApp = Nothing
        Try
            m_cIZBaseApp = objApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBaseApp Is Nothing Then
                m_cIZBaseApp = objApp.ZInovateApp
            End If
        Catch ex As Exception
        End Try
        iProcID = m_cIZBaseApp.GetProcessID
        cICDialogsClosed = New IPROGetICOpenDialogs.GetICOpenWindows
        ' Deleting the shape here undoes the drop entirely while a host dialog is open, so no
        ' half-configured part is left behind.
        If cICDialogsClosed.AreAllDialogsClosed(iProcID) = False Then
            cSceneUtils = New ICAOCommon.SceneUtils
            cSceneUtils.DeleteShape(objShape)
            Exit Sub
        End If

        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            eLicAdd = cIPROLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
            Select Case eLicAdd
                Case IPROLic.LicenseAddinType.Trial
                    bVerified = True
                Case IPROLic.LicenseAddinType.Full
                    bVerified = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lVal1 = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lVal2)
            If lVal1 - lVal2 <> 15061985 Then
                bVerified = False
            Else
                bVerified = True
            End If
        End If
        ' These fields are stored even when the license fails. They are only consumed when the
        ' timer below is started.
        m_objShape = objShape
        m_objHitShape = Nothing
        ' Part(True) climbs from the hit element to its part, and that part's instance shape
        ' becomes the hit shape. With no hit element, m_objHitShape stays Nothing, which
        ' OnTimedEvent reads as "dropped on empty space".
        If Not pDragDropHook.HitElement Is Nothing Then
            objHitElement = pDragDropHook.HitElement().part(True)
            m_objHitShape = objHitElement.instanceshape
        End If
        If bVerified = True Then
            ' This is a Windows Forms timer, so Tick fires on the UI thread through the message
            ' loop once the drop hook has returned. The handler therefore works on the shape after
            ' the host has finished placing it.
            objTmr = New Timer
            AddHandler objTmr.Tick, New EventHandler(AddressOf OnTimedEvent)
            objTmr.Interval = 150
            objTmr.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Performs the deferred drop work in a fixed order. It resolves the element and precision,
    ''' applies the table row matching the key parameters, optionally shows the selection dialog,
    ''' then adds the extension object and creates drill holes. The last two steps run whether or
    ''' not a row matched or the dialog opened.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As EventArgs)
        Dim timer1 As Timer = CType(source, Timer)
        Dim bUpdateByKey As Boolean
        Dim cInovateOptions As interop.ICApiIronCAD.IZBaseAppOptions
        Dim dValue As Double
        Dim strKeyParam() As String = Nothing
        Dim dblKeyValue() As Double = Nothing
        Dim iRowFound As Integer
        Dim cGrid As UltraGrid
        Dim cDS As UltraDataSource
        Dim cDialog As dlgSelectData
        Dim hwndpar As Win32HWNDWrapper
        Dim iHWND As Int32
        Dim objIpro As Object
        Dim cImg As Drawing.Image = Nothing

        ' The timer is disabled first so the handler runs exactly once per drop, even if the
        ' following work takes longer than the 150 ms interval.
        timer1.Enabled = False
        m_cIZElement = XformShapeToIZElement(m_objShape)
        ' Assigning the application to the options interface is a COM interface cast.
        ' DialogPrecision then gives the decimal count used to round key values.
        cInovateOptions = m_cIZBaseApp
        m_iPrecision = cInovateOptions.General.DialogPrecision
        ' Key matching only happens when the shape has parameters noted "key". The off-screen grid
        ' is filled with the element's attribute table, and UpdateShapeUsingKey looks in it for
        ' the row whose cells equal all key values. The grid is disposed right after use.
        bUpdateByKey = GetKeyParameters(strKeyParam, dblKeyValue)
        If bUpdateByKey = True Then
            cGrid = New UltraGrid
            cDS = Nothing
            cDS = New UltraDataSource
            cGrid.DataSource = cDS
            cDS.Band.Columns.Clear()
            cDS.Rows.Clear()
            bUpdateByKey = AddAttributeElementToGrid(m_cIZElement, m_objShape, cGrid, cImg)
            If bUpdateByKey = True Then
                UpdateShapeUsingKey(strKeyParam, dblKeyValue, cGrid)
            End If
            cGrid.Dispose()
            cGrid = Nothing
        End If
        ' DropBehavior is read from the per-user VB settings store and defaults to "0". Val turns
        ' it into a number, so a missing or non-numeric value counts as 0.
        dValue = Val(GetSetting("IronPROXT-PROActiveParts", "Dialog", "DropBehavior", "0"))
        ' And binds tighter than Or, so this reads as value 0, or value 1 with no hit part. Value
        ' 0 always opens the dialog, value 1 opens it only for a drop on empty space, and any
        ' other value never opens it.
        bUpdateByKey = (dValue = 0 Or dValue = 1 And m_objHitShape Is Nothing)
        If bUpdateByKey = True Then
            Cursor.Current = Cursors.WaitCursor
            iHWND = m_objShape.application.hwnd
            hwndpar = New Win32HWNDWrapper(New IntPtr(iHWND))
            cDialog = New dlgSelectData
            cDialog.Shape = m_objShape
            ' Show is modeless, so the extension object and drill holes below are added while the
            ' dialog is still open.
            cDialog.Show(hwndpar)
            Cursor.Current = Cursors.WaitCursor
        End If
        AddEDOToElm(m_cIZElement)
        CreateHWDrills(m_objShape)
    End Sub

    ''' <summary>
    ''' Collects every shape parameter whose notes equal "key", ignoring case, into parallel name
    ''' and value arrays. Each hit grows both arrays by one with ReDim Preserve. When no key
    ''' parameter exists, both arrays stay Nothing and the result is False, so callers must check
    ''' the return before using the arrays.
    ''' </summary>
    Private Function GetKeyParameters(ByRef strName() As String, ByRef dblVal() As Double) As Boolean
        Dim iTotKey As Integer = 0
        Dim bVal As Boolean = False
        Dim i As Integer
        Dim alParam As ArrayList
        Dim objParam As Object
        Dim iParam As Integer
        Dim lParValue As Long
        Dim strName1 As String
        Dim strVal1 As String
        Dim sVal As String

        alParam = New ArrayList
        GetParamsInShape(m_objShape, alParam, False)
        ' GetParamsInShape fills alParam with parameter containers. The inner loop is 1-based, and
        ' each GetParameterAt result is the handle used to read the parameter's name, notes and
        ' value.
        For i = 0 To alParam.Count() - 1
            objParam = alParam.Item(i)
            For iParam = 1 To objParam.NumberOfParameters
                lParValue = objParam.GetParameterAt(iParam)
                strName1 = objParam.ParameterName(lParValue)
                strVal1 = objParam.ParameterNotes(lParValue)
                If strVal1.ToString().ToLower() = "key" Then
                    ReDim Preserve strName(iTotKey)
                    ReDim Preserve dblVal(iTotKey)
                    strName(iTotKey) = strName1
                    ' Values are rounded to m_iPrecision because UpdateShapeUsingKey compares them
                    ' with table cells for exact equality. For example, 12.34567 at precision 3 is
                    ' stored as 12.346. Math.Round uses round-half-to-even by default.
                    dblVal(iTotKey) = System.Math.Round(objParam.ParameterValue(lParValue), m_iPrecision)
                    iTotKey = iTotKey + 1
                End If
            Next
        Next
        If iTotKey > 0 Then
            bVal = True
        End If
        Return bVal
    End Function

    ''' <summary>
    ''' First it maps each key name to the index of the grid column tagged "Parameter" whose key,
    ''' with backslashes removed, equals that name. It then takes the first row in which every
    ''' mapped cell equals its key value. Every column of that row is written back to the shape and
    ''' element, and the shape and its page are updated. It returns True only when a row matched.
    ''' </summary>
    Private Function UpdateShapeUsingKey(ByVal strKeyParam() As String, ByVal dblKeyValue() As Double, ByVal cGrid As UltraGrid) As Boolean
        Dim bVal As Boolean = False
        Dim cDS As UltraDataSource = cGrid.DataSource
        Dim iCol(strKeyParam.Length) As Integer
        Dim i, iCol1, iCol2 As Integer
        Dim bOK As Boolean
        Dim iKeyRow, iKeyCol As Integer
        Dim iRow As Integer
        Dim strTagCol As String
        Dim strKey As String
        Dim iRowFound As Integer
        Dim j, k, iRowMatch As Integer
        Dim bMatch As Boolean
        Dim strTagRow As String
        Dim strKeyCol As String
        Dim bPartNamUsingDescr As Boolean
        Dim cCustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr

        For iRow = 0 To strKeyParam.Length - 1
            For iCol1 = 0 To cDS.Band.Columns.Count - 1
                strTagCol = cDS.Band.Columns(iCol1).Tag
                strKey = cDS.Band.Columns(iCol1).Key.Replace("\", "")
                If strTagCol = "Parameter" Then
                    If strKey = strKeyParam(iRow) Then
                        iCol(iRow) = iCol1
                        Exit For
                    End If
                End If
            Next
        Next
        ' The rows are scanned in order and the first full match wins. For example, with keys
        ' L=100 and W=50 mapped to columns 2 and 3, a row holding 100 and 50 in those columns
        ' matches. A row with 100 and 40 fails on the second key and is skipped.
        iRowFound = -1
        For iRowMatch = 0 To cDS.Rows.Count - 1
            bMatch = True
            For iCol2 = 0 To strKeyParam.Length - 1
                If cDS.Rows(iRowMatch).GetCellValue(iCol(iCol2)) <> dblKeyValue(iCol2) Then
                    bMatch = False
                    Exit For
                End If
            Next
            If bMatch = True Then
                iRowFound = iRowMatch
                Exit For
            End If
        Next
        If iRowFound >= 0 Then
            ' The stored string is converted to Boolean, so "0" gives False and a nonzero number
            ' gives True. When it is True, the element's name follows the description instead of
            ' the part number.
            bPartNamUsingDescr = GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", "0")
            For iCol1 = 0 To cDS.Band.Columns.Count - 1
                strTagCol = cDS.Band.Columns(iCol1).Tag
                strKeyCol = cDS.Band.Columns(iCol1).Key.Replace("\", "")
                Select Case strTagCol
                    ' A parameter cell is applied only when it holds a value and the shape
                    ' actually has a parameter of that name. DBNull cells and table columns
                    ' without a matching parameter are skipped.
                    Case "Parameter"
                        If (cDS.Rows(iRowFound).GetCellValue(iCol1) Is DBNull.Value) = False Then
                            If DoesParameterExist(m_objShape, strKeyCol) = True Then
                                SetLengthParamInShape(m_objShape, strKeyCol, cDS.Rows(iRowFound).GetCellValue(iCol1), "")
                            End If
                        End If
                    ' The BOM part number is written through the assembly or the part interface,
                    ' depending on the element type. Other element types get only the name change.
                    ' The Try means a failed cast or write only skips this column.
                    Case "PartNumber"
                        Try
                            Dim strPartNumber As String = ""
                            If (cDS.Rows(iRowFound).GetCellValue(iCol1) Is DBNull.Value) = False Then
                                strPartNumber = CStr(cDS.Rows(iRowFound).GetCellValue(iCol1))
                            End If
                            If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                Dim cAssembly As interop.ICApiIronCAD.IZAssembly
                                cAssembly = m_cIZElement
                                cAssembly.BOMPartNumber = strPartNumber
                            ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
                                    m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                                    m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
                                    m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                                Dim cPart As interop.ICApiIronCAD.IZPart
                                cPart = m_cIZElement
                                cPart.BOMPartNumber = strPartNumber
                            End If
                            If bPartNamUsingDescr = False Then
                                m_cIZElement.Name = strPartNumber
                            End If
                        Catch ex As Exception
                        End Try
                    Case "Description"
                        Dim strDescr As String = ""
                        If (cDS.Rows(iRowFound).GetCellValue(iCol1) Is DBNull.Value) = False Then
                            strDescr = CStr(cDS.Rows(iRowFound).GetCellValue(iCol1))
                        End If
                        If m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim cAssembly As interop.ICApiIronCAD.IZAssembly
                            cAssembly = m_cIZElement
                            cAssembly.BOMDescription = strDescr
                        ElseIf m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
                                m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                                m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
                                m_cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            Dim cPart As interop.ICApiIronCAD.IZPart
                            cPart = m_cIZElement
                            cPart.BOMDescription = strDescr
                        End If
                        If bPartNamUsingDescr = True Then
                            m_cIZElement.Name = strDescr
                        End If
                    Case "Custom"
                        Dim strVal As String = ""
                        If (cDS.Rows(iRowFound).GetCellValue(iCol1) Is DBNull.Value) = False Then
                            strVal = CStr(cDS.Rows(iRowFound).GetCellValue(iCol1))
                        End If
                        ' An empty custom-property cell is written as a single space rather than
                        ' an empty string. Failures in getting the property manager or adding the
                        ' property are swallowed per column.
                        If strVal = "" Then
                            strVal = " "
                        End If
                        Try
                            cCustomPropMgr = m_cIZElement(True)
                            cCustomPropMgr.AddCustomProp(strKeyCol, strVal, True)
                        Catch ex As Exception
                        End Try
                End Select
            Next
            ' The shape and then its page are updated once, after all columns are written, so the
            ' host sees all parameter and property changes together.
            m_objShape.update()
            m_objShape.page.update()
            bVal = True
        End If
        Return bVal
    End Function

    ''' <summary>
    ''' Casts the element to the extensibility interface and attaches the extension object
    ''' registered as "IPROActivePart.EDOMoveCopy". Any failure, whether in the cast or the add,
    ''' returns False. OnTimedEvent ignores the result.
    ''' </summary>
    Private Function AddEDOToElm(ByVal cElm As interop.ICApiIronCAD.IZElement) As Boolean
        Try
            Dim cExtObj As interop.ICApiIronCAD.IZExtensibility = cElm
            cExtObj.AddExtensionObject("IPROActivePart.EDOMoveCopy", True)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Hands the tree shape to the drill component, which removes the holes it created for that
    ''' shape.
    ''' </summary>
    Public Sub DeleteHolesCreatedByTShape(ByVal objTShape As Object)
        Dim cDrill As IPRODrill.IPRODrill = New IPRODrill.IPRODrill
        cDrill.RemoveDrillHolesCreatedByTShape(objTShape)
    End Sub

    ''' <summary>
    ''' Converts the shape to its API element, then to the tree shape on the same page. The overload
    ''' needs both forms: the tree shape for drilling and the element for the ray test.
    ''' </summary>
    Public Sub CreateHWDrills(ByVal objShape As Object)
        Dim cIZElm As interop.ICApiIronCAD.IZElement
        Dim objTshape As Object
        cIZElm = XformShapeToIZElement(objShape)
        objTshape = XformIZElementToTShape(objShape.page, cIZElm)
        CreateHWDrills(objTshape, cIZElm)
    End Sub

    ''' <summary>
    ''' Casts rays from the part's origin against its normal and drills every other part the rays
    ''' hit. The diameter 50 becomes a ray radius of 50/2000 = 0.025 inside RayTest. When RayTest
    ''' returns no elements, no drill call is made and only the cursor is reset.
    ''' </summary>
    Public Sub CreateHWDrills(ByVal objTShape As Object, ByVal cIZElm As interop.ICApiIronCAD.IZElement)
        Dim objPage As Object
        Dim cElms() As interop.ICApiIronCAD.IZElement
        objPage = objTShape.instanceshape.page
        Cursor.Current = Cursors.WaitCursor
        cElms = RayTest(objTShape.instanceshape, cIZElm, 50)
        If cElms Is Nothing = False Then
            If cElms.Length > 0 Then
                Dim objShape() As Object = Nothing
                Dim iHit As Integer
                Dim objHitShape As Object
                ' ReDim Preserve on a Nothing array just allocates it, here with one slot per hit
                ' element. Each slot is then filled with the hit element's tree shape on the same
                ' page.
                ReDim Preserve objShape(cElms.Length - 1)
                For iHit = 0 To cElms.Length - 1
                    objHitShape = XformIZElementToTShape(objPage, cElms(iHit))
                    objShape(iHit) = objHitShape
                Next
                Dim cDrill As IPRODrill.IPRODrill = New IPRODrill.IPRODrill
                cDrill.ApplyDrillHoles(objTShape, objShape)
            End If
        End If
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends one thick ray from the element's global origin in the direction opposite the shape's
    ''' normal, then filters the host's hits. It keeps only distinct other elements whose face
    ''' normal points against the shape's normal and whose position passes the direction test. It
    ''' returns Nothing when the application can't be reached, nothing qualifies, or the ray test
    ''' throws before the first kept hit.
    ''' </summary>
    Private Function RayTest(ByVal objActPart As Object, ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal dDiameter As Double) As interop.ICApiIronCAD.IZElement()
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim dArgA As Double
        Dim dArgX As Double
        Dim dArgY As Double
        Dim dArgZ As Double
        Dim cRayVec As interop.ICApiIronCAD.ZMathVector
        Dim cSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility
        Dim cRayPoint As interop.ICApiIronCAD.ZMathPoint
        Dim cZrayResults As interop.ICApiIronCAD.IZArray
        Dim cMathUtil As interop.ICApiIronCAD.IZMathUtility
        Dim lCount As Long
        Dim cRayTestResult As interop.ICApiIronCAD.IZRayTestResult
        Dim cMathMat As interop.ICApiIronCAD.ZMathMatrix
        Dim cRayCntxt As interop.ICApiIronCAD.ZRayTestContext
        Dim cHitElms() As interop.ICApiIronCAD.IZElement = Nothing
        Dim dTotDist As Double = Nothing
        Dim lH As Long
        Dim bIsCollinear As Boolean
        Dim dHitX As Double
        Dim dHitY As Double
        Dim dHitZ As Double
        Dim dLineDist As Double
        Dim lElmId As Long
        Dim dblStart(3) As Double
        Dim dGX As Double
        Dim dGY As Double
        Dim dGZ As Double
        Dim cSceneElm As interop.ICApiIronCAD.IZSceneElement
        Dim cZMathMatrix As interop.ICApiIronCAD.ZMathMatrix
        Dim cVector As ICAOCommon.ICVector4d
        Dim cMatrix1 As ICAOCommon.ICMatrix4d
        Dim cMatrix2 As ICAOCommon.ICMatrix4d
        Dim cVectorHit As ICAOCommon.ICVector4d
        Dim cIBase As interop.ICApiIronCAD.IZBaseApp

        Dim guidRayContext As System.Guid = New Guid("A4F89174-451E-478D-824C-9B2A3CBFD67F")
        ' The ray-test context is the host's coclass (CLSID above).
        cRayCntxt = New interop.ICApiIronCAD.ZRayTestContext
        cRayTestResult = Nothing
        cMathUtil = Nothing
        cVector = New ICAOCommon.ICVector4d
        cVectorHit = New ICAOCommon.ICVector4d
        cHitElms = Nothing
        lElmId = cIZElement.Id
        ReDim dblStart(3)
        cSceneElm = cIZElement
        cZMathMatrix = cSceneElm.GetTransformToGlobal
        ' The element's local-to-global transform is converted to a page-unit matrix. Its
        ' translation gives the ray origin (dX, dY, dZ), and later hit distances are measured from
        ' this point.
        cMatrix1 = GetMatrix4dFromArray(cZMathMatrix.Data, objActPart.page)
        cMatrix1.GetAxisAndAngle(dArgX, dArgY, dArgZ, dArgA)
        cMatrix1.GetTranslation(dX, dY, dZ)

        Try
            ' The math utility is the application object itself, taken from ZIronCADApp or, if
            ' that throws, from ZInovateApp. Without it the function exits and returns Nothing.
            cMathUtil = objActPart.Application.ZIronCADApp
        Catch ex As Exception
            If cMathUtil Is Nothing = True Then
                cMathUtil = objActPart.Application.ZInovateApp
            End If
        End Try
        If cMathUtil Is Nothing Then
            Exit Function
        End If

        dblStart(0) = dX
        dblStart(1) = dY
        dblStart(2) = dZ
        ' The point is created from the page-unit origin. Its coordinates are then overwritten
        ' with values converted out of page units, so the ray starts in the unit the host expects.
        cRayPoint = cMathUtil.CreateMathPoint(dblStart)
        cRayPoint.X = ConvertFromPageUnitToUnit(objActPart.page, dX, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        cRayPoint.Y = ConvertFromPageUnitToUnit(objActPart.page, dY, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        cRayPoint.Z = ConvertFromPageUnitToUnit(objActPart.page, dZ, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        ' The shape's normal fills the same buffer that held the origin. ReDim above left its
        ' fourth slot at 0.
        objActPart.GetNormal(dGX, dGY, dGZ)
        dblStart(0) = dGX
        dblStart(1) = dGY
        dblStart(2) = dGZ
        cRayVec = cMathUtil.CreateMathVector(dblStart)
        cVector.SetPosition(dGX, dGY, dGZ)
        'we can't assume we hit the top, we would know which side we hit...
        'also must consider the rotatio of the active part
        Dim dAngRotX As Double
        Dim dAngRotY As Double
        Dim dAngRotZ As Double
        Dim dArgARot As Double
        GetShapeRotation(objActPart, dAngRotX, dAngRotY, dAngRotZ, dArgARot)
        ' The ray direction is the negated normal, so the ray travels from the part's origin
        ' toward the side opposite its normal. cVector itself keeps the unnegated normal for the
        ' tests below.
        cRayVec.X = cVector.X * -1
        cRayVec.Y = cVector.Y * -1
        cRayVec.Z = cVector.Z * -1
        cIBase = Nothing
        Try
            cIBase = objActPart.Page.Application.ZIronCADApp
        Catch ex As Exception
            If cIBase Is Nothing Then
                cIBase = objActPart.Page.Application.ZInovateApp
            End If
        End Try
        If cIBase Is Nothing Then
            Exit Function
        End If
        cSceneDoc = cIBase.ActiveDoc
        cSceneDocUtil = cSceneDoc
        ' Results are left unsorted and capped at 100 hits. The radius comes from half the
        ' diameter scaled by 1/1000, so 50 gives 0.025. The request-type flags select which kinds
        ' of element the host reports.
        cRayCntxt.SortResults = False
        cRayCntxt.MaxHitNumber = 100
        cRayCntxt.RayDirection = cRayVec
        cRayCntxt.RayPoint = cRayPoint
        cRayCntxt.RayRadius = dDiameter / 2000
        cRayCntxt.RayTestRequestTypes = 22
        Try
            cZrayResults = cSceneDocUtil.RayTest(cRayCntxt)
            If cZrayResults Is Nothing = False Then
                cZrayResults.Count(lCount)
                Debug.Print("*******")
                dLineDist = 0
                ' Each hit gets a global position and a global normal. dTotDist is the straight
                ' distance from the ray origin to the hit, computed in page units.
                For lH = 0 To lCount - 1
                    cZrayResults.Get(lH, cRayTestResult)
                    Dim objPart As Object = XformIZElementToTShape(objActPart.application.activePage, cRayTestResult.HitElement)
                    GetRayResultGlobalPosition(objActPart.application.activepage, cRayTestResult, dHitX, dHitY, dHitZ)
                    cVectorHit = GetRayResultGlobalDirection(objActPart.application.activepage, cRayTestResult)
                    dTotDist = System.Math.Sqrt((dX - dHitX) ^ 2 + (dY - dHitY) ^ 2 + (dZ - dHitZ) ^ 2)
                    ' A hit is kept only when its distance is positive, differs from the last kept
                    ' hit's distance, and its face normal is colinear with the shape normal but
                    ' opposite. For example, a face 10 units away is kept, while a second face
                    ' also 10 units away right after it is skipped.
                    If dTotDist > 0 Then
                        Dim cVectorConpare As ICAOCommon.ICVector4d
                        If dTotDist <> dLineDist And cVector.GetColinearStatus(cVectorHit) = ICAOCommon.ICVector4d.ICColinearStatus.icColinearOppositeDirection Then
                            'should we not check cVectorHit to cVector?
                            ' the hit vector must ne added to the cVector and 
                            'if result is different then origin and origin->hit 
                            'are opposite vectors!
                            cVectorConpare = New ICAOCommon.ICVector4d
                            ' This vector is built from the origin and the hit point and then
                            ' normalized. When it is colinear with the shape normal in the same
                            ' direction, the hit is dropped.
                            cVectorConpare.SetPositionFromPoints(dX, dHitX, dY, dHitY, dZ, dHitZ)
                            cVectorConpare.Normalize()
                            If cVectorConpare.GetColinearStatus(cVector) = ICAOCommon.ICVector4d.ICColinearStatus.icColinearSameDirection Then
                                'SAME DIRECTION, RAY IS GOING OUT OF THE PUNCH... NO GOOD
                            Else
                                ' The part's own element is never returned. Duplicate hits of one
                                ' element are collapsed by Id, so each element appears once, in
                                ' the order first kept.
                                If cRayTestResult.HitElement.Id <> cIZElement.Id Then
                                    dLineDist = dTotDist
                                    Dim bFound As Boolean = False
                                    Dim iEle As Integer
                                    Dim cE As interop.ICApiIronCAD.IZElement
                                    If cHitElms Is Nothing Then
                                        ReDim Preserve cHitElms(0)
                                        cHitElms(0) = cRayTestResult.HitElement
                                    Else
                                        For iEle = 0 To cHitElms.Length - 1
                                            cE = cHitElms(iEle)
                                            If cE.Id = cRayTestResult.HitElement.Id Then
                                                bFound = True
                                                Exit For
                                            End If
                                        Next
                                        If bFound = False Then
                                            ReDim Preserve cHitElms(cHitElms.Length)
                                            cHitElms(cHitElms.Length - 1) = cRayTestResult.HitElement
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' Prints a trace row for each raw hit, kept or not: the name, the hit
                    ' coordinates multiplied by 1000, and the hit normal.
                    Debug.Print(cRayTestResult.HitElement.Name & vbTab & CStr(dHitX * 1000) & vbTab & CStr(dHitY * 1000) & vbTab & CStr(dHitZ * 1000) & vbTab & vbTab & CStr(cVectorHit.X) & vbTab & CStr(cVectorHit.Y) & vbTab & CStr(cVectorHit.Z))
                Next
                Debug.Print("*******")
            End If
        Catch ex As Exception
        End Try

        Return cHitElms
    End Function

    ''' <summary>
    ''' The hit point is converted from millimetres to page units, those of the hit element's local-to-global
    ''' transform it is then moved by. The translation of the product is the global hit position.
    ''' </summary>
    Private Sub GetRayResultGlobalPosition(ByVal objPage As Object, ByVal cZrayResult As interop.ICApiIronCAD.IZRayTestResult, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim cUtilUnit As ICAOCommon.UnitUtils
        Dim cSceneElement As interop.ICApiIronCAD.IZSceneElement
        Dim cMathMtrx As interop.ICApiIronCAD.ZMathMatrix
        Dim cMtx As ICAOCommon.ICMatrix4d
        Dim cMtxLoc As ICAOCommon.ICMatrix4d
        Dim idX As Double
        Dim idY As Double
        Dim idZ As Double

        cUtilUnit = New ICAOCommon.UnitUtils
        idX = cUtilUnit.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        idY = cUtilUnit.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        idZ = cUtilUnit.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        cMtx = New ICAOCommon.ICMatrix4d
        cMtx.SetTranslation(idX, idY, idZ, False)
        cSceneElement = cZrayResult.HitElement
        cMathMtrx = cSceneElement.GetTransformToGlobal()
        cMtxLoc = GetMatrix4dFromArray(cMathMtrx.Data, objPage)
        cMtx.MultiplySelfByMatrix(cMtxLoc)
        cMtx.GetTranslation(dx, dy, dz)
    End Sub

    ''' <summary>
    ''' Returns the hit's face normal rotated into global space. It builds the same
    ''' translation-times-global matrix as GetRayResultGlobalPosition, takes that matrix's rotation
    ''' as an axis and angle, and rotates the local normal by it. The translation part does not
    ''' affect the rotation that is extracted.
    ''' </summary>
    Private Function GetRayResultGlobalDirection(ByVal objPage As Object, ByVal cZrayResult As interop.ICApiIronCAD.IZRayTestResult) As ICAOCommon.ICVector4d
        Dim cUtilUnit As ICAOCommon.UnitUtils
        Dim cSceneElement As interop.ICApiIronCAD.IZSceneElement
        Dim cMathMtrx As interop.ICApiIronCAD.ZMathMatrix
        Dim cMtx As ICAOCommon.ICMatrix4d
        Dim cMtxLoc As ICAOCommon.ICMatrix4d
        Dim idX As Double
        Dim idY As Double
        Dim idZ As Double
        Dim cICVector As ICAOCommon.ICVector4d
        Dim cICVector2 As ICAOCommon.ICVector4d
        Dim dRot As Double

        cUtilUnit = New ICAOCommon.UnitUtils
        idX = cUtilUnit.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        idY = cUtilUnit.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        idZ = cUtilUnit.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.UNIT_MILLIMETERS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        cICVector = New ICAOCommon.ICVector4d
        cICVector2 = New ICAOCommon.ICVector4d
        cICVector.SetPosition(cZrayResult.NormalDirection.X, cZrayResult.NormalDirection.Y, cZrayResult.NormalDirection.Z)
        cMtx = New ICAOCommon.ICMatrix4d
        cMtx.SetTranslation(idX, idY, idZ, False)
        cSceneElement = cZrayResult.HitElement
        cMathMtrx = cSceneElement.GetTransformToGlobal()
        cMtxLoc = GetMatrix4dFromArray(cMathMtrx.Data, objPage)
        cMtx.MultiplySelfByMatrix(cMtxLoc)
        cMtx.GetVectorAxisAndAngle(cICVector2, dRot)
        cICVector.RotateAboutArbitraryAxis(cICVector2, dRot)
        Return cICVector
    End Function

    ''' <summary>
    ''' Re-applies the table row that matches the shape's key parameters, like the drop path but
    ''' without a dialog, extension object or drilling. It overwrites the shape and element fields
    ''' and always rounds key values to 3 decimals instead of the host's dialog precision.
    ''' </summary>
    Public Sub UpdateParamsUsingKey(ByVal objShape As Object)
        Dim bUpdateByKey As Boolean
        Dim strKeyParam() As String = Nothing
        Dim dblKeyValue() As Double = Nothing
        Dim iRowFound As Integer
        Dim cGrid As UltraGrid
        Dim cDS As UltraDataSource
        Dim cImg As Drawing.Image = Nothing

        m_objShape = objShape
        m_cIZElement = XformShapeToIZElement(m_objShape)
        m_iPrecision = 3
        bUpdateByKey = GetKeyParameters(strKeyParam, dblKeyValue)
        If bUpdateByKey = True Then
            cGrid = New UltraGrid
            cDS = Nothing
            cDS = New UltraDataSource
            cGrid.DataSource = cDS
            cDS.Band.Columns.Clear()
            cDS.Rows.Clear()
            bUpdateByKey = AddAttributeElementToGrid(m_cIZElement, m_objShape, cGrid, cImg)
            If bUpdateByKey = True Then
                UpdateShapeUsingKey(strKeyParam, dblKeyValue, cGrid)
            End If
            cGrid.Dispose()
            cGrid = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reports whether the element carries the "IPROActivePart_DrivedFields" attribute set. A
    ''' lookup that throws counts as False, just like one that returns Nothing.
    ''' </summary>
    Shared Function AreThereExcelFilesDefined(ByVal objElement As Object) As Boolean
        Dim cIZElm As interop.ICApiIronCAD.IZElement
        Dim bVal As Boolean = False
        Dim cAttributeSet As interop.ICApiIronCAD.IZAttributeSet
        cIZElm = objElement
        cAttributeSet = Nothing
        Try
            cAttributeSet = cIZElm.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception
            Return False
        End Try
        If cAttributeSet Is Nothing = False Then
            bVal = True
        End If
        Return bVal
    End Function

    ''' <summary>
    ''' Lists the distinct workbooks that an element's Excel-driven fields point to. Each record
    ''' from GetExcelFile has the folder in slot 2 and the file name in slot 3. The result is
    ''' Nothing when no referenced file can be found.
    ''' </summary>
    Shared Function GetDefinedExcelFiles(ByVal objElement As Object) As String()
        Dim cIZElm As interop.ICApiIronCAD.IZElement
        Dim iCount As Integer
        Dim strFiles() As String = Nothing
        Dim strReturn() As String
        Dim i, j As Integer
        cIZElm = objElement
        strReturn = GetExcelFile(cIZElm)
        iCount = 0
        If strReturn Is Nothing = False Then
            For i = 0 To strReturn.Length - 1
                Dim strParameter() As String
                Dim strDir As String
                Dim strFile As String
                Dim strSheetName As String
                Dim strCellName As String
                Dim strActiveParameter As String
                Dim strLabel As String
                Dim strKey As String
                Dim strPath As String
                ' Nothing entries, left by records that failed to parse, also skip this block,
                ' because VB compares Nothing as equal to "".
                If strReturn(i) <> "" Then
                    strParameter = strReturn(i).Split("|")
                    strCellName = strParameter(0)
                    strKey = strParameter(1)
                    strDir = strParameter(2)
                    strFile = strParameter(3)
                    strSheetName = strParameter(4)
                    strActiveParameter = strParameter(5)
                    strLabel = strParameter(6)
                    strPath = strDir
                    ' The file is looked for first in its stored folder, then in the folder of the
                    ' active document, then in each folder of the search list separated by
                    ' carriage returns. The first folder that has the file is used. For example, a
                    ' file missing from its stored folder but lying next to the scene document
                    ' resolves to the scene's folder.
                    If File.Exists(strDir & "\" & strFile) = False Then
                        Dim strSceneDoc As String = System.IO.Path.GetDirectoryName(cIZElm.Application.ActiveDoc.Name)
                        If System.IO.Directory.Exists(strSceneDoc) Then
                            If File.Exists(strSceneDoc & "\" & strFile) Then
                                strDir = strSceneDoc
                            End If
                        End If
                        If File.Exists(strDir & "\" & strFile) = False Then
                            Dim strPathExcelSearch As String
                            strPathExcelSearch = GetExcelSearchFolders()
                            If strPathExcelSearch <> "" Then
                                Dim strPathVett() As String
                                strPathVett = strPathExcelSearch.Split(Chr(13))
                                For j = 0 To strPathVett.Length - 1
                                    If strPathVett(j) <> "" Then
                                        If File.Exists(strPathVett(j) & "\" & strFile) Then
                                            strDir = strPathVett(j)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    If File.Exists(strDir & "\" & strFile) = True Then
                        Dim bFound As Boolean = True
                        ' The full path is added only if it is not already listed, so two fields
                        ' that read the same workbook yield one entry.
                        If iCount > 0 Then
                            Dim iExS As Integer
                            For iExS = 0 To strFiles.Length - 1
                                If strFiles(iExS) = strDir & "\" & strFile Then
                                    bFound = False
                                    Exit For
                                End If
                            Next
                        End If
                        If bFound = True Then
                            iCount = iCount + 1
                            ReDim Preserve strFiles(iCount - 1)
                            strFiles(iCount - 1) = strDir & "\" & strFile
                        End If
                    End If
                End If
            Next
        End If
        Return strFiles
    End Function

    ''' <summary>
    ''' Lets the user configure Excel-driven fields for one element. It runs only with a valid
    ''' license, a reachable application and no host dialog open. The target is the first selected
    ''' tree shape or, failing that, the part under the cursor. A target without parameters gets a
    ''' warning instead of the dialog. Any exception in this part is swallowed.
    ''' </summary>
    Public Sub OnDragDropSetExcelDrivedParameters(ByVal pDragDropHook As Object)
        Dim bVerified As Boolean
        Dim cIPROLic As New IPROMain.IPROLic
        Dim iProcID As Integer
        Dim lVal1 As Long = 0
        Dim lVal2 As Long = 0
        Dim cICDialogsClosed As IPROGetICOpenDialogs.GetICOpenWindows
        Dim objInovateApp As Object
        Dim objApp As Object
        Dim objIBase As interop.ICApiIronCAD.IZBaseApp
        Dim eLicAdd As IPROLic.LicenseAddinType
        Dim objTShape As Object
        Dim dlgPar As dlgSetExcelParams
        Dim cZDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cIZElm As interop.ICApiIronCAD.IZElement
        Dim hwndpar As Win32HWNDWrapper
        Dim iHWND As Int32
        Dim ex As Exception

        bVerified = False
        objApp = pDragDropHook.application
        objIBase = Nothing
        Try
            objIBase = objApp.ZIronCADApp
        Catch ex0 As Exception

        End Try
        Try
            If objIBase Is Nothing Then
                objIBase = objApp.ZInovateApp
            End If
        Catch ex2 As Exception

        End Try
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            eLicAdd = cIPROLic.VerifyIronCADAddInLicense(objIBase)
            Select Case eLicAdd
                Case IPROLic.LicenseAddinType.Trial
                    bVerified = True
                Case IPROLic.LicenseAddinType.Full
                    bVerified = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lVal1 = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lVal2)
            If lVal1 - lVal2 <> 15061985 Then
                bVerified = False
            Else
                bVerified = True
            End If
        End If
        cIPROLic = Nothing
        If bVerified = False Then
            Exit Sub
        End If
        If objIBase Is Nothing Then
            Exit Sub
        End If
        iProcID = objIBase.GetProcessID
        cICDialogsClosed = New IPROGetICOpenDialogs.GetICOpenWindows
        If cICDialogsClosed.AreAllDialogsClosed(iProcID) = False Then
            Exit Sub
        End If
        m_cIZBaseApp = objIBase
        Try
            Dim bRightClicked As Boolean = pDragDropHook.RightButtonDown
            objTShape = Nothing
            ' The current selection takes priority over the drop position, so a user can pick an
            ' element first and drop anywhere. ShapePath.Count > 0 ensures the drop actually hit
            ' something before Part(True) is asked for the part.
            If pDragDropHook.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
                objTShape = pDragDropHook.Page.SelectedItems(DordaTra.EyeSelectedItemsTypes.triTreeShape).item(1)
            ElseIf pDragDropHook.ShapePath.Count > 0 Then
                objTShape = pDragDropHook.HitElement.Part(True)
            End If
            If objTShape Is Nothing = False Then
                Dim bVal As Boolean
                bVal = IsShapeValid(objTShape)
                If bVal = True Then
                    iHWND = objApp.hwnd
                    hwndpar = New Win32HWNDWrapper(New IntPtr(iHWND))
                    cZDoc = m_cIZBaseApp.ActiveDoc
                    cIZElm = XFormTShapeToIZElement(cZDoc, objTShape)
                    dlgPar = New dlgSetExcelParams
                    dlgPar.IZElement = cIZElm
                    ' The dialog is modal and its result is not acted on here. Any changes are
                    ' applied by the dialog itself, and the dialog is disposed right after it
                    ' closes.
                    If dlgPar.ShowDialog(hwndpar) = System.Windows.Forms.DialogResult.OK Then

                    End If
                    dlgPar.Dispose()
                Else
                    MessageBox.Show("Please select an Element having Parameters!", "NorveNix", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                End If
            End If
        Catch ex2 As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A tree shape qualifies when its instance shape has at least one parameter, judged by the
    ''' count GetParamsInShape returns.
    ''' </summary>
    Private Function IsShapeValid(ByVal objTShape As Object) As Boolean
        Dim bVal As Boolean = False
        Dim objShape As Object
        Dim alParam As ArrayList
        objShape = objTShape.instanceshape
        alParam = New ArrayList
        If GetParamsInShape(objShape, alParam, False) > 0 Then
            bVal = True
        End If
        Return bVal
    End Function

    ''' <summary>
    ''' With the left button, it refreshes every Excel-driven field in the scene and collects errors
    ''' into a modeless message window. With the right button, it gathers all field records and
    ''' shows them in a modeless list dialog. Either way the document is updated and redrawn
    ''' afterwards. The page field is set first because library refreshes look up shapes on it.
    ''' </summary>
    Public Sub OnDragDropUpdateExcelDrivedParameters(ByVal pDragDropHook As Object)
        Dim bVerified As Boolean
        Dim cIPROLic As New IPROMain.IPROLic
        Dim iProcID As Integer
        Dim lVal1 As Long = 0
        Dim lVal2 As Long = 0
        Dim cICDialogsClosed As IPROGetICOpenDialogs.GetICOpenWindows
        Dim objInovateApp As Object
        Dim objApp As Object
        Dim objIBase As interop.ICApiIronCAD.IZBaseApp
        Dim eLicAdd As IPROLic.LicenseAddinType
        Dim cIZElm As interop.ICApiIronCAD.IZElement
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim hwndpar As Win32HWNDWrapper
        Dim iHWND As Int32
        Dim strMsg As String

        bVerified = False
        objApp = pDragDropHook.application
        objIBase = Nothing
        Try
            objIBase = objApp.ZIronCADApp
        Catch ex As Exception

        End Try
        Try
            If objIBase Is Nothing Then
                objIBase = objApp.ZInovateApp
            End If
        Catch ex As Exception

        End Try
        If cIPROLic.IsIronCADAddinVersion = True Then
            cIPROLic.SilentMode = False
            eLicAdd = cIPROLic.VerifyIronCADAddInLicense(objIBase)
            Select Case eLicAdd
                Case IPROLic.LicenseAddinType.Trial
                    bVerified = True
                Case IPROLic.LicenseAddinType.Full
                    bVerified = True
            End Select
        Else
            cIPROLic.SilentMode = False
            lVal1 = cIPROLic.verifyLicense(GetAppFolder() & "\IronPROXT.lic", "", lVal2)
            If lVal1 - lVal2 <> 15061985 Then
                bVerified = False
            Else
                bVerified = True
            End If
        End If
        cIPROLic = Nothing
        If bVerified = False Then
            Exit Sub
        End If
        If objIBase Is Nothing Then
            Exit Sub
        End If
        m_objPage = pDragDropHook.page
        m_cIZBaseApp = objIBase
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim bRightClicked As Boolean = pDragDropHook.RightButtonDown

            iHWND = objApp.hwnd
            hwndpar = New Win32HWNDWrapper(New IntPtr(iHWND))
            cIZSceneDoc = m_cIZBaseApp.ActiveDoc
            cIZElm = Nothing
            strMsg = ""
            ' Only the scene's top-level children are iterated here. Descent into assemblies
            ' happens inside the recursive helpers.
            If bRightClicked = False Then
                cIZElm = cIZSceneDoc.GetFirstChild
                Do While cIZElm Is Nothing = False
                    UpdateExcelDrivedParameters(cIZElm, strMsg)
                    cIZElm = cIZSceneDoc.GetNextChild
                Loop
                ' The message window is shown only when at least one element reported a problem.
                ' Messages from all elements arrive already joined with CRLF.
                If strMsg <> "" Then
                    Dim dlgMsg As dlgMessages
                    dlgMsg = New dlgMessages
                    dlgMsg.txtMessage.Text = strMsg
                    dlgMsg.Show(hwndpar)
                End If
            Else
                Dim strList() As String = Nothing
                cIZElm = cIZSceneDoc.GetFirstChild
                Do While cIZElm Is Nothing = False
                    GetExcelControlFiles(cIZElm, strList)
                    cIZElm = cIZSceneDoc.GetNextChild
                Loop
                If strList Is Nothing = False Then
                    Dim dlgList As dlgListExcel
                    dlgList = New dlgListExcel
                    dlgList.IZBaseApp = m_cIZBaseApp
                    dlgList.List = strList
                    dlgList.Show(hwndpar)
                End If
            End If
            Cursor.Current = Cursors.Default
            cIZSceneDoc.Update()
            cIZSceneDoc.Redraw()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes one element's Excel-driven fields, then recurses depth-first into the children of
    ''' assemblies. Non-empty messages are appended to the shared text, one per line. The row index
    ''' returned for each element is ignored.
    ''' </summary>
    Private Sub UpdateExcelDrivedParameters(ByVal cIZelem As interop.ICApiIronCAD.IZElement, ByRef strMessages As String)
        Dim cZelem2 As interop.ICApiIronCAD.IZElement
        Dim iRet As Integer
        Dim strmsg As String = ""
        If cIZelem Is Nothing = False Then
            iRet = UpdateParametersDrivedByExcel(cIZelem, strmsg)
            If strmsg <> "" Then
                strMessages = strMessages & strmsg & vbCrLf
            End If
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                cZelem2 = cIZelem.GetFirstChild
                Do While cZelem2 Is Nothing = False
                    UpdateExcelDrivedParameters(cZelem2, strMessages)
                    cZelem2 = cIZelem.GetNextChild
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends an element's field records to the shared list and recurses into assemblies. For
    ''' example, a list of 3 entries plus 2 new records is resized to 5, and the records are copied
    ''' to indexes 3 and 4. On the first call the list is Nothing, so it is sized to the new records
    ''' and filled from index 0.
    ''' </summary>
    Private Sub GetExcelControlFiles(ByVal cIZelem As interop.ICApiIronCAD.IZElement, ByRef strList() As String)
        Dim cZelem2 As interop.ICApiIronCAD.IZElement
        Dim strOut As String = ""
        Dim strArray() As String
        Dim iStart As Integer

        If cIZelem Is Nothing = False Then
            strArray = GetExcelFile(cIZelem)
            If strArray Is Nothing = False Then
                iStart = 0
                If strList Is Nothing Then
                Else
                    iStart = strList.Length
                End If
                ReDim Preserve strList(iStart + (strArray.Length - 1))
                iStart = strList.Length - strArray.Length
                If iStart < 0 Then iStart = 0
                Array.Copy(strArray, 0, strList, iStart, strArray.Length)
            End If
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                cZelem2 = cIZelem.GetFirstChild
                Do While cZelem2 Is Nothing = False
                    GetExcelControlFiles(cZelem2, strList)
                    cZelem2 = cIZelem.GetNextChild
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the attributes named "Field1" to "FieldN", with N the set's count. Each value has the
    ''' form name|label|folder|file|sheet|cell. It returns one record per attribute in the form
    ''' Id|Name|folder|file|sheet|cell|FieldN. An attribute that is missing or has too few parts
    ''' leaves its slot Nothing. Without the attribute set, the result is Nothing.
    ''' </summary>
    Private Shared Function GetExcelFile(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As String()

        Dim cAttributeSet As interop.ICApiIronCAD.IZAttributeSet
        Dim cAttribute As interop.ICApiIronCAD.IZAttribute
        Dim strReturn() As String = Nothing
        cAttributeSet = Nothing
        cAttribute = Nothing
        Dim i As Integer
        Dim strText As String
        Dim strProg As String

        Try
            cAttributeSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try
        Try
            If cAttributeSet Is Nothing = False Then
                Dim strOut() As String
                Dim cSep() As Char = {"|"}
                Dim strVett() As String = Nothing
                Dim j As Integer = 0
                ReDim Preserve strReturn(cAttributeSet.Count - 1)
                For i = 0 To cAttributeSet.Count() - 1
                    Try
                        cAttribute = cAttributeSet.ByName("Field" & CStr(i + 1))
                        strText = cAttribute.AttributeValue
                        strVett = strText.Split(cSep, System.StringSplitOptions.None)
                        Dim strName As String = strVett(0)
                        Dim strLabel As String = strVett(1)
                        Dim strSheetName As String = strVett(4)
                        Dim strCellName As String = strVett(5)
                        Dim strDirectory As String = strVett(2)
                        Dim strFileName As String = strVett(3)

                        strReturn(i) = cIZElement.Id & "|" & cIZElement.Name & "|" & strDirectory & "|" & strFileName & "|" & strSheetName & "|" & strCellName & "|Field" & CStr(i + 1)

                    Catch ex As Exception

                    End Try
                Next
            End If
            Return strReturn
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Applies each Excel-driven field of one element. It resolves the workbook, reads the stored
    ''' sheet and cell, and writes the value to the BOM part number, the BOM description or a
    ''' parameter, depending on the label. Problems are appended to strMessage. It returns -1 unless
    ''' written parameters lead to a matching table row, in which case it returns that row's index.
    ''' </summary>
    Public Function UpdateParametersDrivedByExcel(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByRef strMessage As String) As Integer
        Dim bUseDescrAsPartName As Boolean
        Dim iRet As Integer = -1
        Dim cAttributeSet As interop.ICApiIronCAD.IZAttributeSet
        Dim cAttribute As interop.ICApiIronCAD.IZAttribute
        Dim i As Integer
        cAttributeSet = Nothing
        cAttribute = Nothing
        bUseDescrAsPartName = GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", "0")
        Try
            cAttributeSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart_DrivedFields")
        Catch ex As Exception

        End Try
        Try
            If cAttributeSet Is Nothing = False Then
                Dim strOut() As String
                Dim cSep() As Char = {"|"}
                Dim strTextOut() As String = Nothing
                Dim iText As Integer = 0
                Dim strText As String
                Dim strProg As String
                Dim strVett() As String = Nothing
                Dim j As Integer = 0
                For i = 0 To cAttributeSet.Count() - 1
                    Try
                        cAttribute = cAttributeSet.ByName("Field" & CStr(i + 1))
                        strText = cAttribute.AttributeValue
                        strVett = strText.Split(cSep, System.StringSplitOptions.None)
                        Dim strName As String = strVett(0)
                        Dim strLabel As String = strVett(1)
                        Dim strSheetName As String = strVett(4)
                        Dim strCellName As String = strVett(5)
                        Dim strDirectory As String = strVett(2)
                        Dim strFileName As String = strVett(3)
                        Dim strFullPath As String
                        Dim vR() As String
                        Dim strSearchF As String
                        Dim iSrc As Integer
                        Dim cWorkBook As Infragistics.Documents.Excel.Workbook
                        Dim cWS As Infragistics.Documents.Excel.Worksheet
                        Dim cFStream As System.IO.FileStream
                        Dim cCell As Infragistics.Documents.Excel.WorksheetCell
                        Dim objCellValue As Object
                        Dim cIZAssm As interop.ICApiIronCAD.IZAssembly
                        Dim cIZPart As interop.ICApiIronCAD.IZPart
                        Dim cIP As interop.ICApiIronCAD.IZAssembly
                        Dim cIPart As interop.ICApiIronCAD.IZPart
                        Dim cPar As interop.ICApiIronCAD.IZParameter
                        Dim cParMgr As interop.ICApiIronCAD.IZParameterMgr
                        Dim cSceneElm As interop.ICApiIronCAD.IZSceneElement
                        Dim cIPU As IPROUnits
                        Dim dValUnit As Double
                        ' The stored folder is kept aside so that error messages show where the
                        ' file was expected, even after the search moved strDirectory to another
                        ' folder.
                        strFullPath = strDirectory
                        If File.Exists(strDirectory & "\" & strFileName) = False Then
                            'cerca nella stessa cartella contenente la scena
                            Dim strSceneDoc As String = System.IO.Path.GetDirectoryName(cIZElement.Application.ActiveDoc.Name)
                            If System.IO.Directory.Exists(strSceneDoc) Then
                                If File.Exists(strSceneDoc & "\" & strFileName) Then
                                    strDirectory = strSceneDoc
                                End If
                            End If
                            If File.Exists(strDirectory & "\" & strFileName) = False Then
                                strSearchF = GetExcelSearchFolders()
                                If strSearchF <> "" Then
                                    vR = strSearchF.Split(Chr(13))
                                    For iSrc = 0 To vR.Length - 1
                                        If vR(iSrc) <> "" Then
                                            If File.Exists(vR(iSrc) & "\" & strFileName) Then
                                                strDirectory = vR(iSrc)
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' A workbook that can't be found is reported and only this field is
                        ' skipped. The remaining fields are still processed.
                        If File.Exists(strDirectory & "\" & strFileName) = False Then
                            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  - File not found : " & strFullPath & "\" & strFileName & vbCrLf
                            Continue For
                        End If
                        cWorkBook = Nothing
                        cWS = Nothing
                        Try
                            ' The file is opened read-only with ReadWrite sharing, so a workbook
                            ' already open elsewhere can still be read. The stream is closed right
                            ' after the workbook is loaded into memory.
                            cFStream = New System.IO.FileStream(strDirectory & "\" & strFileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                            cWorkBook = Workbook.Load(cFStream)
                            cFStream.Close()
                        Catch ex1 As Exception
                            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  - Error opening : " & strFullPath & "\" & strFileName & " - " & ex1.Message & vbCrLf
                            ' A workbook that fails to load ends the whole element at once with
                            ' -1. Later fields are not processed, and parameters already written
                            ' are not matched against the table.
                            Return iRet
                        End Try

                        Try
                            ' A missing sheet is reported but not skipped. cWS stays Nothing, so
                            ' reading the cell below fails and adds a second, cell-level message.
                            cWS = cWorkBook.Worksheets(strSheetName)
                        Catch exSheet As Exception
                            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  - Sheet : " & strSheetName & " not found in : " & strFullPath & "\" & strFileName & vbCrLf
                        End Try
                        Try
                            cCell = cWS.GetCell(strCellName)
                            objCellValue = cCell.Value
                            ' For PartNumber and Description, every non-assembly element is
                            ' treated as a part. The name follows whichever of the two fields the
                            ' PartNameUsingDescr setting selects.
                            If strLabel = "PartNumber" Then
                                If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                    cIP = cIZElement
                                    cIP.BOMPartNumber = objCellValue.ToString
                                Else
                                    cIPart = cIZElement
                                    cIPart.BOMPartNumber = objCellValue.ToString
                                End If
                                If bUseDescrAsPartName = False Then
                                    cIZElement.Name = objCellValue.ToString
                                End If
                            ElseIf strLabel = "Description" Then
                                If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                    cIP = cIZElement
                                    cIP.BOMDescription = objCellValue.ToString
                                Else
                                    cIPart = cIZElement
                                    cIPart.BOMDescription = objCellValue.ToString
                                End If
                                If bUseDescrAsPartName = True Then
                                    cIZElement.Name = objCellValue.ToString
                                End If
                            ElseIf strLabel = "Parameter" Then
                                cSceneElm = cIZElement
                                cParMgr = cSceneElm.ParameterMgr
                                cPar = cParMgr.GetParameterByName(strName)
                                ' Only parameters without an expression are driven from Excel. The
                                ' cell value is treated as page units and converted to the system
                                ' length unit before it is written.
                                If cPar.Expression = "" Then
                                    cIPU = New IPROUnits(cIZElement)
                                    dValUnit = cIPU.ConvertUnits(Nothing, Val(objCellValue), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                                    cPar.Value = Val(dValUnit)
                                    iText = iText + 1
                                    ReDim Preserve strTextOut(iText - 1)
                                    ' Each written parameter is also recorded as name|value for
                                    ' the table lookup. A decimal comma is replaced by a dot
                                    ' because Val only reads dots, so a cell showing 12,5 is
                                    ' recorded as 12.5.
                                    strTextOut(iText - 1) = strName & "|" & Val(objCellValue).ToString.Replace(",", ".")
                                End If
                            End If
                        Catch ex2 As Exception
                            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  Error reading Cell " & strCellName & " - Sheet : " & strSheetName & " - File : " & strFullPath & "\" & strFileName & vbCrLf
                        End Try

                    Catch ex5 As Exception
                        strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  Error : " & ex5.Message & vbCrLf
                    End Try
                Next
                ' Once all fields are read, the recorded parameter values are used to find the
                ' matching table row. That row then sets the element's remaining columns.
                If iText > 0 Then
                    iRet = UpdateElementUsingParameters(cIZElement, strTextOut)
                End If
            End If
        Catch ex3 As Exception
            strMessage = strMessage & "Updating of element : " & cIZElement.Name & "  Error : " & ex3.Message & vbCrLf
        End Try
        Return iRet
    End Function

    ''' <summary>
    ''' Loads the element's attribute table into an off-screen grid. It applies the first row whose
    ''' PartNumber cell equals the given text and returns that row's index, or -1 when no such row
    ''' exists. The grid and data source are disposed before returning.
    ''' </summary>
    Private Function UpdateElementUsingPartNumber(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal strPartNumber As String) As Integer
        Dim iRowFound As Integer = -1
        Dim cGrid As New UltraGrid
        Dim cDS As UltraDataSource
        Dim bOk As Boolean
        Dim iRowF As Integer
        Dim cImg As System.Drawing.Image = Nothing
        cDS = Nothing
        cDS = New UltraDataSource
        cGrid.DataSource = cDS
        cDS.Band.Columns.Clear()
        cDS.Rows.Clear()
        bOk = AddAttributeElementToGrid(cIZElement, Nothing, cGrid, cImg)
        If bOk = True Then
            iRowF = SearchPartNumber(cGrid, strPartNumber)
            If iRowF >= 0 Then
                UpdateIPROActivePartByRecord(cIZElement, cGrid, iRowF)
                iRowFound = iRowF
            End If
        End If
        cDS.Dispose()
        cGrid.Dispose()
        Return iRowFound
    End Function

    ''' <summary>
    ''' Does the same as UpdateElementUsingPartNumber but matches on the Description column. It
    ''' returns the applied row's index or -1, and disposes the grid and data source before
    ''' returning.
    ''' </summary>
    Private Function UpdateElementUsingDescription(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal strDescr As String) As Integer
        Dim iRowFound As Integer = -1
        Dim cGrid As New UltraGrid
        Dim cDS As UltraDataSource
        Dim bOk As Boolean
        Dim iRowF As Integer
        Dim cImg As System.Drawing.Image = Nothing
        cDS = Nothing
        cDS = New UltraDataSource
        cGrid.DataSource = cDS
        cDS.Band.Columns.Clear()
        cDS.Rows.Clear()
        bOk = AddAttributeElementToGrid(cIZElement, Nothing, cGrid, cImg)
        If bOk = True Then
            iRowF = SearchDescription(cGrid, strDescr)
            If iRowF >= 0 Then
                UpdateIPROActivePartByRecord(cIZElement, cGrid, iRowF)
                iRowFound = iRowF
            End If
        End If
        cDS.Dispose()
        cGrid.Dispose()
        Return iRowFound

    End Function

    ''' <summary>
    ''' Elements carrying the library attribute set are refreshed through the library actions and
    ''' always return -1. All other elements are matched by SearchParams against their attribute
    ''' table, and the first matching row is applied. Exceptions during that matching are swallowed,
    ''' which also leaves -1.
    ''' </summary>
    Private Function UpdateElementUsingParameters(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal strParams() As String) As Integer
        Dim iRowFound As Integer = -1
        Dim bOk As Boolean
        If IsLibraryPipeElement(cIZElement) = True Then
            UpdateLibraryElement(cIZElement)
        Else
            Dim cGrid As New UltraGrid
            Dim cDS As UltraDataSource
            Dim iRowF As Integer
            Dim cImg As System.Drawing.Image = Nothing
            cDS = Nothing
            cDS = New UltraDataSource
            cGrid.DataSource = cDS
            Try
                cDS.Band.Columns.Clear()
                cDS.Rows.Clear()
                bOk = AddAttributeElementToGrid(cIZElement, Nothing, cGrid, cImg)
                If bOk = True Then
                    iRowF = SearchParams(cGrid, strParams)
                    If iRowF >= 0 Then
                        UpdateIPROActivePartByRecord(cIZElement, cGrid, iRowF)
                        iRowFound = iRowF
                    End If
                End If
            Catch ex As Exception

            End Try
            cDS.Dispose()
            cGrid.Dispose()
        End If
        Return iRowFound
    End Function

    ''' <summary>
    ''' Finds the first column tagged "PartNumber", then the first row whose cell in it equals the
    ''' given text. It returns -1 when the column is absent or no row matches.
    ''' </summary>
    Private Function SearchPartNumber(ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal strPartNumber As String) As Integer
        Dim iCol2SearchPN As Integer = -1
        Dim cDS As UltraDataSource
        Dim iCol As Integer
        Dim strTagCol As String
        Dim strNameKey As String
        Dim iRetCol As Integer = -1
        cDS = cGrid.DataSource

        iCol2SearchPN = -1
        For iCol = 0 To cDS.Band.Columns.Count - 1
            strTagCol = cDS.Band.Columns(iCol).Tag
            strNameKey = cDS.Band.Columns(iCol).Key.Replace("\", "")
            If strTagCol = "PartNumber" Then
                iCol2SearchPN = iCol
                Exit For
            End If
        Next

        If iCol2SearchPN >= 0 Then
            Dim iRowS As Integer
            Dim iRowFound As Integer = -1
            For iRowS = 0 To cDS.Rows.Count - 1
                If cDS.Rows(iRowS).GetCellValue(iCol2SearchPN) = strPartNumber Then
                    iRowFound = iRowS
                    Exit For
                End If
            Next
            iRetCol = iRowFound
        End If
        Return iRetCol
    End Function

    Private Function SearchDescription(ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal strDescription As String) As Integer
        Dim iCol2SearchPN As Integer = -1
        Dim cDS As UltraDataSource
        Dim iCol As Integer
        Dim strTagCol As String
        Dim strNameKey As String
        Dim iRetCol As Integer = -1
        cDS = cGrid.DataSource

        iCol2SearchPN = -1
        For iCol = 0 To cDS.Band.Columns.Count - 1
            strTagCol = cDS.Band.Columns(iCol).Tag
            strNameKey = cDS.Band.Columns(iCol).Key.Replace("\", "")
            If strTagCol = "Description" Then
                iCol2SearchPN = iCol
                Exit For
            End If
        Next

        If iCol2SearchPN >= 0 Then
            Dim iRowS As Integer
            Dim iRowFound As Integer = -1
            For iRowS = 0 To cDS.Rows.Count - 1
                If cDS.Rows(iRowS).GetCellValue(iCol2SearchPN) = strDescription Then
                    iRowFound = iRowS
                    Exit For
                End If
            Next
            iRetCol = iRowFound
        End If
        Return iRetCol
    End Function

    ''' <summary>
    ''' Splits each name|value entry, maps every name to its "Parameter" column, and returns the
    ''' first row whose cells equal all of the values. For example, {"L|100","W|50"} matches a row
    ''' with 100 in the L column and 50 in the W column. Empty entries leave the name Nothing and
    ''' the value 0.
    ''' </summary>
    Private Function SearchParams(ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal strParams() As String) As Integer
        Dim strSep(0) As Char
        Dim cDS As UltraDataSource
        Dim iCol() As Integer
        Dim i, iCol1, iCol2 As Integer
        Dim bOk As Boolean
        Dim iKeyRow, iKeyCol As Integer
        Dim iRow As Integer
        Dim strTagCol As String
        Dim strKey As String
        Dim iRowFound As Integer = -1
        Dim j, iRowMatch As Integer
        Dim bMatch As Boolean
        Dim strTagRow As String
        Dim strKeyCol As String
        Dim bPartNamUsingDescr As Boolean
        Dim cCustomPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
        Dim strNameParam() As String = Nothing
        Dim dVal() As Double = Nothing
        Dim varText() As String
        Dim iCount, iT As Integer

        strSep(0) = "|"
        ReDim Preserve strNameParam(strParams.Length - 1)
        ReDim Preserve dVal(strParams.Length - 1)
        For iCount = 0 To strParams.Length - 1
            If strParams(iCount) <> "" Then
                varText = strParams(iCount).Split(strSep)
                strNameParam(iCount) = varText(0)
                dVal(iCount) = Val(varText(1))
            End If
        Next
        ReDim iCol(strNameParam.Length)
        cDS = cGrid.DataSource
        For iRow = 0 To strNameParam.Length - 1
            For iCol1 = 0 To cDS.Band.Columns.Count - 1
                strTagCol = cDS.Band.Columns(iCol1).Tag
                strKey = cDS.Band.Columns(iCol1).Key.Replace("\", "")
                If strTagCol = "Parameter" Then
                    If strKey = strNameParam(iRow) Then
                        iCol(iRow) = iCol1
                        Exit For
                    End If
                End If
            Next
        Next
        iRowFound = -1
        For iRowMatch = 0 To cDS.Rows.Count - 1
            bMatch = True
            For iCol2 = 0 To strNameParam.Length - 1
                ' Cells are compared with the values for exact equality, so the value written to
                ' the parameter and the table cell must agree to every digit.
                If cDS.Rows(iRowMatch).GetCellValue(iCol(iCol2)) <> dVal(iCol2) Then
                    bMatch = False
                    Exit For
                End If
            Next
            If bMatch = True Then
                iRowFound = iRowMatch
                Exit For
            End If
        Next
        Return iRowFound
    End Function

    ''' <summary>
    ''' Writes one table row onto an element. Parameters without an expression get unit-converted
    ''' values. BOM part number, BOM description, name and custom properties are set as in
    ''' UpdateShapeUsingKey. The element is then updated and the document redrawn. A negative row
    ''' index does nothing.
    ''' </summary>
    Private Sub UpdateIPROActivePartByRecord(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal iRowFound As Integer)
        Dim bPartNamUsingDescr As Boolean
        Dim cDS As UltraDataSource
        Dim cIPROUnits As IPROUnits
        Dim cIZParMgr As interop.ICApiIronCAD.IZParameterMgr
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cIZSceneElm As interop.ICApiIronCAD.IZSceneElement
        Dim iUnit As Integer
        Dim iCol As Integer
        Dim strTagCol As String
        Dim strNameKey As String
        If iRowFound >= 0 Then
            cIZSceneElm = cIZElement
            cIZParMgr = cIZSceneElm.ParameterMgr
            ' Length cells are converted from the unit index GetUOM reports, plus one, into system
            ' length units. Angle cells are taken as degrees. Scalars are written unchanged, and
            ' other parameter types are left alone.
            iUnit = GetUOM(cIZElement) + 1
            cIPROUnits = New IPROUnits(cIZElement)
            cDS = cGrid.DataSource
            bPartNamUsingDescr = GetSetting("IronPROXT-PROActiveParts", "DialogSelect", "PartNameUsingDescr", "0")
            For iCol = 0 To cDS.Band.Columns.Count - 1
                strTagCol = cDS.Band.Columns(iCol).Tag
                strNameKey = cDS.Band.Columns(iCol).Key.Replace("\", "")
                Select Case strTagCol
                    Case "Parameter"
                        If (cDS.Rows(iRowFound).GetCellValue(iCol) Is DBNull.Value) = False Then
                            Dim cIZPar As interop.ICApiIronCAD.IZParameter
                            cIZPar = Nothing
                            Try
                                cIZPar = cIZParMgr.GetParameterByName(strNameKey)
                                If cIZPar Is Nothing = False Then
                                    If cIZPar.Expression = "" Then
                                        Dim dVal As Double
                                        dVal = cDS.Rows(iRowFound).GetCellValue(iCol)
                                        If cIZPar.Type = interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_LENGTH Then
                                            Dim dValU As Double
                                            dValU = cIPROUnits.ConvertUnits(Nothing, dVal, iUnit, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                                            cIZPar.Value = dValU
                                        ElseIf cIZPar.Type = interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_ANGLE Then
                                            Dim dValU As Double
                                            dValU = cIPROUnits.ConvertUnits(Nothing, dVal, IPROUnits.ICUnit.UNIT_DEGREES, IPROUnits.ICUnit.UNIT_SYSTEM_ANGLE_UNITS)
                                            cIZPar.Value = dValU
                                        ElseIf cIZPar.Type = interop.ICApiIronCAD.eZParamType.Z_PARAMETER_TYPE_SCALAR Then
                                            cIZPar.Value = dVal
                                        End If
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Case "PartNumber"
                        Try
                            Dim strPartNumber As String = ""
                            If (cDS.Rows(iRowFound).GetCellValue(iCol) Is DBNull.Value) = False Then
                                strPartNumber = CStr(cDS.Rows(iRowFound).GetCellValue(iCol))
                            End If
                            If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                Dim cAssembly As interop.ICApiIronCAD.IZAssembly
                                cAssembly = cIZElement
                                cAssembly.BOMPartNumber = strPartNumber
                            ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
                                    cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                                    cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
                                    cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                                Dim cPart As interop.ICApiIronCAD.IZPart
                                cPart = cIZElement
                                cPart.BOMPartNumber = strPartNumber
                            End If
                            If bPartNamUsingDescr = False Then
                                cIZElement.Name = strPartNumber
                            End If
                        Catch ex As Exception
                        End Try
                    Case "Description"
                        Dim strDescr As String = ""
                        If (cDS.Rows(iRowFound).GetCellValue(iCol) Is DBNull.Value) = False Then
                            strDescr = CStr(cDS.Rows(iRowFound).GetCellValue(iCol))
                        End If
                        If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                            Dim cAssembly As interop.ICApiIronCAD.IZAssembly
                            cAssembly = cIZElement
                            cAssembly.BOMDescription = strDescr
                        ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
                                cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                                cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
                                cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            Dim cPart As interop.ICApiIronCAD.IZPart
                            cPart = cIZElement
                            cPart.BOMDescription = strDescr
                        End If
                        If bPartNamUsingDescr = True Then
                            cIZElement.Name = strDescr
                        End If
                    Case "Custom"
                        Dim strVal As String = ""
                        If (cDS.Rows(iRowFound).GetCellValue(iCol) Is DBNull.Value) = False Then
                            strVal = CStr(cDS.Rows(iRowFound).GetCellValue(iCol))
                        End If
                        If strVal = "" Then
                            strVal = " "
                        End If
                        Try
                            Dim cZCustPr As interop.ICApiIronCAD.IZCustomPropMgr
                            cZCustPr = cIZElement(True)
                            cZCustPr.AddCustomProp(strNameKey, strVal, True)
                        Catch ex As Exception

                        End Try
                End Select
            Next
            ' The element is updated through its assembly or part interface after all columns are
            ' written, then the active document is redrawn and updated so the changes become
            ' visible.
            If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim cAssembly As interop.ICApiIronCAD.IZAssembly
                cAssembly = cIZElement
                cAssembly.Update()
            ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or _
                    cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                    cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or _
                    cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                Dim cPart As interop.ICApiIronCAD.IZPart
                cPart = cIZElement
                cPart.Update()
            End If
            cIZSceneDoc = cIZElement.Application.ActiveDoc
            cIZSceneDoc.Redraw()
            cIZSceneDoc.Update()
        End If

    End Sub

    ''' <summary>
    ''' An element counts as a library element when it carries the "IPROLibrary" attribute set. A
    ''' lookup that throws counts as False.
    ''' </summary>
    Private Function IsLibraryPipeElement(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As Boolean
        Dim cIZAttMgr As interop.ICApiIronCAD.IZAttributeMgr
        Dim bRet As Boolean = False
        Dim cAttSet As interop.ICApiIronCAD.IZAttributeSet
        If cIZElement Is Nothing = False Then
            cIZAttMgr = Nothing
            Try
                cIZAttMgr = cIZElement.AttributeMgr()
                cAttSet = cIZAttMgr.GetAttributeSet("IPROLibrary")
                If cAttSet Is Nothing = False Then
                    bRet = True
                    Return bRet
                End If
            Catch ex As Exception

            End Try
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Resolves the element's tree shape on m_objPage and passes its instance shape to the library
    ''' actions for refreshing. m_objPage must already be set, which
    ''' OnDragDropUpdateExcelDrivedParameters does before any refresh.
    ''' </summary>
    Private Sub UpdateLibraryElement(ByVal cIZElement As interop.ICApiIronCAD.IZElement)
        Dim cUpdLib As IPROLibrary.IPROLibraryActions
        cUpdLib = New IPROLibrary.IPROLibraryActions
        cUpdLib.Update(XformIZElementToTShape(m_objPage, cIZElement).InstanceShape)
    End Sub

End Class

End Namespace
