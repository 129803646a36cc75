' Plain stand-in for ZSpeed's FastDrawControl, a drawing surface that painted its content through GDI
' and drew quick overlays (OnRender) through Direct3D. There is no Direct3D device here, so it always
' draws through GDI: OnPaint calls OnFullPaint and, in fast mode, OnRender with a device that draws
' through GDI over the content.
Imports SlimDX.Direct3D9

Namespace ZSpeed

    Public Class FastDrawControl
        Inherits UserControl

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        ''' <summary>
        ''' Whether repaints only redraw the overlays (while playing) instead of the whole content.
        ''' </summary>
        Public Property FastMode As Boolean

        ''' <summary>
        ''' Repaints the whole content now.
        ''' </summary>
        Public Sub FullRefresh()
            Invalidate()
            Update()
        End Sub

        ''' <summary>
        ''' Repaints the overlays now; through GDI that is a full repaint.
        ''' </summary>
        Public Sub FastRefresh()
            Invalidate()
            Update()
        End Sub

        Private _resourcesLoaded As Boolean

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            OnFullPaint(e)
            If FastMode Then
                ' The overlays are drawn in control coordinates.
                e.Graphics.ResetTransform()
                Using device As New Device(e.Graphics)
                    If Not _resourcesLoaded Then OnLoadResources(device)
                    _resourcesLoaded = True
                    OnRender(device)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Paints the content through GDI.
        ''' </summary>
        Protected Overridable Sub OnFullPaint(ByVal e As PaintEventArgs)
        End Sub

        Protected Overridable Sub OnLoadResources(ByVal device As Device)
        End Sub

        Protected Overridable Sub OnUnloadResources()
        End Sub

        ''' <summary>
        ''' Draws the overlays through Direct3D.
        ''' </summary>
        Protected Overridable Sub OnRender(ByVal device As Device)
        End Sub

    End Class

End Namespace
