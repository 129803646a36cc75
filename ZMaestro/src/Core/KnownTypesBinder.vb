Imports System.Reflection
Imports System.Runtime.Serialization

Namespace Core
''' <summary>
''' Lets a BinaryFormatter make only the types that the program itself saves: those of the given
''' assembly and the framework types named (a generic type by its definition, such as
''' List(Of )), with the arguments of a generic type and the elements of an array checked the
''' same way. A file that names any other type is refused.
''' </summary>
Public Class KnownTypesBinder
    Inherits SerializationBinder

    Private ReadOnly _assembly As Assembly
    Private ReadOnly _types As Type()

    Public Sub New(ByVal own As Assembly, ByVal ParamArray frameworkTypes As Type())
        _assembly = own
        _types = frameworkTypes
    End Sub

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim t As Type = Type.GetType(typeName & ", " & assemblyName)
        If t Is Nothing OrElse Not IsKnown(t) Then Throw New SerializationException("The file holds a type that is not allowed: " & typeName)
        Return t
    End Function

    Private Function IsKnown(ByVal t As Type) As Boolean
        If t.IsArray Then Return IsKnown(t.GetElementType())
        If t.IsGenericType AndAlso Not t.IsGenericTypeDefinition Then
            Return IsKnown(t.GetGenericTypeDefinition()) AndAlso t.GetGenericArguments().All(AddressOf IsKnown)
        End If
        Return t.Assembly Is _assembly OrElse t.IsPrimitive OrElse t Is GetType(String) OrElse _types.Contains(t)
    End Function
End Class
End Namespace
