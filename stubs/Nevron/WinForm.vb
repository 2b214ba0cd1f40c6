' Stand-in for Nevron Diagram (commercial, served by no registry): the Windows Forms view that
' paints a drawing document, and the button, with only the members that the WorldMap program calls.
' Labels, rulers, grid, ports and arrowheads are not drawn.
Imports System.Drawing.Drawing2D
Imports Nevron.Diagram
Imports Nevron.GraphicsCore

Namespace Nevron.Diagram.WinForm

    Public Class NViewPart
        ''' <summary>
        ''' Visible is only stored in this stub, since no grid or rulers are drawn; in Nevron it
        ''' shows or hides that part of the view.
        ''' </summary>
        Public Property Visible As Boolean = True
    End Class

    Public Class NGlobalVisibility
        ''' <summary>
        ''' Both flags are only stored in this stub, as ports and arrowheads are never drawn; in
        ''' Nevron they switch those visuals on or off across the view.
        ''' </summary>
        Public Property ShowPorts As Boolean = True
        Public Property ShowArrowheads As Boolean = True
    End Class

    Public Class NDrawingView
        Inherits ScrollableControl

        Private m_Document As NDrawingDocument
        Private ReadOnly m_ToolTip As New ToolTip()
        Private m_HoverShape As NShape
        Public ReadOnly Grid As New NViewPart()
        Public ReadOnly VerticalRuler As New NViewPart()
        Public ReadOnly HorizontalRuler As New NViewPart()
        Public ReadOnly GlobalVisibility As New NGlobalVisibility()
        Public Property DesignTimeState As NBinaryState
        Public Property ScaleX As Single = 1
        Public Property ScaleY As Single = 1

        Public Sub New()
            DoubleBuffered = True
            AutoScroll = True
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            Zoom(ScaleX)
        End Sub

        Public Property Document As NDrawingDocument
            Get
                Return m_Document
            End Get
            Set(ByVal value As NDrawingDocument)
                m_Document = value
                Zoom(ScaleX)
            End Set
        End Property

        ''' <summary>
        ''' Sets both scales, scrolls when the zoomed document is larger than the view, keeping the
        ''' document point at the view's centre in place, and repaints.
        ''' </summary>
        Public Sub Zoom(ByVal factor As Single)
            Dim centre As PointF
            If m_Document IsNot Nothing Then centre = ViewToDocument(New PointF(ClientSize.Width / 2.0F, ClientSize.Height / 2.0F))
            ScaleX = factor
            ScaleY = factor
            If m_Document IsNot Nothing Then
                AutoScrollMinSize = New Size(CInt(m_Document.Bounds.Width * ScaleX), CInt(m_Document.Bounds.Height * ScaleY))
                AutoScrollPosition = New Point(CInt((centre.X - m_Document.Bounds.X) * ScaleX - ClientSize.Width / 2), _
                    CInt((centre.Y - m_Document.Bounds.Y) * ScaleY - ClientSize.Height / 2))
            End If
            Invalidate()
        End Sub

        ''' <summary>Document coordinates to view pixels at the current scale and scroll.</summary>
        Private Function DocumentToView() As Matrix
            Dim m As New Matrix()
            m.Translate(AutoScrollPosition.X, AutoScrollPosition.Y)
            m.Scale(ScaleX, ScaleY)
            m.Translate(-m_Document.Bounds.X, -m_Document.Bounds.Y)
            Return m
        End Function

        ''' <summary>A view point back in document coordinates.</summary>
        Private Function ViewToDocument(ByVal point As PointF) As PointF
            Dim points As PointF() = {point}
            Using inverse As Matrix = DocumentToView()
                inverse.Invert()
                inverse.TransformPoints(points)
            End Using
            Return points(0)
        End Function

        Private Function IsShown(ByVal layer As NLayer) As Boolean
            Return Not layer.EnableShowInZoomRange OrElse ScaleX >= layer.MinShowZoomFactor
        End Function

        ''' <summary>The topmost shape of the shown layers under a view point, or Nothing.</summary>
        Private Function HitTest(ByVal location As Point) As NShape
            If m_Document Is Nothing Then Return Nothing
            Dim point As PointF = ViewToDocument(location)
            For i As Integer = m_Document.Layers.Count - 1 To 0 Step -1
                Dim layer As NLayer = CType(m_Document.Layers(i), NLayer)
                If Not IsShown(layer) Then Continue For
                For j As Integer = layer.Children.Count - 1 To 0 Step -1
                    Dim shape As NShape = TryCast(layer.Children(j), NShape)
                    If shape Is Nothing Then Continue For
                    Using path As GraphicsPath = shape.GetPath(), pen As New Pen(Color.Black, 4 / ScaleX)
                        If (shape.Closed AndAlso path.IsVisible(point)) OrElse path.IsOutlineVisible(point, pen) Then Return shape
                    End Using
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The wheel is left to the program (WorldMap zooms with it), so the view does not scroll with it.</summary>
        Public Shadows Event MouseWheel As MouseEventHandler

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            RaiseEvent MouseWheel(Me, e)
        End Sub

        ''' <summary>The view takes focus, so that the mouse wheel reaches it.</summary>
        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e)
            Focus()
        End Sub

        ''' <summary>Shows the interactivity text of the shape under the mouse as a tooltip.</summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim shape As NShape = HitTest(e.Location)
            If shape IsNot m_HoverShape Then
                m_HoverShape = shape
                Dim text As String = shape?.Style.InteractivityStyle?.Tooltip
                If text Is Nothing Then m_ToolTip.Hide(Me) Else m_ToolTip.Show(text, Me, e.X + 16, e.Y + 16)
            End If
        End Sub

        ''' <summary>Raises the document's NodeMouseUp for the shape under the mouse; a handled event is not passed on to MouseUp.</summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            Dim shape As NShape = HitTest(e.Location)
            If shape IsNot Nothing Then
                Dim args As New NNodeMouseEventArgs() With {.Button = e.Button, .Node = shape}
                m_Document.EventSinkService.OnNodeMouseUp(args)
                If args.Handled Then Return
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim shape As NShape = HitTest(e.Location)
            If shape IsNot Nothing Then m_Document.EventSinkService.OnNodeClick(New NNodeViewEventArgs() With {.Node = shape})
        End Sub

        Private Shared Function FillColor(ByVal element As NDiagramElement) As Color
            Dim fill As NColorFillStyle = TryCast(element.Style.FillStyle, NColorFillStyle)
            Return If(fill Is Nothing, Color.White, fill.Color)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If m_Document Is Nothing Then Return
            Dim g As Graphics = e.Graphics
            Dim bounds As NRectangleF = m_Document.Bounds
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Transform = DocumentToView()
            Dim background As NColorFillStyle = TryCast(m_Document.BackgroundStyle.FillStyle, NColorFillStyle)
            If background IsNot Nothing Then
                Using brush As New SolidBrush(background.Color)
                    g.FillRectangle(brush, bounds.X, bounds.Y, bounds.Width, bounds.Height)
                End Using
            End If
            Dim stroke As NStrokeStyle = If(m_Document.Style.StrokeStyle, New NStrokeStyle(1, Color.Black))
            Using pen As New Pen(stroke.Color, stroke.Width / ScaleX)
                For Each layer As NLayer In m_Document.Layers
                    If Not IsShown(layer) Then Continue For
                    For Each element As NDiagramElement In layer.Children
                        Using brush As New SolidBrush(FillColor(element)), path As GraphicsPath = GetPath(element)
                            If Not (TypeOf element Is NShape AndAlso Not CType(element, NShape).Closed) Then g.FillPath(brush, path)
                            g.DrawPath(pen, path)
                        End Using
                    Next
                Next
            End Using
        End Sub

        ''' <summary>The element's outline in document coordinates; a point takes its stencil shape or a circle at its size.</summary>
        Private Function GetPath(ByVal element As NDiagramElement) As GraphicsPath
            If TypeOf element Is NShape Then Return CType(element, NShape).GetPath()
            Dim point As NPointElement = CType(element, NPointElement)
            Dim box As New RectangleF(point.Location.X - point.Size.Width / 2, point.Location.Y - point.Size.Height / 2, point.Size.Width, point.Size.Height)
            Dim stencil As NCustomPath = Nothing
            If point.Shape = PointShape.CustomPoint Then stencil = TryCast(m_Document.PointShapeStencil.GetChildByName(point.CustomShapeName), NCustomPath)
            Dim path As New GraphicsPath()
            If stencil Is Nothing Then
                path.AddEllipse(box)
            Else
                path.AddPath(stencil.Path, False)
                Dim shapeBounds As RectangleF = path.GetBounds()
                Using m As New Matrix()
                    m.Translate(box.X, box.Y)
                    m.Scale(box.Width / shapeBounds.Width, box.Height / shapeBounds.Height)
                    m.Translate(-shapeBounds.X, -shapeBounds.Y)
                    path.Transform(m)
                End Using
            End If
            Return path
        End Function
    End Class

End Namespace

Namespace Nevron.UI.WinForm.Controls

    ''' <summary>
    ''' NButton is a plain Windows Forms button in this stub, with no added members or painting,
    ''' unlike Nevron's button, which draws itself with the library's own styles.
    ''' </summary>
    Public Class NButton
        Inherits Button
    End Class

End Namespace
