' Provides the scrolling, zooming and playback-cursor behaviour shared by the editors. The cursor
' is held in measures in _pos and turned into pixels by the overridable TransformCursor.
' SetPosition moves the cursor, pages the view to keep it visible and repaints. Refresh postpones
' costly repaints during playback by setting _deferredFullRefresh, which SetPosition later
' honours. The cursor line is drawn with Direct3D in OnRender, using a vertex declaration that
' exists only between OnLoadResources and OnUnloadResources. A mouse-wheel turn with a modifier
' held changes MeasureSize while keeping the measure under the pointer fixed.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Imports SlimDX
Imports SlimDX.Direct3D9
Imports ZSpeed

Imports ZMaestro.DOM

''' <summary>
''' Base class for all editors with support for scrolling, zooming and refreshing.
''' </summary>
Public Class EditorBase
    Inherits CustomScrollableControl

    Private vertexDecl As VertexDeclaration
    Private _pos As Double
    Private _measureSize As Integer = 60

    Private _deferredFullRefresh As Boolean = False

    Protected Overrides Sub OnLoadResources(device As Device)
        MyBase.OnLoadResources(device)
        ' One vertex is three position floats at byte 0 followed by a packed colour at byte 12.
        ' ColoredVertex must have this layout for DrawUserPrimitives in OnRender.
        vertexDecl = New VertexDeclaration(device, New VertexElement() _
        {
            New VertexElement(0, 0, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Position, 0),
            New VertexElement(0, 12, DeclarationType.Color, DeclarationMethod.Default, DeclarationUsage.Color, 0),
            VertexElement.VertexDeclarationEnd
        })
    End Sub

    Protected Overrides Sub OnUnloadResources()
        MyBase.OnUnloadResources()
        If Me.vertexDecl IsNot Nothing Then
            vertexDecl.Dispose()
            vertexDecl = Nothing
        End If
    End Sub

    Protected Overrides Sub OnRender(device As Device)
        MyBase.OnRender(device)
        ' AutoScrollPosition.X is zero or negative, so adding it turns the canvas x into an x
        ' inside the visible window.
        Dim pos As Integer = Me.TransformCursorForCanvas(Me.CurrentPosition) + Me.AutoScrollPosition.X
        device.VertexDeclaration = Me.vertexDecl
        device.DrawUserPrimitives(Of ColoredVertex)(PrimitiveType.LineList, 1, New ColoredVertex() {New ColoredVertex(New Vector3(pos, 0, 0), Color.Red.ToArgb), New ColoredVertex(New Vector3(pos, Me.Height, 0), Color.Red.ToArgb)})
    End Sub

#Region "Position Control"
    Public Event PositionChanged As EventHandler

    Public Overridable Property CurrentPosition() As Double
        Get
            Return Me._pos
        End Get
        Set(ByVal value As Double)
            Me.SetPosition(value)
        End Set
    End Property

    Public Overridable Property MeasureSize() As Integer
        Get
            Return Me._measureSize
        End Get
        Set(ByVal value As Integer)
            ' Pixels per measure are clamped to 1..10000, so 0 becomes 1 and 20000 becomes 10000.
            Me._measureSize = Math.Min(10000, Math.Max(1, value))
        End Set
    End Property


    Protected Sub OnPositionChanged(ByVal e As System.EventArgs)
        RaiseEvent PositionChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Sets the position and updates the screen accordingly.
    ''' </summary>
    Private Sub SetPosition(ByVal value As Double)
        ' Calls from other threads are queued to the UI thread without waiting for them to finish.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(Of Double)(AddressOf SetPosition), value)
            Return
        End If

        ' Captured before _pos changes, so a repaint below still happens when the cursor has just
        ' left the view.
        Dim preferredPrevious As Integer = Me.TransformCursor(Me._pos)

        Me._pos = value

        Dim coordNewCursor As Double = Me.TransformCursor(Me.CurrentPosition)
        If coordNewCursor >= 0 AndAlso Me.Width > 0 Then
            ' AutoScroll
            If coordNewCursor < Me.AutoScrollMinSize.Width Then ' Precaution for if the CursorPosition has become bigger than the control's scroll area
                If coordNewCursor < Math.Abs(Me.AutoScrollPosition.X) OrElse coordNewCursor > Math.Abs(Me.AutoScrollPosition.X) + Me.Width Then
                    ' The view pages rather than scrolls. With Width 500 and the cursor at 1230,
                    ' it jumps to floor(1230 / 500) * 500 = 1000, capped at
                    ' AutoScrollMinSize.Width - Width - 1 (899 if that width is 1400). Y is
                    ' negated because the getter returns negative offsets.
                    Me.AutoScrollPosition = New Point(CInt(Math.Min(Me.AutoScrollMinSize.Width - Me.Width - 1, Math.Floor(coordNewCursor / Me.Width) * Me.Width)), -Me.AutoScrollPosition.Y)
                    Me.OnScroll(New ScrollEventArgs(ScrollEventType.EndScroll, -Me.AutoScrollPosition.X))
                    If UIEvents.IsPlaying Then
                        Me.FastMode = True
                        Me.FullRefresh()
                        ' The page jump already repainted everything, so a pending deferred
                        ' request is dropped.
                        Me._deferredFullRefresh = False
                    End If
                End If
            End If
        End If

        Me.OnPositionChanged(New System.EventArgs)
        If UIEvents.IsPlaying Then
            Me.FastMode = True
            ' Repaints only if the old or new cursor coordinate is non-negative. A request
            ' deferred by Refresh is carried out here in full; otherwise only the fast path runs.
            If Me.TransformCursor(Me.CurrentPosition) >= 0 OrElse preferredPrevious >= 0 Then
                If Me._deferredFullRefresh Then
                    Me.FullRefresh()
                Else
                    Me.FastRefresh()
                End If
            End If
        Else
            Me.FastMode = False
            Me.Refresh()
        End If
    End Sub
