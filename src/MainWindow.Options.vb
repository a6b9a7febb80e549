' Handles the main window's option controls for display, colouring, mode, formula, zoom and
' critical-point choices. After a change it does one of two things: it rebuilds the picture from
' the existing buffer (RedrawBitmap then MainPB.Invalidate), or it clears the buffer and
' recomputes (ResetBuffer then StartBackgroundWorker). Most handlers return at once while
' AbortInterruptFlag is set, because ResetAlgorithm and ChangeSelectedAlgorithm set it while they
' change controls themselves. If the background worker is running, the recompute paths cancel it
' and set RedrawAgain instead of clearing the buffer under it. LockBitmap and UnlockBitmap must be
' called in pairs, sharing bmpdata, rgbvalues and bmplocked.
Imports System.Threading.Thread
Imports System.Math
Imports System.ComponentModel


Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Supports slope shading of real and imaginary parts simultaneously.
    ''' </summary>
    Private Function GetSlopeHR(x, y)
        ' The parameters have no declared type, so they are Object and the arithmetic is late
        ' bound. At row or column 0 the left or upper neighbour would be index -1, so those pixels
        ' return a flat 0.
        If (x = 0) Or (y = 0) Then Return 0
        Try
            Dim S As Integer
            Dim C As Integer = hrbuffer(x, y)
            ' Sums the backward differences in x and y, 2C - left - above. For example, C=10,
            ' left=7 and above=9 give 3+1=4, which is kept. With left=8 the sum is 3, which the
            ' next line sets to 0.
            S = C - hrbuffer(x - 1, y) + C - hrbuffer(x, y - 1)
            ' Slopes smaller than 4 in magnitude are flattened so that small noise in the buffer
            ' gives no shading.
            If Abs(S) < 4 Then S = 0
            Return S

        Catch ex As Exception
            ' Any failed read or conversion is shaded as flat instead of stopping the drawing.
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Supports slope shading of imaginary part: selected colours.
    ''' </summary>
    Private Function GetGradientHR(x, y)
        ' The same edge rule as GetSlopeHR applies: pixels on the first row or column have no left
        ' or upper neighbour.
        If (x = 0) Or (y = 0) Then Return 0
        Try
            Dim iy As Integer = -1
            ' Only the low 24 bits of the buffer value are compared. The top byte is masked off
            ' here and in both neighbour reads.
            Dim ix As Integer = hrbuffer(x, y) And &HFFFFFF
            ' Pixels whose low 24 bits are zero get 0, the same as edges and failures.
            If ix = 0 Then Return 0
            ' This is the Euclidean length of the two backward differences, rounded when it is
            ' stored in the Integer. For example, ix=100, left=97 and above=96 give √(9+16)=5.
            iy = Math.Sqrt((ix - (hrbuffer(x - 1, y) And &HFFFFFF)) ^ 2 + (ix - (hrbuffer(x, y - 1) And &HFFFFFF)) ^ 2)
            ' The square root is never negative, so this turns lengths 0 and 1 into 0.
            If Abs(iy) < 2 Then iy = 0
            ' A flat pixel returns 1, not 0, which sets it apart from the edge, zero and failure
            ' cases. The length 5 from the example above returns 81.
            Return 16 * iy + 1
        Catch ex As Exception
        End Try
        ' Reached only when the Try block threw, since every other path has already returned.
        Return 0
    End Function


    ''' <summary>
    ''' Returns True where a pixel's 3x3 neighbourhood, quantised to steps of 16, is not level with
    ''' the centre. The result marks contour lines.
    ''' </summary>
    Private Function ContourHR(x, y)
        ' The two border checks keep every x+ix and y+iy in the window inside 0 to hrbmsize-1.
        If (x = 0) Or (y = 0) Then Return False
        If (x = hrbmsize - 1) Or (y = hrbmsize - 1) Then Return False
        Dim n As Integer = 0
        For ix As Integer = -1 To 1 : For iy As Integer = -1 To 1
                ' Masking to 24 bits and shifting right by 4 groups values into levels of 16, so
                ' 0-15 is level 0 and 16-31 is level 1. The centre pixel is counted too.
                n += (hrbuffer(x + ix, y + iy) And &HFFFFFF) >> 4
            Next : Next
        ' In a level area n equals 9 times the centre level. With the centre at level 5 and one
        ' neighbour at 6, n=46 against 45, which is not a contour. Two neighbours at 6 give a
        ' difference of 2, which is a contour. A neighbour above and one below the centre level
        ' cancel out.
        If Abs(n - 9 * ((hrbuffer(x, y) And &HFFFFFF) >> 4)) > 1 Then Return True
        Return False
    End Function


    ''' <summary>
    ''' Redraws the bitmap on change (perhaps with minor exceptions).
    ''' </summary>
    Private Sub RB_CheckedChanged(sender As Object, e As EventArgs) Handles EpsilonRB.CheckedChanged, ArgRB.CheckedChanged, ModRB.CheckedChanged, CountRB.CheckedChanged, UpsilonRB.CheckedChanged
        ' Skips changes made by code that has set AbortInterruptFlag while it adjusts controls.
        If AbortInterruptFlag Then Exit Sub
        ' Switching radio buttons raises this event for both the button being cleared and the one
        ' being set. Acting only on the checked one gives one redraw per switch.
        If sender.checked Then
            ' Restores the depth controls, which PeriodRB_CheckedChanged disables while period
            ' colouring is chosen.
            MaxDepthL.Enabled = True
            MaxDepthNUD.Enabled = True
            Redraw()
        End If
    End Sub


    ''' <summary>
    ''' Unlike the other colour buttons, this handler also acts when PeriodRB is cleared, to undo
    ''' what it did when it was set. It has no AbortInterruptFlag check.
    ''' </summary>
    Private Sub PeriodRB_CheckedChanged(sender As Object, e As EventArgs) Handles PeriodRB.CheckedChanged
        If sender.checked Then
            MaxDepthL.Enabled = False
            MaxDepthNUD.Enabled = False
            Redraw()
            ' Period colouring switches to the 16-colour palette and hides the Julia preview.
            ' Leaving it restores the Default palette and shows the preview.
            SetupPallette("16 Colour")
            JuliaPB.Hide()
        Else
            MaxDepthL.Enabled = True
            MaxDepthNUD.Enabled = True
            Redraw()
            SetupPallette("Default")
            JuliaPB.Show()
        End If
    End Sub


    ''' <summary>
    ''' Redraw the main picture.
    ''' </summary>
    Private Sub Options_Changed(sender As Object, e As EventArgs) Handles DepthCB.CheckedChanged, ComplementaryCB.CheckedChanged, LabelsCB.CheckedChanged, BandedCB.CheckedChanged, RepeatCB.CheckedChanged, StretchCB.CheckedChanged, MirrorCB.CheckedChanged, EmbossedCB.CheckedChanged, ThreeDimCB.CheckedChanged, ChaosMapCB.CheckedChanged, MultipleColourCB.CheckedChanged, ContoursCB.CheckedChanged, GradientCB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        ' The check box states are recorded in CurrentLocation before anything else. This happens
        ' even when the bitmap is locked and the repaint is skipped.
        SetCurrentLocationFlags()
        ContourLevelNUD.Enabled = ContoursCB.Checked
        ' While LockBitmap's copy is in use the picture is not rebuilt. The palette panels below
        ' are then left as they were.
        If bmplocked Then Exit Sub
        'Update image.
        RedrawBitmap()
        MainPB.Invalidate()
        ' With Multiple colour checked the palette controls are hidden or disabled.
        If MultipleColourCB.Checked Then
            PallettePB.Hide() : PalletteGroupBox.Enabled = False : AppearanceOptionsPanel.Enabled = False
        Else
            PallettePB.Show() : PalletteGroupBox.Enabled = True : AppearanceOptionsPanel.Enabled = True
        End If
    End Sub


    Private Sub ContourLevelNUD_ValueChanged(sender As Object, e As EventArgs) Handles ContourLevelNUD.ValueChanged
        ' A new contour level only needs the bitmap rebuilt from the buffer.
        If AbortInterruptFlag Or bmplocked Then Exit Sub
        RedrawBitmap()
        MainPB.Invalidate()
    End Sub


    ''' <summary>
    ''' Set combobox option settings.
    ''' </summary>
    Private Sub GridCB_CheckedChanged(sender As Object, e As EventArgs) Handles GridCB.CheckedChanged
        ' No bitmap rebuild and no worker run happen here. The flags are recorded and only a
        ' repaint is requested.
        SetCurrentLocationFlags()
        MainPB.Invalidate()
    End Sub


    Private Sub OverlapCB_CheckedChanged(sender As Object, e As EventArgs) Handles OverlapCB.CheckedChanged
        If Not AbortInterruptFlag Then Redraw()
    End Sub


    ''' <summary>
    ''' Settings which require backgroundworker. Set combobox parameters.
    ''' </summary>
    Private Sub SmoothCB_CheckedChanged(sender As Object, e As EventArgs) Handles SmoothCB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        SetCurrentLocationFlags()
        ' Unlike Options_Changed, smoothing clears the whole buffer and recomputes it. This
        ' handler starts the worker without first checking BackgroundWorkerRunning.
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()
    End Sub


    ''' <summary>
    ''' Settings which require redraw.
    ''' </summary>
    Private Sub CB_CheckedChanged(sender As Object, e As EventArgs) Handles InvertCB.CheckedChanged, SwapXYCB.CheckedChanged, FlipXCB.CheckedChanged, FlipYCB.CheckedChanged, SquareCB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        ' These check boxes change the view itself, so Redraw re-reads the location boxes and
        ' recomputes.
        Redraw()
    End Sub


    Private Sub NormaliseButton_Click(sender As Object, e As EventArgs) Handles NormaliseBUT.Click
        UpdateTrackbar1()
        ' The colour offset is derived from mincount in steps of 16. It wraps at 256 for
        ' 1024-level palettes and at the level count otherwise. For example, mincount 5000 gives
        ' 312, which becomes 56 with 1024 or 256 levels and 12 with 100 levels.
        If CurrentPallette.Ncolourlevels = 1024 Then
            ColourOffsetTrackBar.Value = (mincount \ 16) Mod 256
        Else
            ColourOffsetTrackBar.Value = (mincount \ 16) Mod CurrentPallette.Ncolourlevels
        End If
        ' The trackbar value is copied into CurrentLocation so that RedrawBitmap uses it.
        CurrentLocation.ColourOffset = ColourOffsetTrackBar.Value
        SetCurrentLocationFlags()
        RedrawBitmap()
        MainPB.Invalidate()
    End Sub


    Private Sub ZeroButton_Click(sender As Object, e As EventArgs) Handles ZeroBUT.Click
        UpdateTrackbar1()
        ' Clears the colour offset and rebuilds the picture without recomputing.
        ColourOffsetTrackBar.Value = 0
        CurrentLocation.ColourOffset = ColourOffsetTrackBar.Value
        SetCurrentLocationFlags()
        RedrawBitmap()
        MainPB.Invalidate()
    End Sub


    Private Sub ResetButton_Click(sender As Object, e As EventArgs) Handles ResetBUT.Click
        ' Restores the default view and parameters for the current formula. The low byte drops the
        ' &H100 bit that TimesCRB adds.
        ResetAlgorithm(CurrentLocation.Mode, CurrentLocation.Algorithm And &HFF)
        RotateCB.Checked = False
        ' The rotation angle is cleared as well, so the attractor reappears unturned.
        theta = 0
        ' While the worker runs, the buffer is not cleared. The worker is cancelled and
        ' RedrawAgain is set instead.
        If BackgroundWorkerRunning Then
            BackgroundWorker1.CancelAsync() : RedrawAgain = True : Exit Sub
        End If
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()
    End Sub


    Private Sub RedrawButton_Click(sender As Object, e As EventArgs) Handles RedrawBUT.Click
        ' The If is on one line, so Exit Sub runs only when the worker is running. In that case a
        ' click only cancels the run, and a second click starts the redraw.
        If BackgroundWorkerRunning Then BackgroundWorker1.CancelAsync() : Exit Sub
        RotateCB.Checked = False
        Redraw()
    End Sub


    Private Sub Redraw()
        ' Val reads only the leading number of the text, and the words scale it. For example, "2.5
        ' million" gives 2.5 × 1000000 = 2500000.
        Dim x As Double = Val(MagTB.Text)
        If MagTB.Text.Contains("thousand") Then x *= 1000
        If MagTB.Text.Contains("million") Then x = x * 1000000
        If MagTB.Text.Contains("billion") Then x = x * 1000000000
        ' Any redraw stops rotation, so RotateTimer_Tick stops turning the picture.
        RotateCB.Checked = False
        ' Escape background worker if it is running
        If BackgroundWorkerRunning Then BackgroundWorker1.CancelAsync()
        ' The flags and R values are taken from the controls before the location text boxes are
        ' parsed.
        SetCurrentLocationFlags()
        SetRvalues()
        ' Deal with Mode 0 case (Makes Use not reset)
        If (CurrentLocation.AlgorithmOptions And &H4) And (CurrentLocation.Mode = Modes.Mandelbrot) Then
            juliaoriginX = Val(XcoordTB.Text) : juliaoriginY = Val(YcoordTB.Text) : juliamag = x
        Else
            CurrentLocation.OriginX = Val(XcoordTB.Text) : CurrentLocation.OriginY = Val(YcoordTB.Text)
            CurrentLocation.Mag = x
        End If

        ' Background worker will handle the bitmap.
        If BackgroundWorkerRunning Then
            BackgroundWorker1.CancelAsync() : RedrawAgain = True : Exit Sub
        End If
        ' The worker is not running at this point, so the whole buffer can be cleared before the
        ' recompute starts.
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()
    End Sub


    Private Sub ZoomButton(sender As Object, e As EventArgs) Handles ZoomInBUT.Click, ZoomOutBUT.Click
        ' Each click magnifies by 8 or by 1/8. For example, Mag 1 becomes 8 after Zoom In and
        ' 0.125 after Zoom Out.
        Dim scale As Double = 8
        If sender Is ZoomOutBUT Then scale = 0.125
        ' In the Julia case only juliamag changes and nothing is pushed, so Back does not undo
        ' Julia zooms.
        If (CurrentLocation.AlgorithmOptions And &H4) And (CurrentLocation.Mode = Modes.Mandelbrot) Then
            juliamag *= scale : UpdateLocationBoxes(True)
        Else
            ' The location is pushed before Mag changes, so BackButton can return to the earlier
            ' view.
            LocationStack.Push(CurrentLocation)
            CurrentLocation.Mag = CurrentLocation.Mag * scale
            UpdateLocationBoxes(False)
        End If
        If BackgroundWorkerRunning Then
            BackgroundWorker1.CancelAsync() : RedrawAgain = True : Exit Sub
        End If
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()
    End Sub


    Private Sub BackButton(sender As Object, e As EventArgs) Handles BackBUT.Click
        ' With an empty stack a click does nothing.
        If LocationStack.Count > 0 Then
            CurrentLocation = LocationStack.Pop()
            ' Str writes the numbers with a leading space for non-negative values and a period as
            ' the decimal point. Val reads both back in Redraw.
            XcoordTB.Text = Str(CurrentLocation.OriginX)
            YcoordTB.Text = Str(CurrentLocation.OriginY)
            MagTB.Text = Str(CurrentLocation.Mag)
            If BackgroundWorkerRunning Then
                BackgroundWorker1.CancelAsync() : RedrawAgain = True : Exit Sub
            End If
            ResetBuffer(0, 0, bmsize, bmsize)
            StartBackgroundWorker()
        End If
    End Sub


    ''' <summary>
    ''' ThreeDimCB is also wired to Options_Changed, so a change runs both handlers. This one also
    ''' disables the Labels option while the 3-D view is on.
    ''' </summary>
    Private Sub ThreeDimCB_CheckedChanged(sender As Object, e As EventArgs) Handles ThreeDimCB.CheckedChanged
        LabelsCB.Enabled = Not ThreeDimCB.Checked
        RedrawBitmap()
        MainPB.Invalidate()
    End Sub


    Private Sub LockBitmap(ByRef bmp As Bitmap)
        ' A second lock is ignored while bmplocked is set, so the first lock's bmpdata and
        ' rgbvalues stay in use.
        If bmplocked Then Exit Sub
        bmplocked = True
        Dim rect As Rectangle = New Rectangle(0, 0, bmp.Width, bmp.Height)
        ' The 32-bit format gives 4 bytes per pixel. The bitmap stays locked until UnlockBitmap.
        bmpdata = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppRgb)
        ' Stride is the byte length of one row, so stride times height covers the whole locked
        ' area.
        Dim numbytes As Integer = bmpdata.Stride * bmpdata.Height
        ' ReDim takes an upper bound, so the array has numbytes+1 elements. Only the first
        ' numbytes are copied.
        ReDim rgbvalues(numbytes)
        ' Drawing code then edits rgbvalues. The changes reach the bitmap only when UnlockBitmap
        ' copies them back.
        System.Runtime.InteropServices.Marshal.Copy(bmpdata.Scan0, rgbvalues, 0, numbytes)
    End Sub


    Private Sub UnlockBitmap(ByRef bmp As Bitmap)
        ' Without a matching LockBitmap there is no bmpdata to write to, so the call does nothing.
        If Not bmplocked Then Exit Sub
        Dim numbytes As Integer = bmpdata.Stride * bmpdata.Height
        ' The edited bytes are written back before UnlockBits, which releases the bitmap and ends
        ' the use of bmpdata.
        System.Runtime.InteropServices.Marshal.Copy(rgbvalues, 0, bmpdata.Scan0, numbytes)
        bmp.UnlockBits(bmpdata) : bmplocked = False
    End Sub


    Private Sub MandelbrotRB_CheckedChanged(sender As Object, e As EventArgs) Handles MandelbrotRB.CheckedChanged, JuliaRB.CheckedChanged, ManJulRB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        SetCurrentLocationFlags()
        ' Period colouring is offered only with the Mandelbrot button.
        PeriodRB.Enabled = MandelbrotRB.Checked
        ' Forcing Count colouring can itself raise the colour handlers, each of which may call
        ' Redraw, before the Redraw at the end of this handler.
        CountRB.Checked = True
        InvertCBPanel.Enabled = Not JuliaRB.Checked
        AddTimesPanel.Enabled = Not JuliaRB.Checked
        If JuliaRB.Checked Then
            JuliaPB.Hide() : CritPointsPanel.Enabled = False
            ' Choosing Julia resets the Julia view to origin 0,0 at magnification 1. The location
            ' boxes then show that view.
            juliaoriginX = 0 : juliaoriginY = 0 : juliamag = 1 : UpdateLocationBoxes(True)
        Else
            JuliaPB.Show() : CritPointsPanel.Enabled = True
            UpdateLocationBoxes(False)
        End If
        Redraw()
    End Sub


    ''' <summary>
    ''' Determine how many critical points to find. And which.
    ''' </summary>
    Private Sub CPbutton_CheckedChanged(sender As Object, e As EventArgs) Handles SecondcpRB.CheckedChanged, BothcpRB.CheckedChanged, FirstcpRB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        ' SetCritPntsFlag also enables OverlapCB only when both points are chosen.
        SetCritPntsFlag()
        ' The critical-point choice lives in bits 29-31 of DisplayOptions, where
        ' SetCurrentLocationFlags records it. The mask keeps bits 0-28 of the other options. Flag
        ' 7 fills all three bits, which makes the value negative as an Integer.
        CurrentLocation.DisplayOptions = (CurrentLocation.DisplayOptions And &H1FFFFFFF) Or _
             (CritPntsFlag << 29)
        ' A different choice of critical points changes the computed values, so the whole buffer
        ' is recomputed.
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()
    End Sub


    Private Sub SetCritPntsFlag()
        OverlapCB.Enabled = BothcpRB.Checked
        ' Select Case True takes the first checked button. If none is checked, CritPntsFlag keeps
        ' its value.
        Select Case True
            Case FirstcpRB.Checked : CritPntsFlag = 1
            Case SecondcpRB.Checked : CritPntsFlag = 2
            Case BothcpRB.Checked
                ' Formulas whose low byte is 6 or 7 get flag 7 for Both. Every other formula gets
                ' 3.
                If (CurrentLocation.Algorithm And &HFF) = 6 Or
                    (CurrentLocation.Algorithm And &HFF) = 7 Then
                    CritPntsFlag = 7
                Else
                    CritPntsFlag = 3
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Specify the function mode: selects value of class variable mode and resets combobox entries.
    ''' </summary>
    Private Sub ModeChanged(sender As Object, e As EventArgs) Handles EscapeRB.CheckedChanged, NewtonRB.CheckedChanged, HopalongRB.CheckedChanged
        ' Each switch raises this event for the button being cleared and the one being set.
        ' Testing sender together with Checked picks only the newly set one.
        If AbortInterruptFlag Then Exit Sub
        Select Case True
            ' The three modes load location files 0, 1 and 2 and go to the location named
            ' "Default" in that file.
            Case sender Is EscapeRB And EscapeRB.Checked : LoadLocationFile(0) : GotoLocation(GetLocationNumber("Default"))
            Case sender Is NewtonRB And NewtonRB.Checked : LoadLocationFile(1) : GotoLocation(GetLocationNumber("Default"))
            Case sender Is HopalongRB And HopalongRB.Checked : LoadLocationFile(2) : GotoLocation(GetLocationNumber("Default"))
        End Select
    End Sub


    ''' <summary>
    ''' Refills the formula list for mode M and sets Mode and Algorithm. It then loads the mode's
    ''' location file, adjusts the controls and finally calls ResetAlgorithm. The trailing comments
    ''' give each entry's index in hex.
    ''' </summary>
    Private Sub ChangeMode(ByVal M As Integer, ByVal A As Integer)
        ' Exit modes by resetting the background worker.
        If BackgroundWorkerRunning Then BackgroundWorker1.CancelAsync()
        Select Case M
            Case Modes.Mandelbrot 'Escape
                AlgorithmComboBox.Items.Clear()
                AlgorithmComboBox.Items.Add("z² + C : [0]  Fast Mandelbrot")              '0
                AlgorithmComboBox.Items.Add("z^R : [0] (Power Mandelbrot")                '1
                AlgorithmComboBox.Items.Add("z² - Rz : [R/2] Quadratic I")                '2
                AlgorithmComboBox.Items.Add("z³ - Rz :  [√R/3] Cubic I")                  '3
                AlgorithmComboBox.Items.Add("z³ - Rz² :  [0, 2R/3] Cubic II")             '4
                AlgorithmComboBox.Items.Add("z³/(z - R) : [0, 3R/2] Quadratic II")        '5
                AlgorithmComboBox.Items.Add("z + R/z :[√R]  Reciprocal I")                '6
                AlgorithmComboBox.Items.Add("z² + R/z : [³√(R/2)] Reciprocal II")         '7
                AlgorithmComboBox.Items.Add("z + R/z² : [³√(2R)] Reciprocal III")         '8
                AlgorithmComboBox.Items.Add("exp(z) - Rz : [log(R)]  Exp I")              '9
                AlgorithmComboBox.Items.Add("z exp(z) : [-1]  Exp II")                    'A
                AlgorithmComboBox.Items.Add("sin(Rz) : [π/2R, -π/2R]  Sine I")            'B
                AlgorithmComboBox.Items.Add("z - sin(z) : [0, π]  Sine II")               'C
                AlgorithmComboBox.Items.Add("z - tan(z) : [0]  Tangent")                  'D
                AlgorithmComboBox.Items.Add("cosh(z) : [0]  Hyperbolic cosine")           'E
                AlgorithmComboBox.Items.Add("Collatz fractal")                            'F
                AlgorithmComboBox.Items.Add("Rational Polynomial")                        'G... etc.
                ' Reset Location class
                CurrentLocation.Mode = Modes.Mandelbrot
                CurrentLocation.Algorithm = A
                LoadLocationFile(0)
                ' Reset controls
                RotateCB.Enabled = False : BasinCB.Enabled = False : JuliaPB.Show()
                ' Setting SelectedIndex raises ChangeSelectedAlgorithm. It is skipped while
                ' AbortInterruptFlag is set. The index must be within the list just filled, or
                ' SelectedIndex throws.
                If Not AbortInterruptFlag Then AlgorithmComboBox.SelectedIndex = A And &HFF
            Case Modes.Newton_Raphson 'Newton's method
                AlgorithmComboBox.Items.Clear()
                AlgorithmComboBox.Items.Add("z³ = R (Cube roots of R)")                  '0
                AlgorithmComboBox.Items.Add("z^R = 1 (Complex roots of unity)")          '1
                AlgorithmComboBox.Items.Add("(z² - S)(z² - T) = 0")                      '2
                AlgorithmComboBox.Items.Add("(z^N - 1)(z^M - 1) = 0")                    '3
                AlgorithmComboBox.Items.Add("(z^N - 1)/(z^M + S) = 0")                   '4
                AlgorithmComboBox.Items.Add("z^N - Rz = 1")                              '5
                AlgorithmComboBox.Items.Add("z^N - Rz² = 1")                             '6
                AlgorithmComboBox.Items.Add("R/(z^N - 1 + R) = 1")                       '7
                AlgorithmComboBox.Items.Add("cos(z) = R")                                '8
                AlgorithmComboBox.Items.Add("sin(z) + Rz = 0")                           '9
                AlgorithmComboBox.Items.Add("sec(z) = R")                                'A
                AlgorithmComboBox.Items.Add("tan(z) = R")                                'B
                AlgorithmComboBox.Items.Add("e^z = R")                                   'C
                AlgorithmComboBox.Items.Add("cos(π/2.z^N) = 0 (roots of unity)")         'D
                AlgorithmComboBox.Items.Add("tan(z^N - 1) = 0 (roots of unity)")         'E
                AlgorithmComboBox.Items.Add("exp(z^N - 1) = 1 (roots of unity)")         'F ... etc.
                ' Reset Location class
                CurrentLocation.Mode = Modes.Newton_Raphson
                CurrentLocation.Algorithm = A
                LoadLocationFile(1)
                ' Reset controls
                RotateCB.Enabled = False : BasinCB.Enabled = False : JuliaPB.Hide()
                If Not AbortInterruptFlag Then AlgorithmComboBox.SelectedIndex = A And &HFF
                ' The depth label reads as a power of two in this mode. The Mandelbrot branch does
                ' not set it.
                MaxDepthL.Text = "Max depth  2 ^ "
            Case Modes.Hopalong 'Hopalong attractor, etc.
                AlgorithmComboBox.Items.Clear()
                AlgorithmComboBox.Items.Add("Henon: 1 + ax² + y : bx")                      '0 'Henon
                AlgorithmComboBox.Items.Add("Duffing: ax + by - x³ : x")                    '1 'Duffing
                AlgorithmComboBox.Items.Add("Tinkerbell: ax + by + x² + y² : cx(y + 1) + dy")    '2
                AlgorithmComboBox.Items.Add("Clifford: sin(ay) + c.cos(ax) : sin(bx) + d cos(by)")  '3
                AlgorithmComboBox.Items.Add("Linton: a.sin(x) - bxy : c.cos(x) - dx²")      '4
                AlgorithmComboBox.Items.Add("Ghost: sin(a + y) - by : -x - cos(2y)")        '5 'ghost
                AlgorithmComboBox.Items.Add("Linenfold: ay - bx : c - dx²")                 '6 'linefold
                AlgorithmComboBox.Items.Add("Spider's Web: x(a + bx² + y²) : y(c + x² - dy²)")  '7
                AlgorithmComboBox.Items.Add("Samosa: x(a + by) : -cy - d(x² - y²)")         '8
                AlgorithmComboBox.Items.Add("Bow: x' = x(a - by) : y' = cy + by² + x²")      '9 'bow
                AlgorithmComboBox.Items.Add("Bubble: x' = xy : y' = a + by + cy² + dx²")     'A 'bubble
                AlgorithmComboBox.Items.Add("Sting Ray: x(a + by²) : c + dy(1 - x²)")         'B
                AlgorithmComboBox.Items.Add("Belt buckle: x(a + by²) : c + dy + x²")          'C
                AlgorithmComboBox.Items.Add("Circular twist: x(a + by²) : y(c + x² + dy²)")   'D
                AlgorithmComboBox.Items.Add("Tulip : x' = xy(a + by) : y' = c + dx²")        'E
                AlgorithmComboBox.Items.Add("Saddle: x' = x(ax² + by²) : y' = c + dy - x²")  'F
                AlgorithmComboBox.Items.Add("Swan: x' = x(1 + ay + by²) : y' = 0.3 + y(c + dy + x²)")   '10
                ' Reset Location class
                CurrentLocation.Mode = Modes.Hopalong
                CurrentLocation.Algorithm = A ' Which may or may not be zero.
                LoadLocationFile(2)
                ' Reset controls
                RotateCB.Enabled = True : BasinCB.Enabled = True : JuliaPB.Hide()
                If Not AbortInterruptFlag Then AlgorithmComboBox.SelectedIndex = A And &HFF
                MaxDepthL.Text = "Max depth  2 ^ "
        End Select
        ' Mode number 0 enables the ManJul and Count panels, and mode number 1 enables Multiple
        ' colour.
        ManJulPanel.Enabled = (M = 0)
        CountRBPanel.Enabled = (M = 0)
        MultipleColourCB.Enabled = (M = 1)
        ' ResetAlgorithm runs after the list and controls are in place, so the default view it
        ' shows matches the new mode.
        ResetAlgorithm(M, A)
    End Sub


    Private Sub ChangeAddTimes(sender As Object, e As EventArgs) Handles AddCRB.CheckedChanged, TimesCRB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        ' Add uses the list index as the Algorithm. Times sets bit &H100 on top of it, so index 3
        ' becomes &H103. The low byte still picks the formula wherever it is masked with &HFF.
        If sender Is AddCRB And AddCRB.Checked Then
            CurrentLocation.Algorithm = AlgorithmComboBox.SelectedIndex : ChangeAlgorithm()
        End If
        If sender Is TimesCRB And TimesCRB.Checked Then
            CurrentLocation.Algorithm = AlgorithmComboBox.SelectedIndex Or &H100 : ChangeAlgorithm()
        End If
    End Sub


    Private Sub ChangeSelectedAlgorithm(sender As Object, e As EventArgs) Handles AlgorithmComboBox.SelectedIndexChanged
        If AbortInterruptFlag Then Exit Sub
        ' Setting the Add and Times buttons here would otherwise run ChangeAddTimes, and
        ' ChangeAlgorithm would run twice. The flag suppresses that.
        AbortInterruptFlag = True
        ' A newly chosen formula always starts in its Add form.
        AddCRB.Checked = True
        TimesCRB.Checked = False
        AbortInterruptFlag = False
        CurrentLocation.Algorithm = AlgorithmComboBox.SelectedIndex
        ChangeAlgorithm()
    End Sub


    Private Sub ChangeAlgorithm()
        RotateCB.Checked = False : theta = 0
        With CurrentLocation
            ' The start-up title and author labels are hidden once a formula is chosen.
            TitleL.Hide()
            AuthorL.Hide()
            .AlgorithmName = AlgorithmComboBox.Text
            ' Clearing AlgorithmOptions also clears bit &H4, so Redraw treats the location boxes
            ' as the main view.
            .AlgorithmOptions = 0
            ' Newton mode always sets bit &H4 of DisplayOptions.
            If .Mode = Modes.Newton_Raphson Then .DisplayOptions = .DisplayOptions Or &H4
            ' ResetAlgorithm writes the default view into the location boxes, and Redraw then
            ' parses those boxes. That is why ResetAlgorithm must come first.
            ResetAlgorithm(.Mode, .Algorithm)
        End With
        Redraw()
    End Sub


    ''' <summary>
    ''' Offers the Second CP and All CP's buttons only to formulas with more than one critical point.
    ''' </summary>
    Private Sub EnablecpRBs(ByVal f As Boolean)
        SecondcpRB.Enabled = f
        BothcpRB.Enabled = f
        ' When the extra buttons are disabled, First is chosen. The CheckedChanged this raises is
        ' ignored while ResetAlgorithm holds AbortInterruptFlag.
        If Not f Then FirstcpRB.Checked = True
        SetCritPntsFlag()
    End Sub


    ''' <summary>
    ''' Sets the starting view and parameters of formula A (its low byte) in mode M, and shows them.
    ''' </summary>
    Private Sub ResetAlgorithm(ByVal M As Integer, ByVal A As Integer)
        ' The flag stays set for the whole method, so controls changed here (the critical-point
        ' buttons and the location boxes) do not trigger redraws. It is cleared at the end.
        AbortInterruptFlag = True
        With CurrentLocation
            ' Every formula starts from origin 0,0, Mag 1 and zero parameters. The cases below
            ' override only what differs.
            .OriginX = 0 : .OriginY = 0 : .Mag = 1
            .ParameterA = 0 : .ParameterB = 0 : .ParameterC = 0 : .ParameterD = 0
            ' UpdateLocationBoxes shows the depth as a power of two, so it must not be 0.
            .DepthLimit = CInt(2 ^ MaxDepthNUD.Value)
            Select Case M
                Case Modes.Mandelbrot 'Escape: R = A + iB, and C + iD is added to c
                    ' Only the low byte selects the formula, so the Times variant &H103 gets the
                    ' same defaults as 3.
                    Select Case A And &HFF
                        Case 0 : .OriginX = -0.5
                        Case 1 : .ParameterA = 3
                        Case 2 : .ParameterA = 1 : .OriginX = 0.25
                        Case 3 : .ParameterA = 0.75 : .Mag = 1.5
                        Case 4 : .ParameterA = 1.5 : .Mag = 0.75
                        Case 5 : .ParameterA = 1 : .Mag = 0.5
                        Case 6 : .ParameterA = 0.25 : .Mag = 0.5
                        Case 7 : .ParameterA = 0.05 : .OriginX = -0.5
                        Case 8 : .ParameterA = 1 : .Mag = 0.5
                        Case 9 : .ParameterA = 1 : .Mag = 0.5
                        Case 10 : .Mag = 0.5
                        Case 11 : .ParameterA = 1 : .Mag = 0.5
                        Case 12 : .Mag = 0.5
                        Case 13 : .Mag = 0.5
                        Case 14 : .Mag = 0.5
                        Case 15 : .ParameterA = 3 : .ParameterB = 1 : .Mag = 0.5
                        Case AlgorithmNumber.Newtonfractal
                            ' The Newton map of z³ - 1: (2z³ + 1) / (3z²).
                            K1 = New Single() {1, 0, 0, 2, 0, 0}
                            K2 = New Single() {0, 0, 3, 0, 0, 0}
                            .Mag = 0.005
                    End Select
                Case Modes.Newton_Raphson 'N-R: R, S, T, N, M as each formula reads A to C; D twists the step
                    Select Case A And &HFF
                        Case 0 : .ParameterA = 1
                        Case 1 : .ParameterA = 4
                        Case 2 : .ParameterA = 1 : .ParameterB = -1
                        Case 3 : .ParameterA = 3 : .ParameterB = 2
                        Case 4 : .ParameterA = 3 : .ParameterB = 2 : .ParameterC = 1
                        Case 5, 6, 7 : .ParameterA = 3 : .ParameterB = 1
                        Case 8 : .Mag = 0.5
                        Case 9 : .ParameterA = 0.5 : .Mag = 0.5
                        Case 10 : .ParameterA = 2 : .Mag = 0.5
                        Case 11 : .ParameterA = 1 : .Mag = 0.5
                        Case 12 : .ParameterA = 1 : .Mag = 0.25
                        Case 13, 15 : .ParameterA = 3
                        Case 14 : .ParameterA = 2
                    End Select
                Case Modes.Hopalong 'Hopalong: a, b, c, d
                    Select Case A And &HFF
                        Case 0 : .ParameterA = -1.4 : .ParameterB = 0.3 : .Mag = 1.3
                        Case 1 : .ParameterA = 2.75 : .ParameterB = -0.2
                        Case 2 : .ParameterA = 0.9 : .ParameterB = 1.1 : .ParameterC = -1.6 : .OriginX = -0.1 : .OriginY = 0.4 : .Mag = 1.9
                        Case 3 : .ParameterA = -1.4 : .ParameterB = 1.6 : .ParameterC = 1 : .ParameterD = 0.7 : .OriginX = 0.3 : .OriginY = 0.1
                        Case 4 : .ParameterA = -1.8 : .ParameterB = 0.8 : .ParameterC = 0.7 : .ParameterD = 0.8 : .OriginY = -1.5 : .Mag = 0.8
                        Case 5 : .ParameterA = -1.9 : .ParameterB = -0.9 : .OriginX = 1 : .OriginY = -0.8 : .Mag = 0.85
                        Case 6 : .ParameterA = 0.9 : .ParameterC = -1.8 : .ParameterD = -1.3
                        Case 7 : .ParameterA = 1 : .ParameterB = -0.7 : .ParameterC = -1.8 : .ParameterD = -0.5 : .Mag = 1.1
                        Case 8 : .ParameterA = 1.7 : .ParameterB = -1.4 : .ParameterC = 1.8 : .ParameterD = -0.7 : .OriginY = -0.8 : .Mag = 0.75
                        Case 9 : .ParameterA = 1.9 : .ParameterB = -1.6 : .ParameterC = -1.9 : .ParameterD = 0.9 : .OriginY = 0.9 : .Mag = 0.9
                        Case 10 : .ParameterA = 1.8 : .ParameterB = 1.3 : .ParameterC = -0.8 : .ParameterD = -1.7 : .OriginY = 1 : .Mag = 1.3
                        Case 11 : .ParameterA = -1.9 : .ParameterB = 0.6 : .ParameterC = 1.4 : .ParameterD = -0.8 : .OriginY = 1 : .Mag = 1.3
                        Case 12 : .ParameterA = 1.5 : .ParameterB = -0.3 : .ParameterD = -0.8 : .OriginY = 0.5 : .Mag = 0.75
                        Case 13 : .ParameterA = -0.7 : .ParameterB = 1.3 : .ParameterC = -2 : .ParameterD = 0.4
                        Case 14 : .ParameterA = -1.9 : .ParameterB = 0.8 : .ParameterC = -0.9 : .ParameterD = 1.3 : .OriginY = 0.85
                        Case 15 : .ParameterA = -0.4 : .ParameterB = -2 : .ParameterC = 2 : .ParameterD = -0.9 : .OriginY = 0.9 : .Mag = 1.4
                        Case 16 : .ParameterA = -1.7 : .ParameterB = 1.1 : .ParameterC = -1.4 : .ParameterD = -1.7 : .OriginY = -0.25 : .Mag = 2
                    End Select
            End Select
            ' The second-point and both-point buttons are offered only in mode 0 for the listed
            ' formulas. IndexOf returns -1 when the value is absent. For example, A=&H106 gives 6,
            ' which is found and enabled, while A=9 gives -1, which disables them and forces
            ' First.
            EnablecpRBs(M = 0 And Array.IndexOf({3, 4, 5, 6, 7, 8, 11, 12, 14}, A And &HFF) >= 0)
        End With
        ' The Hopalong basin is computed and coloured only while the Basin box is checked.
        PlotBasinFlag = M <> 2 Or BasinCB.Checked
        ' Runs after all the location fields above have been set.
        GetRvalues()
        ' False shows the main view in the location boxes, not the Julia view.
        UpdateLocationBoxes(False)
        AbortInterruptFlag = False
    End Sub


    Private Sub BasinCB_CheckedChanged(sender As Object, e As EventArgs) Handles BasinCB.CheckedChanged
        If AbortInterruptFlag Then Exit Sub
        ' A change of this box needs a recompute, so Redraw follows.
        PlotBasinFlag = BasinCB.Checked
        Redraw()
    End Sub


    ''' <summary>
    ''' While Rotate is checked, each tick turns the attractor a step and repaints it.
    ''' </summary>
    Private Sub RotateTimer_Tick(sender As Object, e As EventArgs) Handles RotateTimer.Tick
        ' Ticks are ignored while the worker computes. Redraw clears RotateCB, which stops the
        ' turning.
        If Not RotateCB.Checked Or BackgroundWorkerRunning Then Exit Sub
        ' The angle grows by 0.02 per tick and is reset to 0 by ResetButton_Click and
        ' ChangeAlgorithm.
        theta += 0.02
        ' Rotation only rebuilds the bitmap from the buffer and never recomputes it.
        RedrawBitmap()
        MainPB.Invalidate()
    End Sub


    ''' <summary>
    ''' The help button brings the help text in front of the picture; the button again, or a click
    ''' on the text, puts it back behind.
    ''' </summary>
    Private Sub HelpBUT_Click(sender As Object, e As EventArgs) Handles HelpBUT.Click, HelpTextBox.Click
        ' Not binds tighter than And, so a click on the text always gives False, while the button
        ' toggles ShowHelp.
        ShowHelp = Not ShowHelp And sender Is HelpBUT
        If ShowHelp Then
            ' The button is also brought in front, so it stays clickable above the help text.
            HelpTextBox.BringToFront() : HelpBUT.BringToFront()
        Else
            HelpTextBox.SendToBack()
        End If
    End Sub


    Private Sub TitleTimer_Tick(sender As Object, e As EventArgs) Handles TitleTimer.Tick
        ' The title, author and version show over the picture only at start.
        TitleL.Hide() : AuthorL.Hide() : VersionL.Hide()
        ' Stopping the timer makes it fire only once.
        TitleTimer.Stop()
    End Sub


    Private Sub ParameterNUD_ValueChanged(sender As Object, e As EventArgs) Handles rxNUD.ValueChanged, ryNUD.ValueChanged, OXNUD.ValueChanged, OYNUD.ValueChanged
        ' A parameter or origin change needs a full recompute through Redraw.
        If AbortInterruptFlag Then Exit Sub
        Redraw()
    End Sub


End Class
