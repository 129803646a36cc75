Imports System.Drawing.Drawing2D
Imports ZMaestro
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZPixel

''' <summary>
''' The piano roll: edits the notes of one MIDI part. Keys run down the left edge, one row per
''' pitch with the highest pitch at the top, and one measure is MeasureSize pixels wide. Content
''' coordinates start the part at KeyWidth, so x = KeyWidth + note start * MeasureSize. Subclasses
''' (DrumEditor) change the rows through the overridable members below, which all drawing and
''' hit-testing go through.
''' </summary>
Public Class RollEditor

    Private _part As MIDIPart
    Private _keyWidth As Integer = 40
    Private _monitorNote As Integer = -1
    Private _isMonitoring As Boolean

    ''' <summary>
    ''' The key column, drawn by RefreshNameBit. Nothing means it is drawn again on the next paint.
    ''' </summary>
    Protected nameBit As Bitmap

    ''' <summary>
    ''' What a press of the left button started.
    ''' </summary>
    Private Enum DragModeEnum
        None
        Move
        Resize
        SelectRect
        KeyPress
    End Enum

    Private _dragMode As DragModeEnum = DragModeEnum.None
    Private _dragStart As Point
    Private _dragNote As Note
    Private _dragRect As Rectangle
    ''' <summary>
    ''' A drag saves its undo step at its first change only, so a plain click adds none.
    ''' </summary>
    Private _dragUndoSaved As Boolean

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.Opaque, True)
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The part being edited, or Nothing. Its notes start unselected.
    ''' </summary>
    Public Property Part() As MIDIPart
        Get
            Return _part
        End Get
        Set(ByVal value As MIDIPart)
            IsMonitoring = False
            _part = value
            If _part IsNot Nothing Then
                For Each n As Note In _part.Notes
                    n.Selection.IsSelected = False
                Next
            End If
            AutoResize()
            ScrollToNotes()
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The width of the key column at the left.
    ''' </summary>
    Public Property KeyWidth() As Integer
        Get
            Return _keyWidth
        End Get
        Set(ByVal value As Integer)
            _keyWidth = Math.Max(1, value)
            nameBit = Nothing
            AutoResize()
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' The pitch that sounds through the preview synthesizer, or -1 for none. Setting another pitch
    ''' stops the old one first.
    ''' </summary>
    Public Property MonitorNote() As Integer
        Get
            Return _monitorNote
        End Get
        Set(ByVal value As Integer)
            If value = _monitorNote Then Exit Property
            If _monitorNote >= 0 AndAlso CanPreview() Then StopNote(CByte(_monitorNote))
            _monitorNote = value
            If _monitorNote >= 0 AndAlso CanPreview() Then StartNote(CByte(_monitorNote), 100)
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' True while a pressed key or note sounds. Setting False silences it.
    ''' </summary>
    Public Property IsMonitoring() As Boolean
        Get
            Return _isMonitoring
        End Get
        Set(ByVal value As Boolean)
            _isMonitoring = value
            If Not value Then MonitorNote = -1
        End Set
    End Property

    ''' <summary>
    ''' The height of all rows together.
    ''' </summary>
    Public Overridable ReadOnly Property EditorHeight() As Integer
        Get
            Return GetPitches() * 10
        End Get
    End Property

    Protected ReadOnly Property RowHeight() As Integer
        Get
            Return CInt(EditorHeight / GetPitches())
        End Get
    End Property
#End Region

