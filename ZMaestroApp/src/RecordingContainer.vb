' A panel that holds one recording control per audio or MIDI track and starts and stops them as a
' group. Start saves an undo point and starts each recorder at the track view's current position
' and a tempo captured once. It then runs a background thread that moves the playhead forward in
' fixed steps. That thread hands each UI update back to the control's thread and keeps looping
' while UIEvents.IsRecording holds, not while the local flag is set.
Imports ZMaestro.DOM
Imports ZMaestro.Core
Imports ZMaestro.Core.Audio

Public Class RecordingContainer
    Property Project As ZMaestro.DOM.Project
    Dim _recTempo As Double
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


    End Sub
    Dim _isRecording As Boolean

    Public ReadOnly Property IsRecording() As Boolean
        Get
            Return _isRecording
        End Get
    End Property
    ''' <summary>
    ''' Tracks whose type matches neither case get no recording control.
    ''' </summary>
    Public Overloads Sub AddTrack(t As Track)
        Select Case t.Type
            Case TrackPartType.Audio
                Me.FlowLayoutPanel1.Controls.Add(New AudioRecordingControl(t))
            Case TrackPartType.Midi, TrackPartType.MIDI
                Me.FlowLayoutPanel1.Controls.Add(New MIDIRecordingControl(t))
        End Select

    End Sub

    ''' <summary>
    ''' Removes a recording control for a track from the collection
    ''' </summary>
    ''' <param name="t">The <see cref="T:ZMaestro.DOM.Track">Track</see> associated with the recording control</param>
    Public Overloads Sub RemoveTrack(t As Track)
        ' ToList takes a snapshot, so removing a control inside the loop does not disturb the
        ' enumeration.
        For Each c As ITrackRecorder In Me.FlowLayoutPanel1.Controls.OfType(Of ITrackRecorder).ToList
            If c.Track Is t Then
                If IsRecording Then
                    c.StopRecording()
                End If
                Me.FlowLayoutPanel1.Controls.Remove(c)
                c.Dispose()

                Exit For

            End If
        Next

        ' Once the last control is gone, recording stops and every track leaves record mode.
        If Me.FlowLayoutPanel1.Controls.Count = 0 Then
            [Stop]()
            UIEvents.RaiseLeaveAllRecordMode()
        End If
    End Sub

    ''' <summary>
    ''' Starts recording all tracks in the collection.
    ''' </summary>
    Public Sub Start()
        _isRecording = True
        ' The tempo is read once here, so every recorder starts with the same value even if the
        ' project tempo changes later.
        _recTempo = Me.Project.Tempo
        ' Add UNDO memento
        UndoRedo.SaveUndo(Me.Project, "Record Part(s)")
        Try
            For Each c As ITrackRecorder In Me.FlowLayoutPanel1.Controls
                c.StartRecording(MainForm.trkView.CurrentPosition, _recTempo)
            Next
        Catch ex As Exception
            MessageBox.Show("An error occurred while starting the recording. " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            For Each c As ITrackRecorder In Me.FlowLayoutPanel1.Controls
                Try
                    c.StopRecording()
                Catch
                End Try
            Next
            _isRecording = False
            Return
        End Try

        Dim t As New Threading.Thread(AddressOf PlayheadThread)
        t.Start(MainForm.trkView.CurrentPosition)


    End Sub

    ''' <summary>
    ''' Stops recording all tracks in the collection.
    ''' </summary>
    Public Sub [Stop]()
        _isRecording = False
        For Each c As ITrackRecorder In Me.FlowLayoutPanel1.Controls
            Try
                c.StopRecording()
            Catch
            End Try
        Next

    End Sub

    ''' <summary>
    ''' pos holds the time the next step is due. Each due step pushes the position to the main form
    ''' and every recorder, then advances the position by 1/16 and pos by the matching time.
    ''' </summary>
    Private Sub PlayheadThread(startPos As Double)
        Dim startTime As Date = Now
        Dim pos As Date = Now
        Dim thisStart As Double = startPos
        Threading.Thread.CurrentThread.Name = "Z-Maestro Record Position"

        Dim tempo As Integer = Project.Tempo

        ' Controls must be touched on the UI thread, so updates go through Invoke.
        Me.Invoke(Sub() lblStart.Text = startTime.ToLongTimeString)
        Dim dif As TimeSpan
        Try
            While UIEvents.IsRecording
                dif = Now - pos
                If dif.Ticks > 0 Then
                    Me.Invoke(Sub()
                                  MainForm.SetPosition(thisStart)
                                  For Each c As ITrackRecorder In Me.FlowLayoutPanel1.Controls
                                      c.UpdateStep(thisStart)
                                  Next
                                  Dim elapsed As TimeSpan = Now - startTime
                                  ' Hours come from TotalHours, so runs longer than a day keep
                                  ' counting up.
                                  Dim s As String = String.Format("{0:00}:{1:00}:{2:00}", Math.Floor(elapsed.TotalHours), elapsed.Minutes, elapsed.Seconds)
                                  If lblTime.Text <> s Then lblTime.Text = s
                              End Sub)
                    Dim step1 As Double = 1 / 16

                    thisStart += step1

                    ' The step time is 60/tempo*1000*4*(1/16) ms, converted to ticks. At tempo 120
                    ' that is 125 ms, or 1,250,000 ticks.
                    pos += New TimeSpan(60 / tempo * 1000 * 4 * step1 * 10000)
                Else
                    Threading.Thread.Sleep(-dif.Milliseconds)
                End If
            End While
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RecordingContainer_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ' Both labels show a blank placeholder that uses the current culture's time separator.
            Dim sep As String = My.Application.UICulture.DateTimeFormat.TimeSeparator
            Dim startStr As String = "--" & sep & "--" & sep & "--"
            lblStart.Text = startStr
            lblTime.Text = startStr
        End If
    End Sub
End Class
