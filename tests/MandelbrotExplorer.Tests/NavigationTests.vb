''' <summary>
''' Tests navigation of the main picture with real pointer and key input sent through xdotool.
''' Results are read from the coordinate and magnification boxes and by comparing sampled pixels.
''' Every step that starts a redraw is followed by WaitDrawn before anything is read.
''' </summary>
Public Class NavigationTests

    <Fact>
    Public Sub ClickZoomsInAndOut()
        Dim w As MainWindow = Open()
        ' At magnification 1 one unit spans 200 pixels, so column 200 is one unit left of the
        ' centre -0.5, giving -1.5; row 400 is the centre row. The click also doubles
        ' magnification from 1 to 2.
        ClickAt(w.MainPB, 200, 400)
        WaitDrawn(w)
        Assert.Equal("2", w.MagTB.Text)
        Assert.Equal(-1.5, Val(w.XcoordTB.Text), 2)
        Assert.Equal("Untitled", w.LocationComboBox.Text)
        ' Shift-click zooms by 8 (2 to 16); the right button, 3, then halves it to 8.
        ClickAt(w.MainPB, 400, 200, 1, "shift")
        WaitDrawn(w)
        Assert.Equal("16", w.MagTB.Text)
        ClickAt(w.MainPB, 400, 200, 3)
        WaitDrawn(w)
        Assert.Equal("8", w.MagTB.Text)
        w.Close()
    End Sub

    <Fact>
    Public Sub WheelZoomsByATenth()
        Dim w As MainWindow = Open()
        Dim before As Bitmap = Picture(w)
        ' Button 4 is a wheel notch one way: more than a tenth of the sampled pixels must change.
        ' Button 5 turns it back, and the picture must come within 2 percent of the start, not
        ' exactly.
        ClickAt(w.MainPB, 400, 200, 4)
        WaitDrawn(w)
        Assert.Equal("Untitled", w.LocationComboBox.Text)
        Assert.True(Changed(before, Picture(w)) > 0.1)
        ClickAt(w.MainPB, 400, 200, 5)
        WaitDrawn(w)
        Assert.True(Changed(before, Picture(w)) < 0.02)
        w.Close()
    End Sub

    <Fact>
    Public Sub ZoomButtonsAndBack()
        Dim w As MainWindow = Open()
        w.ZoomInBUT.PerformClick()
        WaitDrawn(w)
        Assert.Equal("8", w.MagTB.Text)
        w.ZoomOutBUT.PerformClick()
        WaitDrawn(w)
        ' Zoom out divides by 8 (8 to 1); each Back then steps through the view history, first to
        ' 8 and then to 1.
        Assert.Equal("1", w.MagTB.Text)
        w.BackBUT.PerformClick()
        WaitDrawn(w)
        Assert.Equal(8.0, Val(w.MagTB.Text))
        w.BackBUT.PerformClick()
        WaitDrawn(w)
        Assert.Equal(1.0, Val(w.MagTB.Text))
        w.Close()
    End Sub

    <Fact>
    Public Sub CtrlDragPans()
        Dim w As MainWindow = Open()
        Dim before As Bitmap = Picture(w)
        Dim p As Point = w.MainPB.PointToScreen(New Point(300, 400))
        Xdo("mousemove " & p.X & " " & p.Y)
        Xdo("keydown ctrl")
        Xdo("mousedown 1")
        ' A 100-pixel drag right moves the centre from -0.5 to -1.0, half a unit at 200 pixels per
        ' unit, and magnification stays 1.
        Xdo("mousemove " & p.X + 100 & " " & p.Y)
        Xdo("mouseup 1")
        Xdo("keyup ctrl")
        WaitDrawn(w)
        Assert.Equal(-1.0, Val(w.XcoordTB.Text), 3)
        Assert.Equal("1", w.MagTB.Text)
        Dim after As Bitmap = Picture(w)
        ' The view follows the pointer, so old column 300 must reappear at column 400; every tenth
        ' row is checked.
        For y As Integer = 0 To 790 Step 10
            Assert.Equal(before.GetPixel(300, y), after.GetPixel(400, y))
        Next
        ' A Ctrl-click that does not move is no drag, and later clicks zoom again.
        ClickAt(w.MainPB, 400, 400, 1, "ctrl")
        ' Magnification is still 1 after the motionless Ctrl-click, so this plain click must give
        ' 2.
        ClickAt(w.MainPB, 400, 400)
        WaitDrawn(w)
        Assert.Equal("2", w.MagTB.Text)
        ' So do clicks after a drag let go while a drawing runs.
        w.MaxDepthNUD.Value = 16
        ' Depth 16 makes the redraw long enough for the drag to be released while it still runs.
        w.RedrawBUT.PerformClick()
        ' One xdotool call carries the whole drag, so it completes quickly, before the drawing
        ' ends.
        Xdo("mousemove " & p.X & " " & p.Y & " keydown ctrl mousedown 1 mousemove " & p.X + 100 & " " & p.Y & " mouseup 1 keyup ctrl")
        WaitDrawn(w)
        w.MaxDepthNUD.Value = 8
        ClickAt(w.MainPB, 400, 400)
        WaitDrawn(w)
        ' The click after the drag doubles 2 to 4.
        Assert.Equal("4", w.MagTB.Text)
        w.Close()
    End Sub

    <Fact>
    Public Sub SwappedAndFlippedViewZoomsAndPansUnderThePointer()
        Dim w As MainWindow = Open()
        w.SwapXYCB.Checked = True
        WaitDrawn(w)
        w.FlipXCB.Checked = True
        WaitDrawn(w)
        ' With X and Y swapped and X flipped, pixel (300, 200) shows the point (0.5, 0.5).
        ClickAt(w.MainPB, 300, 200)
        WaitDrawn(w)
        ' A click recentres on the clicked point, so the centre now equals the point under pixel
        ' (300, 200).
        Assert.Equal(0.5, Val(w.XcoordTB.Text), 3)
        Assert.Equal(0.5, Val(w.YcoordTB.Text), 3)
        Dim before As Bitmap = Picture(w)
        Dim p As Point = w.MainPB.PointToScreen(New Point(300, 400))
        ' Same drag as in CtrlDragPans: the picture must still move with the pointer on screen
        ' despite the swap and flip.
        Xdo("mousemove " & p.X & " " & p.Y & " keydown ctrl mousedown 1 mousemove " & p.X + 100 & " " & p.Y & " mouseup 1 keyup ctrl")
        WaitDrawn(w)
        Dim after As Bitmap = Picture(w)
        For y As Integer = 0 To 790 Step 10
            Assert.Equal(before.GetPixel(300, y), after.GetPixel(400, y))
        Next
        w.Close()
    End Sub

    <Fact>
    Public Sub TypedViewRedrawsAndHaltStops()
        Dim w As MainWindow = Open()
        Dim before As Bitmap = Picture(w)
        w.XcoordTB.Text = "-0.743643887037151"
        w.YcoordTB.Text = "0.13182590420533"
        ' Magnification is typed in word form; the checks after the redraw require all typed boxes
        ' to keep their text unchanged.
        w.MagTB.Text = "2.5 million"
        w.MaxDepthNUD.Value = 12
        w.RedrawBUT.PerformClick()
        ' While drawing, the Redraw button reads Halt; WaitDrawn waits for Redraw and an empty
        ' progress bar.
        Assert.Equal("Halt", w.RedrawBUT.Text)
        WaitDrawn(w)
        Assert.Equal("2.5 million", w.MagTB.Text)
        Assert.Equal("-0.743643887037151", w.XcoordTB.Text)
        Assert.Equal("0.13182590420533", w.YcoordTB.Text)
        Assert.Equal(12D, w.MaxDepthNUD.Value)
        Assert.True(Changed(before, Picture(w)) > 0.5)
        w.MagTB.Text = "1 million"
        w.RedrawBUT.PerformClick()
        Pump(0.2)
        ' A second press 0.2 seconds after the first halts the drawing.
        w.RedrawBUT.PerformClick()
        WaitDrawn(w)
        Dim halted As Bitmap = Picture(w)
        ' Samples the diagonal (0, 0), (2, 2) … (798, 798); at least one pixel must show
        ' DarkSlateGray in the halted picture.
        Assert.Contains(Color.DarkSlateGray.ToArgb(), Enumerable.Range(0, 400).Select(Function(i) halted.GetPixel(2 * i, 2 * i).ToArgb()))
        w.Close()
    End Sub

    <Fact>
    Public Sub PointerShowsDepthAndJuliaPreview()
        Dim w As MainWindow = Open()
        Dim p As Point = w.MainPB.PointToScreen(New Point(150, 400))
        Xdo("mousemove " & p.X & " " & p.Y)
        ' Only hovering, no click: the Info line and the Julia preview follow the pointer.
        Dim first As Bitmap = Picture(w.JuliaPB)
        Assert.StartsWith("Depth =", w.Info.Text)
        Xdo("mousemove " & p.X + 50 & " " & p.Y - 300)
        ' Moving 50 right and 300 up must change more than a tenth of the preview's sampled
        ' pixels.
        Assert.True(Changed(first, Picture(w.JuliaPB)) > 0.1)
        w.Close()
    End Sub

End Class
