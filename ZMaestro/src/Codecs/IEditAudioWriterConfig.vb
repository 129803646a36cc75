Namespace Codecs
''' <summary>
''' A control that edits the settings of an encoder.
''' </summary>
Public Interface IEditAudioWriterConfig
    Property Config() As AudioWriterConfig
End Interface
End Namespace
