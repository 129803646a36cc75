' Renders the drum part editor, with one fixed-height row per drum instrument. It draws a labelled
' key for each row into a bitmap, shades alternate rows, and plays notes through the shared
' synthesizer. EditorHeight, GetPitches and GetFirstPitch together fix the row layout. StartNote
' and StopNote look up the owning drum track on every call instead of caching it.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports ZPixel

Public Class DrumEditor

    Public Sub New()
        InitializeComponent()

        Me.NotePropertiesToolStripMenuItem.Visible = False
        Me.ToolStripSeparator1.Visible = False
    End Sub

    Public Overrides ReadOnly Property EditorHeight() As Integer
        Get
            ' Each drum row is 12 pixels high, so 47 drums give 564 pixels. The row height used
            ' below, EditorHeight / GetPitches, therefore always comes back as exactly 12.
            Return Me.GetPitches * 12
        End Get
    End Property

    Protected Overrides Function GetControlType() As UIEvents.ControlFocusedEnum
        Return UIEvents.ControlFocusedEnum.DrumEditor
    End Function

    Protected Overrides Function GetPitches() As Integer
        Return ZMaestro.Instruments.Drums.Count
    End Function

    Protected Overrides Function GetPartColor() As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(255, 0, 0)
    End Function

    Protected Overrides Sub RefreshNameBit()
        ' The label bitmap is at least as tall as the control, so it still fills the view when the
        ' rows are shorter than the control.
        Me.nameBit = New Bitmap(Me.KeyWidth, Math.Max(Me.Height, Me.EditorHeight), Imaging.PixelFormat.Format32bppPArgb)
        Dim gr As Graphics = Graphics.FromImage(Me.nameBit)

        Dim sf As New StringFormat(StringFormatFlags.NoWrap)
        sf.LineAlignment = StringAlignment.Center
        For i = 0 To Me.GetPitches() - 1
            ' Rows run bottom-up. With 4 pitches, EditorHeight is 48, so i = 0 gives y = 48 - 12 -
            ' 0 - 1 = 35 (the bottom row) and i = 3 gives y = -1 (the top row).
            Dim y As Integer = Me.EditorHeight - (Me.EditorHeight / Me.GetPitches()) - (Me.EditorHeight / Me.GetPitches() * i) - 1

            'draw key
            Dim key As GraphicsPath = GraphicsUtils.GetRoundedRect(New Rectangle(-3, y, Me.KeyWidth + 2, Me.EditorHeight / Me.GetPitches()), 3)

            gr.FillPath(Brushes.White, key)
            gr.DrawPath(Pens.Black, key)

            'draw text
            Dim rect As New Rectangle(2, Me.EditorHeight - (Me.EditorHeight / Me.GetPitches() * (i + 1)) - 1, Me.nameBit.Width - 2, Me.EditorHeight / Me.GetPitches())
            ' Row i is labelled with the drum at index i plus the first pitch, so i = 0 reads
            ' index 35. The pixel font is the row height minus 2, which is 10, and it is
            ' vertically centred.
            gr.DrawString(ZMaestro.Instruments.Drums(i + Me.GetFirstPitch()).ToString, _
                          New Font(Me.Font.FontFamily, CSng(Me.EditorHeight / Me.GetPitches - 2), FontStyle.Regular, GraphicsUnit.Pixel), _
                          New SolidBrush(Color.Black), _
                          rect, sf)
        Next
        gr.Dispose()
    End Sub

    Protected Overrides Sub PaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        For i = 0 To Me.GetPitches() - 1
            ' Only odd rows get the translucent fill. Each stripe is at least as wide as the
            ' scroll area, so it still reaches the right edge after scrolling.
            Select Case i Mod 2
                Case 1
                    Dim rect As Rectangle = New Rectangle(0, Me.EditorHeight - (Me.EditorHeight / Me.GetPitches()) - _
                                                          (Me.EditorHeight / Me.GetPitches() * i), _
                                                          Math.Max(CType(Me, ScrollableControl).AutoScrollMinSize.Width, Me.Width), _
                                                          Me.EditorHeight / Me.GetPitches())
                    e.Graphics.FillRectangle(New SolidBrush(Drawing.Color.FromArgb(128, GalneRia.GraphiteStyle.GraphiteStyle.GetColor(0.3))), rect)
            End Select
        Next
    End Sub

    Protected Overrides Function GetFirstPitch() As Integer
        Return 35
    End Function

    ''' <summary>
    ''' Finds the first MIDI drum track holding this part and sends a program change for its
    ''' instrument, bank and sound font (the font's list index plus one), then a note-on. If no such
    ''' track holds the part, nothing sounds.
    ''' </summary>
    Protected Overrides Sub StartNote(ByVal [key] As Byte, ByVal vel As Byte)
        For Each trk As ZMaestro.DOM.Track In MainForm.Project.Tracks
            If trk.Type = ZMaestro.DOM.TrackPartType.MIDIDrum AndAlso trk.Parts.Contains(Me.Part) Then
                Dim miditrk As ZMaestro.DOM.MIDIDrumTrack = CType(trk, ZMaestro.DOM.MIDIDrumTrack)
                MainForm.fluidSynthPlayBack.OutputChannel = 2
                MainForm.fluidSynthPlayBack.Synthesizer.ProgChange(CInt(MainForm.fluidSynthPlayBack.OutputChannel), miditrk.InstrumentCode, miditrk.InstrumentBank, MainForm.Project.SoundFonts.IndexOf(miditrk.SoundFont) + 1)
                MainForm.fluidSynthPlayBack.SendMessage(ZMaestro.Playback.LowLevel.MIDIStatusMessages.NoteOn, [key], vel, 0)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same lookup and channel as StartNote, so the note-off reaches the same output. No
    ''' program change is sent.
    ''' </summary>
    Protected Overrides Sub StopNote(ByVal [key] As Byte)
        For Each trk As ZMaestro.DOM.Track In ZMaestroApp.MainForm.Project.Tracks
            If trk.Type = ZMaestro.DOM.TrackPartType.MIDIDrum AndAlso trk.Parts.Contains(Me.Part) Then
                Dim miditrk As ZMaestro.DOM.MIDIDrumTrack = CType(trk, ZMaestro.DOM.MIDIDrumTrack)
                MainForm.fluidSynthPlayBack.OutputChannel = 2
                MainForm.fluidSynthPlayBack.SendMessage(ZMaestro.Playback.LowLevel.MIDIStatusMessages.NoteOff, [key], 0, 0)
                Return
            End If
        Next
    End Sub


End Class
