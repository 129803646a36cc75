''' <summary>
''' Asks how many seconds of silence a new audio part holds.
''' </summary>
Public Class NewAudioSecondsDialog
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Public ReadOnly Property Seconds() As Double
        Get
            Return CDbl(numSeconds.Value)
        End Get
    End Property
End Class
