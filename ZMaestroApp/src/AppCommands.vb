''' <summary>
''' The media-key commands of WM_APPCOMMAND (see AppCommandsInterop), with their Win32 values.
''' </summary>
Public Enum AppCommands As Integer
    APPCOMMAND_MEDIA_NEXTTRACK = 11
    APPCOMMAND_MEDIA_PREVIOUSTRACK = 12
    APPCOMMAND_MEDIA_PLAY_PAUSE = 14
    APPCOMMAND_MEDIA_PLAY = 46
    APPCOMMAND_MEDIA_PAUSE = 47
    APPCOMMAND_MEDIA_RECORD = 48
    APPCOMMAND_MEDIA_FAST_FORWARD = 49
End Enum
