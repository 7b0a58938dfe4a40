''' <summary>
''' Routes mouse and keyboard events from a SketcherCtrl to whichever drawing element is active, and
''' picks that element by hit-testing the sketcher's windows/doors, walls, cameras, lights and
''' polylines. The active element is kept as an untyped Object, and each handler branches on its
''' TypeName string before casting and forwarding the event. An element becomes active when a button
''' release that was not the end of a drag finds it under the pointer, or when a double click lands
''' on it while nothing is active. After that, button-down, move, key and double-click events go to
''' it. The drag flag set by left-button moves is read on release to tell a click from the end of a
''' drag.
''' </summary>
Public Class Selector
    ''' <summary>
    ''' Source of the element lists, the snap helper, the screen-to-model conversion and interactor
    ''' activation.
    ''' </summary>
    Private m_cSketcher As SketcherCtrl
    ''' <summary>
    ''' Dispatch compares TypeName, the runtime class name, so only the exact classes Polyline,
    ''' Wall, WinDoor, Camera and Ligth match a branch.
    ''' </summary>
    Private m_cActiveEntitySelected As Object
    ''' <summary>
    ''' True after any move with the left button held. Cleared by a move without it, or by the next
    ''' button release.
    ''' </summary>
    Private m_bOnDragging As Boolean

    Sub New(cSketcher As SketcherCtrl)
        m_cSketcher = cSketcher
    End Sub

    ''' <summary>
    ''' Only drops the reference. IsSelected flags on the elements are left as they are.
    ''' </summary>
    Sub ClearActiveSelection()
        m_cActiveEntitySelected = Nothing
    End Sub

    Function ProcessMouseDoubleClick(e As MouseEventArgs) As Boolean
        Dim cPoly As Polyline
        Dim bHandled As Boolean = False
        Dim cWall As Wall
        Dim cWinDoor As WinDoor
        Dim cCamera As Camera
        Dim cLigth As Ligth
        ' With nothing active, the double-click point is hit-tested first, so one double click can
        ' both select an element and forward the event to it.
        If m_cActiveEntitySelected Is Nothing Then
            SelectClosedElement(e.Location)
        End If

        If Me.m_cActiveEntitySelected IsNot Nothing Then
            If TypeName(m_cActiveEntitySelected) = "Polyline" Then
                cPoly = m_cActiveEntitySelected
                cPoly.ProcessMouseDoubleClick(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "Wall" Then
                cWall = m_cActiveEntitySelected
                cWall.ProcessMouseDoubleClick(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "WinDoor" Then
                cWinDoor = m_cActiveEntitySelected
                cWinDoor.ProcessMouseDoubleClick(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "Camera" Then
                cCamera = m_cActiveEntitySelected
                cCamera.ProcessMouseDoubleClick(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "Ligth" Then
                cLigth = m_cActiveEntitySelected
                cLigth.ProcessMouseDoubleClick(e)
                bHandled = True
            Else

            End If
        Else

        End If
        Return bHandled
    End Function

    Function ProcessMouseMove(e As MouseEventArgs) As Boolean
        Dim cPoly As Polyline
        Dim cWall As Wall
        Dim cCamera As Camera
        Dim cLigth As Ligth
        Dim cWinDoor As WinDoor
        Dim bHandled As Boolean = False
        ' Every MouseMove with the left button held counts as dragging, even a one-pixel move. The
        ' next release is then not treated as a click.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_bOnDragging = True
            If Me.m_cActiveEntitySelected IsNot Nothing Then
                If TypeName(m_cActiveEntitySelected) = "Polyline" Then
                    cPoly = m_cActiveEntitySelected
                    cPoly.ProcessMouseMoveOnSelection(e)
                    bHandled = True
                ElseIf TypeName(m_cActiveEntitySelected) = "Wall" Then
                    cWall = m_cActiveEntitySelected
                    cWall.ProcessMouseMoveOnSelection(e)
                    bHandled = True
                ElseIf TypeName(m_cActiveEntitySelected) = "Camera" Then
                    cCamera = m_cActiveEntitySelected
                    ' Camera, light and window/door drags switch the sketcher's interactor to the
                    ' element before forwarding. Polylines and walls are forwarded without that
                    ' switch.
                    m_cSketcher.ActivateInteractor(cCamera)
                    cCamera.ProcessMouseMoveOnSelection(e)
                    bHandled = True
                ElseIf TypeName(m_cActiveEntitySelected) = "Ligth" Then
                    cLigth = m_cActiveEntitySelected
                    m_cSketcher.ActivateInteractor(cLigth)
                    cLigth.ProcessMouseMoveOnSelection(e)

                ElseIf TypeName(m_cActiveEntitySelected) = "WinDoor" Then
                    cWinDoor = m_cActiveEntitySelected
                    m_cSketcher.ActivateInteractor(cWinDoor)
                    cWinDoor.ProcessMouseMoveOnSelection(e)
                Else
                End If
            Else

            End If
        Else
            ' A move without the left button turns snapping off and ends any drag state before
            ' returning False.
            m_cSketcher.Snap.IsActive = False
            m_bOnDragging = False
            Return False
        End If
        Return bHandled

    End Function

    Function ProcessMouseButtonDown(e As MouseEventArgs) As Boolean
        Dim cPoly As Polyline
        Dim cWall As Wall
        Dim cCamera As Camera
        Dim cLigth As Ligth
        Dim cWinDoor As WinDoor
        Dim bHandled As Boolean = False
        ' No hit-test happens here. A press with nothing active does nothing and returns False.
        If Me.m_cActiveEntitySelected IsNot Nothing Then

            If TypeName(m_cActiveEntitySelected) = "Polyline" Then
                cPoly = m_cActiveEntitySelected
                cPoly.ProcessMouseButtonDownOnSelection(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "Wall" Then
                cWall = m_cActiveEntitySelected
                ' Walls get the interactor switch on press, unlike on move.
                m_cSketcher.ActivateInteractor(cWall)
                cWall.ProcessMouseButtonDownOnSelection(e)
            ElseIf TypeName(m_cActiveEntitySelected) = "Camera" Then
                cCamera = m_cActiveEntitySelected
                m_cSketcher.ActivateInteractor(cCamera)
                cCamera.ProcessMouseButtonDownOnSelection(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "Ligth" Then
                cLigth = m_cActiveEntitySelected
                m_cSketcher.ActivateInteractor(cLigth)
                cLigth.ProcessMouseButtonDownOnSelection(e)

            ElseIf TypeName(m_cActiveEntitySelected) = "WinDoor" Then
                cWinDoor = m_cActiveEntitySelected
                m_cSketcher.ActivateInteractor(cWinDoor)
                cWinDoor.ProcessMouseButtonDownOnSelection(e)
            Else

            End If
        Else
            Return False
        End If
        Return bHandled
    End Function

    Function ProcessMouseButtonUp(e As MouseEventArgs) As Boolean
        Dim bSelect As Boolean = False
        ' After a drag the release only clears the flag and keeps the current selection.
        If Not m_bOnDragging Then
            If Control.ModifierKeys = Keys.Shift Then

            End If
            ' A click while an element is active re-marks it, activates its interactor and returns
            ' True without hit-testing. A different element can only be picked after the active
            ' one is cleared, for example through ClearActiveSelection.
            If Me.m_cActiveEntitySelected IsNot Nothing Then
                ' Late-bound calls on Object: IsSelected and ProcessMouseButtonUp are resolved at
                ' run time on the concrete element.
                m_cActiveEntitySelected.IsSelected = True

                m_cSketcher.ActivateInteractor(m_cActiveEntitySelected)

                ' Cameras are activated and marked but do not receive the release event.
                If Not TypeName(m_cActiveEntitySelected) = "Camera" Then
                    m_cActiveEntitySelected.ProcessMouseButtonUp(e)
                End If
                Return True
            End If

            If Not bSelect Then
                ' Reached only with nothing active. The sketcher's selection is cleared before the
                ' release point is hit-tested. The function still returns False even if the
                ' hit-test selects something.
                m_cSketcher.ClearSelection()
                m_cActiveEntitySelected = Nothing
            End If

            SelectClosedElement(e.Location)

        Else
            m_bOnDragging = False
        End If
        Return False

    End Function

    Function ProcessKeyDown(e As KeyEventArgs) As Boolean
        Dim cPoly As Polyline
        Dim bHandled As Boolean = False
        ' Delete removes every element whose IsSelected is set, from all five lists. Each loop
        ' runs backwards so RemoveAt never shifts an index not yet visited. For example, with
        ' three walls where indices 0 and 1 are selected, the loop removes 1, then 0, and the wall
        ' first at index 2 stays. A forward loop would skip the wall that slides into a removed
        ' slot.
        If e.KeyCode = Keys.Delete Then 'When CANC key is pressed

            Dim iIndex As Integer


            For iIndex = Me.m_cSketcher.WallList.Count - 1 To 0 Step -1
                If m_cSketcher.WallList(iIndex).IsSelected = True Then
                    Me.m_cSketcher.WallList.RemoveAt(iIndex)
                End If
            Next
            For iIndex = Me.m_cSketcher.CamerasList.Count - 1 To 0 Step -1
                If m_cSketcher.CamerasList(iIndex).IsSelected = True Then
                    Me.m_cSketcher.CamerasList.RemoveAt(iIndex)
                End If
            Next
            For iIndex = Me.m_cSketcher.LightsList.Count - 1 To 0 Step -1
                If m_cSketcher.LightsList(iIndex).IsSelected = True Then
                    Me.m_cSketcher.LightsList.RemoveAt(iIndex)
                End If
            Next
            For iIndex = Me.m_cSketcher.WinDoorsList.Count - 1 To 0 Step -1
                If m_cSketcher.WinDoorsList(iIndex).IsSelected = True Then
                    Me.m_cSketcher.WinDoorsList.RemoveAt(iIndex)
                End If
            Next
            For iIndex = Me.m_cSketcher.PolyList.Count - 1 To 0 Step -1
                If m_cSketcher.PolyList(iIndex).IsSelected = True Then
                    Me.m_cSketcher.PolyList.RemoveAt(iIndex)
                End If
            Next
            ' Repaints the control and resets the snap once the geometry has changed.
            m_cSketcher.Invalidate()
            m_cSketcher.Snap.ResetSnap()
        Else
            ' Any key other than Delete goes only to an active polyline. The snap is reset after
            ' the polyline handles the key.
            If Me.m_cActiveEntitySelected IsNot Nothing Then

                If TypeName(m_cActiveEntitySelected) = "Polyline" Then
                    cPoly = m_cActiveEntitySelected
                    cPoly.ProcessKeyDownOnSelection(e)
                    m_cSketcher.Snap.ResetSnap()
                    bHandled = True
                Else

                End If
            Else

            End If
        End If

        Return bHandled
    End Function

    ''' <summary>
    ''' Key presses go to an active window/door or wall. A wall press also resets the snap.
    ''' </summary>
    Function ProcessKeyPress(e As System.Windows.Forms.KeyPressEventArgs) As Boolean
        Dim cWinDoor As WinDoor
        Dim cWall As Wall
        Dim bHandled As Boolean = False
        If Me.m_cActiveEntitySelected IsNot Nothing Then
            If TypeName(m_cActiveEntitySelected) = "WinDoor" Then
                cWinDoor = m_cActiveEntitySelected
                cWinDoor.ProcessKeyPress(e)
                bHandled = True
            ElseIf TypeName(m_cActiveEntitySelected) = "Wall" Then
                cWall = m_cActiveEntitySelected
                cWall.ProcessKeyPress(e)
                m_cSketcher.Snap.ResetSnap()
                bHandled = True
            Else

            End If
        Else

        End If

        Return bHandled
    End Function


    ''' <summary>
    ''' Hit-test priority: windows/doors first, then walls, then cameras, lights and polylines.
    ''' Windows/doors, cameras, lights and polylines take the first match. Among walls, the nearest
    ''' one wins. Returns True once something is selected.
    ''' </summary>
    Private Function SelectClosedElement(cPoint As Point) As Boolean

        Dim bReturn As Boolean = False
        Dim cModelPosition As WW.Math.Point2D
        Dim cNearestWall As Wall = Nothing
        ' Starting distance, larger than the wall distances it is compared against, so the first
        ' wall hit always replaces it.
        Dim dDistance As Double = 9999999

        ' The proximity tests receive the screen point. Wall distances are measured in model
        ' coordinates.
        cModelPosition = m_cSketcher.ConvertVideoPoint2Model(cPoint)

        For Each cWinDoor As WinDoor In m_cSketcher.WinDoorsList

            ' Each window/door examined before the hit has its flag cleared. Those after the hit
            ' keep whatever flag they had.
            If cWinDoor.IsElementCloseToPoint(cPoint) Then
                cWinDoor.IsSelected = True
                m_cActiveEntitySelected = cWinDoor
                Return True
            Else
                cWinDoor.IsSelected = False
            End If

        Next

        For Each cWall As Wall In m_cSketcher.WallList
            If cWall.IsElementCloseToPoint(cPoint) Then

                ' Overwritten for each wall hit. The nearest wall is assigned again after the
                ' loop.
                m_cActiveEntitySelected = cWall

                ' The distance is taken to the closest point on the segment P0–P1, not to an
                ' endpoint. For example, walls hit at distances 0.4 and then 0.1 leave the second
                ' one as nearest.
                Dim cSegment As New WW.Math.Geometry.Segment2D(cWall.P0, cWall.P1)
                Dim cPoint2D As WW.Math.Point2D = cSegment.GetClosestPoint(cModelPosition)

                Dim dDist As Double = GetPointDistance(cModelPosition, cPoint2D)

                ' Strict comparison, so on equal distances the earlier wall in the list is kept.
                If dDist < dDistance Then
                    dDistance = dDist
                    cNearestWall = cWall
                End If

            End If
        Next

        ' Once any wall is hit, cameras, lights and polylines are not examined.
        If cNearestWall IsNot Nothing Then
            cNearestWall.IsSelected = True
            m_cActiveEntitySelected = cNearestWall
            Return True

        Else

            For Each cCamera As Camera In m_cSketcher.CamerasList

                If cCamera.IsElementCloseToPoint(cPoint) Then
                    cCamera.IsSelected = True
                    m_cActiveEntitySelected = cCamera
                    Return True
                Else
                    cCamera.IsSelected = False
                End If

            Next

            For Each cLigth As Ligth In m_cSketcher.LightsList

                If cLigth.IsElementCloseToPoint(cPoint) Then
                    cLigth.IsSelected = True
                    m_cActiveEntitySelected = cLigth
                    Return True
                Else
                    cLigth.IsSelected = False
                End If

            Next

            For Each cPolyline As Polyline In m_cSketcher.PolyList

                If cPolyline.IsElementCloseToPoint(cPoint) Then
                    cPolyline.IsSelected = True
                    m_cActiveEntitySelected = cPolyline
                    Return True
                Else
                    cPolyline.IsSelected = False
                End If

            Next

        End If
        ' False when nothing was hit. The active element is left unchanged in that case.
        Return bReturn

    End Function


End Class
