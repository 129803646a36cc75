''' <summary>
''' Asks by how many semitones the selected parts are transposed (negative is down).
''' </summary>
Public Class TransposeForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Public ReadOnly Property Change() As Integer
        Get
            Return CInt(numChange.Value)
        End Get
    End Property
End Class
