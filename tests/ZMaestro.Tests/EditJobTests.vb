Imports System.Reflection
Imports Xunit
Imports ZMaestro.Core
Imports ZMaestro.DOM
Imports ZMaestroApp

''' <summary>
''' Track jobs of the track headings and the live effects dialog (003), each through the program's
''' own classes, checked together with the undo step it leaves, where it leaves one.
''' </summary>
Public Class EditJobTests

    ''' <summary>
    ''' Reaches the protected mouse and paint handlers of the track headings.
    ''' </summary>
    Private Class TestHeading
        Inherits TrackHeadingView
        Public Sub Press(ByVal x As Integer, ByVal y As Integer, Optional ByVal moveTo As Integer = -1)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            If moveTo >= 0 Then OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, moveTo, y, 0))
            OnMouseClick(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
        ''' <summary>
        ''' Painting lays the track rows out, as the hit-testing needs.
        ''' </summary>
        Public Sub PaintNow()
            Using b As New Bitmap(Width, Height), g As Graphics = Graphics.FromImage(b)
                OnPaint(New PaintEventArgs(g, ClientRectangle))
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Headings of one instrument track, whose row starts 25 pixels down, shown on a form.
    ''' </summary>
    Private Shared Function NewHeadings(ByRef form As Form) As TestHeading
        Dim proj As New Project
        proj.Tracks.Add(New MIDITrack With {.Name = "Piano", .Volume = 20})
        form = New Form With {.Size = New Size(400, 300)}
        Dim th As New TestHeading With {.Dock = DockStyle.Fill}
        form.Controls.Add(th)
        form.Show()
        th.Project = proj
        th.TrackStart = 25
        UndoRedo.InitUndo()
        UndoRedo.ClearUndos()
        Return th
    End Function

    ''' <summary>
    ''' E9: with the mixer open, a drag along a track's volume slider sets its volume, and the
    ''' whole drag is one undo step.
    ''' </summary>
    <Fact>
    Public Sub MixerSliderDragSetsTheVolumeAsOneUndoStep()
        Dim f As Form = Nothing
        Dim th = NewHeadings(f)
        Try
            th.ShowMixer = True
            th.PaintNow()
            ' The volume slider runs 120 pixels from x 197, in the row's upper half.
            th.Press(227, 39, 287)
            Dim t As Track = th.Project.Tracks(0)
            Assert.Equal(75, t.Volume, 0)
            Assert.Equal({"Change Track Volume"}, UndoRedo.Undos.Select(Function(u) u.Name).ToArray())
            Assert.Equal(20, UndoRedo.Undo(th.Project).Tracks(0).Volume, 0)
        Finally
            UndoRedo.Exit()
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' E4: a click on a track's title opens a text box; Enter renames the track.
    ''' </summary>
    <Fact>
    Public Sub TitleBoxRenamesTheTrack()
        Dim f As Form = Nothing
        Dim th = NewHeadings(f)
        Try
            th.PaintNow()
            th.Press(60, 30)
            Dim box As TextBox = th.Controls.OfType(Of TextBox).Single()
            Assert.True(box.Visible)
            box.Text = "Keys"
            GetType(TrackHeadingView).GetMethod("txtEdit_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(th, New Object() {box, New KeyEventArgs(Keys.Enter)})
            Assert.Equal("Keys", th.Project.Tracks(0).Name)
        Finally
            UndoRedo.Exit()
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' E8: a live effect added in the dialog stays on the track through an undo snapshot taken
    ''' after the dialog has closed.
    ''' </summary>
    <Fact>
    Public Sub LiveEffectAddedInTheDialogSurvivesUndo()
        Dim proj As New Project
        Dim track As New AudioTrack With {.Name = "Vocals"}
        proj.Tracks.Add(track)
        Using dlg As New AudioEffectsForm
            dlg.Track = track
            dlg.Show()
            CType(dlg.Controls.Find("btnAdd", True).Single(), Button).PerformClick()
            dlg.Hide()
        End Using
        UndoRedo.InitUndo()
        UndoRedo.ClearUndos()
        Try
            UndoRedo.SaveUndo(proj, "Delete Track")
            proj.Tracks.Clear()
            Dim undone = CType(UndoRedo.Undo(proj).Tracks.Single(), AudioTrack)
            Assert.IsType(track.LiveEffects.Single().GetType(), undone.LiveEffects.Single())
        Finally
            UndoRedo.Exit()
        End Try
    End Sub

End Class
