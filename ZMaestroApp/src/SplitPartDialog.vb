''' <summary>
''' Asks what happens to notes that cross the point where a part is split.
''' </summary>
Public Class SplitPartDialog
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    Public Enum NoteEffectEnum
        ''' <summary>The note is cut at the split point and its rest starts the new part.</summary>
        Split
        ''' <summary>The note is cut at the split point and its rest is dropped.</summary>
        Cutoff
    End Enum

    Public ReadOnly Property NoteEffect() As NoteEffectEnum
        Get
            Return If(rdoSplit.Checked, NoteEffectEnum.Split, NoteEffectEnum.Cutoff)
        End Get
    End Property
End Class
