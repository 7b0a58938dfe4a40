' Serves as the COM add-in that the IronCAD host starts through IZAddinServer. InitSelf keeps the
' host application object, copies registry values from the machine key into the user key, sets the
' UI language and copies data folders. Unless a registry flag blocks startup, it then creates
' command handlers, places them on control bars and ribbons for three environments, and shows a
' splash dialog. Each OnClick handler passes m_cICapp or the selected elements to a separate
' component. The OnUpdate handlers set each button's Enabled state, in several cases from the type
' of the first selected element. DeInitSelf drops every handler and may launch an update tool.
Imports interop.ICApiIronCAD
Imports System.Runtime.InteropServices
Imports System.IO

''' <summary>
''' Exposes the class to COM with no generated class interface and a fixed Guid and ProgId. Any
''' registration that names the current Guid or ProgId stops pointing at this class if either value
''' changes.
''' </summary>
<ClassInterface(ClassInterfaceType.None), Guid("407D716D-C16F-4FA7-8C5B-3AA8F26D9397"), ProgId("TalroFen.IPROStartup")> _
Public Class IPROStartup

    Implements IZAddinServer

    ''' <summary>
    ''' InitSelf creates each handler through the add-in site. WithEvents lets the Handles clauses
    ''' below attach OnClick and OnUpdate, and assigning Nothing in DeInitSelf detaches them again.
    ''' A field that InitSelf never reaches stays Nothing, and its handlers never run.
    ''' </summary>
    Private WithEvents cButtonCtlogSet As ZCommandHandler
    Private WithEvents cButtonSetMaterial As ZCommandHandler
    Private WithEvents cButtonExpPrint As ZCommandHandler
    Private WithEvents cButtonExplorer As ZCommandHandler
    Private WithEvents cButtonImport As ZCommandHandler
    Private WithEvents cButtonInsert As ZCommandHandler
    Private WithEvents cButtonSave As ZCommandHandler
    Private WithEvents cButtonSaveAs As ZCommandHandler
    Private WithEvents cButtonExport As ZCommandHandler
    Private WithEvents cButtonTitleBlock As ZCommandHandler


    Private WithEvents cButton2D_CALRERA As ZCommandHandler

    Private WithEvents cButtonPROActiveMgr As ZCommandHandler
    Private WithEvents cButtonIPROCodeGen As ZCommandHandler
    Private WithEvents cButtonIPROExternLinkMgr As ZCommandHandler
    Private WithEvents cButtonIPROKernelMgr As ZCommandHandler
    Private WithEvents cButtonIPROEditSMTable As ZCommandHandler
    Private WithEvents cButtonIPROExportImg As ZCommandHandler
    Private WithEvents cButtonIPROAddAttachment As ZCommandHandler
    Private WithEvents cButtonIPROOpenAttachment As ZCommandHandler
    Private WithEvents cButtonIPROSaveExtLinks As ZCommandHandler
    Private WithEvents cButtonIPROReplaceElms As ZCommandHandler
    Private WithEvents cButtonTalreNia As ZCommandHandler

    ''' <summary>
    ''' Captured from the add-in site at the very start of InitSelf.
    ''' setThreadCosmeticToIronCADRegistry and every click and update handler read it, so none of
    ''' them may run before InitSelf assigns it.
    ''' </summary>
    Private m_cICapp As IZBaseApp

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_KEYUP As Integer = &H101

    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

    ''' <summary>
    ''' The five setup calls run before the startup check. Registry copying, culture selection and
    ''' folder copying therefore happen even when the DontStartUpAddIn flag stops command creation,
    ''' toolbars and the splash.
    ''' </summary>
    Public Sub InitSelf(ByVal piAddinSite As ZAddinSite) Implements interop.ICApiIronCAD.IZAddinServer.InitSelf

        Dim Ctl As interop.ICApiIronCAD.IZControl
        Dim Ctrls As interop.ICApiIronCAD.ZControls
        Dim Env As interop.ICApiIronCAD.IZEnvironment
        Dim Envs As interop.ICApiIronCAD.ZEnvironmentMgr
        Dim CtrlBar As interop.ICApiIronCAD.ZControlBar

        Dim ribbonMenu As interop.ICApiIronCAD.ZRibbonBar

        ' Must come before setThreadCosmeticToIronCADRegistry, which reads m_cICapp.Type and
        ' m_cICapp.ApiVersion.
        m_cICapp = piAddinSite.Application

        setThreadCosmeticToIronCADRegistry()
        ' setUserRegisters fills the user key from the machine key when needed. setActiveLanguage
        ' and the folder copies that follow read Language, PrefsDir, TemplateDir and the data
        ' directory values from that user key, so they must run after it.
        setUserRegisters()

        ' Sets the thread's UI culture before any My.Resources string is read. The SN_ captions
        ' passed to CreateCommandHandler below are therefore looked up in the selected language's
        ' resources.
        setActiveLanguage()

        SetAppDataFolder()
        SetDataFileFolders()

        ' We check if we can start the Addin or not
        If ISOkToStartIPROAddin() Then

            ' Read once and reused for both the scene control bar and the scene ribbon, so the two
            ' always agree on whether the Create2D command appears.
            Dim bIsOnCALRERA As Boolean = ISRunningOnCALRERA()


            ' This outer Try swallows every failure. If one CreateCommandHandler call throws, the
            ' later handler fields stay Nothing and no control bar or ribbon entry is added at
            ' all. The license check and the splash after this block still run.
            Try

                Dim iconPic As stdole.IPictureDisp
                Dim iconPic16 As stdole.IPictureDisp

                '' NEW COMMAND FOR CATALOGSET
                iconPic16 = IPictureDisp.FromImage(My.Resources.CatalogSet16x16)
                ' Each command follows the same pattern: a 16 and a 32 pixel icon converted with
                ' IPictureDisp.FromImage, then a handler created under an internal command name.
                ' The same localized string is passed for all three text arguments. iconPic16 and
                ' iconPic are reused for every command.
                iconPic = IPictureDisp.FromImage(My.Resources.CatalogSet32x32)
                cButtonCtlogSet = piAddinSite.CreateCommandHandler("PROCatalogSet", My.Resources.SN_CATALOGSET, My.Resources.SN_CATALOGSET, My.Resources.SN_CATALOGSET, iconPic16, iconPic)

                '' NEW COMMAND FOR SETEXTERNALMATERIAL
                iconPic16 = IPictureDisp.FromImage(My.Resources.SetMaterial16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.SetMaterial32x32)
                cButtonSetMaterial = piAddinSite.CreateCommandHandler("PROSetDensity", My.Resources.SN_SETDENSITY, My.Resources.SN_SETDENSITY, My.Resources.SN_SETDENSITY, iconPic16, iconPic)
                ' Starts disabled. cButtonSetMaterial_OnUpdate turns it on only when the first
                ' selected element is an assembly, part or sheet-metal part.
                cButtonSetMaterial.Enabled = False

                '' NEW COMMAND FOR EXPLORER
                iconPic16 = IPictureDisp.FromImage(My.Resources.Open16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.Open32x32)
                cButtonExplorer = piAddinSite.CreateCommandHandler("IPROExplorer", My.Resources.SN_OPENFILE, My.Resources.SN_OPENFILE, My.Resources.SN_OPENFILE, iconPic16, iconPic)
                ' The file commands below start enabled, and their OnUpdate handlers keep setting
                ' Enabled to True whatever the document or selection.
                cButtonExplorer.Enabled = True

                '' NEW COMMAND FOR IMPORT
                iconPic16 = IPictureDisp.FromImage(My.Resources.Import16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.Import32x32)
                cButtonImport = piAddinSite.CreateCommandHandler("IPROImport", My.Resources.SN_IMPORTFILE, My.Resources.SN_IMPORTFILE, My.Resources.SN_IMPORTFILE, iconPic16, iconPic)
                cButtonImport.Enabled = True

                '' NEW COMMAND FOR INSERT
                iconPic16 = IPictureDisp.FromImage(My.Resources.Insert16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.Insert32x32)
                cButtonInsert = piAddinSite.CreateCommandHandler("IPROInsert", My.Resources.SN_INSERTFILE, My.Resources.SN_INSERTFILE, My.Resources.SN_INSERTFILE, iconPic16, iconPic)
                cButtonInsert.Enabled = True

                '' NEW COMMAND FOR SAVE
                iconPic16 = IPictureDisp.FromImage(My.Resources.Save16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.Save32x32)
                cButtonSave = piAddinSite.CreateCommandHandler("IPROSave", My.Resources.SN_SAVEFILE, My.Resources.SN_SAVEFILE, My.Resources.SN_SAVEFILE, iconPic16, iconPic)
                ' the basic save should not start a PROExplorer
                cButtonSave.Enabled = True

                '' NEW COMMAND FOR SAVE AS with PROExplorer
                iconPic16 = IPictureDisp.FromImage(My.Resources.SaveAs16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.SaveAs32x32)
                cButtonSaveAs = piAddinSite.CreateCommandHandler("IPROSaveAs", My.Resources.SN_SAVEAS, My.Resources.SN_SAVEAS, My.Resources.SN_SAVEAS, iconPic16, iconPic)
                cButtonSaveAs.Enabled = True

                '' NEW COMMAND FOR EXPORT 3D
                iconPic16 = IPictureDisp.FromImage(My.Resources.Export16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.Export32x32)
                cButtonExport = piAddinSite.CreateCommandHandler("IPRO3DExport", My.Resources.SN_EXPORT3D, My.Resources.SN_EXPORT3D, My.Resources.SN_EXPORT3D, iconPic16, iconPic)
                cButtonExport.Enabled = True

                '' NEW COMMAND FOR TITLE BLOCK EDITOR
                iconPic16 = IPictureDisp.FromImage(My.Resources.TitleBlock16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.TitleBlock32x32)
                cButtonTitleBlock = piAddinSite.CreateCommandHandler("EditTitleBlock", My.Resources.SN_EDITTB, My.Resources.SN_EDITTB, My.Resources.SN_EDITTB, iconPic16, iconPic)
                cButtonTitleBlock.Enabled = True


                '' NEW COMMAND FOR 2D_CALRERA
                iconPic16 = IPictureDisp.FromImage(My.Resources.CALRERA2D16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.CALRERA2D32x32)
                ' This command is always created, but it is only placed on the scene toolbar and
                ' ribbon when bIsOnCALRERA is True.
                cButton2D_CALRERA = piAddinSite.CreateCommandHandler("Create2D", "Create CALRERA Drawings", "Create CALRERA Drawings", "Create CALRERA Drawings", iconPic16, iconPic)
                cButton2D_CALRERA.Enabled = True

                '' NEW COMMAND FOR PROACTIVE MANAGER
                iconPic16 = IPictureDisp.FromImage(My.Resources.ProActiveM_16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.ProActiveM_32x32)
                cButtonPROActiveMgr = piAddinSite.CreateCommandHandler("IPROActiveManager", My.Resources.SN_PROACTIVEMGR, My.Resources.SN_PROACTIVEMGR, My.Resources.SN_PROACTIVEMGR, iconPic16, iconPic)
                cButtonPROActiveMgr.Enabled = True

                '' NEW COMMAND FOR IPROCodeGen
                iconPic16 = IPictureDisp.FromImage(My.Resources.CodeGen_16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.CodeGen_32x32)
                cButtonIPROCodeGen = piAddinSite.CreateCommandHandler("IPROCodeGen", My.Resources.SN_CODEGEN, My.Resources.SN_CODEGEN, My.Resources.SN_CODEGEN, iconPic16, iconPic)
                cButtonIPROCodeGen.Enabled = True

                '' NEW COMMAND FOR IPROExternalMgr
                iconPic16 = IPictureDisp.FromImage(My.Resources.ExtLinkMan_16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.ExtLinkMan_32x32)
                cButtonIPROExternLinkMgr = piAddinSite.CreateCommandHandler("IPROExtLinkMgr", My.Resources.SN_EXTERNALLINKMGR, My.Resources.SN_EXTERNALLINKMGR, My.Resources.SN_EXTERNALLINKMGR, iconPic16, iconPic)
                cButtonIPROExternLinkMgr.Enabled = True

                '' NEW COMMAND FOR IPROKernelMgr
                iconPic16 = IPictureDisp.FromImage(My.Resources.KernelMan_16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.KernelMan_32x32)
                cButtonIPROKernelMgr = piAddinSite.CreateCommandHandler("IPROKernelMgr", My.Resources.SN_KERNELMGR, My.Resources.SN_KERNELMGR, My.Resources.SN_KERNELMGR, iconPic16, iconPic)
                cButtonIPROKernelMgr.Enabled = True

                '' NEW COMMAND FOR the edition of the SheetMet01 Table in IronPROSMFeatures
                iconPic16 = IPictureDisp.FromImage(My.Resources.SheetMet01_16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.SheetMet01_32x32)
                cButtonIPROEditSMTable = piAddinSite.CreateCommandHandler("IPROEditSMTable", My.Resources.SN_EDITSMTABLE, My.Resources.SN_EDITSMTABLE, My.Resources.SN_EDITSMTABLE, iconPic16, iconPic)
                cButtonIPROEditSMTable.Enabled = True

                '' NEW COMMAND FOR IPROExportImg
                iconPic16 = IPictureDisp.FromImage(My.Resources.picture16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.picture32x32)
                cButtonIPROExportImg = piAddinSite.CreateCommandHandler("IPROExportImg", My.Resources.SN_CAPTUREICIMAGE, My.Resources.SN_CAPTUREICIMAGE, My.Resources.SN_CAPTUREICIMAGE, iconPic16, iconPic)
                cButtonIPROExportImg.Enabled = True

                '' NEW COMMAND FOR ADDING ATTACHMENT
                iconPic16 = IPictureDisp.FromImage(My.Resources.AddAttach16)
                iconPic = IPictureDisp.FromImage(My.Resources.AddAttach32)
                cButtonIPROAddAttachment = piAddinSite.CreateCommandHandler("IPROAddAttachment", My.Resources.SN_ADDATTACHMENT, My.Resources.SN_ADDATTACHMENT, My.Resources.SN_ADDATTACHMENT, iconPic16, iconPic)
                ' The attachment, link-saving, replacement and numbering commands start disabled.
                ' Only their OnUpdate handlers can enable them, based on the active document's
                ' selection or links.
                cButtonIPROAddAttachment.Enabled = False
                '' NEW COMMAND FOR OPENING ATTACHMENT
                iconPic16 = IPictureDisp.FromImage(My.Resources.OpenAttachment16)
                iconPic = IPictureDisp.FromImage(My.Resources.OpenAttachment32)
                cButtonIPROOpenAttachment = piAddinSite.CreateCommandHandler("IPROOpenAttachment", My.Resources.SN_OPENATTACHMENT, My.Resources.SN_OPENATTACHMENT, My.Resources.SN_OPENATTACHMENT, iconPic16, iconPic)
                cButtonIPROOpenAttachment.Enabled = False

                '' NEW COMMAND FOR SAVING LINKS
                iconPic16 = IPictureDisp.FromImage(My.Resources.LinkPack16)
                iconPic = IPictureDisp.FromImage(My.Resources.LinkPack32)
                cButtonIPROSaveExtLinks = piAddinSite.CreateCommandHandler("IPROSaveExtLinks", My.Resources.SN_SAVEEXTLINKS, My.Resources.SN_SAVEEXTLINKS, My.Resources.SN_SAVEEXTLINKS, iconPic16, iconPic)
                cButtonIPROSaveExtLinks.Enabled = False


                '' NEW COMMAND FOR REPLACING ELEMENTS
                iconPic16 = IPictureDisp.FromImage(My.Resources.ReplaceElm16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.ReplaceElm32x32)
                cButtonIPROReplaceElms = piAddinSite.CreateCommandHandler("IPROReplaceElms", My.Resources.SN_REPLACEELMS, My.Resources.SN_REPLACEELMS, My.Resources.SN_REPLACEELMS, iconPic16, iconPic)
                cButtonIPROReplaceElms.Enabled = False

                '' NEW COMMAND FOR NUMBERING
                iconPic16 = IPictureDisp.FromImage(My.Resources.Numbering16x16)
                iconPic = IPictureDisp.FromImage(My.Resources.Numbering32x32)
                cButtonTalreNia = piAddinSite.CreateCommandHandler("TalreNia", My.Resources.SN_NUMBERING, My.Resources.SN_NUMBERING, My.Resources.SN_NUMBERING, iconPic16, iconPic)
                cButtonTalreNia.Enabled = False

                ' One control bar name is used for all three environments. IsICMechanical wins;
                ' IsICVellavik is checked only when that returns False. Otherwise the second name
                ' is used. Both checks read NameVersion from the LocalMachine key.
                Dim strCtrlBarName As String = "IronCAD-Mechanical"
                If Not IsICMechanical() Then
                    strCtrlBarName = "IronPROXT-2017"
                    If IsICVellavik() Then
                        strCtrlBarName = "IC-Vellavik"
                    End If
                End If

                ' The Z_ENV_NONE environment gets a control bar with only three commands:
                ' Explorer, Import and 3D Export. No ribbon is filled for it.
                Envs = m_cICapp.EnvironmentMgr
                Env = Envs(eZEnvType.Z_ENV_NONE)
                CtrlBar = Env.AddControlBar(piAddinSite, strCtrlBarName)
                Ctrls = CtrlBar.Controls
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonExplorer.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonImport.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonExport.ControlDescriptor, Nothing)

                ' The ribbon is fetched before the scene control bar is added, and Ctrls is then
                ' pointed at the new bar's controls. Bar and ribbon get the same commands;
                ' cButtonIPROSaveExtLinks sits earlier in the ribbon order. Export and TitleBlock
                ' are left out of both.
                Env = Envs(eZEnvType.Z_ENV_SCENE)
                ribbonMenu = Env.GetRibbonBar(eZRibbonBarType.Z_RIBBONBAR)
                CtrlBar = Env.AddControlBar(piAddinSite, strCtrlBarName)
                Ctrls = CtrlBar.Controls
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonExplorer.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonSave.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonSaveAs.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonInsert.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonImport.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonCtlogSet.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonSetMaterial.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonPROActiveMgr.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROCodeGen.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROExternLinkMgr.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROKernelMgr.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROEditSMTable.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROExportImg.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROAddAttachment.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROOpenAttachment.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROSaveExtLinks.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROReplaceElms.ControlDescriptor, Nothing)
                Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonTalreNia.ControlDescriptor, Nothing)

                If bIsOnCALRERA Then
                    Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButton2D_CALRERA.ControlDescriptor, Nothing)
                End If

                ' Ribbon failures are shown in a message box but do not stop the drawing setup,
                ' which has its own Try that stays silent.
                Try
                    'New Ribbon Part with New Tab name
                    ribbonMenu.AddButton(cButtonExplorer.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonSave.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonSaveAs.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROSaveExtLinks.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonInsert.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonImport.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonCtlogSet.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonSetMaterial.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonPROActiveMgr.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROCodeGen.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROExternLinkMgr.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROKernelMgr.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROEditSMTable.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROExportImg.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROAddAttachment.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROOpenAttachment.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROReplaceElms.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonTalreNia.ControlDescriptor)
                    If bIsOnCALRERA Then
                        ribbonMenu.AddButton(cButton2D_CALRERA.ControlDescriptor)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try

                ' Now for drawing
                Try
                    ' The drawing environment gets its own bar and ribbon with five commands.
                    ' TitleBlock appears only here. A failure anywhere in this block is swallowed,
                    ' and whatever was already added stays in place.
                    Env = Envs(eZEnvType.Z_ENV_DRAWING)
                    CtrlBar = Env.AddControlBar(piAddinSite, strCtrlBarName)

                    ribbonMenu = Env.GetRibbonBar(eZRibbonBarType.Z_RIBBONBAR)

                    Ctrls = CtrlBar.Controls
                    Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonExplorer.ControlDescriptor, Nothing)
                    Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonSave.ControlDescriptor, Nothing)
                    Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonSaveAs.ControlDescriptor, Nothing)
                    Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonTitleBlock.ControlDescriptor, Nothing)
                    Ctl = Ctrls.Add(ezControlType.Z_CONTROL_BUTTON, cButtonIPROExportImg.ControlDescriptor, Nothing)

                    'New Ribbon Part with New Tab name
                    ribbonMenu.AddButton(cButtonExplorer.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonSave.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonSaveAs.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonTitleBlock.ControlDescriptor)
                    ribbonMenu.AddButton(cButtonIPROExportImg.ControlDescriptor)


                Catch ex As Exception
                End Try


            Catch ex As Exception
            End Try

            ' Keeps the standard label when IPROLic cannot be created, throws, or returns a code
            ' other than 2 or 3. Only dlgICVellavik and dlgIPROSplash display this text;
            ' dlgICMechSplash and dlgIPROSplash2012 do not.
            Dim strlic As String = "Standard License"

            Try
                Dim oLic As IPROMain.IPROLic
                oLic = New IPROMain.IPROLic
                Select Case oLic.GetLicenseType("")
                    Case 2
                        strlic = "NFR License"
                    Case 3
                        strlic = "Educational License"
                End Select
            Catch ex As Exception
            End Try

            ' The nine images are used only by dlgIPROSplash2012, but the list is built on every
            ' start.
            Dim ArrImages As ArrayList = New ArrayList
            ArrImages.Add(My.Resources.ironpro01)
            ArrImages.Add(My.Resources.ironpro02)
            ArrImages.Add(My.Resources.ironpro03)
            ArrImages.Add(My.Resources.ironpro04)
            ArrImages.Add(My.Resources.ironpro05)
            ArrImages.Add(My.Resources.ironpro06)
            ArrImages.Add(My.Resources.ironpro07)
            ArrImages.Add(My.Resources.ironpro08)
            ArrImages.Add(My.Resources.ironpro09)

            ' GetSetting reads the saved rotation index from the VB application settings store and
            ' gives 0 when nothing is saved. A stored value past the list end, for example 12 with
            ' nine images, is reset to 0 before use.
            Dim imageIndex As Integer = CInt(GetSetting("IronPROXT-Init", "Startup", "ImageIdx", 0))

            If imageIndex >= ArrImages.Count Then imageIndex = 0

            Try
                ' Val reads the leading number of ApiVersion and Int truncates it. An ApiVersion
                ' of 20.3 gives 20 and picks one of the newer dialogs. A value of 14 or below
                ' falls through to dlgIPROSplash2012.
                If (Int(Val(m_cICapp.ApiVersion)) > 14) Then
                    If IsICMechanical() Then
                        ' Each newer dialog is shown with its progress bar already at Maximum, 25,
                        ' so it appears complete from the first paint rather than stepping.
                        Dim IronPROMechDlg As dlgICMechSplash = New dlgICMechSplash()
                        IronPROMechDlg.lblVersionInstalled.Text = GetIronPROVersion()

                        IronPROMechDlg.UltraProgressBar.Maximum = 25

                        'Lastly setting the Progress Bar to the maximum Value
                        IronPROMechDlg.UltraProgressBar.Value = 25

                        ' Show alone does not paint while InitSelf holds the UI thread, so Refresh
                        ' forces the paint before Sleep. Sleep then blocks the host for 1.5
                        ' seconds, or 1.8 seconds in the IsICVellavik branch.
                        IronPROMechDlg.Show()
                        IronPROMechDlg.Refresh()
                        System.Threading.Thread.Sleep(1500)
                        IronPROMechDlg.Refresh()
                        IronPROMechDlg.Close()
                        IronPROMechDlg = Nothing
                    Else
                        If IsICVellavik() Then
                            Dim IronPROMechDlg As dlgICVellavik = New dlgICVellavik()
                            IronPROMechDlg.lblVersionInstalled.Text = GetIronPROVersion()

                            IronPROMechDlg.UltraProgressBar.Maximum = 25

                            'Lastly setting the Progress Bar to the maximum Value
                            IronPROMechDlg.UltraProgressBar.Value = 25
                            IronPROMechDlg.lblLicType.Text = strlic

                            IronPROMechDlg.Show()
                            IronPROMechDlg.Refresh()
                            System.Threading.Thread.Sleep(1800)
                            IronPROMechDlg.Refresh()
                            IronPROMechDlg.Close()
                            IronPROMechDlg = Nothing
                        Else
                            Dim dlg As dlgIPROSplash = New dlgIPROSplash()
                            dlg.lblVersionInstalled.Text = GetIronPROVersion()

                            dlg.UltraProgressBar.Maximum = 25

                            'Lastly setting the Progress Bar to the maximum Value
                            dlg.UltraProgressBar.Value = 25
                            dlg.lblLicType.Text = strlic

                            dlg.Show()
                            dlg.Refresh()
                            System.Threading.Thread.Sleep(1500)
                            dlg.Refresh()
                            dlg.Close()
                            dlg = Nothing
                        End If
                    End If
                Else

                    ' The older dialog takes its background from the rotation list, and the index
                    ' then advances with wraparound for the next start. Example: a stored 8 shows
                    ' ironpro09, becomes 9, wraps to 0, and 0 is saved below.
                    Dim dlg2012 As dlgIPROSplash2012 = New dlgIPROSplash2012()

                    dlg2012.BackgroundImage = ArrImages(imageIndex)

                    dlg2012.UltraProgressBar.Maximum = 25

                    'Lastly setting the Progress Bar to the maximum Value
                    dlg2012.UltraProgressBar.Value = 25

                    imageIndex = imageIndex + 1
                    If imageIndex >= ArrImages.Count Then imageIndex = 0

                    dlg2012.Show()

                    dlg2012.Refresh()
                    System.Threading.Thread.Sleep(1500)
                    dlg2012.Refresh()
                    dlg2012.Close()
                    dlg2012 = Nothing
                End If
                ArrImages.Clear()
                ArrImages = Nothing

                ' Runs after either branch. On the newer-dialog path the index was never advanced,
                ' so only the clamped value is written back. A failure earlier in this Try skips
                ' the save entirely.
                SaveSetting("IronPROXT-Init", "Startup", "ImageIdx", CStr(imageIndex))

            Catch ex As Exception
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Clearing each WithEvents field also detaches its Handles bindings, so no OnClick or OnUpdate
    ''' can reach this instance afterwards. The update tool check follows the clearing.
    ''' </summary>
    Public Sub DeInitSelf() Implements interop.ICApiIronCAD.IZAddinServer.DeInitSelf

        ' Put Add-In shutdown code here
        cButtonCtlogSet = Nothing
        cButtonSetMaterial = Nothing
        cButtonExpPrint = Nothing
        cButtonExplorer = Nothing
        cButtonImport = Nothing
        cButtonInsert = Nothing
        cButtonSave = Nothing
        cButtonSaveAs = Nothing
        cButtonExport = Nothing
        cButtonTitleBlock = Nothing
        cButton2D_CALRERA = Nothing
        cButtonPROActiveMgr = Nothing
        cButtonIPROCodeGen = Nothing
        cButtonIPROExternLinkMgr = Nothing
        cButtonIPROKernelMgr = Nothing
        cButtonIPROEditSMTable = Nothing
        cButtonIPROExportImg = Nothing
        cButtonIPROAddAttachment = Nothing
        cButtonIPROOpenAttachment = Nothing
        cButtonIPROSaveExtLinks = Nothing
        cButtonIPROReplaceElms = Nothing
        cButtonTalreNia = Nothing


        ' The update tool starts only when ISRunningOnCALRERA is False and EnableLiveUpdate
        ' converts to True.
        If ISRunningOnCALRERA() = False Then
            If IsLiveUpdateEnabled() = True Then
                Dim iProLUpd As New IPROLiveUpdate.IPROLUpd
                iProLUpd.StartLiveUpdate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the LiveUpdate subkey exists and EnableLiveUpdate converts to True. A
    ''' missing key falls through to the Function's default False. A missing value gives
    ''' CBool(Nothing), which is False. A value CBool cannot convert ends in the Catch with False.
    ''' </summary>
    Private Function IsLiveUpdateEnabled() As Boolean

        Try

            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\LiveUpdate", False)


            If Not regKey Is Nothing Then
                Return CBool(regKey.GetValue("EnableLiveUpdate"))
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function

    ' We check the registry of CurrentUser to know if the user wants to start the Addin first when opening ICAD
    ' The value is founded in Registry with : Currentuser->Software->Prirevo->IronPROXT->DontStartUpAddIn (0 default) (1 or -1 don't start)
    Public Function ISOkToStartIPROAddin() As Boolean
        ' Startup is allowed unless DontStartUpAddIn converts to True. When the user key is
        ' missing it is created with the value "0", and the local default 0 stays, so that run
        ' starts. A present key without the value gives Nothing, and CBool(Nothing) is False.
        Dim bIsOk As Boolean = True
        Dim regKey As Microsoft.Win32.RegistryKey
        regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        Dim bDontStartUpAddIn As Object = 0
        If regKey IsNot Nothing Then
            bDontStartUpAddIn = regKey.GetValue("DontStartUpAddIn")
        Else
            ' Software is opened writable because CreateSubKey needs write access on its parent.
            ' CreateSubKey creates both levels of the relative path in one call.
            regKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
            regKey = regKey.CreateSubKey("Prirevo\IronPROXT")
            regKey.SetValue("DontStartUpAddIn", "0")
        End If

        ' CBool accepts the stored string. "1" or "-1" give True and stop the add-in; "0" gives
        ' False and lets it start.
        If CBool(bDontStartUpAddIn) Then
            bIsOk = False
        End If

        Return bIsOk

    End Function


    ''' <summary>
    ''' Reads CALRERA_IsOnCALRERAInstalled from the user key. A missing key or value gives False,
    ''' and a value CBool cannot convert is swallowed, also giving False. InitSelf and DeInitSelf
    ''' each call this, so each sees the registry as it is at that moment.
    ''' </summary>
    Private Function ISRunningOnCALRERA() As Boolean

        Dim bIsOnCALRERA As Boolean = False
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not regKey Is Nothing Then
                bIsOnCALRERA = CBool(regKey.GetValue("CALRERA_IsOnCALRERAInstalled"))
            End If
        Catch ex As Exception
        End Try

        Return bIsOnCALRERA
    End Function

    ''' <summary>
    ''' Looks for the suffix "ICM" on NameVersion in the machine key. A missing value becomes ""
    ''' through CStr and gives False. EndsWith with a String argument is case-sensitive, so "icm"
    ''' does not match.
    ''' </summary>
    Private Function IsICMechanical() As Boolean
        Dim bRetVal As Boolean = False
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then
                Dim strNameVersion As String = CStr(regKey.GetValue("NameVersion"))
                If strNameVersion.EndsWith("ICM") Then
                    bRetVal = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return bRetVal
    End Function

    ''' <summary>
    ''' Same pattern as IsICMechanical with the suffix "PL". InitSelf and the splash code consult it
    ''' only after IsICMechanical has returned False.
    ''' </summary>
    Private Function IsICVellavik() As Boolean
        Dim bRetVal As Boolean = False
        Try
            Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regKey IsNot Nothing Then
                Dim strNameVersion As String = CStr(regKey.GetValue("NameVersion"))
                If strNameVersion.EndsWith("PL") Then
                    bRetVal = True
                    Exit Try
                End If
            End If
        Catch ex As Exception
        End Try

        Return bRetVal
    End Function

    ' for cosmetic threads
    Private Sub setThreadCosmeticToIronCADRegistry()
        ' This function is to add the GUID of Cosmeric thread to the Registry
        ' One for the local machine the other for the current user

        If m_cICapp.Type = eZAppType.Z_IRONCAD Then
            ' The whole method acts only when the host reports Z_IRONCAD as its type; any other
            ' application type skips every registry write below.
            Dim strVersion As String = ""

            Try
                ' Val reads the leading number and Int truncates it. An ApiVersion
                ' of "20.3" gives "20.0", which names the version key under Software\IronCAD.
                strVersion = CStr(Int(Val(m_cICapp.ApiVersion))) & ".0"
                ' First the Local Machine

                If strVersion <> "" Then
                    ' Writes twelve entries under the machine's new-user-settings tree. Each has a
                    ' fixed GUID subkey name, a Description and a numeric Type, and the same list
                    ' is repeated below for the current user's tree. CreateSubKey opens an
                    ' existing key or creates it, so running again just rewrites the same values.
                    Dim strPartFolder As String = "Software\\IronCAD\\New User Settings\\IronCAD " & strVersion & "\\Tool Settings\\Cosmetic Threads\\"

                    Dim strGuid As String = strPartFolder & "{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}"
                    ' Writing under LocalMachine needs write access there. If any write fails, the
                    ' Catch skips the remaining machine entries, but the separate Try below still
                    ' writes the user copy.
                    Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Bolt")
                    regKey.SetValue("Type", 1)

                    strGuid = strPartFolder & "{32DEF6DE-00BA-11D5-85CD-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Screw")
                    regKey.SetValue("Type", 2)

                    strGuid = strPartFolder & "{32DEF6E0-00BA-11D5-85CD-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_ScrewNoHead")
                    regKey.SetValue("Type", 2)

                    strGuid = strPartFolder & "{32DEF6E4-00BA-11D5-85CD-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Nut")
                    regKey.SetValue("Type", 3)

                    strGuid = strPartFolder & "{354AE0B5-5BEE-48AE-BB31-B7F65A441A34}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Grooves")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleSimple")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleCBore")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleCSink")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleCDrill")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{DE33A837-FD95-11D4-85CB-00E08110F9CF}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_BossThread")
                    regKey.SetValue("Type", 1)

                    strGuid = strPartFolder & "{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleNPT")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{3AB9A016-0B16-43c2-863C-B45E756743D7}"
                    regKey = My.Computer.Registry.LocalMachine.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Grooves")
                    regKey.SetValue("Type", 4)

                End If
            Catch ex As Exception
                ' do nothing for the moment
            End Try
            ' Kept in its own Try so the user-tree entries are written even when the machine block
            ' failed. The path differs from the machine one only by leaving out the New User
            ' Settings level.
            Try
                ' Then the Current User
                If strVersion <> "" Then
                    Dim strPartFolder As String = "Software\\IronCAD\\IronCAD " & strVersion & "\\Tool Settings\\Cosmetic Threads\\"

                    Dim strGuid As String = strPartFolder & "{32DEF6D4-00BA-11D5-85CD-00E08110F9CF}"

                    Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)
                    regKey.SetValue("Description", "IronPRO_Bolt")
                    regKey.SetValue("Type", 1)

                    strGuid = strPartFolder & "{32DEF6DE-00BA-11D5-85CD-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Screw")
                    regKey.SetValue("Type", 2)

                    strGuid = strPartFolder & "{32DEF6E0-00BA-11D5-85CD-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_ScrewNoHead")
                    regKey.SetValue("Type", 2)

                    strGuid = strPartFolder & "{32DEF6E4-00BA-11D5-85CD-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Nut")
                    regKey.SetValue("Type", 3)

                    strGuid = strPartFolder & "{354AE0B5-5BEE-48AE-BB31-B7F65A441A34}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Grooves")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D03352-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleSimple")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D03356-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleCBore")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D03358-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleCSink")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{88D0335A-D7EE-11D4-85A2-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleCDrill")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{DE33A837-FD95-11D4-85CB-00E08110F9CF}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_BossThread")
                    regKey.SetValue("Type", 1)

                    strGuid = strPartFolder & "{A29D69B1-77A0-4aa8-A174-03450CDF6BD2}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_HoleNPT")
                    regKey.SetValue("Type", 4)

                    strGuid = strPartFolder & "{3AB9A016-0B16-43c2-863C-B45E756743D7}"
                    regKey = My.Computer.Registry.CurrentUser.CreateSubKey(strGuid)

                    regKey.SetValue("Description", "IronPRO_Grooves")
                    regKey.SetValue("Type", 4)
                End If
            Catch ex As Exception
                ' do nothing for the moment
            End Try
        End If
    End Sub

#Region "Click And Update Handlers"

    ''' <summary>
    ''' Passes the whole selection as one IZArray to ApplyMaterialToSelection, not just the first
    ''' element. With no active document, no selection manager or an empty selection, nothing
    ''' happens. ZScene = ZDoc relies on an implicit interface conversion.
    ''' </summary>
    Private Sub cButtonSetMaterial_OnClick() Handles cButtonSetMaterial.OnClick

        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing

        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ' Count and Get hand back their results through the argument passed in, not as a
            ' return value.
            ZElems.Count(ZCount)


            If ZCount > 0 Then
                Dim setExtMaterial As IPROSetMaterial.SetMaterial = New IPROSetMaterial.SetMaterial()
                setExtMaterial.ApplyMaterialToSelection(ZElems)
                setExtMaterial = Nothing

            End If
        End If


    End Sub

    ''' <summary>
    ''' Disables first and relies on On Error Resume Next. A failure anywhere along the chain
    ''' therefore leaves the button disabled, for example an active document that cannot be treated
    ''' as IZSceneDoc or a missing selection manager. Only the first selected element's type is
    ''' tested.
    ''' </summary>
    Private Sub cButtonSetMaterial_OnUpdate() Handles cButtonSetMaterial.OnUpdate
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        cButtonSetMaterial.Enabled = False
        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                ZElems.Get(0, ZElem)
                If ZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or ZElem.Type = eZElementType.Z_ELEMENT_PART Or ZElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    cButtonSetMaterial.Enabled = True
                End If
            End If
        End If

        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Creates a new PROCatalogSet on every click and hands it the host application. The matching
    ''' OnUpdate sets Enabled to True on every call.
    ''' </summary>
    Private Sub cButtonCtlogSet_OnClick() Handles cButtonCtlogSet.OnClick
        Dim catalogSet As IPROCatalogSet.PROCatalogSet = New IPROCatalogSet.PROCatalogSet()
        catalogSet.StartIPROCatalogSet(m_cICapp)
        catalogSet = Nothing
    End Sub

    Private Sub cButtonCtlogSet_OnUpdate() Handles cButtonCtlogSet.OnUpdate
        cButtonCtlogSet.Enabled = True
    End Sub

    ''' <summary>
    ''' Explorer, Insert, Save and Save As each create a fresh IPROExplorer. They differ only in
    ''' which Start method they call with m_cICapp.
    ''' </summary>
    Private Sub cButtonExplorer_OnClick() Handles cButtonExplorer.OnClick
        Dim iProExp As IPROExplorer.IPROExplorer = New IPROExplorer.IPROExplorer()
        iProExp.StartIPROExplorerToOpen(m_cICapp)
    End Sub

    Private Sub cButtonExplorer_OnUpdate() Handles cButtonExplorer.OnUpdate
        cButtonExplorer.Enabled = True
    End Sub

    ''' <summary>
    ''' The export and import commands each hand the host application to their own manager object,
    ''' created anew per click.
    ''' </summary>
    Private Sub cButtonExport_OnClick() Handles cButtonExport.OnClick
        ' now with IPROExport
        Dim ExportMgr As IPROExport.IPROExport = New IPROExport.IPROExport()
        ExportMgr.StartExportManager(m_cICapp)
    End Sub

    Private Sub cButtonExport_OnUpdate() Handles cButtonExport.OnUpdate
        cButtonExport.Enabled = True
    End Sub

    Private Sub cButtonImport_OnClick() Handles cButtonImport.OnClick
        Dim ImportMgr As IPROImport.IPROImport = New IPROImport.IPROImport()
        ImportMgr.StartImportManager(m_cICapp)
    End Sub

    Private Sub cButtonImport_OnUpdate() Handles cButtonImport.OnUpdate
        cButtonImport.Enabled = True
    End Sub

    Private Sub cButtonInsert_OnClick() Handles cButtonInsert.OnClick
        Dim iProExp As IPROExplorer.IPROExplorer = New IPROExplorer.IPROExplorer()
        ' Special intall for IronPROXT Insert Button
        iProExp.StartIPROExplorerToInsert(m_cICapp)
    End Sub

    Private Sub cButtonInsert_OnUpdate() Handles cButtonInsert.OnUpdate
        cButtonInsert.Enabled = True
    End Sub

    ''' <summary>
    ''' Treats the document's Name as a file path. When a file with that name exists on disk, the
    ''' host saves in place. Otherwise the explorer opens in save mode, which is what Save As always
    ''' does. Example: a Name that names an existing file is saved directly; a Name with no matching
    ''' file opens the explorer.
    ''' </summary>
    Private Sub cButtonSave_OnClick() Handles cButtonSave.OnClick

        Dim activeDocName As String = m_cICapp.ActiveDoc.Name
        ' No Need for the PROExplorer to Save the file 
        If System.IO.File.Exists(activeDocName) Then
            m_cICapp.ActiveDoc.Save()
        Else
            Dim iProExp As IPROExplorer.IPROExplorer = New IPROExplorer.IPROExplorer()
            iProExp.StartIPROExplorerToSave(m_cICapp)
        End If
    End Sub

    Private Sub cButtonSave_OnUpdate() Handles cButtonSave.OnUpdate
        cButtonSave.Enabled = True
    End Sub

    Private Sub cButtonSaveAS_OnClick() Handles cButtonSaveAs.OnClick
        Dim iProExp As IPROExplorer.IPROExplorer = New IPROExplorer.IPROExplorer()
        iProExp.StartIPROExplorerToSave(m_cICapp)
    End Sub
    Private Sub cButtonSaveAs_OnUpdate() Handles cButtonSaveAs.OnUpdate
        cButtonSaveAs.Enabled = True
    End Sub


    ''' <summary>
    ''' Sets the wait cursor before starting the manager. Exceptions from StartApplication are
    ''' swallowed, and the cursor is not set back in this handler.
    ''' </summary>
    Private Sub cButtonPROActiveMgr_OnClick() Handles cButtonPROActiveMgr.OnClick
        Dim iProActiveMgr As IPROActiveManager.IPROActiveManager

        iProActiveMgr = New IPROActiveManager.IPROActiveManager()

        Try
            Cursor.Current = Cursors.WaitCursor
            iProActiveMgr.StartApplication(m_cICapp)
        Catch ex As Exception
        End Try

    End Sub
    Private Sub cButtonPROActiveMgr_OnUpdate() Handles cButtonPROActiveMgr.OnUpdate
        cButtonPROActiveMgr.Enabled = True
    End Sub

    ''' <summary>
    ''' Errors raised by StartAddEDOCodeGen are swallowed, so a failed start shows nothing to the
    ''' user.
    ''' </summary>
    Private Sub cButtonIPROCodeGen_OnClick() Handles cButtonIPROCodeGen.OnClick
        Dim iProCodeGen As IPROCodeGen.IPROCodeGen

        iProCodeGen = New IPROCodeGen.IPROCodeGen()
        Try
            iProCodeGen.StartAddEDOCodeGen(m_cICapp)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same rule as cButtonSetMaterial_OnUpdate: enabled only when the first selected
    ''' element is an assembly, part or sheet-metal part. The command was created enabled, but this
    ''' handler resets it to disabled whenever the rule fails.
    ''' </summary>
    Private Sub cButtonIPROCodeGen_OnUpdate() Handles cButtonIPROCodeGen.OnUpdate
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        cButtonIPROCodeGen.Enabled = False
        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                ZElems.Get(0, ZElem)
                If ZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or ZElem.Type = eZElementType.Z_ELEMENT_PART Or ZElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    cButtonIPROCodeGen.Enabled = True
                End If
            End If
        End If

        On Error GoTo 0
    End Sub

    Private Sub cButtonIPROExternLinkMgr_OnClick() Handles cButtonIPROExternLinkMgr.OnClick
        Dim extLinkMgr As IPROExtLinkMgr.ExtLinkMgr
        extLinkMgr = New IPROExtLinkMgr.ExtLinkMgr
        Try

            extLinkMgr.StartExternalLinkMgr(m_cICapp)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The external link, kernel and sheet-metal table commands ignore the selection; their
    ''' OnUpdate handlers set Enabled to True on every call.
    ''' </summary>
    Private Sub cButtonIPROExternLinkMgr_OnUpdate() Handles cButtonIPROExternLinkMgr.OnUpdate


        cButtonIPROExternLinkMgr.Enabled = True

    End Sub

    ''' <summary>
    ''' Shares the ExtLinkMgr component with the external link manager and element replacement, here
    ''' calling SaveFileToPackage; its errors are swallowed.
    ''' </summary>
    Private Sub cButtonIPROSaveExtLinks_OnClick() Handles cButtonIPROSaveExtLinks.OnClick
        Dim extLinkMgr As IPROExtLinkMgr.ExtLinkMgr
        extLinkMgr = New IPROExtLinkMgr.ExtLinkMgr
        Try

            extLinkMgr.SaveFileToPackage(m_cICapp)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enables the command when the active scene document reports at least one direct link. CType
    ''' throws for a document that is not an IZSceneDoc, and the Catch swallows it. length on the
    ''' returned Object is resolved by late binding. Enabled is set only to True here; InitSelf set
    ''' the initial False.
    ''' </summary>
    Private Sub cButtonIPROSaveExtLinks_OnUpdate() Handles cButtonIPROSaveExtLinks.OnUpdate
        Try
            Dim ZDoc As interop.ICApiIronCAD.IZDoc = m_cICapp.ActiveDoc
            Dim ZScene As interop.ICApiIronCAD.IZSceneDoc = CType(ZDoc, interop.ICApiIronCAD.IZSceneDoc)
            Dim VLinksInfo As Object = ZScene.GetDirectLinksInfo()

            If Not VLinksInfo Is Nothing Then
                If VLinksInfo.length > 0 Then
                    cButtonIPROSaveExtLinks.Enabled = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cButtonIPROKernelMgr_OnClick() Handles cButtonIPROKernelMgr.OnClick
        Dim kernelMgr As IPROKernelMgr.KernelMgr
        kernelMgr = New IPROKernelMgr.KernelMgr
        Try

            kernelMgr.StartKernelMgr(m_cICapp)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cButtonIPROKernelMgr_OnUpdate() Handles cButtonIPROKernelMgr.OnUpdate


        cButtonIPROKernelMgr.Enabled = True

    End Sub

    Private Sub cButtonIPROEditSMTable_OnClick() Handles cButtonIPROEditSMTable.OnClick
        Dim smEditTable As IPROSMFeatures.SMEditFileTable
        smEditTable = New IPROSMFeatures.SMEditFileTable
        Try

            smEditTable.StartEditSMFileTable(m_cICapp)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cButtonIPROEditSMTable_OnUpdate() Handles cButtonIPROEditSMTable.OnUpdate

        cButtonIPROEditSMTable.Enabled = True

    End Sub

    ''' <summary>
    ''' Runs StartCreate2D on a new CALRERACreate2D with the host application. It can only be
    ''' clicked where InitSelf placed it, on the scene bar and ribbon when ISRunningOnCALRERA was
    ''' True.
    ''' </summary>
    Private Sub cButton2D_CALRERA_OnClick() Handles cButton2D_CALRERA.OnClick
        Dim Create2D As PROActive.CALRERACreate2D = New PROActive.CALRERACreate2D()

        Create2D.StartCreate2D(m_cICapp)
        Create2D = Nothing

    End Sub

    Private Sub cButton2D_CALRERA_OnUpdate() Handles cButton2D_CALRERA.OnUpdate
        cButton2D_CALRERA.Enabled = True
    End Sub

    ''' <summary>
    ''' Unlike the other commands, hands the editor an object obtained through GetObject with the
    ''' application ProgID instead of m_cICapp. If nothing comes back or the lookup throws, the
    ''' editor is not started and the error is swallowed.
    ''' </summary>
    Private Sub cButtonTitleBlock_OnClick() Handles cButtonTitleBlock.OnClick
        Dim TitleBlockEditor As IPROTitleBlock.TitleBlockEditor = New IPROTitleBlock.TitleBlockEditor()
        Try
            Dim ZApp As Object = GetObject(Nothing, "IronCAD.Application")
            If ZApp Is Nothing Then Exit Try
            TitleBlockEditor.StartTitleBlockEditor(ZApp)
        Catch ex As Exception
        End Try
        TitleBlockEditor = Nothing
    End Sub

    Private Sub cButtonTitleBlock_OnUpdate() Handles cButtonTitleBlock.OnUpdate
        cButtonTitleBlock.Enabled = True
    End Sub

    ''' <summary>
    ''' Starts the image capture on a new IPROCaptureScene with the host application. This command
    ''' is placed in both the scene and the drawing environments.
    ''' </summary>
    Private Sub cButtonIPROExportImg_OnClick() Handles cButtonIPROExportImg.OnClick
        Dim IPROExportImage As IPROCaptureImage.IPROCaptureScene = New IPROCaptureImage.IPROCaptureScene()

        IPROExportImage.StartApplication(m_cICapp)
        IPROExportImage = Nothing

    End Sub

    Private Sub cButtonIPROExportImg_OnUpdate() Handles cButtonIPROExportImg.OnUpdate
        cButtonIPROExportImg.Enabled = True
    End Sub

    ''' <summary>
    ''' Acts on the first selected element of any type. The type check lives in
    ''' cButtonIPROAddAttachment_OnUpdate, which decides whether the button is enabled.
    ''' </summary>
    Private Sub cButtonIPROAddAttachment_OnClick() Handles cButtonIPROAddAttachment.OnClick
        ' Add Attachmet to the selected element
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing

        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                Dim aElt As interop.ICApiIronCAD.IZElement = Nothing

                ZElems.Get(0, aElt)

                Dim AddAttachComm As IPROAttachment.IPROAttachment = New IPROAttachment.IPROAttachment()
                AddAttachComm.CmdAddAttachmentToElement(aElt)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same first-element type rule as the material and code-generation commands. Disabled first,
    ''' so any error under Resume Next leaves it off.
    ''' </summary>
    Private Sub cButtonIPROAddAttachment_OnUpdate() Handles cButtonIPROAddAttachment.OnUpdate
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        cButtonIPROAddAttachment.Enabled = False
        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                ZElems.Get(0, ZElem)
                If ZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or ZElem.Type = eZElementType.Z_ELEMENT_PART Or ZElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    cButtonIPROAddAttachment.Enabled = True
                End If
            End If
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Looks up the first selected element the same way as the add command and passes it to
    ''' CmdOpenAttachmentDialog.
    ''' </summary>
    Private Sub cButtonIPROOpenAttachment_OnClick() Handles cButtonIPROOpenAttachment.OnClick
        ' Open the attachments of the selected element
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing

        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                Dim aElt As interop.ICApiIronCAD.IZElement = Nothing

                ZElems.Get(0, aElt)

                Dim OpenAttachComm As IPROAttachment.IPROAttachment = New IPROAttachment.IPROAttachment()
                OpenAttachComm.CmdOpenAttachmentDialog(aElt)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Besides the type rule, enabling also depends on AreThereAttachements for that element,
    ''' called on the class itself. If that call throws, Resume Next skips the assignment and the
    ''' earlier False stays.
    ''' </summary>
    Private Sub cButtonIPROOpenAttachment_OnUpdate() Handles cButtonIPROOpenAttachment.OnUpdate
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        cButtonIPROOpenAttachment.Enabled = False
        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                ZElems.Get(0, ZElem)
                If ZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or ZElem.Type = eZElementType.Z_ELEMENT_PART Or ZElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Dim aElt As Object = ZElem
                    cButtonIPROOpenAttachment.Enabled = IPROAttachment.IPROAttachment.AreThereAttachements(aElt)
                End If
            End If
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Checks the first selected element for Nothing before passing it to
    ''' ReplaceSelectedElementCMD. Failures inside that call are swallowed.
    ''' </summary>
    Private Sub cButtonIPROReplaceElms_OnClick() Handles cButtonIPROReplaceElms.OnClick
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing

        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                Dim aElt As interop.ICApiIronCAD.IZElement = Nothing

                ZElems.Get(0, aElt)
                If Not aElt Is Nothing Then
                    Dim ReplaceElem As IPROExtLinkMgr.ExtLinkMgr
                    ReplaceElem = New IPROExtLinkMgr.ExtLinkMgr
                    Try

                        ReplaceElem.ReplaceSelectedElementCMD(aElt)
                    Catch ex As Exception
                    End Try

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Accepts more element types than the other selection commands: facet and profile parts as
    ''' well as assemblies, parts and sheet-metal parts. A Try takes the place of On Error here, so
    ''' the first failure skips the rest and the earlier False stays.
    ''' </summary>
    Private Sub cButtonIPROReplaceElms_OnUpdate() Handles cButtonIPROReplaceElms.OnUpdate
        Try

            cButtonIPROReplaceElms.Enabled = False

            Dim ElemDoc As interop.ICApiIronCAD.IZDoc
            Dim ElemElem As interop.ICApiIronCAD.IZElement = Nothing
            Dim ElemCount As Long
            Dim ElemElems As interop.ICApiIronCAD.IZArray
            Dim ElemScene As interop.ICApiIronCAD.IZSceneDoc
            Dim ElemSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing

            ElemDoc = m_cICapp.ActiveDoc
            If ElemDoc IsNot Nothing Then
                ElemScene = ElemDoc
                If ElemScene IsNot Nothing Then
                    ElemSelMgr = ElemScene.SelectionMgr
                End If
            End If

            If ElemSelMgr IsNot Nothing Then
                ElemElems = ElemSelMgr.GetSelectedElementsZArray()

                ElemElems.Count(ElemCount)


                If ElemCount > 0 Then
                    ElemElems.Get(0, ElemElem)
                    If ElemElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or ElemElem.Type = eZElementType.Z_ELEMENT_FACET_PART Or ElemElem.Type = eZElementType.Z_ELEMENT_PART Or ElemElem.Type = eZElementType.Z_ELEMENT_PROFILE_PART Or ElemElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        cButtonIPROReplaceElms.Enabled = True
                    End If
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Unlike the other selection commands, passes every selected element. Dim arrEltO(ZCount)
    ''' declares an upper bound, so three selected elements give four slots with index 3 left
    ''' Nothing. The extra parentheses in the call pass the array reference by value, so the callee
    ''' cannot replace arrEltO.
    ''' </summary>
    Private Sub cButtonNumbering_OnClick() Handles cButtonTalreNia.OnClick
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing

        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            Try
                Dim aElmt As interop.ICApiIronCAD.IZElement = Nothing
                Dim aHdl As Object = 0
                Dim aElList As interop.ICApiIronCAD.IZArray = ZSelMgr.GetSelectedElementsZArray()
                aElList.Count(ZCount)

                If ZCount > 0 Then
                    Dim arrEltO(ZCount) As interop.ICApiIronCAD.IZElement
                    For index As Integer = 0 To ZCount - 1
                        aElList.Get(index, aElmt)
                        arrEltO(index) = aElmt
                    Next
                    TalreNia.TalreNia.ApplyNumberingToElements((arrEltO))
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Enabled by the same first-element type rule as the attachment commands, even though the
    ''' click handler then uses the whole selection.
    ''' </summary>
    Private Sub cButtonNumbering_OnUpdate() Handles cButtonTalreNia.OnUpdate
        Dim ZDoc As interop.ICApiIronCAD.IZDoc
        Dim ZElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim ZCount As Long
        Dim ZElems As interop.ICApiIronCAD.IZArray
        Dim ZScene As interop.ICApiIronCAD.IZSceneDoc
        Dim ZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = Nothing
        On Error Resume Next
        cButtonTalreNia.Enabled = False
        ZDoc = m_cICapp.ActiveDoc
        If ZDoc IsNot Nothing Then
            ZScene = ZDoc
            If ZScene IsNot Nothing Then
                ZSelMgr = ZScene.SelectionMgr
            End If
        End If

        If ZSelMgr IsNot Nothing Then
            ZElems = ZSelMgr.GetSelectedElementsZArray()

            ZElems.Count(ZCount)


            If ZCount > 0 Then
                ZElems.Get(0, ZElem)
                If ZElem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Or ZElem.Type = eZElementType.Z_ELEMENT_PART Or ZElem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    cButtonTalreNia.Enabled = True
                End If
            End If
        End If
        On Error GoTo 0
    End Sub
#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Walks Software and then two further subkeys one level at a time, closing each parent once
    ''' its child is open, and reads ApplDir. If any level or the value is missing, strAppFolder
    ''' stays Nothing. VB's = treats Nothing as equal to "", so the fixed fallback folder is
    ''' returned.
    ''' </summary>
    Private Function GetAppFolder() As String
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        Dim strAppFolder As String = Nothing
        If regKey IsNot Nothing Then
            Dim parentKey As Microsoft.Win32.RegistryKey = regKey
            regKey = regKey.OpenSubKey("Prirevo")
            parentKey.Close()
            If regKey IsNot Nothing Then
                parentKey = regKey
                regKey = regKey.OpenSubKey("IronPROXT")
                parentKey.Close()
                If regKey IsNot Nothing Then
                    strAppFolder = regKey.GetValue("ApplDir")
                    regKey.Close()
                End If
            End If
        End If
        If strAppFolder = "" Then strAppFolder = "C:\IronPROXT\"

        Return strAppFolder
    End Function

    ''' <summary>
    ''' Returns Nothing when the user key or ProductVersion is missing. The splash dialogs assign
    ''' the result straight to their version label.
    ''' </summary>
    Public Function GetIronPROVersion() As String
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT")
        Dim strVersion As String = Nothing
        If regKey IsNot Nothing Then
            strVersion = regKey.GetValue("ProductVersion")
        End If
        Return strVersion
    End Function

    ''' <summary>
    ''' Advances the splash progress bar by one, shows the step title and repaints. It then creates
    ''' the COM object named by strObject through CreateObject, with an empty server name meaning
    ''' the local machine, and calls InitStartUP late-bound. Creation and startup failures are both
    ''' swallowed, so a missing component only skips its own step.
    ''' </summary>
    Private Sub InitDialogOfTool(ByVal cDlg As dlgIPROSplash, _
                                    ByVal strTitle As String, _
                                        ByVal strObject As String)

        cDlg.UltraProgressBar.Value += 1
        cDlg.lblInit.Text = strTitle
        cDlg.Refresh()

        Dim ZObj As Object = Nothing
        Try
            ZObj = CreateObject(strObject, "")
        Catch ex As Exception
        End Try

        If Not ZObj Is Nothing Then
            Try
                ZObj.InitStartUP()
            Catch ex As Exception
            End Try
        End If
        ZObj = Nothing

    End Sub

    ''' <summary>
    ''' Matches Language case-insensitively through ToUpper. "de" selects the De culture, and an
    ''' unknown code such as "FR" falls back to En. An empty or missing value leaves the thread's UI
    ''' culture as it was. Only the current thread changes, so resource lookups made on this thread
    ''' follow it.
    ''' </summary>
    Public Sub setActiveLanguage()

        Dim strLanguage As String = ""
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If regKey IsNot Nothing Then
            strLanguage = CStr(regKey.GetValue("Language"))
            regKey.Close()
        End If

        If strLanguage <> "" Then
            Select Case strLanguage.ToUpper
                Case "EN"
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("En")
                Case "IT"
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("It")
                Case "DE"
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("De")
                Case "PL"
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("Pl")
                Case Else
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("En")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Uses the same mapping as setActiveLanguage but returns the culture name, and also returns
    ''' "En" for an empty or missing value. The registry key is not closed here.
    ''' </summary>
    Private Function GetActiveLanguage() As String
        Dim strLanguage As String = ""
        Dim strFinalLanguage As String = "En"
        Dim regKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If regKey IsNot Nothing Then
            strLanguage = CStr(regKey.GetValue("Language"))
        End If

        If strLanguage <> "" Then
            Select Case strLanguage.ToUpper
                Case "EN"
                    strFinalLanguage = "En"
                Case "IT"
                    strFinalLanguage = "It"
                Case "DE"
                    strFinalLanguage = "De"
                Case "PL"
                    strFinalLanguage = "Pl"
                Case Else
                    strFinalLanguage = "En"
            End Select
        Else
            'default language En
        End If

        Return strFinalLanguage
    End Function

    ''' <summary>
    ''' Decides whether to refresh the user key from the machine key. The default is to copy,
    ''' leaving folder values alone. When the user key exists with a non-empty ApplDir, equal
    ''' NameVersion values in both keys turn the copy off. ProductVersion is brought up to the
    ''' machine value either way.
    ''' </summary>
    Private Sub setUserRegisters()
        Dim bSetNameVersion As Boolean = True
        Dim bResetUndo As Boolean = False
        Try
            Dim Keyc As Microsoft.Win32.RegistryKey
            Dim Keyl As Microsoft.Win32.RegistryKey
            Keyl = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

            Keyc = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

            If Not Keyc Is Nothing Then
                Dim strDir As String = ""
                strDir = CStr(Keyc.GetValue("ApplDir"))
                If strDir <> "" Then

                    Dim strNameVersionC As String = CStr(Keyc.GetValue("NameVersion"))
                    ' Keyl is opened read-only from LocalMachine. If it is Nothing, GetValue
                    ' throws here and the first Try ends with the flags as they stand.
                    Dim strNameVersionL As String = CStr(Keyl.GetValue("NameVersion"))

                    If strNameVersionC = strNameVersionL Then
                        bSetNameVersion = False
                    End If

                    Dim strPVL As String = CStr(Keyl.GetValue("ProductVersion"))
                    Dim strPVC As String = CStr(Keyc.GetValue("ProductVersion"))
                    If strPVL <> strPVC Then
                        Keyc.SetValue("ProductVersion", strPVL)

                    End If

                    ' Dots are removed and the digits read as one number. "18.05.12" gives 180512,
                    ' below 180600, so the copy is forced back on and bResetUndo makes CopyKey
                    ' overwrite the folder values too. "18.06.00" gives 180600 and leaves both
                    ' flags unchanged.
                    strPVL = strPVL.Replace(".", "")
                    If Val(strPVL) < 180600 Then
                        bSetNameVersion = True
                        bResetUndo = True
                    End If
                End If

            End If
        Catch ex As Exception
        End Try

        Try
            ' Reopens both keys and creates the user key when it is absent, so a user without the
            ' key gets a full copy. An exception before the NameVersion comparison leaves
            ' bSetNameVersion at its initial True, so the copy is still attempted.
            If bSetNameVersion Then
                Dim Keyc As Microsoft.Win32.RegistryKey
                Dim Keyl As Microsoft.Win32.RegistryKey
                Keyl = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")

                Keyc = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\", True)

                If Keyc Is Nothing Then
                    Keyc = My.Computer.Registry.CurrentUser.OpenSubKey("Software", True)
                    Keyc = Keyc.CreateSubKey("Prirevo\IronPROXT")
                End If
                CopyKey(Keyl, Keyc, bResetUndo)
                Keyc.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for the recursive copy; bOverWriteFolder affects only the five folder-path
    ''' values.
    ''' </summary>
    Private Sub CopyKey(ByVal cSKeySource As Microsoft.Win32.RegistryKey, _
                        ByVal cSKeyDest As Microsoft.Win32.RegistryKey, _
                       ByVal bOverWriteFolder As Boolean)
        RecurseCopyKey(cSKeySource, cSKeyDest, bOverWriteFolder)
    End Sub

    ''' <summary>
    ''' Copies values first, then subkeys. The five folder-path values are overwritten only when
    ''' bOverWriteFolder is True; otherwise they are written only when the destination lacks them.
    ''' NumberingDir is only ever filled in when missing. Every other value is overwritten with the
    ''' source's data and value kind.
    ''' </summary>
    Private Sub RecurseCopyKey(ByVal cSKeySource As Microsoft.Win32.RegistryKey, _
                                ByVal cSKeyDest As Microsoft.Win32.RegistryKey, _
                                        ByVal bOverWriteFolder As Boolean)

        Dim strValueName As String, strSKeyName As String
        Dim objValSource As Object, objValDest As Object
        Dim objValKind As Microsoft.Win32.RegistryValueKind
        Dim cSkeyS As Microsoft.Win32.RegistryKey
        Dim cSkeyD As Microsoft.Win32.RegistryKey

        For Each strValueName In cSKeySource.GetValueNames()
            objValSource = cSKeySource.GetValue(strValueName)
            objValDest = cSKeyDest.GetValue(strValueName)
            objValKind = cSKeySource.GetValueKind(strValueName)

            If strValueName = "ArchDir" Or _
                strValueName = "IPROLibraryDir" Or _
                        strValueName = "MaterialDir" Or _
                            strValueName = "NormeDir" Or _
                                strValueName = "IPROUserLibraryDir" Then
                If bOverWriteFolder Then
                    cSKeyDest.SetValue(strValueName, objValSource, objValKind)
                Else
                    If objValDest Is Nothing Then
                        cSKeyDest.SetValue(strValueName, objValSource, objValKind)
                    End If
                End If
            Else
                If strValueName = "NumberingDir" Then
                    If objValDest Is Nothing Then
                        cSKeyDest.SetValue(strValueName, objValSource, objValKind)
                    End If
                Else
                    cSKeyDest.SetValue(strValueName, objValSource, objValKind)
                End If
            End If
        Next

        ' Each source subkey is opened read-only and created or opened on the destination, then
        ' copied recursively. A failure inside one subtree is caught so its siblings still copy. A
        ' failure in this key's own value loop goes up to the caller.
        For Each strSKeyName In cSKeySource.GetSubKeyNames()
            cSkeyS = cSKeySource.OpenSubKey(strSKeyName)
            cSkeyD = cSKeyDest.CreateSubKey(strSKeyName)
            Try
                RecurseCopyKey(cSkeyS, cSkeyD, bOverWriteFolder)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Runs the same copy-if-missing routine for the Prefs and Templates folders in turn.
    ''' </summary>
    Private Sub SetAppDataFolder()

        ' Syncronization of the content of the "Prefs" folder
        SetAppDataFileFolder("Prefs")
        SetAppDataFileFolder("Templates")


    End Sub
    ''' <summary>
    ''' Copies files from the install's AppData\&lt;strFolder&gt; tree into the folder named by
    ''' PrefsDir or TemplateDir in the user key. Subfolders are recreated, and a file already at the
    ''' destination is never overwritten. %APPDATA% in the registry path is replaced with the
    ''' roaming application data folder.
    ''' </summary>
    Private Sub SetAppDataFileFolder(ByVal strFolder As String)
        ' Syncronization of the content of the "Prefs" and "Templates" folder
        Dim strAppData As String = GetAppFolder()
        If Not strAppData.EndsWith("\") Then strAppData = strAppData & "\"
        strAppData = strAppData & "AppData\" & strFolder

        Dim strAppDataPrefs As String = ""
        Try
            Dim RegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            Select Case strFolder
                Case "Prefs"
                    ' A missing PrefsDir or TemplateDir makes strAppDataPrefs Nothing, and the
                    ' next string call throws into the Catch. That Nothing then compares equal to
                    ' "" below, so nothing is copied. Prefs replaces %APPDATA% only when the text
                    ' contains it; Templates calls Replace every time, which gives the same
                    ' result.
                    strAppDataPrefs = RegKey.GetValue("PrefsDir")
                    If strAppDataPrefs.Contains("%APPDATA%") Then
                        Dim strBActualFolder As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                        strAppDataPrefs = strAppDataPrefs.Replace("%APPDATA%", strBActualFolder)
                    End If
                    If Not strAppDataPrefs.EndsWith("\") Then strAppDataPrefs = strAppDataPrefs & "\"
                Case "Templates"
                    strAppDataPrefs = RegKey.GetValue("TemplateDir")
                    Dim strBActualFolder As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                    strAppDataPrefs = strAppDataPrefs.Replace("%APPDATA%", strBActualFolder)
                    If Not strAppDataPrefs.EndsWith("\") Then strAppDataPrefs = strAppDataPrefs & "\"
            End Select


        Catch ex As Exception
        End Try

        If strAppDataPrefs <> "" Then
            If strAppData <> strAppDataPrefs Then
                Try
                    If Directory.Exists(strAppData) Then
                        Dim matchesTmplt As String() = Directory.GetFiles(strAppData, "*.*", SearchOption.AllDirectories)
                        Dim SFileName As String
                        For Each SFileName In matchesTmplt
                            Try
                                Dim aFileInQ As System.IO.FileInfo = New System.IO.FileInfo(SFileName)
                                Dim strDestDir As String = strAppDataPrefs & "\" & aFileInQ.DirectoryName.Substring(strAppData.Length) & "\"
                                If Not System.IO.File.Exists(strDestDir & aFileInQ.Name) Then
                                    If Not Directory.Exists(strDestDir) Then
                                        Directory.CreateDirectory(strDestDir)
                                    End If

                                    System.IO.File.Copy(SFileName, strDestDir & aFileInQ.Name, True)
                                End If
                            Catch ex As Exception
                            End Try

                        Next
                    End If
                Catch ex As Exception
                End Try

            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the whole install AppData tree into a fixed subfolder of the roaming application data
    ''' folder, but only while that subfolder does not exist. Once it exists nothing is copied.
    ''' During the copy, existing files are overwritten.
    ''' </summary>
    Private Sub SetAppDataFolderOLD()

        ' Syncronization of the content of the "AppData" folder
        Dim strAppData As String = GetAppFolder()
        If Not strAppData.EndsWith("\") Then strAppData = strAppData & "\"
        strAppData = strAppData & "AppData"

        Dim strActualAppData As String = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
        strActualAppData = strActualAppData & "\IronPROXT"

        Try
            If Directory.Exists(strAppData) Then
                If Not Directory.Exists(strActualAppData) Then
                    Dim matchesTmplt As String() = Directory.GetFiles(strAppData, "*.*", SearchOption.AllDirectories)
                    Dim SFileName As String
                    For Each SFileName In matchesTmplt
                        Try
                            Dim aFileInQ As System.IO.FileInfo = New System.IO.FileInfo(SFileName)
                            Dim strDestDir As String = strActualAppData & "\" & aFileInQ.DirectoryName.Substring(strAppData.Length) & "\"
                            If Not Directory.Exists(strDestDir) Then
                                Directory.CreateDirectory(strDestDir)
                            End If

                            System.IO.File.Copy(SFileName, strDestDir & aFileInQ.Name, True)
                        Catch ex As Exception
                        End Try

                    Next
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Runs SetDataFileFolder for four data folders in turn. Each maps to its own user-key value
    ''' there.
    ''' </summary>
    Private Sub SetDataFileFolders()

        ' Syncronization of the content of the 4 Datafile folders
        SetDataFileFolder("Library")
        SetDataFileFolder("Materials")
        SetDataFileFolder("Norme")
        SetDataFileFolder("Arch")

    End Sub

    ''' <summary>
    ''' Works in two passes. First, every file in the install's DataFiles\&lt;strFolder&gt; tree is
    ''' copied into the user's configured folder when it is not there yet. Then the files listed in
    ''' ToOverwrite.dat are copied even over existing ones. Norme differs only in that its
    ''' destination gets an extra Norme subfolder.
    ''' </summary>
    Private Sub SetDataFileFolder(ByVal strFolder As String)

        Dim strDataFile As String = GetAppFolder()
        If Not strDataFile.EndsWith("\") Then strDataFile = strDataFile & "\"
        strDataFile = strDataFile & "DataFiles\" & strFolder

        Dim strPrefsDataFile As String = ""
        Try
            ' If the user key itself is missing, GetValue throws, strPrefsDataFile stays empty,
            ' and the whole copy is skipped.
            Dim RegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            Select Case strFolder
                Case "Library"
                    strPrefsDataFile = CStr(RegKey.GetValue("IPROLibraryDir"))
                    If Not strPrefsDataFile.EndsWith("\") Then strPrefsDataFile = strPrefsDataFile & "\"
                Case "Materials"
                    strPrefsDataFile = CStr(RegKey.GetValue("MaterialDir"))
                    If Not strPrefsDataFile.EndsWith("\") Then strPrefsDataFile = strPrefsDataFile & "\"
                Case "Norme"
                    strPrefsDataFile = CStr(RegKey.GetValue("NormeDir"))
                    If Not strPrefsDataFile.EndsWith("\") Then strPrefsDataFile = strPrefsDataFile & "\"
                    strPrefsDataFile = strPrefsDataFile & "Norme\"
                Case "Arch"
                    strPrefsDataFile = CStr(RegKey.GetValue("ArchDir"))
                    If Not strPrefsDataFile.EndsWith("\") Then strPrefsDataFile = strPrefsDataFile & "\"
            End Select
        Catch ex As Exception
        End Try

        If strPrefsDataFile <> "" Then

            Try
                If Directory.Exists(strDataFile) Then

                    Dim matchesTmplt As String() = Directory.GetFiles(strDataFile, "*.*", SearchOption.AllDirectories)
                    Dim SFileName As String
                    For Each SFileName In matchesTmplt
                        Try
                            Dim aFileInQ As System.IO.FileInfo = New System.IO.FileInfo(SFileName)
                            Dim strDestDir As String = strPrefsDataFile & "\" & aFileInQ.DirectoryName.Substring(strDataFile.Length) & "\"
                            If Not System.IO.File.Exists(strDestDir & aFileInQ.Name) Then
                                If Directory.Exists(strDestDir) = False Then
                                    System.IO.Directory.CreateDirectory(strDestDir)
                                End If
                                System.IO.File.Copy(SFileName, strDestDir & aFileInQ.Name, True)
                            End If
                        Catch ex As Exception
                        End Try

                    Next

                    ' Each line not starting with # must be a full path to a file inside
                    ' strDataFile, because its relative folder comes from cutting strDataFile's
                    ' length off its directory. A line that fails, blank ones included, is skipped
                    ' alone inside its own Try. Copies in this pass overwrite.
                    Dim ToOverwriteFile As String = strDataFile & "\ToOverwrite.dat"
                    If System.IO.File.Exists(ToOverwriteFile) Then
                        Try
                            ' Open the file to read from.
                            Dim sr As IO.StreamReader = New IO.StreamReader(ToOverwriteFile, System.Text.Encoding.Default)

                            Dim s As String

                            ' ReadLine returns Nothing at end of file, which both skips the body
                            ' and ends the Loop Until.
                            Do
                                s = sr.ReadLine()
                                If s IsNot Nothing Then
                                    If Not s.StartsWith("#") Then
                                        Try
                                            Dim aFileInQ As System.IO.FileInfo = New System.IO.FileInfo(s)
                                            Dim strDestDir As String = strPrefsDataFile & "\" & aFileInQ.DirectoryName.Substring(strDataFile.Length) & "\"
                                            If Directory.Exists(strDestDir) = False Then
                                                System.IO.Directory.CreateDirectory(strDestDir)
                                            End If
                                            System.IO.File.Copy(s, strDestDir & aFileInQ.Name, True)
                                        Catch ex As Exception
                                        End Try

                                    End If
                                End If


                            Loop Until s Is Nothing

                            ' close our file and release resources
                            sr.Close()

                            ' Renaming the list to .bak after reading makes the forced overwrite
                            ' happen once. File.Move throws if a .bak already exists; the Catch
                            ' then leaves the .dat in place, so its files are copied again on the
                            ' next start.
                            System.IO.File.Move(ToOverwriteFile, strDataFile & "\ToOverwrite.bak")


                        Catch ex As Exception
                        End Try
                    End If
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

#End Region
End Class
