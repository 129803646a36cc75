Namespace Codecs
''' <summary>
''' Names the settings class (an AudioWriterConfig) of an encoder.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class AudioWriterConfigTypeAttribute
    Inherits Attribute

    Private ReadOnly _type As Type

    Public Sub New(ByVal t As Type)
        _type = t
    End Sub

    Public ReadOnly Property Type() As Type
        Get
            Return _type
        End Get
    End Property
End Class

''' <summary>
''' Names the control (a Control implementing IEditAudioWriterConfig) that edits an encoder's
''' settings.
''' </summary>
<AttributeUsage(AttributeTargets.Class)> _
Public Class EditAudioWriterConfigTypeAttribute
    Inherits Attribute

    Private ReadOnly _type As Type

    Public Sub New(ByVal t As Type)
        _type = t
    End Sub

    Public ReadOnly Property Type() As Type
        Get
            Return _type
        End Get
    End Property
End Class

End Namespace
