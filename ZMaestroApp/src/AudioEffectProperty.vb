Imports ZMaestro.AudioEffects

''' <summary>
''' One row of AudioEffectPropSheet: the name and value of an effect property above a slider. The
''' slider moves in the attribute's steps from its minimum to its maximum, so a property marked
''' (1, 0, 0) is an off/on switch.
''' </summary>
Public Class AudioEffectProperty

    Private _propName As String
    Private _attr As AudioEffectPropertyAttribute
    Private _value As Double

    ''' <summary>
    ''' Raised when the user moves the slider; Value holds the new value.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object)

    Public Sub New(ByVal propName As String, ByVal attr As AudioEffectPropertyAttribute)
        ' This call is required by the designer.
        InitializeComponent()

        _propName = propName
        _attr = attr
        ' Example: -60 to 20 dB in steps of 1 gives 80 slider steps.
        trkValue.Minimum = 0
        trkValue.Maximum = Math.Max(1, CInt(Math.Round((attr.MaxValue - attr.MinValue) / attr.Interval)))
        ToolTip1.SetToolTip(trkValue, attr.Description)
        ToolTip1.SetToolTip(lblName, attr.Description)
        Value = attr.MinValue
    End Sub

    ''' <summary>
    ''' The name of the effect property this row edits.
    ''' </summary>
    Public ReadOnly Property PropName() As String
        Get
            Return _propName
        End Get
    End Property

    ''' <summary>
    ''' The value, kept within the attribute's range. Setting it moves the slider and raises no
    ''' event.
    ''' </summary>
    Public Property Value() As Double
        Get
            Return _value
        End Get
        Set(ByVal value As Double)
            _value = Math.Max(_attr.MinValue, Math.Min(_attr.MaxValue, value))
            trkValue.Value = CInt(Math.Round((_value - _attr.MinValue) / _attr.Interval))
            UpdateLabel()
        End Set
    End Property

    Private Sub UpdateLabel()
        lblName.Text = _propName & ": " & Math.Round(_value, CInt(_attr.DecPlaces)).ToString() & If(String.IsNullOrEmpty(_attr.Unit), "", " " & _attr.Unit)
    End Sub

    Private Sub trkValue_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkValue.ValueChanged
        _value = Math.Min(_attr.MaxValue, _attr.MinValue + trkValue.Value * _attr.Interval)
        UpdateLabel()
        RaiseEvent ValueChanged(Me)
    End Sub

End Class
