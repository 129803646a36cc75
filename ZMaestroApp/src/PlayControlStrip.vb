''' <summary>
''' A docked transport strip that turns its button clicks into events for its host, and also works
''' as a drag handle that resizes the docked sibling next to it. MouseDown saves the screen point
''' and the sibling's size, MouseMove sets SplitPosition from the drag distance, and MouseUp raises
''' FinishDrag with the size saved at the start. The SplitPosition setter finds the sibling with
''' FindTarget, resizes it and pumps messages while mouse moves are held back, then replays the last
''' one. Edit and Library act as checkable toggles, and unchecking either one collapses the panel.
''' </summary>
Public Class PlayControlStrip
    Inherits UserControl

    ''' <summary>
    ''' Hand-shaped cursors built from resources: grabHover shows while idle and grabPressed while a
    ''' drag is in progress.
    ''' </summary>
    Private grabHover, grabPressed As Cursor
    Private _proj As ZMaestro.DOM.Project
    Private _recordMode As Boolean = False

    Public Property Project() As ZMaestro.DOM.Project
        Get
            Return _proj
        End Get
        Set(ByVal value As ZMaestro.DOM.Project)
            _proj = value
            ' Hands the new project to the tmpo child through the property getter, so tmpo gets
            ' the value that was just stored.
            Me.tmpo.Project = Project
        End Set
    End Property

    Public Property RecordMode() As Boolean
        Get
            Return _recordMode
        End Get
        Set(ByVal value As Boolean)
            _recordMode = value
            ' Only the play button's image changes. Invalidate makes it repaint at once with the
            ' record or play icon.
            If _recordMode Then
                PlayButton.Image = My.Resources.Record
            Else
                PlayButton.Image = My.Resources.Play
            End If
            Me.PlayButton.Invalidate()
        End Set
    End Property

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        ' If creating either cursor throws, the empty Catch lets construction finish and the
        ' cursors are left as they were. The loop then resets every child of the table panel to
        ' the default cursor, so the grab cursor shows only over the bare background that acts as
        ' the drag handle.
        Try
            grabHover = NativeControls.CreateCursor(My.Resources.GrabHover1, 16, 16)
            grabPressed = NativeControls.CreateCursor(My.Resources.GrabPressed1, 16, 16)
            Me.Cursor = grabHover
            Me.TableLayoutPanel1.Cursor = grabHover
            Dim c As Control
            For Each c In Me.TableLayoutPanel1.Controls
                c.Cursor = Cursors.Default
            Next
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal drgevent As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(drgevent)
        ' Refuses every drop over the strip, whatever data is dragged.
        drgevent.Effect = DragDropEffects.None
    End Sub

    Public Event PlayClicked()
    Public Event PauseClicked()
    Public Event BeginningClicked()
    Public Event SwitchToEditEvent()
    Public Event SwitchToLibraryEvent()
    Public Event LoopSectionClicked()
    Public Event ForwardStarted()
    Public Event ForwardFinished()
    Public Event ForwardClicked()
    Public Event BackwardClicked()
    Public Event SwitchToCollapsedEvent()

    ''' <summary>
    ''' Each switch raises its event before it updates the toggles, so handlers still see the
    ''' previous Checked states.
    ''' </summary>
    Public Sub SwitchToEdit()
        RaiseEvent SwitchToEditEvent()
        LibraryButton.Checked = False
        EditButton.Checked = True
    End Sub
    Public Sub SwitchToLibrary()
        RaiseEvent SwitchToLibraryEvent()
        LibraryButton.Checked = True
        EditButton.Checked = False
    End Sub
    Public Sub SwitchToCollapse()
        RaiseEvent SwitchToCollapsedEvent()
        LibraryButton.Checked = False
        EditButton.Checked = False
    End Sub
    Private Sub LibraryButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LibraryButton.Click
        ' Acts on the check state the button holds when Click fires. Unchecked collapses the panel
        ' and checked switches to library. EditButton follows the same pattern.
        If Not LibraryButton.Checked Then SwitchToCollapse() Else SwitchToLibrary()
    End Sub
    Private Sub EditButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditButton.Click
        If Not EditButton.Checked Then SwitchToCollapse() Else SwitchToEdit()
    End Sub

    Private Sub PlayButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PlayButton.Click
        RaiseEvent PlayClicked()
    End Sub

    Private Sub BeginningButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BeginningButton.Click
        RaiseEvent BeginningClicked()
    End Sub

    Private Sub LoopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoopButton.Click
        RaiseEvent LoopSectionClicked()
    End Sub

    Private Sub BackwardButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackwardButton.Click
        RaiseEvent BackwardClicked()
    End Sub

    Private Sub PlayControlStrip_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' A left double-click toggles the panel: collapsed goes to edit, and edit or library goes to
    ''' collapsed.
    ''' </summary>
    Private Sub PlayControlStrip_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick, TableLayoutPanel1.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If EditButton.Checked OrElse LibraryButton.Checked Then
                SwitchToCollapse()
            Else
                SwitchToEdit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Both the strip and its table panel can start a drag. The point is converted to screen
    ''' coordinates so that moves from either control compare on one scale. startSize is -1 when no
    ''' docked neighbour is found. Capture keeps mouse moves coming to this control even after the
    ''' pointer leaves it.
    ''' </summary>
    Private Sub PlayControlStrip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown, TableLayoutPanel1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Cursor = grabPressed
            TableLayoutPanel1.Cursor = grabPressed
            isDragging = True
            Dim ctl As Control = CType(sender, Control)
            startPoint = ctl.PointToScreen(e.Location)
            startSize = CalcSplitSize()
            startSender = ctl
            ctl.Capture = True
        End If
    End Sub

    ''' <summary>
    ''' Holds the most recent move that arrived while the SplitPosition setter was pumping messages,
    ''' so it can be replayed afterwards.
    ''' </summary>
    Private lastMove As MouseEventArgs
    Private Sub PlayControlStrip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove, TableLayoutPanel1.MouseMove
        If Not ignoreDrag Then
            ' Moves are acted on only from the control that began the drag, and only while the
            ' left button is held.
            If startSender Is sender AndAlso isDragging AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                Dim ctl As Control = CType(sender, Control)
                Select Case Dock
                    Case DockStyle.Top
                        ' Docked Top, the neighbour sits above the strip, so dragging down makes
                        ' it grow. For example, startSize 400 and a 30 px downward move give 430,
                        ' capped at the parent height minus the strip height.
                        SplitPosition = Math.Min(Parent.Height - Height, startSize + (ctl.PointToScreen(e.Location).Y - startPoint.Y))
                    Case DockStyle.Bottom
                        ' Docked Bottom, the neighbour sits below the strip, so moving up makes it
                        ' grow. With startSize 400, a pointer 30 px higher gives 430. Left and
                        ' Right docking are not handled during a drag.
                        SplitPosition = Math.Min(Parent.Height - Height, startSize + (startPoint.Y - ctl.PointToScreen(e.Location).Y))

                End Select

            End If
        Else
            ' While ignoreDrag is set, moves are stored instead of applied, so the setter is not
            ' re-entered during DoEvents.
            lastMove = e
        End If
    End Sub

    ''' <summary>
    ''' Carries the neighbour's size from the start of the drag, so a handler can compare it with
    ''' the new size or restore it.
    ''' </summary>
    Public Class FinishDragEventArgs
        Inherits EventArgs
        Public OriginalPosition As Integer

        Public Sub New(ByVal origSize As Integer)
            OriginalPosition = origSize
        End Sub
    End Class
    Public Event FinishDrag(ByVal sender As Object, ByVal e As FinishDragEventArgs)
    Private Sub PlayControlStrip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp, TableLayoutPanel1.MouseUp
        Me.Cursor = grabHover
        TableLayoutPanel1.Cursor = grabHover
        ' The cursors reset on any button release, but FinishDrag fires only if a drag was
        ' actually in progress.
        If isDragging Then RaiseEvent FinishDrag(Me, New FinishDragEventArgs(startSize))
        isDragging = False
        Dim ctl As Control = CType(sender, Control)
        ctl.Capture = False
    End Sub

    ''' <summary>
    ''' Drag state shared by the MouseDown, MouseMove and MouseUp handlers.
    ''' </summary>
    Dim isDragging As Boolean
    Dim startPoint As Point
    Dim startSize As Integer
    Dim startSender As Control

    Private Sub PlayControlStrip_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.Clear(GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0))
        ' Draws an outer line and an inner shadow line inset by one pixel.
        e.Graphics.DrawRectangle(New Pen(GalneRia.GraphiteStyle.GraphiteStyle.LineColor), New Rectangle(0, 0, Me.Width - 1, Me.Height))
        e.Graphics.DrawRectangle(New Pen(GalneRia.GraphiteStyle.GraphiteStyle.LineShadow), New Rectangle(1, 1, Me.Width - 3, Me.Height - 2))
    End Sub

    ''' <summary>
    ''' Returns the first docked sibling whose facing edge touches this strip's opposite edge. For
    ''' example, with Dock Top it is the sibling whose Bottom equals this Top. Returns Nothing if
    ''' there is no parent or no sibling matches.
    ''' </summary>
    Private Function FindTarget() As Control
        Dim ret As Control = Nothing
        Dim ctl As Control = Me.Parent
        If ctl IsNot Nothing Then
            For Each other As Control In ctl.Controls
                If other IsNot Me AndAlso other.Dock <> DockStyle.None Then
                    Select Case Dock
                        Case DockStyle.Top
                            If other.Bottom = Top Then
                                ret = other
                                Exit For
                            End If
                        Case DockStyle.Bottom
                            If other.Top = Bottom Then
                                ret = other
                                Exit For
                            End If
                        Case DockStyle.Left
                            If other.Right = Left Then
                                ret = other
                                Exit For
                            End If
                        Case DockStyle.Right
                            If other.Left = Right Then
                                ret = other
                                Exit For
                            End If
                    End Select
                End If
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The neighbour's height for Top or Bottom docking and its width for Left or Right. Returns -1
    ''' when there is no neighbour or the strip is not docked to a side.
    ''' </summary>
    Private Function CalcSplitSize() As Integer
        Dim ctl As Control = FindTarget()
        If ctl IsNot Nothing Then
            Dim rect As Rectangle = ctl.Bounds
            Select Case Dock
                Case DockStyle.Top, DockStyle.Bottom
                    Return rect.Height
                Case DockStyle.Left, DockStyle.Right
                    Return rect.Width
            End Select
        End If
        Return -1
    End Function

    Private ignoreDrag As Boolean = False

    Public Property SplitPosition() As Integer
        Get
            Return CalcSplitSize()
        End Get
        Set(ByVal value As Integer)
            Dim old As Integer = CalcSplitSize()
            ' Sizes below 290 snap to 0 and collapse the neighbour. For example, 250 becomes 0,
            ' while 290 is kept as it is.
            If value < 290 Then value = 0
            Dim ctl As Control = FindTarget()
            If ctl IsNot Nothing Then
                Dim rect As Rectangle = Bounds, orect As Rectangle = ctl.Bounds
                Select Case Dock
                    Case DockStyle.Top
                        ' Only the Height or Width set on the neighbour changes the layout. The
                        ' docking layout then moves the controls into place.
                        ctl.Height = value
                    Case DockStyle.Bottom
                        orect.Y = orect.Height - old
                        orect.Height = value
                        rect.Y = orect.Y - rect.Height
                        ctl.Height = value
                    Case DockStyle.Left
                        ctl.Width = value
                    Case DockStyle.Right
                        orect.X = orect.X + (orect.Width - old)
                        ctl.Width = value
                End Select
                lastMove = Nothing
                ' DoEvents lets the new layout paint during the drag. Moves that arrive meanwhile
                ' are only recorded. The last one is replayed through OnMouseMove, which raises
                ' MouseMove with the strip as sender, so the replay takes effect only when the
                ' drag began on the strip itself.
                ignoreDrag = True
                Application.DoEvents()
                ignoreDrag = False
                If lastMove IsNot Nothing Then OnMouseMove(lastMove)
            End If
        End Set
    End Property

    Private Sub ForwardButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ForwardButton.Click
        RaiseEvent ForwardClicked()
    End Sub
    ''' <summary>
    ''' ForwardStarted and ForwardFinished mark the start and end of a left-button press on Forward,
    ''' while Click raises ForwardClicked separately.
    ''' </summary>
    Private Sub ForwardButton_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ForwardButton.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RaiseEvent ForwardStarted()
        End If
    End Sub
    Private Sub ForwardButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ForwardButton.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            RaiseEvent ForwardFinished()
        End If
    End Sub
End Class
