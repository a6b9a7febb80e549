''' <summary>
''' xUnit tests drive a MainWindow through its controls and judge it by captured pictures and
''' control states. Each test captures a baseline with Picture before touching anything, changes one
''' control, waits with WaitDrawn or Pump, and compares pictures with Changed against a threshold.
''' Undoing a change is usually expected to give exactly 0.0. Each test closes its window at the
''' end.
''' </summary>
Public Class AppearanceTests

    <Fact>
    Public Sub MandelbrotJuliaAndBoth()
        Dim w As MainWindow = Open()
        Dim mandelbrot As Bitmap = Picture(w)
        w.JuliaRB.Checked = True
        WaitDrawn(w)
        Dim julia As Bitmap = Picture(w)
        Assert.True(Changed(mandelbrot, julia) > 0.3)
        ' Julia mode is expected to recentre x on 0 and hide the JuliaPB preview, which reappears
        ' on return to Mandelbrot.
        Assert.Equal("0", w.XcoordTB.Text.Trim())
        Assert.False(w.JuliaPB.Visible)
        w.ManJulRB.Checked = True
        WaitDrawn(w)
        Assert.True(Changed(julia, Picture(w)) > 0.3)
        Assert.True(Changed(mandelbrot, Picture(w)) > 0.3)
        w.MandelbrotRB.Checked = True
        WaitDrawn(w)
        ' Back in Mandelbrot mode the picture must match the first capture exactly.
        Assert.Equal(0.0, Changed(mandelbrot, Picture(w)))
        Assert.True(w.JuliaPB.Visible)
        w.Close()
    End Sub

    <Fact>
    Public Sub ColouringMethods()
        Dim w As MainWindow = Open()
        Dim count As Bitmap = Picture(w)
        For Each method As RadioButton In {w.ModRB, w.ArgRB, w.EpsilonRB, w.UpsilonRB}
            method.Checked = True
            WaitDrawn(w)
            ' Each colouring method is compared with the count picture, not with the previous
            ' method, and its Text labels a failure.
            Assert.True(Changed(count, Picture(w)) > 0.1, method.Text)
        Next
        ' With inversion, the pixel at the origin has no inverse; the picture is drawn all the same.
        w.ModRB.Checked = True
        w.InvertCB.Checked = True
        WaitDrawn(w)
        Dim inverted As Bitmap = Picture(w)
        ' With inversion still on, centring x at 0 must give a picture that differs from the
        ' earlier inverted one by more than 0.1.
        w.XcoordTB.Text = "0"
        w.RedrawBUT.PerformClick()
        WaitDrawn(w)
        Assert.True(Changed(inverted, Picture(w)) > 0.1)
        w.InvertCB.Checked = False
        w.XcoordTB.Text = "-0.5"
        w.PeriodRB.Checked = True
        WaitDrawn(w)
        Dim period As Bitmap = Picture(w)
        ' Periodicity disables the depth spinner, and returning to count must enable it again.
        Assert.False(w.MaxDepthNUD.Enabled)
        ' Periodicity colours with the 16 Colour palette.
        Assert.True(Colours(period) <= 17)
        Assert.True(Changed(count, period) > 0.1)
        w.CountRB.Checked = True
        WaitDrawn(w)
        Assert.True(w.MaxDepthNUD.Enabled)
        w.Close()
    End Sub

    <Fact>
    Public Sub InvertSquareSwapAndFlips()
        Dim w As MainWindow = Open()
        ' Moving the centre to y = 0.5 breaks the Mandelbrot set's top-bottom symmetry, so FlipY
        ' also has a visible effect.
        w.YcoordTB.Text = "0.5"
        w.RedrawBUT.PerformClick()
        WaitDrawn(w)
        Dim plain As Bitmap = Picture(w)
        For Each box As CheckBox In {w.InvertCB, w.SquareCB, w.SwapXYCB, w.FlipXCB, w.FlipYCB}
            box.Checked = True
            WaitDrawn(w)
            Assert.True(Changed(plain, Picture(w)) > 0.1, box.Text)
            box.Checked = False
            WaitDrawn(w)
            Assert.Equal(0.0, Changed(plain, Picture(w)))
        Next
        w.Close()
    End Sub

    <Fact>
    Public Sub CriticalPointButtons()
        Dim w As MainWindow = Open()
        Assert.False(w.SecondcpRB.Enabled)
        ' Formula 3 enables the second and both critical-point buttons; formula 0 disables them
        ' again and rechecks the first point.
        w.AlgorithmComboBox.SelectedIndex = 3
        WaitDrawn(w)
        Assert.True(w.SecondcpRB.Enabled And w.BothcpRB.Enabled)
        Dim first As Bitmap = Picture(w)
        w.SecondcpRB.Checked = True
        WaitDrawn(w)
        Dim second As Bitmap = Picture(w)
        Assert.True(Changed(first, second) > 0.05)
        w.BothcpRB.Checked = True
        WaitDrawn(w)
        Dim both As Bitmap = Picture(w)
        Assert.True(Changed(first, both) > 0.05 And Changed(second, both) > 0.05)
        Assert.True(w.OverlapCB.Enabled)
        w.OverlapCB.Checked = True
        WaitDrawn(w)
        Assert.True(Changed(both, Picture(w)) > 0.05)
        w.AlgorithmComboBox.SelectedIndex = 0
        WaitDrawn(w)
        Assert.True(w.FirstcpRB.Checked And Not w.SecondcpRB.Enabled)
        w.Close()
    End Sub

    <Fact>
    Public Sub AltClicks()
        Dim w As MainWindow = Open()
        w.AlgorithmComboBox.SelectedIndex = 2
        WaitDrawn(w)
        Dim before As Bitmap = Picture(w)
        ' Left: the orbit of the clicked point is traced over the picture, with no new drawing.
        ClickAt(w.MainPB, 200, 300, 1, "alt")
        Dim traced As Bitmap = Picture(w)
        ' The orbit trace may change only a small part of the picture, between 0.0001 and 0.05,
        ' and the Redraw button keeps its text.
        Assert.InRange(Changed(before, traced), 0.0001, 0.05)
        Assert.Equal("Redraw", w.RedrawBUT.Text)
        ' Middle: the clicked point becomes the parameter R.
        ClickAt(w.MainPB, 200, 300, 2, "alt")
        WaitDrawn(w)
        ' The third argument, 2, compares rx and ry to two decimal places.
        Assert.Equal(-0.75, CDbl(w.rxNUD.Value), 2)
        Assert.Equal(0.5, CDbl(w.ryNUD.Value), 2)
        Dim moved As Bitmap = Picture(w)
        Assert.True(Changed(before, moved) > 0.1)
        ' Right: orbits start from the clicked point instead of the critical point.
        ClickAt(w.MainPB, 100, 100, 3, "alt")
        WaitDrawn(w)
        Assert.True(Changed(moved, Picture(w)) > 0.05)
        w.Close()
    End Sub

    <Fact>
    Public Sub ColourOffsetZoomNormaliseAndZero()
        Dim w As MainWindow = Open()
        Dim plain As Bitmap = Picture(w)
        w.ColourOffsetTrackBar.Value = 40
        Pump(0.5)
        Assert.Equal("Colour offset =  40", w.ColourOffsetL.Text)
        Assert.True(Changed(plain, Picture(w)) > 0.1)
        ' Values 12 and 8 both read 2.00, in opposite wording, on either side of 10. The later
        ' exact match with the plain picture needs zoom 10 with zero offset to equal the opening
        ' state.
        w.ColourZoomTrackBar.Value = 12
        Pump(0.5)
        Assert.Equal("Levels per colour = 2.00", w.ColourZoomL.Text)
        w.ColourZoomTrackBar.Value = 8
        Pump(0.5)
        Assert.Equal("Colours per level = 2.00", w.ColourZoomL.Text)
        w.ColourZoomTrackBar.Value = 10
        w.ZeroBUT.PerformClick()
        Pump(0.5)
        Assert.Equal(0, w.ColourOffsetTrackBar.Value)
        Assert.Equal(0.0, Changed(plain, Picture(w)))
        w.NormaliseBUT.PerformClick()
        Pump(0.5)
        Assert.NotEqual(0, w.ColourOffsetTrackBar.Value)
        Assert.True(Changed(plain, Picture(w)) > 0.1)
        w.Close()
    End Sub

    <Fact>
    Public Sub DisplayOptionsRecolour()
        Dim w As MainWindow = Open()
        Dim plain As Bitmap = Picture(w)
        ' Each of the fourteen display boxes must change the picture by more than 0.0005 when
        ' ticked and bring it back under 0.0005 when unticked. WaitDrawn is followed by Pump each
        ' time.
        For Each box As CheckBox In {w.ComplementaryCB, w.DepthCB, w.RepeatCB, w.MirrorCB, w.BandedCB, w.EmbossedCB, w.StretchCB, w.LabelsCB, w.ThreeDimCB, w.GridCB, w.SmoothCB, w.GradientCB, w.ContoursCB, w.ChaosMapCB}
            box.Checked = True
            WaitDrawn(w)
            Pump(0.3)
            Dim shown As Bitmap = Picture(w)
            Assert.True(Changed(plain, shown) > 0.0005, box.Text)
            ' The 3D view shows the set's colours, not a black picture.
            If box Is w.ThreeDimCB Then Assert.True(Colours(shown) > 10, "3D colours")
            If box Is w.ContoursCB Then
                ' While contours are on, a new contour level must alter the picture again.
                w.ContourLevelNUD.Value = 20
                Pump(0.3)
                Assert.True(Changed(shown, Picture(w)) > 0.0005, "contour level")
            End If
            box.Checked = False
            WaitDrawn(w)
            Pump(0.3)
            Assert.True(Changed(plain, Picture(w)) < 0.0005, box.Text & " off")
        Next
        w.Close()
    End Sub

End Class
