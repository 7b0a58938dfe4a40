' Shows every suppressed element of the host application's active scene in a tree, and lets the
' user unsuppress, re-suppress, delete or select those elements. The host object must be assigned
' through ICApplication before the form loads, because Load calls initTreeViews, which reads
' ActiveDoc from it. initTreeViews walks the scene depth-first through PopulateTreeView and adds
' one node under a single root keyed "0" for each suppressed element; each node's key is the
' element Id and its DataKey is the element type. The button and selection handlers turn node keys
' back into elements with GetElementById, then act either on all children or only on the selected
' nodes. The window's position and size are saved to and restored from the application settings
' store between sessions.
Imports interop


Public Class dlgMgrSuppressed

    ''' <summary>
    ''' Host application reference. Every handler reaches the scene through its ActiveDoc, and
    ''' FormClosing skips all its work when this is Nothing.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Write-only, so it can be set but never read back. It must be assigned before the form is
    ''' shown, because the Load handler uses it straight away.
    ''' </summary>
    Public WriteOnly Property ICApplication() As interop.ICApiIronCAD.IZBaseApp
        Set(ByVal Value As interop.ICApiIronCAD.IZBaseApp)
            m_cIZBaseApp = Value
        End Set
    End Property

    ''' <summary>
    ''' Utils.setActiveLanguage runs before InitializeComponent, so whatever it sets is already in
    ''' place when the designer code builds the controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

    Private Sub dlgMgrSuppressed_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' GetSetting falls back to the current value, so on the first run the designer's bounds
        ' are kept. Val turns the stored string into a number and yields 0 for text that is not
        ' numeric.
        Top = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Top", Top))
        Left = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Left", Left))
        Width = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Width", Width))
        Height = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Height", Height))

        ' Pulls the window back if the saved position is off the primary screen. On a 1920 by 1080
        ' screen, a saved Left of 2500 becomes 960, and a negative Top becomes the screen's Y.
        If Me.Left > My.Computer.Screen.Bounds.Width Then Me.Left = My.Computer.Screen.Bounds.Width / 2
        If Me.Top > My.Computer.Screen.Bounds.Height Then Me.Top = My.Computer.Screen.Bounds.Height / 2
        If Me.Left < My.Computer.Screen.Bounds.X Then Me.Left = My.Computer.Screen.Bounds.X
        If Me.Top < My.Computer.Screen.Bounds.Y Then Me.Top = My.Computer.Screen.Bounds.Y


        ' The image keys and order form a fixed table used by every handler. Index 0 is the
        ' scene/root icon. For each element type, the odd index is the normal icon and the next
        ' even index is the suppressed icon: a part uses 3 when unsuppressed and 4 when
        ' suppressed.
        ImageListTree.Images.Add("0", My.Resources.TreeScene)
        ImageListTree.Images.Add("1", My.Resources.TreeAss)
        ImageListTree.Images.Add("2", My.Resources.TreeAssSupp)
        ImageListTree.Images.Add("3", My.Resources.TreePart)
        ImageListTree.Images.Add("4", My.Resources.TreePartSupp)
        ImageListTree.Images.Add("5", My.Resources.TreeSM)
        ImageListTree.Images.Add("6", My.Resources.TreeSMSupp)
        ImageListTree.Images.Add("7", My.Resources.TreeCurve3D)
        ImageListTree.Images.Add("8", My.Resources.TreeCurve3DSupp)
        ImageListTree.Images.Add("9", My.Resources.TreeFacetPart)
        ImageListTree.Images.Add("10", My.Resources.TreeFacetPartSupp)

        ' This must run after the images are added, because the root node takes image 0 and each
        ' element node takes its image by index.
        initTreeViews()

        ' The root node always exists after initTreeViews. Having no children means the scene has
        ' no suppressed element of a listed type, so the user is told and the form closes.
        If TreeSuppressed.Nodes(0).Nodes.Count = 0 Then
            System.Windows.Forms.MessageBox.Show(My.Resources.Resources.SN_NO_SUPPRESSION_FOUND, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Saves the bounds under the same keys that Load reads, then tries to hand focus back to the
    ''' host's main frame window.
    ''' </summary>
    Private Sub dlgMgrSuppressed_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If m_cIZBaseApp Is Nothing Then Return
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Top", CStr(Top))
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Left", CStr(Left))
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Width", CStr(Width))
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Height", CStr(Height))
        ' The handle comes from the host frame, and any exception from the conversion or the Win32
        ' call is ignored, so closing always completes.
        Try
            'Bring focus back to the main window
            Dim hWnd As Integer = CInt(m_cIZBaseApp.Frame.HWND)
            apiSetFocus(hWnd)
        Catch ex As System.Exception
            'somtimes the API function fails!
        End Try
    End Sub
    ''' <summary>
    ''' Removes the chosen elements from the scene. ActiveDoc is read through two interfaces: the
    ''' scene-document interface for Redraw, and the utility interface for id lookup.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZElem As interop.ICApiIronCAD.IZElement
        cIZElem = Nothing

        If TreeSuppressed.SelectedNodes Is Nothing Then Return
        If TreeSuppressed.SelectedNodes.Count = 0 Then Return

        'only children
        If TreeSuppressed.SelectedNodes(0).Key = 0 Then
            ' The loop runs backward because each removal shifts later indices. With three
            ' children it visits 2, 1, 0, so every index is still valid when reached.
            For i As Integer = TreeSuppressed.Nodes(0).Nodes.Count - 1 To 0 Step -1
                Dim child As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeSuppressed.Nodes(0).Nodes(i)
                Try
                    cIZElem = Nothing
                    ' Val converts the Id string key back into a number for the lookup. A tree
                    ' node is removed only after its element has been removed. Each element has
                    ' its own Try, so one failure leaves that node in place and the loop carries
                    ' on.
                    cIZElem = cIZSceneDocUtility.GetElementById(Val(child.Key))
                    If Not cIZElem Is Nothing Then
                        cIZElem.RemoveEx(True)
                        child.Remove()
                    End If
                Catch ex As Exception

                End Try
            Next i

            'only selected nodes
        Else
            ' Iterates the selection from the end, like the child loop above, while nodes are
            ' removed from the tree.
            For i As Long = TreeSuppressed.SelectedNodes.Count - 1 To 0 Step -1
                Try
                    cIZElem = Nothing
                    cIZElem = cIZSceneDocUtility.GetElementById(Val(TreeSuppressed.SelectedNodes(i).Key))
                    If Not cIZElem Is Nothing Then
                        cIZElem.RemoveEx(True)
                        TreeSuppressed.SelectedNodes(i).Remove()
                    End If
                Catch ex As Exception

                End Try
            Next i
        End If

        ' The scene is redrawn once, after all removals, rather than after each element.
        cIZSceneDoc.Redraw()
    End Sub
    ''' <summary>
    ''' Clears the suppressed state and switches each icon to its odd, unsuppressed index. The nodes
    ''' stay in the tree, so the same elements can be suppressed again from this dialog.
    ''' </summary>
    Private Sub btnUnSuppress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSuppress.Click
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZElem As interop.ICApiIronCAD.IZElement
        cIZElem = Nothing

        If TreeSuppressed.SelectedNodes Is Nothing Then Return
        If TreeSuppressed.SelectedNodes.Count = 0 Then Return

        'only children
        If TreeSuppressed.SelectedNodes(0).Key = 0 Then
            For i As Integer = 0 To TreeSuppressed.Nodes(0).Nodes.Count - 1
                Dim child As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeSuppressed.Nodes(0).Nodes(i)
                Try
                    cIZElem = Nothing
                    cIZElem = cIZSceneDocUtility.GetElementById(Val(child.Key))
                    If Not cIZElem Is Nothing Then
                        cIZElem.SetSuppressState(False)
                        ' DataKey holds the element type stored by PopulateTreeView, so the icon
                        ' is chosen without querying the element. A type not matched below keeps
                        ' index 0, the scene icon.
                        Dim type As Integer = child.DataKey
                        Dim index As Integer = 0
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then index = 1
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then index = 3
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then index = 5
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then index = 7
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then index = 9
                        ' Replaces the node's first image in place instead of adding another
                        ' image.
                        child.LeftImages(0) = ImageListTree.Images(index)
                    End If
                Catch ex As Exception

                End Try
            Next i

            'only selected nodes
        Else
            ' Unlike the delete loop, nodes are not removed here, so a forward loop is enough.
            For i As Long = 0 To TreeSuppressed.SelectedNodes.Count - 1
                Try
                    cIZElem = Nothing
                    cIZElem = cIZSceneDocUtility.GetElementById(Val(TreeSuppressed.SelectedNodes(i).Key))
                    If Not cIZElem Is Nothing Then
                        cIZElem.SetSuppressState(False)
                        Dim type As Integer = TreeSuppressed.SelectedNodes(i).DataKey
                        Dim index As Integer = 0
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then index = 1
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then index = 3
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then index = 5
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then index = 7
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then index = 9
                        TreeSuppressed.SelectedNodes(i).LeftImages(0) = ImageListTree.Images(index)
                    End If
                Catch ex As Exception

                End Try
            Next i
        End If

        cIZSceneDoc.Redraw()
    End Sub
    ''' <summary>
    ''' Mirror of btnUnSuppress_Click: it sets the suppressed state and uses the even, suppressed
    ''' icon indices. Sheet-metal nodes always get 6 here, because unfolded sheet metal is never
    ''' added to the tree.
    ''' </summary>
    Private Sub btnSuppress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuppress.Click
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZElem As interop.ICApiIronCAD.IZElement
        cIZElem = Nothing

        If TreeSuppressed.SelectedNodes Is Nothing Then Return
        If TreeSuppressed.SelectedNodes.Count = 0 Then Return

        'only children
        If TreeSuppressed.SelectedNodes(0).Key = 0 Then
            For i As Integer = 0 To TreeSuppressed.Nodes(0).Nodes.Count - 1
                Dim child As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeSuppressed.Nodes(0).Nodes(i)
                Try
                    cIZElem = Nothing
                    cIZElem = cIZSceneDocUtility.GetElementById(Val(child.Key))
                    If Not cIZElem Is Nothing Then
                        cIZElem.SetSuppressState(True)
                        Dim type As Integer = child.DataKey
                        Dim index As Integer = 0
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then index = 2
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then index = 4
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then index = 6
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then index = 8
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then index = 10
                        child.LeftImages(0) = ImageListTree.Images(index)
                    End If
                Catch ex As Exception

                End Try
            Next i

            'only selected nodes
        Else
            For i As Long = 0 To TreeSuppressed.SelectedNodes.Count - 1
                Try
                    cIZElem = Nothing
                    cIZElem = cIZSceneDocUtility.GetElementById(Val(TreeSuppressed.SelectedNodes(i).Key))
                    If Not cIZElem Is Nothing Then
                        cIZElem.SetSuppressState(True)
                        Dim type As Integer = TreeSuppressed.SelectedNodes(i).DataKey
                        Dim index As Integer = 0
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then index = 2
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then index = 4
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then index = 6
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then index = 8
                        If type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then index = 10
                        TreeSuppressed.SelectedNodes(i).LeftImages(0) = ImageListTree.Images(index)
                    End If
                Catch ex As Exception

                End Try
            Next i
        End If

        cIZSceneDoc.Redraw()
    End Sub
    ''' <summary>
    ''' While checked, this mirrors the tree selection into the host's selection. Unchecking does
    ''' nothing, so the host selection is left as it was.
    ''' </summary>
    Private Sub ToggleSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleSelect.CheckedChanged
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZElem As interop.ICApiIronCAD.IZElement
        cIZElem = Nothing

        If ToggleSelect.Checked Then
            ' The host selection is cleared before the early returns, so checking the box with
            ' nothing selected in the tree leaves the host with an empty selection.
            cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()

            If TreeSuppressed.SelectedNodes Is Nothing Then Return
            If TreeSuppressed.SelectedNodes.Count = 0 Then Return

            'only children
            If TreeSuppressed.SelectedNodes(0).Key = 0 Then
                For i As Integer = 0 To TreeSuppressed.Nodes(0).Nodes.Count - 1
                    Dim child As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeSuppressed.Nodes(0).Nodes(i)
                    Try
                        cIZElem = Nothing
                        cIZElem = cIZSceneDocUtility.GetElementById(Val(child.Key))
                        If Not cIZElem Is Nothing Then
                            cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)
                        End If
                    Catch ex As Exception

                    End Try
                Next i

                'only selected nodes
            Else
                For i As Long = 0 To TreeSuppressed.SelectedNodes.Count - 1
                    Try
                        cIZElem = Nothing
                        cIZElem = cIZSceneDocUtility.GetElementById(Val(TreeSuppressed.SelectedNodes(i).Key))
                        If Not cIZElem Is Nothing Then
                            cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)
                        End If
                    Catch ex As Exception

                    End Try
                Next i
            End If


            cIZSceneDoc.Redraw()
        End If

    End Sub
    ''' <summary>
    ''' Keeps the host selection in step with the tree while ToggleSelect is checked, then updates
    ''' the status label. The outer Try swallows any error, so a failed selection leaves the status
    ''' text unchanged.
    ''' </summary>
    Private Sub TreeSuppressed_AfterSelect(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeSuppressed.AfterSelect
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZElem As interop.ICApiIronCAD.IZElement
        cIZElem = Nothing

        Try
            If ToggleSelect.Checked Then
                Dim nnode As Infragistics.Win.UltraWinTree.UltraTreeNode
                nnode = e.NewSelections(0)
                cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()

                'only children
                If nnode.Key = 0 Then
                    For i As Integer = 0 To TreeSuppressed.Nodes(0).Nodes.Count - 1
                        Dim child As Infragistics.Win.UltraWinTree.UltraTreeNode = TreeSuppressed.Nodes(0).Nodes(i)
                        Try
                            cIZElem = Nothing
                            cIZElem = cIZSceneDocUtility.GetElementById(Val(child.Key))
                            If Not cIZElem Is Nothing Then
                                cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)
                            End If
                        Catch ex As Exception

                        End Try
                    Next i

                    'only selected nodes
                Else
                    ' These lookups have no per-node Try. An exception on one node skips the
                    ' remaining nodes and the status update, and control goes to the outer Catch.
                    For i As Integer = 0 To e.NewSelections.Count - 1
                        nnode = e.NewSelections(i)
                        cIZElem = Nothing
                        cIZElem = cIZSceneDocUtility.GetElementById(Val(nnode.Key))
                        If Not cIZElem Is Nothing Then
                            cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZElem, True)
                        End If
                    Next i
                End If
            End If

            ' Three selected nodes show SN_SELECTED followed by "3". Selecting the root alone
            ' shows the number of child nodes instead.
            If e.NewSelections.Count > 1 Then
                StatusLabel.Text = My.Resources.SN_SELECTED & CStr(e.NewSelections.Count)
            Else
                If e.NewSelections(0).Key = 0 Then
                    StatusLabel.Text = My.Resources.SN_SELECTED & CStr(TreeSuppressed.Nodes(0).Nodes.Count)
                    Return
                End If
                ' For a single element node, the label shows the element's full path from
                ' GetPathName.
                cIZElem = cIZSceneDocUtility.GetElementById(Val(e.NewSelections(0).Key))
                If Not cIZElem Is Nothing Then
                    StatusLabel.Text = GetPathName(cIZElem)
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the tree from scratch: it clears it, adds the expanded root with the scene icon,
    ''' then visits each top-level child of the scene. The document tracks the position between
    ''' GetFirstChild and GetNextChild, so these calls follow that order.
    ''' </summary>
    Private Sub initTreeViews()

        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc

        Dim cIZElem As interop.ICApiIronCAD.IZElement
        TreeSuppressed.Nodes.Clear()
        Dim rootnode As Infragistics.Win.UltraWinTree.UltraTreeNode
        rootnode = TreeSuppressed.Nodes.Add("0", My.Resources.Resources.SN_SUPPRESSED_ELMS)
        rootnode.Expanded = True
        rootnode.LeftImages.Add(ImageListTree.Images(0))


        cIZElem = cIZSceneDoc.GetFirstChild()
        While Not cIZElem Is Nothing
            PopulateTreeView(cIZElem)
            cIZElem = cIZSceneDoc.GetNextChild()
        End While
    End Sub

    ''' <summary>
    ''' Recursive, depth-first. A node is added only for a suppressed element whose type maps to a
    ''' nonzero image index, so other types are skipped but still searched for children.
    ''' </summary>
    Private Sub PopulateTreeView(ByVal cIZelem As interop.ICApiIronCAD.IZElement)
        If Not cIZelem Is Nothing Then

            Dim ElemName As String = cIZelem.Name
            Dim issuppressed As Boolean = cIZelem.GetStateStatus(interop.ICApiIronCAD.eZElementState.Z_SUPPRESSED)
            Dim ishidden As Boolean = cIZelem.GetStateStatus(interop.ICApiIronCAD.eZElementState.Z_HIDDEN)
            Dim ElemId As Long = cIZelem.Id

            Dim imgIndex As Integer = 0
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then imgIndex = 2
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then imgIndex = 4
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                imgIndex = 6
                ' The element is converted to the sheet-metal interface to read IsFolded. An
                ' unfolded sheet-metal part resets the index to 0 and so never gets a node.
                Dim mycSM As interop.ICApiIronCAD.IZSheetMetalPart = cIZelem
                If mycSM.IsFolded = False Then imgIndex = 0
            End If
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then imgIndex = 8
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then imgIndex = 10


            ' A suppressed part with Id 57 becomes a node keyed "57", with image 4 and DataKey set
            ' to the part type. The index is also kept in the image collection's Tag.
            If imgIndex > 0 And issuppressed Then
                Dim n As Infragistics.Win.UltraWinTree.UltraTreeNode
                n = TreeSuppressed.Nodes(0).Nodes.Add(ElemId.ToString, ElemName)
                n.LeftImages.Add(ImageListTree.Images(imgIndex))
                n.LeftImages.Tag = imgIndex
                n.DataKey = cIZelem.Type

            End If

            ' Children of an assembly are visited whether or not the assembly itself is
            ' suppressed. Nested suppressed elements therefore all appear flat, directly under the
            ' root.
            If cIZelem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                Dim c As interop.ICApiIronCAD.IZElement = cIZelem.GetFirstChild()
                While Not c Is Nothing
                    PopulateTreeView(c)
                    c = cIZelem.GetNextChild()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepends each ancestor's name with a backslash until GetParent returns Nothing. A part
    ''' "Bolt" inside "Sub" inside "Top" gives "Top\Sub\Bolt". If an exception occurs, the path
    ''' built so far is returned.
    ''' </summary>
    Private Function GetPathName(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As String
        Dim sPath As String = cIZElement.Name
        Dim elem As interop.ICApiIronCAD.IZElement
        Try
            elem = cIZElement
            Do
                elem = elem.GetParent
                If Not elem Is Nothing Then sPath = elem.Name & "\" & sPath Else Exit Do
            Loop While Not elem Is Nothing

        Catch ex As Exception

        End Try
        Return sPath
    End Function


    ''' <summary>
    ''' Win32 SetFocus, taking the window handle as a 32-bit Integer. Its return value is not used
    ''' by FormClosing.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer


End Class
