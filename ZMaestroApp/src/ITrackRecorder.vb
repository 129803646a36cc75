''' <summary>
''' Records a Track from a start position and tempo, is advanced by position through UpdateStep, and
''' is disposable.
''' </summary>
Public Interface ITrackRecorder
    Inherits IDisposable

    Sub StartRecording(ByVal position As Double, ByVal tempo As Double)
    Sub StopRecording()

    ReadOnly Property Track As ZMaestro.DOM.Track

    Sub UpdateStep(ByVal position As Double)

End Interface
