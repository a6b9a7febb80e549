''' <summary>
''' xUnit tests check the formula families and the parameter controls of a MainWindow. The private
''' EveryFormulaDraws runs every entry of AlgorithmComboBox for one mode and is shared by the
''' escape, Newton and Hopalong tests. The other tests compare pictures by colour count, by Changed
''' thresholds, or by a mirrored pixel grid. Each test sets a control, waits with WaitDrawn before
''' capturing, and closes its window.
''' </summary>
Public Class FormulaTests

    ''' <summary>
    ''' Depth is set before the mode. Each formula passes only if its picture has more than one
    ''' colour, and the message names the mode and index.
    ''' </summary>
    Private Sub EveryFormulaDraws(mode As RadioButton, depth As Integer, w As MainWindow)
        w.MaxDepthNUD.Value = depth
        mode.Checked = True
        WaitDrawn(w)
        For i As Integer = 0 To w.AlgorithmComboBox.Items.Count - 1
            w.AlgorithmComboBox.SelectedIndex = i
            WaitDrawn(w)
            Dim bmp = Picture(w)
            Assert.True(Colours(bmp) > 1, mode.Text & " formula " & i & " draws one colour")
        Next
    End Sub

    <Fact>
    Public Sub EveryEscapeFormulaDraws()
        Dim w As MainWindow = Open()
        EveryFormulaDraws(w.EscapeRB, 8, w)
        w.Close()
    End Sub

    <Fact>
    Public Sub EveryNewtonFormulaDraws()
        Dim w As MainWindow = Open()
        EveryFormulaDraws(w.NewtonRB, 1, w)
        w.Close()
    End Sub

    <Fact>
    Public Sub EveryHopalongMapDraws()
        Dim w As MainWindow = Open()
        EveryFormulaDraws(w.HopalongRB, 8, w)
        w.Close()
    End Sub

    <Fact>
    Public Sub CriticalPointsTakeTheSignOfB()
        ' Formula 3 starts from a square root of (A + iB) / 3 and formula 6 from one of A + iB;
        ' negating B mirrors each picture top to bottom (at magnification 2, where formula 6's
        ' edge shows).
        Dim w As MainWindow = Open()
        For Each formula As Integer In {3, 6}
            w.AlgorithmComboBox.SelectedIndex = formula
            WaitDrawn(w)
            w.MagTB.Text = "2"
            w.ryNUD.Value = 0.5D
            WaitDrawn(w)
            Dim up As Bitmap = Picture(w)
            w.ryNUD.Value = -0.5D
            WaitDrawn(w)
            Dim down As Bitmap = Picture(w)
            Dim differ As Integer
            ' Every tenth pixel is sampled: 80 columns by 79 rows, 6320 points. Row y of up is
            ' compared with row 800 - y of down, so y = 10 meets 790. y starts at 10 to keep 800 -
            ' y inside the picture, and fewer than 20 mismatches pass.
            For x As Integer = 0 To 799 Step 10
                For y As Integer = 10 To 790 Step 10
                    If up.GetPixel(x, y) <> down.GetPixel(x, 800 - y) Then differ += 1
                Next
            Next
            Assert.True(differ < 20, "formula " & formula & ": " & differ)
        Next
        w.Close()
    End Sub

    <Fact>
    Public Sub NewtonFormulasCountAndStepRight()
        Dim w As MainWindow = Open()
        w.NewtonRB.Checked = True
        WaitDrawn(w)
        w.MaxDepthNUD.Value = 5
        WaitDrawn(w)
        ' z^R - 1 with R = 3 takes the same steps as z^3 - R with R = 1.
        Dim cubic As Bitmap = Picture(w)
        w.AlgorithmComboBox.SelectedIndex = 1
        WaitDrawn(w)
        w.rxNUD.Value = 3D
        WaitDrawn(w)
        ' The two pictures need only agree to within 0.02, not exactly.
        Assert.True(Changed(cubic, Picture(w)) < 0.02)
        ' tan(z^(R+1)) with R = 0 is tan(z), whose roots draw basins.
        w.AlgorithmComboBox.SelectedIndex = 14
        WaitDrawn(w)
        w.rxNUD.Value = 0D
        WaitDrawn(w)
        Assert.True(Colours(Picture(w)) > 1)
        w.Close()
    End Sub

    <Fact>
    Public Sub ResetRestoresTheStartingView()
        Dim w As MainWindow = Open()
        w.AlgorithmComboBox.SelectedIndex = 2
        WaitDrawn(w)
        Dim start As Bitmap = Picture(w)
        ' Formula 2 opens centred at x = 0.25. After a zoom and an R change, Reset must bring back
        ' that centre, y 0, magnification 1, rx 1 and the identical picture.
        Assert.Equal("0.25", w.XcoordTB.Text)
        w.ZoomInBUT.PerformClick()
        WaitDrawn(w)
        w.rxNUD.Value = 0.5D
        WaitDrawn(w)
        w.ResetBUT.PerformClick()
        WaitDrawn(w)
        Assert.Equal("0.25", w.XcoordTB.Text)
        Assert.Equal("0", w.YcoordTB.Text)
        Assert.Equal("1", w.MagTB.Text)
        Assert.Equal(1D, w.rxNUD.Value)
        Assert.Equal(0.0, Changed(start, Picture(w)))
        w.Close()
    End Sub

    <Fact>
    Public Sub TimesCAndSpinnersRedraw()
        Dim w As MainWindow = Open()
        w.AlgorithmComboBox.SelectedIndex = 2
        WaitDrawn(w)
        Dim plus As Bitmap = Picture(w)
        w.TimesCRB.Checked = True
        WaitDrawn(w)
        Dim times As Bitmap = Picture(w)
        Assert.True(Changed(plus, times) > 0.1)
        w.AddCRB.Checked = True
        WaitDrawn(w)
        ' Switching back to adding C must reproduce the plus picture exactly.
        Assert.Equal(0.0, Changed(plus, Picture(w)))
        For Each spinner As NumericUpDown In {w.rxNUD, w.ryNUD, w.OXNUD, w.OYNUD}
            ' before is recaptured on each pass, so each spinner's 0.3 step is judged against the
            ' picture just before it, not the first one.
            Dim before As Bitmap = Picture(w)
            spinner.Value += 0.3D
            WaitDrawn(w)
            Assert.True(Changed(before, Picture(w)) > 0.05, spinner.Name)
        Next
        w.Close()
    End Sub

    <Fact>
    Public Sub NewtonMultipleColour()
        Dim w As MainWindow = Open()
        w.NewtonRB.Checked = True
        WaitDrawn(w)
        Dim one As Bitmap = Picture(w)
        w.MultipleColourCB.Checked = True
        WaitDrawn(w)
        ' Multiple colouring must change over half the picture and hide the palette strip.
        Assert.True(Changed(one, Picture(w)) > 0.5)
        Assert.False(w.PallettePB.Visible)
        w.Close()
    End Sub

    <Fact>
    Public Sub HopalongBasinAndRotate()
        Dim w As MainWindow = Open()
        w.HopalongRB.Checked = True
        WaitDrawn(w)
        Dim bare As Bitmap = Picture(w)
        w.BasinCB.Checked = True
        WaitDrawn(w)
        Assert.True(Changed(bare, Picture(w)) > 0.3)
        w.BasinCB.Checked = False
        WaitDrawn(w)
        Dim still As Bitmap = Picture(w)
        w.RotateCB.Checked = True
        Pump(1)
        Dim turned As Bitmap = Picture(w)
        ' Rotation is shown by a change after a second of pumping. Once unticked, two captures
        ' half a second apart must match.
        Assert.True(Changed(still, turned) > 0.005)
        w.RotateCB.Checked = False
        Pump(0.5)
        Dim stopped As Bitmap = Picture(w)
        Pump(0.5)
        Assert.Equal(0.0, Changed(stopped, Picture(w)))
        w.Close()
    End Sub

End Class