#Region "Overridable rows and sounds"
    Protected Overridable Function GetControlType() As UIEvents.ControlFocusedEnum
        Return UIEvents.ControlFocusedEnum.RollEditor
    End Function

    ''' <summary>
    ''' The number of rows: every MIDI pitch.
    ''' </summary>
    Protected Overridable Function GetPitches() As Integer
        Return 128
    End Function

    ''' <summary>
    ''' The pitch of the bottom row.
    ''' </summary>
    Protected Overridable Function GetFirstPitch() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' The colour of the notes, the same green as instrument parts in the arrangement.
    ''' </summary>
    Protected Overridable Function GetPartColor() As System.Drawing.Color
        Return Color.FromArgb(0, 189, 0)
    End Function

    ''' <summary>
    ''' Draws the key column: white and black keys, with the name of every C.
    ''' </summary>
    Protected Overridable Sub RefreshNameBit()
        nameBit = New Bitmap(KeyWidth, Math.Max(Height, EditorHeight), Imaging.PixelFormat.Format32bppPArgb)
        Using gr As Graphics = Graphics.FromImage(nameBit)
            Dim sf As New StringFormat(StringFormatFlags.NoWrap)
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Far
            Dim f As New Font(Font.FontFamily, Math.Max(1, RowHeight - 2), FontStyle.Regular, GraphicsUnit.Pixel)
            For i = 0 To GetPitches() - 1
                Dim pitch As Integer = i + GetFirstPitch()
                Dim y As Integer = EditorHeight - RowHeight * (i + 1)
                If IsBlackKey(pitch) Then
                    gr.FillRectangle(Brushes.White, 0, y, KeyWidth, RowHeight)
                    gr.FillPath(Brushes.Black, GraphicsUtils.GetRoundedRect(New Rectangle(-3, y, CInt(KeyWidth * 0.6), RowHeight), 2))
                Else
                    gr.FillRectangle(Brushes.White, 0, y, KeyWidth, RowHeight)
                    ' A line under B and E, where two white keys meet.
                    If pitch Mod 12 = 0 OrElse pitch Mod 12 = 5 Then gr.DrawLine(Pens.Gray, 0, y + RowHeight - 1, KeyWidth, y + RowHeight - 1)
                End If
                If pitch Mod 12 = 0 Then
                    gr.DrawString(MIDIConversion.NoteToName(pitch).Replace(" ", ""), f, Brushes.Black, New RectangleF(0, y, KeyWidth - 2, RowHeight), sf)
                End If
            Next
            gr.DrawLine(Pens.Black, KeyWidth - 1, 0, KeyWidth - 1, nameBit.Height)
        End Using
    End Sub

    ''' <summary>
    ''' Shades the rows of black keys across the whole part.
    ''' </summary>
    Protected Overridable Sub PaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As New SolidBrush(Color.FromArgb(128, GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0.3)))
        For i = 0 To GetPitches() - 1
            If IsBlackKey(i + GetFirstPitch()) Then
                e.Graphics.FillRectangle(b, New Rectangle(0, EditorHeight - RowHeight * (i + 1), Math.Max(AutoScrollMinSize.Width, Width), RowHeight))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sounds a key with the instrument of the first instrument track that holds the part, on
    ''' channel 1 of the preview synthesizer. If no track holds it, nothing plays.
    ''' </summary>
    Protected Overridable Sub StartNote(ByVal [key] As Byte, ByVal vel As Byte)
        For Each trk As Track In MainForm.Project.Tracks
            If trk.Type = TrackPartType.MIDI AndAlso trk.Parts.Contains(Me.Part) Then
                Dim miditrk As MIDITrack = CType(trk, MIDITrack)
                MainForm.FluidSynthPlayBack.OutputChannel = 1
                MainForm.FluidSynthPlayBack.Synthesizer.ProgChange(CInt(MainForm.FluidSynthPlayBack.OutputChannel), miditrk.InstrumentCode, miditrk.InstrumentBank, MainForm.Project.SoundFonts.IndexOf(miditrk.SoundFont) + 1)
                MainForm.FluidSynthPlayBack.SendMessage(ZMaestro.Playback.LowLevel.MIDIStatusMessages.NoteOn, [key], vel, 0)
                Return
            End If
        Next
    End Sub

    Protected Overridable Sub StopNote(ByVal [key] As Byte)
        MainForm.FluidSynthPlayBack.OutputChannel = 1
        MainForm.FluidSynthPlayBack.SendMessage(ZMaestro.Playback.LowLevel.MIDIStatusMessages.NoteOff, [key], 0, 0)
    End Sub
#End Region

#Region "Coordinates"
    Private Shared Function IsBlackKey(ByVal pitch As Integer) As Boolean
        Select Case pitch Mod 12
            Case 1, 3, 6, 8, 10
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' The snap step in measures, which shrinks as the editor zooms in. Example: 200 pixels per
    ''' measure gives 1/8.
    ''' </summary>
    Public Function GetIncrement() As Double
        Select Case MeasureSize
            Case Is < 20
                Return 1
            Case Is < 40
                Return 0.5
            Case Is < 150
                Return 0.25
            Case Is < 250
                Return 0.125
            Case Else
                Return 0.0625
        End Select
    End Function

    ''' <summary>
    ''' The note's rectangle in content coordinates.
    ''' </summary>
    Public Function GetNoteRect(ByVal n As Note) As Rectangle
        Return New Rectangle(CInt(KeyWidth + n.Start * MeasureSize), EditorHeight - RowHeight * (n.Pitch - GetFirstPitch() + 1), Math.Max(2, CInt(n.Length * MeasureSize)), RowHeight)
    End Function

    ''' <summary>
    ''' The pitch of the row at content y, kept within the rows.
    ''' </summary>
    Public Function GetPitchFromY(ByVal y As Integer) As Integer
        Dim row As Integer = CInt(Math.Floor((EditorHeight - 1 - y) / RowHeight))
        Return GetFirstPitch() + Math.Max(0, Math.Min(GetPitches() - 1, row))
    End Function

    ''' <summary>
    ''' The position in measures from the part start at content x, snapped down to the grid.
    ''' </summary>
    Public Function GetPositionFromX(ByVal x As Integer) As Double
        Dim inc As Double = GetIncrement()
        Return Math.Max(0, Math.Floor((x - KeyWidth) / MeasureSize / inc) * inc)
    End Function

    ''' <summary>
    ''' The topmost note at content point p, or Nothing. Notes of pitches without a row are never
    ''' hit.
    ''' </summary>
    Public Function GetNoteFromPoint(ByVal p As Point) As Note
        If Part Is Nothing Then Return Nothing
        SyncLock Part.Notes
            For i = Part.Notes.Count - 1 To 0 Step -1
                Dim n As Note = Part.Notes(i)
                If n.Pitch >= GetFirstPitch() AndAlso n.Pitch < GetFirstPitch() + GetPitches() AndAlso GetNoteRect(n).Contains(p) Then Return n
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' True when content point p lies on the last 4 pixels of the note, where a drag changes its
    ''' length.
    ''' </summary>
    Protected Function IsOnResizeEdge(ByVal n As Note, ByVal p As Point) As Boolean
        Dim r As Rectangle = GetNoteRect(n)
        Return p.X >= r.Right - Math.Min(4, r.Width \ 2)
    End Function

    ''' <summary>
    ''' A position in measures to content x, or -1 outside the part. Repeats map onto the one pass
    ''' the editor shows.
    ''' </summary>
    Public Overrides Function TransformCursor(ByVal measures As Double) As Integer
        If Part Is Nothing OrElse measures < Part.Start OrElse measures > Part.Start + Part.Length + Part.Repeats Then Return -1
        Return CInt(KeyWidth + ((measures - Part.Start) Mod Part.Length) * MeasureSize)
    End Function

    Protected Overrides Sub AutoResize()
        AutoScrollMinSize = New Size(KeyWidth + If(Part Is Nothing, 0, CInt(Part.Length * MeasureSize)), EditorHeight)
    End Sub

    ''' <summary>
    ''' Scrolls the rows so the middle of the part's notes, or middle C, is in view.
    ''' </summary>
    Private Sub ScrollToNotes()
        Dim pitch As Integer = 60
        If Part IsNot Nothing AndAlso Part.Notes.Count > 0 Then
            pitch = CInt((Part.Notes.Max(Function(n) n.Pitch) + Part.Notes.Min(Function(n) n.Pitch)) / 2)
        End If
        pitch = Math.Max(GetFirstPitch(), Math.Min(GetFirstPitch() + GetPitches() - 1, pitch))
        AutoScrollPosition = New Point(0, Math.Max(0, EditorHeight - RowHeight * (pitch - GetFirstPitch()) - Height \ 2))
    End Sub
#End Region

#Region "Painting"
    Protected Overrides Sub OnFullPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnFullPaint(e)
        AutoResize()
        e.Graphics.Clear(GalneRia.GraphiteStyle.GraphiteStyle.GetColor(-0.1))
        e.Graphics.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
        ' The clip is moved into content coordinates to match the transform.
        e = New PaintEventArgs(e.Graphics, New Rectangle(e.ClipRectangle.X - AutoScrollPosition.X, e.ClipRectangle.Y - AutoScrollPosition.Y, e.ClipRectangle.Width, e.ClipRectangle.Height))

        PaintBackground(e)

        If Part IsNot Nothing Then
            ' Grid: a strong line per measure and a faint one per snap step.
            Dim inc As Double = GetIncrement()
            Dim faint As New Pen(Color.FromArgb(60, GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0.5)))
            Dim strong As New Pen(Color.FromArgb(160, GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0.5)))
            Dim steps As Integer = CInt(Math.Ceiling(Part.Length / inc))
            For i = 0 To steps
                Dim x As Integer = CInt(KeyWidth + i * inc * MeasureSize)
                If x >= e.ClipRectangle.Left AndAlso x <= e.ClipRectangle.Right Then
                    e.Graphics.DrawLine(If(Math.Abs(i * inc - Math.Round(i * inc)) < 0.000001, strong, faint), x, 0, x, EditorHeight)
                End If
            Next

            e.Graphics.SmoothingMode = SmoothingMode.HighQuality
            Dim partColor As Color = GetPartColor()
            SyncLock Part.Notes
                For Each n As Note In Part.Notes
                    If n.Pitch < GetFirstPitch() OrElse n.Pitch >= GetFirstPitch() + GetPitches() Then Continue For
                    Dim r As Rectangle = GetNoteRect(n)
                    If Not r.IntersectsWith(e.ClipRectangle) Then Continue For
                    ' Louder notes are drawn more opaque.
                    Dim fill As Color = Color.FromArgb(95 + n.Velocity, If(n.Selection.IsSelected, ControlPaint.Light(partColor), partColor))
                    Dim path As GraphicsPath = GraphicsUtils.GetRoundedRect(r, 2)
                    e.Graphics.FillPath(New SolidBrush(fill), path)
                    e.Graphics.DrawPath(If(n.Selection.IsSelected, New Pen(Color.White, 2), New Pen(ControlPaint.Dark(partColor))), path)
                Next
            End SyncLock
            e.Graphics.SmoothingMode = SmoothingMode.None
        End If

        If _dragMode = DragModeEnum.SelectRect Then
            e.Graphics.FillRectangle(New SolidBrush(Color.FromArgb(128, GalneRia.GraphiteStyle.GraphiteStyle.TextColor)), _dragRect)
            e.Graphics.DrawRectangle(New Pen(GalneRia.GraphiteStyle.GraphiteStyle.TextColor), _dragRect)
        End If

        ' The time indicator keeps only the horizontal scroll.
        e.Graphics.ResetTransform()
        e.Graphics.TranslateTransform(AutoScrollPosition.X, 0)
        If Not UIEvents.IsPlaying Then DrawTimeIndicator(e.Graphics)

        ' The key column stays at the left edge and scrolls only vertically.
        e.Graphics.ResetTransform()
        If nameBit Is Nothing OrElse nameBit.Width <> KeyWidth OrElse nameBit.Height < Math.Max(Height, EditorHeight) Then RefreshNameBit()
        e.Graphics.DrawImageUnscaled(nameBit, 0, AutoScrollPosition.Y)
        If MonitorNote >= GetFirstPitch() AndAlso MonitorNote < GetFirstPitch() + GetPitches() Then
            ' The sounding key is highlighted.
            e.Graphics.FillRectangle(New SolidBrush(Color.FromArgb(128, GetPartColor())), 0, EditorHeight - RowHeight * (MonitorNote - GetFirstPitch() + 1) + AutoScrollPosition.Y, KeyWidth, RowHeight)
        End If

        DrawScrollIndicator(e.Graphics)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        nameBit = Nothing
        MyBase.OnResize(e)
    End Sub
#End Region

#Region "Mouse and keyboard"
    Private Function ToContent(ByVal p As Point) As Point
        Return New Point(p.X - AutoScrollPosition.X, p.Y - AutoScrollPosition.Y)
    End Function

    ''' <summary>
    ''' The preview synthesizer is used only once the main form has opened it.
    ''' </summary>
    Private Function CanPreview() As Boolean
        Return Part IsNot Nothing AndAlso MainForm.Project IsNot Nothing AndAlso MainForm.FluidSynthPlayBack.Engaged
    End Function

    Private Sub SaveUndo(ByVal name As String)
        UndoRedo.SaveUndo(MainForm.Project, name)
    End Sub

    ''' <summary>
    ''' Tells the part and the main form that the notes changed, so the arrangement redraws them.
    ''' </summary>
    Private Sub NotesChanged()
        Part.Selection.NeedsRefresh = True
        Dim f As Form = FindForm()
        If f IsNot Nothing Then f.Refresh() Else Refresh()
    End Sub

    Public Sub SelectAll()
        If Part Is Nothing Then Exit Sub
        For Each n As Note In Part.Notes
            n.Selection.IsSelected = True
        Next
        Refresh()
    End Sub

    Public Sub UnselectAll()
        If Part Is Nothing Then Exit Sub
        For Each n As Note In Part.Notes
            n.Selection.IsSelected = False
        Next
    End Sub

    Public Function GetSelectedNotes() As List(Of Note)
        If Part Is Nothing Then Return New List(Of Note)
        Return Part.Notes.Where(Function(n) n.Selection.IsSelected).ToList()
    End Function

    ''' <summary>
    ''' Removes the selected notes, as one undo step.
    ''' </summary>
    Public Sub DeleteSelection()
        If [ReadOnly] OrElse Part Is Nothing Then Exit Sub
        Dim sel As List(Of Note) = GetSelectedNotes()
        If sel.Count = 0 Then Exit Sub
        SaveUndo("Delete Note(s)")
        SyncLock Part.Notes
            For Each n As Note In sel
                Part.Notes.Remove(n)
            Next
        End SyncLock
        NotesChanged()
    End Sub

    ''' <summary>
    ''' Moves the selected notes by a time and a pitch step, as one undo step. Notes stay within
    ''' the part and the rows.
    ''' </summary>
    Public Sub MoveSelection(ByVal time As Double, ByVal pitch As Integer)
        If [ReadOnly] OrElse Part Is Nothing Then Exit Sub
        Dim sel As List(Of Note) = GetSelectedNotes()
        If sel.Count = 0 Then Exit Sub
        SaveUndo("Move Note(s)")
        For Each n As Note In sel
            n.Selection.StartingPoints = New Double() {n.Start, n.Length, n.Pitch}
        Next
        ApplyMove(sel, time, pitch)
        NotesChanged()
    End Sub

    ''' <summary>
    ''' Places each note at its starting point plus the offsets.
    ''' </summary>
    Private Sub ApplyMove(ByVal notes As List(Of Note), ByVal time As Double, ByVal pitch As Integer)
        ' The offsets are limited so the whole selection keeps its shape.
        For Each n As Note In notes
            Dim sp As Double() = n.Selection.StartingPoints
            time = Math.Max(time, -sp(0))
            time = Math.Min(time, Math.Max(0, Part.Length - sp(1) - sp(0)))
            pitch = CInt(Math.Max(pitch, GetFirstPitch() - sp(2)))
            pitch = CInt(Math.Min(pitch, GetFirstPitch() + GetPitches() - 1 - sp(2)))
        Next
        For Each n As Note In notes
            n.Start = n.Selection.StartingPoints(0) + time
            n.Pitch = CInt(n.Selection.StartingPoints(2)) + pitch
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        Focus()
        If Part Is Nothing Then Exit Sub
        Dim p As Point = ToContent(e.Location)
        _dragStart = p
        _dragUndoSaved = False

        If e.X < KeyWidth Then
            ' A key sounds while it is held.
            If e.Button = MouseButtons.Left Then
                _dragMode = DragModeEnum.KeyPress
                IsMonitoring = True
                MonitorNote = GetPitchFromY(p.Y)
            End If
            Exit Sub
        End If

        Dim n As Note = GetNoteFromPoint(p)
        Dim adding As Boolean = (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) <> Keys.None

        If e.Button = MouseButtons.Right Then
            If n IsNot Nothing AndAlso Not n.Selection.IsSelected Then
                UnselectAll()
                n.Selection.IsSelected = True
            End If
            Refresh()
            Dim anySelected As Boolean = GetSelectedNotes().Count > 0
            DeleteToolStripMenuItem.Enabled = anySelected AndAlso Not [ReadOnly]
            NotePropertiesToolStripMenuItem.Enabled = anySelected
            NoteMenu.Show(Me, e.Location)
            Exit Sub
        End If

        If e.Button <> MouseButtons.Left Then Exit Sub

        If n IsNot Nothing Then
            If adding Then
                n.Selection.IsSelected = Not n.Selection.IsSelected
            ElseIf Not n.Selection.IsSelected Then
                UnselectAll()
                n.Selection.IsSelected = True
            End If
            If n.Selection.IsSelected AndAlso Not [ReadOnly] Then
                _dragNote = n
                _dragMode = If(IsOnResizeEdge(n, p), DragModeEnum.Resize, DragModeEnum.Move)
                For Each sn As Note In GetSelectedNotes()
                    sn.Selection.StartingPoints = New Double() {sn.Start, sn.Length, sn.Pitch}
                Next
            End If
            IsMonitoring = True
            MonitorNote = n.Pitch
        ElseIf adding OrElse [ReadOnly] Then
            ' With Ctrl or Shift a drag on empty space selects the notes it covers.
            If Not adding Then UnselectAll()
            _dragMode = DragModeEnum.SelectRect
            _dragRect = New Rectangle(p, Size.Empty)
        ElseIf p.X < KeyWidth + Part.Length * MeasureSize Then
            ' A click on empty space adds a note one snap step long, and a drag sets its length.
            SaveUndo("Add Note")
            _dragUndoSaved = True
            UnselectAll()
            n = New Note(GetPositionFromX(p.X), GetIncrement(), GetPitchFromY(p.Y), 100)
            n.Length = Math.Min(n.Length, Part.Length - n.Start)
            n.Selection.IsSelected = True
            n.Selection.StartingPoints = New Double() {n.Start, n.Length, n.Pitch}
            SyncLock Part.Notes
                Part.Notes.Add(n)
            End SyncLock
            _dragNote = n
            _dragMode = DragModeEnum.Resize
            IsMonitoring = True
            MonitorNote = n.Pitch
        Else
            UnselectAll()
        End If
        Refresh()
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Part Is Nothing Then Exit Sub
        Dim p As Point = ToContent(e.Location)

        Select Case _dragMode
            Case DragModeEnum.None
                ' The cursor shows where a drag would change a note's length.
                Dim n As Note = If(e.X < KeyWidth OrElse [ReadOnly], Nothing, GetNoteFromPoint(p))
                Cursor = If(n IsNot Nothing AndAlso IsOnResizeEdge(n, p), Cursors.SizeWE, Cursors.Default)
            Case DragModeEnum.KeyPress
                MonitorNote = GetPitchFromY(p.Y)
            Case DragModeEnum.SelectRect
                _dragRect = New Rectangle(Math.Min(p.X, _dragStart.X), Math.Min(p.Y, _dragStart.Y), Math.Abs(p.X - _dragStart.X), Math.Abs(p.Y - _dragStart.Y))
                For Each n As Note In Part.Notes
                    If _dragRect.IntersectsWith(GetNoteRect(n)) Then n.Selection.IsSelected = True
                Next
                Refresh()
            Case DragModeEnum.Move, DragModeEnum.Resize
                Dim inc As Double = GetIncrement()
                Dim time As Double = Math.Round((p.X - _dragStart.X) / MeasureSize / inc) * inc
                Dim sel As List(Of Note) = GetSelectedNotes()
                If _dragMode = DragModeEnum.Move Then
                    Dim pitch As Integer = GetPitchFromY(p.Y) - GetPitchFromY(_dragStart.Y)
                    If Not ChangesFromStart(sel, time, pitch, False) Then Exit Sub
                    If Not _dragUndoSaved Then SaveUndo("Move Note(s)") : _dragUndoSaved = True
                    ApplyMove(sel, time, pitch)
                Else
                    If Not ChangesFromStart(sel, time, 0, True) Then Exit Sub
                    If Not _dragUndoSaved Then SaveUndo("Resize Note(s)") : _dragUndoSaved = True
                    For Each n As Note In sel
                        Dim sp As Double() = n.Selection.StartingPoints
                        ' At least one snap step long and never past the part's end.
                        n.Length = Math.Max(Math.Min(inc, Part.Length - n.Start), Math.Min(sp(1) + time, Part.Length - n.Start))
                    Next
                End If
                MonitorNote = _dragNote.Pitch
                Refresh()
        End Select
    End Sub

    ''' <summary>
    ''' True when the offsets would change a note from where the drag found it.
    ''' </summary>
    Private Function ChangesFromStart(ByVal notes As List(Of Note), ByVal time As Double, ByVal pitch As Integer, ByVal resize As Boolean) As Boolean
        For Each n As Note In notes
            Dim sp As Double() = n.Selection.StartingPoints
            If resize Then
                If n.Length <> Math.Max(GetIncrement(), sp(1) + time) Then Return True
            ElseIf n.Start <> sp(0) + time OrElse n.Pitch <> sp(2) + pitch Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' A drag that changed notes redraws the arrangement once, at its end.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        _dragMode = DragModeEnum.None
        _dragNote = Nothing
        IsMonitoring = False
        If _dragUndoSaved AndAlso Part IsNot Nothing Then
            _dragUndoSaved = False
            NotesChanged()
        Else
            Refresh()
        End If
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    ''' <summary>
    ''' Delete removes the selected notes. The arrows move them a snap step, or a semitone; with
    ''' Shift, up and down move an octave.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        Select Case e.KeyCode
            Case Keys.Delete, Keys.Back
                DeleteSelection()
            Case Keys.Up
                MoveSelection(0, If(e.Shift, 12, 1))
            Case Keys.Down
                MoveSelection(0, If(e.Shift, -12, -1))
            Case Keys.Left
                MoveSelection(-GetIncrement(), 0)
            Case Keys.Right
                MoveSelection(GetIncrement(), 0)
        End Select
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        MyBase.OnGotFocus(e)
        UIEvents.FocusedControl = GetControlType()
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        UIEvents.FocusedControl = UIEvents.ControlFocusedEnum.None
    End Sub
#End Region

#Region "Note menu"
    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteSelection()
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAll()
    End Sub

    ''' <summary>
    ''' Position, length and pitch are edited with the mouse; the dialog sets the velocity of the
    ''' selected notes, starting from the first one's.
    ''' </summary>
    Private Sub NotePropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotePropertiesToolStripMenuItem.Click
        Dim sel As List(Of Note) = GetSelectedNotes()
        If sel.Count = 0 Then Exit Sub
        Using dlg As New Form, num As New NumericUpDown, lbl As New Label, ok As New Button, cancel As New Button
            dlg.Text = "Note Properties"
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.MinimizeBox = False
            dlg.MaximizeBox = False
            dlg.ShowInTaskbar = False
            dlg.ClientSize = New Size(220, 80)
            lbl.Text = "&Velocity:"
            lbl.SetBounds(10, 14, 70, 20)
            num.SetBounds(90, 12, 120, 20)
            num.Minimum = 0
            num.Maximum = 127
            num.Value = sel(0).Velocity
            ok.Text = "OK"
            ok.DialogResult = DialogResult.OK
            ok.SetBounds(54, 46, 75, 23)
            ok.Enabled = Not [ReadOnly]
            cancel.Text = "Cancel"
            cancel.DialogResult = DialogResult.Cancel
            cancel.SetBounds(135, 46, 75, 23)
            dlg.Controls.AddRange(New Control() {lbl, num, ok, cancel})
            dlg.AcceptButton = ok
            dlg.CancelButton = cancel
            If dlg.ShowDialog(FindForm) = DialogResult.OK Then
                SaveUndo("Change Note Properties")
                For Each n As Note In sel
                    n.Velocity = CInt(num.Value)
                Next
                NotesChanged()
            End If
        End Using
    End Sub
#End Region

End Class
