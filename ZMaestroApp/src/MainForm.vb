<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits GalneRia.GraphiteStyle.GraphiteForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, that is, when Dispose was
        ' called from code rather than by the finalizer, because during finalization other managed
        ' objects may already be gone. The components field stays Nothing when the designer added
        ' nothing that needs the container, hence the check.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call must run on both paths so the form still releases its window handle and
        ' its child controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FreqSelectToolStripButton As GalneRia.GraphiteStyle.GraphiteToolStripButton
    Friend WithEvents RectSelectToolStripButton As GalneRia.GraphiteStyle.GraphiteToolStripButton
    Friend WithEvents LassoSelectToolStripButton As GalneRia.GraphiteStyle.GraphiteToolStripButton

    'Library instances
    Dim defSF As String

    'Timers

    ''' <summary>
    ''' Like the other Dim fields here, this is Private to the form. Only the Friend fields can be
    ''' reached from elsewhere in the assembly.
    ''' </summary>
    Dim _project As ZMaestro.DOM.Project

    'Interface Handlers
    Dim previouslySelected As ZMaestro.DOM.Part

    'Help controls
    Dim globalTipHelp As String

    'FileIO

    'Scrubbing Controls
    ''' <summary>
    ''' A Const is substituted at compile time wherever it is used, so changing it takes a rebuild.
    ''' Being a Double, it can also hold a fractional value.
    ''' </summary>
    Const FastForwardSpeed As Double = 2.0

    'MIDI input
    WithEvents _midiInDev As ZAudio.Midi.MidiIn
    ''' <summary>
    ''' Starts False, so MIDI input counts as unavailable until this is set.
    ''' </summary>
    Dim _midiInAvailable As Boolean

End Class
