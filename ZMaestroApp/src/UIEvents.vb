Imports ZMaestro.DOM
Imports ZMaestro.Playback

''' <summary>
''' State and events shared by the editors and the main form: which control has the focus,
''' whether the project plays, and record mode.
''' </summary>
Public Module UIEvents

    Public Enum ControlFocusedEnum
        None
        TrackView
        TrackHeadingView
        RollEditor
        DrumEditor
        AudioEditor
        PartLibrary
        InstRecorder
        AudioRecorder
    End Enum

    Public Event FocusControlChanged()
    Public Event EnterRecordMode(ByVal t As Track)
    Public Event LeaveTrackRecordMode(ByVal t As Track)
    ''' <summary>
    ''' Raised with Nothing for the track: every track has left record mode.
    ''' </summary>
    Public Event LeaveAllRecordMode(ByVal t As Track)
    Public Event TipShown(ByVal tip As String, ByVal help As String)

    Private _focusedControl As ControlFocusedEnum = ControlFocusedEnum.None
    Private _isRecording As Boolean

    ''' <summary>
    ''' The player whose state IsPlaying reports: the main form's.
    ''' </summary>
    Public Player As ProjectPlayer

    ''' <summary>
    ''' Setting a different value raises FocusControlChanged.
    ''' </summary>
    Public Property FocusedControl() As ControlFocusedEnum
        Get
            Return _focusedControl
        End Get
        Set(ByVal value As ControlFocusedEnum)
            If _focusedControl <> value Then
                _focusedControl = value
                RaiseEvent FocusControlChanged()
            End If
        End Set
    End Property

    Public Function IsPlaying() As Boolean
        Return Player IsNot Nothing AndAlso Player.Playing
    End Function

    ''' <summary>
    ''' True from the first EnterRecordMode until LeaveAllRecordMode.
    ''' </summary>
    Public ReadOnly Property IsRecording() As Boolean
        Get
            Return _isRecording
        End Get
    End Property

    Public Sub RaiseEnterRecordMode(ByVal t As Track)
        _isRecording = True
        RaiseEvent EnterRecordMode(t)
    End Sub

    Public Sub RaiseLeaveTrackRecordMode(ByVal t As Track)
        RaiseEvent LeaveTrackRecordMode(t)
    End Sub

    Public Sub RaiseLeaveAllRecordMode()
        _isRecording = False
        RaiseEvent LeaveAllRecordMode(Nothing)
    End Sub

End Module
