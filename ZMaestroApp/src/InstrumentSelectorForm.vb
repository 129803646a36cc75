''' <summary>
''' Chooses the instrument (SoundFont, bank and program) of an instrument track.
''' </summary>
Public Class InstrumentSelectorForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    ''' <summary>
    ''' The chosen program as an instrument of the General MIDI list; Nothing when there is none.
    ''' </summary>
    Public ReadOnly Property SelectedInstrument() As ZMaestro.Instrument
        Get
            Dim ins As ZMaestro.Instrument = Nothing
            ZMaestro.Instruments.Instruments.TryGetValue(insSelect.Code, ins)
            Return ins
        End Get
    End Property
End Class
