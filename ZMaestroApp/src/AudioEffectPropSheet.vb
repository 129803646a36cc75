' Builds an editor for an audio effect by reflecting over the effect's properties and adding one
' AudioEffectProperty row for each tagged property. Edits go from a row's ValueChanged event
' through PropControlEdit into the effect. Changes on the effect go from its PropertyChanged event
' through EffectPropChanged back into the matching row. Each row's PropName must equal the effect
' property's name, because both directions look the property up by that name.
Imports ZMaestro.AudioEffects

<Serializable()> _
Public Class AudioEffectPropSheet

    Private _effect As AudioEffect
    Private _desc As String

    Public Property Description As String
        Get
            Return _desc
        End Get
        Set(value As String)
            _desc = value
            lblDescription.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Setting an effect lists one editor row for each of its properties that carries an
    ''' AudioEffectPropertyAttribute; "None" shows when there is no such property.
    ''' </summary>
    Public Property Effect As AudioEffect
        Get
            Return _effect
        End Get
        Set(value As AudioEffect)
            ' Unhooking the previous effect first keeps its later changes from reaching rows that
            ' are being replaced.
            If _effect IsNot Nothing Then RemoveHandler _effect.PropertyChanged, AddressOf EffectPropChanged
            _effect = value
            ' ToList takes a copy, so rows can be removed without changing the collection being
            ' looped over; other panel controls are kept.
            For Each ct As Control In Panel1.Controls.OfType(Of AudioEffectProperty).ToList
                Panel1.Controls.Remove(ct)
                ct.Dispose()
            Next
            Dim y As Integer = 0
            If _effect IsNot Nothing Then
                For Each pi As Reflection.PropertyInfo In _effect.GetType().GetProperties()
                    Dim attr = CType(Attribute.GetCustomAttribute(pi, GetType(AudioEffectPropertyAttribute)), AudioEffectPropertyAttribute)
                    If attr IsNot Nothing Then
                        Dim pr As New AudioEffectProperty(pi.Name, attr)
                        Dim v As Object = pi.GetValue(_effect, Nothing)
                        ' An on/off property shows as 1 or 0 (CDbl(True) would be -1).
                        pr.Value = If(TypeOf v Is Boolean, If(CBool(v), 1.0, 0.0), CDbl(v))
                        ' Rows stack from the top at full panel width; y ends as the total height
                        ' and stays 0 when no row was added.
                        pr.SetBounds(0, y, Panel1.ClientSize.Width, pr.Height)
                        pr.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                        AddHandler pr.ValueChanged, AddressOf PropControlEdit
                        Panel1.Controls.Add(pr)
                        y += pr.Height
                    End If
                Next
                AddHandler _effect.PropertyChanged, AddressOf EffectPropChanged
            End If
            Label1.Visible = (y = 0)
        End Set
    End Property

    Private Sub PropControlEdit(ByVal sender As Object)
        ' Events from rows no longer in the panel are ignored.
        If Panel1.Controls.Contains(sender) Then
            If TypeOf sender Is AudioEffectProperty Then
                Dim pr As AudioEffectProperty = sender
                Dim val As Double = pr.Value
                Dim pro As Reflection.PropertyInfo = _effect.GetType().GetProperty(pr.PropName)
                ' Any positive value sets a Boolean to True, so a row at 1 gives True and 0 gives
                ' False; property types other than Boolean and Double are left unchanged.
                If pro.PropertyType Is GetType(Boolean) Then
                    pro.SetValue(_effect, val > 0, Nothing)
                ElseIf pro.PropertyType Is GetType(Double) Then
                    pro.SetValue(_effect, CType(val, Double), Nothing)
                End If
            End If
        End If
    End Sub

    Private Sub EffectPropChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        If _effect IsNot Nothing Then
            For Each ct As Control In Panel1.Controls
                If TypeOf ct Is AudioEffectProperty Then
                    ' Only the first row with a matching PropName is refreshed.
                    If e.PropertyName = DirectCast(ct, AudioEffectProperty).PropName Then
                        DirectCast(ct, AudioEffectProperty).Value = _effect.GetType().GetProperty(e.PropertyName).GetValue(_effect, Nothing)
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub

End Class
