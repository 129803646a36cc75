' Defines the video kinds of part and track, both reporting TrackPartType.Video. Each is cloned
' through a private copy constructor that leaves all copying to its base class.
Option Strict On
Option Explicit On


Imports System.Xml.Serialization
Namespace DOM
<Serializable()> _
<XmlType()> _
Public Class VideoPart
	Inherits Part

	Public Sub New()
	End Sub

	Private Sub New(ByVal old As VideoPart)
		MyBase.New(old)
	End Sub

	Public Overrides Function Clone() As Object
		Return New VideoPart(Me)
	End Function

	''' <summary>
	''' The difference is ignored, so transposing a track leaves video parts unchanged.
	''' </summary>
	Public Overrides Sub Transpose(ByVal difference As Integer)
		Return
	End Sub

	Public Overrides ReadOnly Property Type() As TrackPartType
		Get
			Return TrackPartType.Video
		End Get
	End Property

	''' <summary>
	''' Each call returns a new 100 by 100 bitmap, which the caller owns and must dispose; the
	''' seconds argument does not change the result.
	''' </summary>
	Public Overridable Function GetFrame(ByVal seconds As Double) As Drawing.Bitmap
		Dim img As New Drawing.Bitmap(100, 100)
		Using g As Drawing.Graphics = Drawing.Graphics.FromImage(img)
			g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighQuality
		End Using
		Return img
	End Function

End Class

<Serializable()> _
<XmlType()> _
Public Class VideoTrack
	Inherits Track

	Public Sub New()
	End Sub

	Private Sub New(ByVal old As VideoTrack)
		MyBase.New(old)
	End Sub

	Public Overrides Function Clone() As Object
		Return New VideoTrack(Me)
	End Function

	Public Overrides ReadOnly Property Type() As TrackPartType
		Get
			Return TrackPartType.Video
		End Get
	End Property
End Class
End Namespace
