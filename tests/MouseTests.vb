''' <summary>
''' Drives the time chart's mouse handlers directly, with events on picTime at points taken from the
''' window's m_rects hit areas. The tests cover trimming the start by dragging the lower-left margin
''' and undoing it, a pan drag whose release adds no movement, and the tooltip and crosshairs shown
''' when hovering a point while zoomed in.
''' </summary>
Public Class MouseTests

    Private Shared Sub Mouse(ByVal f As _frm_BenchViewer, ByVal handler As String, ByVal x As Single, ByVal y As Single)
        ' CInt rounds the coordinates to whole pixels.
        Call_(f, handler, f.picTime, New MouseEventArgs(MouseButtons.Left, 1, CInt(x), CInt(y), 0))
    End Sub

    <Fact>
    Public Sub DraggingTheLowerLeftMarginTrimsTheStartAndUndoRestoresIt()
        Dim f As _frm_BenchViewer = OpenForm(400)
        Try
            Dim rects As RectangleF() = DirectCast(Field(f, "m_rects"), RectangleF())
            Dim main As RectangleF = rects(_frm_BenchViewer.eMouseRects.main)
            Assert.Equal(_frm_BenchViewer.eMouseRects.main, Call_(f, "xMouseRect", main.X + 10, main.Y + 10))
            Dim minH As RectangleF = rects(_frm_BenchViewer.eMouseRects.minH)
            ' minH lies below the plot area and has some height.
            Assert.True(minH.Top >= main.Bottom AndAlso minH.Height > 0)
            ' The drag starts 5 pixels inside the right end of minH, halfway down.
            Dim x As Single = minH.Right - 5, y As Single = minH.Top + minH.Height / 2
            Mouse(f, "pic_MouseDown", x, y)
            Mouse(f, "pic_MouseMove", x - 50, y)
            Mouse(f, "pic_MouseMove", x - 100, y)
            Mouse(f, "pic_MouseUp", x - 100, y)
            Assert.True(Chart(f).visibleFrameMin > 0)
            ' each step of the drag keeps its own undo entry
            For i As Integer = 1 To 10
                ' canUndo stops the presses once the undo entries run out.
                If Chart(f).canUndo Then Key(f, Keys.Control Or Keys.Z)
            Next
            Assert.Equal(0, Chart(f).visibleFrameMin)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ReleasingADragPansNoFurtherThanTheLastMove()
        Dim f As _frm_BenchViewer = OpenForm(3000)
        Try
            ' Zooming in first leaves room to pan.
            Key(f, Keys.Add)
            Dim main As RectangleF = DirectCast(Field(f, "m_rects"), RectangleF())(_frm_BenchViewer.eMouseRects.main)
            Dim x As Single = main.X + main.Width / 2, y As Single = main.Y + main.Height / 2
            Mouse(f, "pic_MouseDown", x, y)
            Mouse(f, "pic_MouseMove", x, y)
            Mouse(f, "pic_MouseMove", x - 50, y)
            Dim moved As Integer = Chart(f).visibleFrameMin
            Assert.NotEqual(0, moved)
            Mouse(f, "pic_MouseUp", x - 50, y)
            ' Releasing at the last move's point leaves the view where that move put it.
            Assert.Equal(moved, Chart(f).visibleFrameMin)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HoveringADataPointWhenZoomedInShowsItsTooltip()
        Dim f As _frm_BenchViewer = OpenForm(2000)
        Try
            Dim c As CBenchChart = Chart(f)
            For i As Integer = 1 To 8
                Key(f, Keys.Add)
            Next
            ' The point of the middle visible frame.
            Dim pt As PointF = c.FrameToPoint((c.visibleFrameMin + c.visibleFrameMax) \ 2)
            For i As Integer = 1 To 10
                Call_(f, "pic_MouseMove", f.picTime, New MouseEventArgs(MouseButtons.None, 0, CInt(pt.X), CInt(pt.Y), 0))
            Next
            Assert.True(DirectCast(Field(f, "m_tip"), ToolTip).Active)
            Assert.Equal(_frm_BenchViewer.eMouseModes.crosshairs, Field(f, "m_mouseMode"))
        Finally
            f.Close()
        End Try
    End Sub

End Class
