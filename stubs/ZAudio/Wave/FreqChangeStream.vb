' Stand-in for ZAudio's FreqChangeStream: reads a 16-bit PCM WaveStream at Frequency times its rate
' and resamples it (linear interpolation) back to its own rate, so 2 plays twice as fast.
Namespace ZAudio.Wave

    Public Class FreqChangeStream
        Inherits WaveStream

        Private ReadOnly _source As WaveStream
        Private _frequency As Double = 1
        ' Source samples (interleaved) not yet used up; frame 0 is at the current whole position.
        Private _pending(-1) As Short
        Private _pendingFrames As Integer
        ' Fraction of the way from pending frame 0 to frame 1.
        Private _frac As Double

        Public Sub New(ByVal source As WaveStream)
            _source = source
        End Sub

        ''' <summary>
        ''' The speed factor: 1 is normal, 2 twice as fast.
        ''' </summary>
        Public Property Frequency As Double
            Get
                Return _frequency
            End Get
            Set(ByVal value As Double)
                If value > 0 Then _frequency = value
            End Set
        End Property

        Public Overrides ReadOnly Property WaveFormat As WaveFormat
            Get
                Return _source.WaveFormat
            End Get
        End Property

        Public Overrides ReadOnly Property Length As Long
            Get
                Return _source.Length
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Return _source.Position
            End Get
            Set(ByVal value As Long)
                _source.Position = value
                _pendingFrames = 0
                _frac = 0
            End Set
        End Property

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Dim ch = WaveFormat.Channels
            Dim frames = count \ (2 * ch)
            If frames = 0 Then Return 0
            Dim f = _frequency
            Dim lastPos = _frac + (frames - 1) * f
            Dim endPos = _frac + frames * f
            ' Frames needed: up to the one after the last position read, and the one the next read starts at.
            Dim need = Math.Max(CInt(Math.Floor(lastPos)) + 2, CInt(Math.Floor(endPos)) + 1)
            If Not FillPending(need, ch) Then Return 0
            For i = 0 To frames - 1
                Dim p = _frac + i * f
                Dim k = CInt(Math.Floor(p))
                Dim t = p - k
                For c = 0 To ch - 1
                    Dim v = _pending(k * ch + c) * (1 - t) + _pending((k + 1) * ch + c) * t
                    Dim s = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, Math.Round(v))))
                    Dim o = offset + (i * ch + c) * 2
                    buffer(o) = CByte(s And &HFF)
                    buffer(o + 1) = CByte((s >> 8) And &HFF)
                Next
            Next
            ' Drops the frames passed over.
            Dim used = CInt(Math.Floor(endPos))
            Array.Copy(_pending, used * ch, _pending, 0, (_pendingFrames - used) * ch)
            _pendingFrames -= used
            _frac = endPos - used
            Return frames * 2 * ch
        End Function

        ''' <summary>
        ''' Reads source frames until <paramref name="frames"/> are pending; silence past the end of
        ''' the source. Returns False if the source gave nothing and nothing is pending.
        ''' </summary>
        Private Function FillPending(ByVal frames As Integer, ByVal ch As Integer) As Boolean
            If _pending.Length < frames * ch Then ReDim Preserve _pending(frames * ch - 1)
            Dim missing = frames - _pendingFrames
            If missing <= 0 Then Return True
            Dim bytes(missing * ch * 2 - 1) As Byte
            Dim got = 0
            Do While got < bytes.Length
                Dim n = _source.Read(bytes, got, bytes.Length - got)
                If n <= 0 Then Exit Do
                got += n
            Loop
            If got = 0 AndAlso _pendingFrames = 0 Then Return False
            Array.Clear(_pending, _pendingFrames * ch, missing * ch)
            Buffer.BlockCopy(bytes, 0, _pending, _pendingFrames * ch * 2, got - got Mod 2)
            _pendingFrames = frames
            Return True
        End Function

    End Class

End Namespace
