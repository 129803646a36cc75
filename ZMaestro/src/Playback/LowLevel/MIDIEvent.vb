Namespace Playback.LowLevel
Public Structure MIDIEvent
    Implements IComparable(Of MIDIEvent)

    Public Message As MIDIStatusMessages
    Public Data1 As Byte
    Public Data2 As Byte
    Public Data3 As Byte
    Public Position As Double

    ''' <summary>
    ''' Orders by position. At equal positions note-ons sort after every other message, so a
    ''' note-off ending where the same pitch restarts is written first.
    ''' </summary>
    Public Function CompareTo(ByVal other As MIDIEvent) As Integer Implements System.IComparable(Of MIDIEvent).CompareTo
        Dim result As Integer
        If Position = other.Position Then
            'Same time, so compare messages.
            If Message = MIDIStatusMessages.NoteOn Then
                'For note on messages, note offs must come before note ons.
                If other.Message = MIDIStatusMessages.NoteOn Then
                    'Both are note ons, so they're equal.
                    result = 0
                Else
                    'Other is note off, so this is greater.
                    result = 1
                End If
            Else
                'For all other messages, the order of occurance determines priority.
                If other.Message = MIDIStatusMessages.NoteOn Then
                    result = -1
                Else
                    ' Equal results leave the order to List.Sort, which does not keep insertion
                    ' order.
                    result = 0
                End If
            End If
        Else
            'Different time, so give proper order.
            If Position < other.Position Then
                result = -1
            Else
                result = 1
            End If
        End If
        Return result
    End Function
End Structure
End Namespace
