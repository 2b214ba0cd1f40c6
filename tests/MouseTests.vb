Imports System.Reflection

<Collection("Map")>
Public Class MouseTests
    ' Brazil's interior (longitude -50, latitude -10) in the view at zoom 0.05, unscrolled.
    Private Shared ReadOnly Brazil As New Point(181, 278)
    Private ReadOnly Map As MapFixture

    Public Sub New(ByVal map As MapFixture)
        Me.Map = map
        ' xUnit builds a new instance for every test, so each test starts from zoom 0.05 and no
        ' scroll, which the Brazil point assumes even after another test has zoomed the shared
        ' form. Zoom scrolls to keep the centre in place, so the scroll is reset after it.
        map.Form.NDrawingView1.Zoom(0.05F)
        map.Form.NDrawingView1.AutoScrollPosition = Point.Empty
    End Sub

    ''' <summary>Calls the view's own handler as the mouse does; returns how many message boxes it opened, closing each.</summary>
    Private Function Mouse(ByVal handler As String, ByVal args As MouseEventArgs) As Integer
        Dim boxes As Integer = 0
        ' The handler blocks while a message box is open. This Windows Forms timer ticks on the
        ' same thread inside the box's message loop, closes every form but the map, and counts it.
        ' Disposing the timer stops it once the handler returns.
        Using timer As New Timer() With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot Map.Form).ToArray()
                                           box.Close()
                                           boxes += 1
                                       Next
                                   End Sub
            timer.Start()
            ' The view's mouse handlers are Protected, so they are reached by reflection and
            ' invoked on the view itself.
            GetType(Nevron.Diagram.WinForm.NDrawingView).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance) _
                .Invoke(Map.Form.NDrawingView1, {args})
        End Using
        Return boxes
    End Function

    <Fact>
    Public Sub ClickingACountryShowsItsName()
        Map.Form.TextBox1.Text = ""
        Assert.Equal(1, Mouse("OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, Brazil.X, Brazil.Y, 0)))
        Assert.Equal("Brazil", Map.Form.TextBox1.Text)
    End Sub

    <Fact>
    Public Sub LeftMouseUpOnAShapeIsHandled()
        Dim handled As Boolean = False
        Dim sink As NDiagramEventSinkService = Map.Form.worldmap1.EventSinkService
        Dim after As NodeMouseEventHandler = Sub(args) handled = args.Handled
        AddHandler sink.NodeMouseUp, after
        Try
            ' The program's NodeMouseUp handler was attached at load, before after. So after runs
            ' last and reads the Handled value that handler left.
            Assert.Equal(1, Mouse("OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, Brazil.X, Brazil.Y, 0)))
        Finally
            RemoveHandler sink.NodeMouseUp, after
        End Try
        Assert.True(handled)
    End Sub

    <Fact>
    Public Sub WheelZoomsByATenthPerNotch()
        Dim view As Nevron.Diagram.WinForm.NDrawingView = Map.Form.NDrawingView1
        Mouse("OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        ' The last argument is the number of decimal digits compared. A 120 delta, one notch,
        ' takes 0.05 to 0.06.
        Assert.Equal(0.06F, view.ScaleX, 5)
        Mouse("OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, 60))
        ' A 60 delta, half a notch, leaves the scale at 0.06.
        Assert.Equal(0.06F, view.ScaleY, 5)
        view.Zoom(0.5F)
        Mouse("OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        ' One notch out from 0.5 gives 0.45, that is 0.5 × 0.9.
        Assert.Equal(0.45F, view.ScaleX, 5)
        ' Five notches out from the start shrink the scale by a tenth each and keep it above zero.
        view.Zoom(0.05F)
        For notch As Integer = 1 To 5
            Mouse("OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        Next
        ' 0.05 × 0.9^5 = 0.05 × 0.59049 ≈ 0.02952.
        Assert.Equal(0.05F * 0.9F ^ 5, view.ScaleX, 5)
    End Sub

    <Fact>
    Public Sub NButton1WalksAllShapes()
        ' Nothing is asserted, so the test passes whenever the click throws no exception.
        Map.Form.NButton1.PerformClick()
    End Sub
End Class