#End Region

#Region "Repaint Event Handling"
    Public Overrides Sub Refresh()
        If Me.InvokeRequired Then
            Me.Invoke(New Action(AddressOf Me.Refresh))
            Return
        End If

        ' A change in playback state only switches FastMode. While playing with the cursor on
        ' screen, the full repaint is postponed to SetPosition; otherwise the base repaint runs.
        If Me.FastMode <> UIEvents.IsPlaying Then
            Me.FastMode = UIEvents.IsPlaying
        ElseIf UIEvents.IsPlaying AndAlso Me.TransformCursor(Me.CurrentPosition) >= 0 Then
            ' To prevent very slow refreshes while playing when the cursor is in the visible range,
            ' the refresh request is deferred till the cursor moves out of the visible range.
            Me._deferredFullRefresh = True
        Else
            MyBase.Refresh()
        End If
    End Sub

    Protected Overrides Sub OnMove(ByVal e As System.EventArgs)
        If UIEvents.IsPlaying AndAlso Me.Visible Then
            Me.Refresh()
        End If
        MyBase.OnMove(e)
    End Sub

    Protected Overrides Sub OnScroll(ByVal se As System.Windows.Forms.ScrollEventArgs)
        If UIEvents.IsPlaying AndAlso Me.Visible Then
            Me.FullRefresh()
        End If
        MyBase.OnScroll(se)
    End Sub
#End Region

#Region "Zooming"
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        If (System.Windows.Forms.Control.ModifierKeys And (Keys.KeyCode Or Keys.Modifiers)) <> Keys.None Then
            ' Zoom event
            Dim abspt As Point = New Point(-Me.AutoScrollPosition.X, -Me.AutoScrollPosition.Y)
            ' This is the measure under the pointer. For example, an offset of 300 plus a pointer
            ' x of 60, at 60 pixels per measure, gives 6.0.
            Dim ratioPointX As Double = (abspt.X + e.Location.X) / Me.MeasureSize

            Dim parentForm As Form = Me.FindForm()
            If parentForm IsNot Nothing Then
                ' Form drawing is suspended so the intermediate resize and scroll steps are not
                ' painted one by one.
                NativeControls.SuspendDrawing(parentForm)
            End If

            ' Each 120-unit notch scales by 1.1, so 60 becomes 66 going up, or 60 / 1.1 ≈ 54.5,
            ' rounded to 55, going down. AutoResize updates the extents before the offset is
            ' reapplied.
            Me.MeasureSize = CInt((Me.MeasureSize * (1.1 ^ (e.Delta / 120))))
            Me.AutoResize()

            ' Keeps the same measure under the pointer. At 6.0 measures, 66 pixels per measure and
            ' pointer x 60, the offset becomes 336.
            Me.AutoScrollPosition = New Point(CInt(ratioPointX * Me.MeasureSize - e.Location.X), -Me.AutoScrollPosition.Y)

            If parentForm IsNot Nothing Then
                NativeControls.ResumeDrawing(parentForm)
                parentForm.Invalidate()
                Me.OnScroll(New ScrollEventArgs(ScrollEventType.EndScroll, -Me.AutoScrollPosition.Y, ScrollOrientation.VerticalScroll))
            End If
        Else
            MyBase.OnMouseWheel(e)

            Me.OnScroll(New ScrollEventArgs(ScrollEventType.EndScroll, -Me.AutoScrollPosition.Y, ScrollOrientation.VerticalScroll))
        End If
    End Sub
#End Region

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Scroll extents are updated before any repaint. The vertical scroll event afterwards lets
        ' scroll handling react to the new layout.
        Me.AutoResize()
        If UIEvents.IsPlaying AndAlso Me.Visible Then
            Me.FullRefresh()
        End If
        MyBase.OnResize(e)

        Me.OnScroll(New ScrollEventArgs(ScrollEventType.EndScroll, -Me.AutoScrollPosition.Y, ScrollOrientation.VerticalScroll))
    End Sub

    Protected Overridable Sub AutoResize()
    End Sub

    ''' <summary>
    ''' Draws the time indicator.
    ''' </summary>
    Protected Sub DrawTimeIndicator(ByVal gr As Graphics)
        Dim screenX As Integer = Me.TransformCursorForCanvas(Me.CurrentPosition)
        If screenX >= 0 Then
            gr.DrawLine(Pens.Red, screenX, 0, screenX, Me.Height)
        End If
    End Sub

    ''' <summary>
    ''' Transforms the cursor position to coordinates in the child control
    ''' </summary>
    Public Overridable Function TransformCursor(ByVal measures As Double) As Integer
    End Function

    ''' <summary>
    ''' Transforms the cursor position to absolute screen coordinates
    ''' </summary>
    Public Overridable Function TransformCursorForCanvas(ByVal measures As Double) As Integer
        ' Canvas and child coordinates are the same unless a subclass overrides this. The base
        ' TransformCursor has no body and so returns 0.
        Return Me.TransformCursor(measures)
    End Function

    Private _readonly As Boolean
    Public Property [ReadOnly]() As Boolean
        Get
            Return Me._readonly
        End Get
        Set(ByVal value As Boolean)
            Me._readonly = value
        End Set
    End Property
End Class
