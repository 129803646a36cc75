Imports ZMaestro.DOM
Imports ZMaestro.Playback

Partial Public Class MainForm

    ''' <summary>
    ''' What SaveProjectWork saves, and where.
    ''' </summary>
    Private Class SaveProjectArgs
        Public Filename As String
        Public Project As Project
    End Class

    ''' <summary>
    ''' What MIDIExportWork writes, and where.
    ''' </summary>
    Private Class MIDIExportArgs
        Public Filename As String
        Public Project As Project
    End Class

    ''' <summary>
    ''' The settings of a whole-project audio export, read by ExportAudioWork.
    ''' </summary>
    Private Class ExportAudioArgs
        Public Filename As String
        Public Project As Project
        Public Player As ProjectPlayer
        Public Config As ZMaestro.Codecs.AudioWriterConfig
        Public SampleRate As Integer
        Public ExtraSeconds As Double
        Public Launch As Boolean
        Public LoopingSect As Boolean
        Public Solo As Boolean
    End Class

End Class
