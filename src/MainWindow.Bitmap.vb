' Renders the shared fractal buffer into the form's four-byte-per-pixel rgbvalues array, and
' supplies the complex-number, shading and coordinate helpers that rendering needs. RedrawBitmap
' locks the bitmap and turns each buffer cell into a colour through GetColour, optionally using
' slope, gradient or contour values read from neighbouring cells. It writes the bytes with
' SetRGBvalue, unlocks the bitmap, then overlays lobe labels or Hopalong iterations. A separate 3D
' path draws each cell as a perspective column. Coords2 and ReverseCoords convert between
' complex-plane points and pixels, applying the swap and flip check boxes; the label code uses
' Coords2 to place its text.
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Math

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    '********************************************************************************************************
    '****************************************** Support Functions *******************************************
    '********************************************************************************************************

    Private Function Atan(x As Double, y As Double)
        ' Quadrant-aware arctangent of the point (x, y), giving an angle in (-π, π]; for example
        ' x=-1, y=-1 reaches the last real case and gives -π+π/4 = -3π/4, and x<0 with y=0 gives
        ' π. Case Else is reached only when a comparison fails, as with NaN.
        Select Case True
            Case x = 0 And y > 0
                Atan = PI / 2
            Case x = 0 And y < 0
                Atan = -PI / 2
            Case x = 0 And y = 0
                Atan = 0
            Case x > 0 And y >= 0
                Atan = System.Math.Atan(y / x)
            Case x > 0 And y < 0
                Atan = -System.Math.Atan(-y / x)
            Case x < 0 And y >= 0
                Atan = PI - System.Math.Atan(y / -x)
            Case x < 0 And y < 0
                Atan = -PI + System.Math.Atan(-y / -x)
            Case Else
                Atan = 0
        End Select
    End Function

    ''' <summary>
    ''' Replaces x+iy with its principal complex square root by the half-angle formulas, with the
    ''' imaginary sign following the original y. For example x=-4, y=0 gives r=4, x=0, y=2. The
    ''' variable a keeps the old x because x is overwritten before y is computed.
    ''' </summary>
    Private Sub Sqrt(ByRef x, ByRef y)
        Dim r, a As Double
        r = Math.Sqrt(x * x + y * y)
        a = x
        x = Math.Sqrt((r + a) / 2)
        If y < 0 Then
            y = -Math.Sqrt((r - a) / 2)
        Else
            y = Math.Sqrt((r - a) / 2)
        End If
    End Sub

    ''' <summary>
    ''' Raises x+iy to the real power a in polar form, taking the modulus to the power a and
    ''' multiplying the angle from Atan by a; x=0, y=1, a=2 gives r=1, t=π, so about -1+0i.
    ''' </summary>
    Private Sub Power(ByRef x, ByRef y, a)
        Dim r, t As Double
        r = Math.Sqrt(x * x + y * y) ^ a
        t = Atan(x, y) * a
        x = r * Cos(t)
        y = r * Sin(t)
    End Sub

    ''' <summary>
    ''' Estimates the period of the attracting cycle for c = p+iq under z²+c and returns it times
    ''' 16, so the main cardioid (period 1) gives 16 and escaping or unresolved points give
    ''' 1&lt;&lt;30.
    ''' </summary>
    Private Function GetPeriod(p, q)
        Dim alpha, beta, alpha1, beta1, a1, a2, a3 As Double
        Dim N As Integer
        ' a1 is the squared distance to 0.25, used by the closed-form cardioid test. At c=0,
        ' a1=0.0625 and 4·a1·(a1-0.1875) is negative, so the test returns 16. The next test is for
        ' the disk of radius 1/4 about -1, which catches c=-1 and returns 32.
        a1 = (p - 0.25) * (p - 0.25) + q * q
        'Test inside cardioid
        If 4 * a1 * (a1 + p - 0.25) < q * q Then GetPeriod = 16 : Exit Function
        'Test inside disk period = 1 
        If 16 * ((p + 1) * (p + 1) + q * q) < 1 Then GetPeriod = 32 : Exit Function

        ' Runs up to 100 iterations from z=0 so that z settles near its cycle; a squared modulus
        ' of 1000 or more counts as escape.
        alpha = 0 : beta = 0
        N = 0
        a1 = alpha * alpha : a2 = beta * beta : a3 = 2 * alpha * beta
        While N < 100 And a1 + a2 < 1000
            alpha = a1 - a2 + p : beta = a3 + q
            a1 = alpha * alpha : a2 = beta * beta : a3 = 2 * alpha * beta
            N += 1
        End While
        ' An orbit that escaped during the settling run has no cycle to measure.
        If a1 + a2 >= 1000 Then GetPeriod = 1 << 30 : Exit Function
        N = 0
        ' Remembers the settled point and counts iterations until the orbit comes back within
        ' squared distance 0.00001 of it. The first N that does so is taken as the period, scaled
        ' by 16 on return.
        alpha1 = alpha : beta1 = beta
        While N < 100 And a1 + a2 < 1000
            alpha = a1 - a2 + p : beta = a3 + q
            a1 = alpha * alpha : a2 = beta * beta : a3 = 2 * alpha * beta
            N += 1
            If ((alpha - alpha1) ^ 2 + (beta - beta1) ^ 2) < 0.00001 Then GetPeriod = N * 16 : Exit Function
        End While
        GetPeriod = 1 << 30
    End Function

    '********************************************************************************************************
    '****************************************** New Bitmap(s) Functions *************************************
    '********************************************************************************************************

    Private Sub ResetBuffer(a As Integer, b As Integer, w As Integer, h As Integer)
        ' Marks the w-by-h block starting at (a, b) as not yet computed by setting it to
        ' Integer.MinValue; the ranges are inclusive of a and b and exclusive of a+w and b+h.
        Dim x, y As Integer
        For x = a To a + w - 1
            For y = b To b + h - 1
                buffer(x, y) = Integer.MinValue
            Next y
        Next x
    End Sub

    '********************************************************************************************************
    '****************************************** Redraw Bitmap Function **************************************
    '********************************************************************************************************

    Public Sub RedrawBitmap()
        ' Only the low byte of Algorithm selects the iteration formula; the chaos map below tests
        ' it against 0 and 1.
        Dim alg As Integer = CurrentLocation.Algorithm And &HFF
        Dim col As Color
        Dim x, y, p, p0, x1, y1, h As Integer
        Dim s, a0, yscale As Double
        Dim i, j, w As Integer
        If ThreeDimCB.Checked Then
            LockBitmap(bitmap)
            Array.Clear(rgbvalues, 0, rgbvalues.Length)
            ' Every fourth byte, from index 3, is alpha; SetRGBvalue writes only bytes p to p+2,
            ' so opacity has to be set here after the clear.
            For i = 3 To rgbvalues.Length - 1 Step 4 : rgbvalues(i) = 255 : Next
            j = bmsize \ 2
            For y = 0 To bmsize - 1
                ' The perspective factor grows from 0.5 on the top row toward 1 on the bottom row,
                ' so rows further down are spread wider about the centre column j.
                s = bmsize / (2 * bmsize - y)
                p0 = 4 * y * bmsize
                For x = 0 To bmsize - 1
                    col = GetColour(buffer(x, y), -GetSlope(x, y), False)
                    ' Height is the level held in bits 4 to 23 of the cell; 0 and values above 100
                    ' are flattened to 100, which draws a single pixel.
                    h = (buffer(x, y) And &HFFFFFF) >> 4
                    If h = 0 Or h > 100 Then h = 100
                    ' Pixels are pulled toward the centre by s. Each column is then drawn downward
                    ' every second row (8·bmsize bytes) while h climbs by 4 up to 103, so h=1
                    ' paints 26 pixels and h=100 paints one.
                    x1 = s * (x - j) + j
                    y1 = (s * (y + h) + j) / 2
                    p0 = 4 * (y1 * bmsize + x1)
                    Do While h <= 103
                        SetRGBvalue(p0, col)
                        p0 += 8 * bmsize
                        h += 4
                    Loop
                Next x
            Next y
            UnlockBitmap(bitmap)
            ' Blacks out the bitmap from three quarters of its height downward after the projected
            ' columns are written, and skips the 2D pass.
            bitmapgraphics.FillRectangle(Brushes.Black, 0, 3 * bmsize \ 4, bmsize - 1, bmsize - 1)
            Exit Sub
        End If

        LockBitmap(bitmap)
        For y = 0 To bmsize - 1
            p0 = 4 * y * bmsize
            For x = 0 To bmsize - 1
                ' Select Case True takes the first true branch, so slope shading (bit 32) outranks
                ' gradient colouring (bit 4194304), which outranks contours (bit 32768). Gradient
                ' colouring is skipped when Newton with multiple colours is chosen.
                Select Case True
                    Case CurrentLocation.DisplayOptions And 32
                        col = GetColour(buffer(x, y), GetSlope(x, y), False)
                    Case CurrentLocation.DisplayOptions And 4194304 And Not (NewtonRB.Checked And MultipleColourCB.Checked)
                        col = GetColour(GetGradient(x, y), 0, False)
                    Case CurrentLocation.DisplayOptions And 32768
                        ' A pixel goes black only when its level is below the contour limit and
                        ' Contour finds a level change around it.
                        If (buffer(x, y) And &HFFFFFF) >> 4 < ContourLevelNUD.Value And Contour(x, y) Then col = Color.Black Else col = GetColour(buffer(x, y), 0, False)
                    Case Not PlotBasinFlag
                        col = Color.Black
                    Case Else
                        col = GetColour(buffer(x, y), 0, False)
                End Select
                SetRGBvalue(p0, col)
                p0 += 4
            Next x
        Next y
        ' For algorithms 0 and 1, overlays a bifurcation-style diagram: each column is a parameter
        ' value, and the orbit is plotted up its height.
        If ChaosMapCB.Checked And alg < 2 Then
            w = bmsize - 1
            For x = 0 To w
                ' Same scale as Coords2, bmsize·Mag/4 pixels per unit; with bmsize=512, Mag=1 and
                ' OriginX=0, column 256 gives a0=0 and column 0 gives a0=-2.
                a0 = (x - bmsize / 2) / (bmsize / 4 * CurrentLocation.Mag) + CurrentLocation.OriginX
                ' Algorithm 1 iterates the logistic map from 0.5 with vertical scale 2; otherwise
                ' s²+a0 is iterated from 0 with scale 0.5.
                If alg = 1 Then s = 0.5 : yscale = 2 Else s = 0 : yscale = 0.5
                If a0 < 4 And a0 > -4 Then
                    For i = 1 To 500
                        If alg = 1 Then s = a0 * s * (1 - s) Else s = s * s + a0
                        If s < 10 And s > -10 Then
                            y1 = -(s * yscale + CurrentLocation.OriginY) * (bmsize / 4 * CurrentLocation.Mag) + bmsize / 2
                            ' Only iterations 401 to 500 are plotted, so the early transient is
                            ' left out; row 0 is the top, so larger s plots higher.
                            If y1 >= 0 And y1 < bmsize And i > 400 Then
                                p0 = 4 * y1 * bmsize + 4 * x
                                SetRGBvalue(p0, Inversecolor(CurrentPallette.Colourlist(0)))
                            End If
                        End If
                    Next i
                End If
            Next x
        End If
        UnlockBitmap(bitmap)
        ' These overlays run after UnlockBitmap so that they are drawn over the finished pixels.
        Select Case CurrentLocation.Mode
            Case Modes.Mandelbrot : DrawLobeLabels(False)
            Case Modes.Hopalong
                PlotHopalongIterations(CurrentPallette.IterationColour, CurrentLocation.Algorithm)
        End Select
    End Sub


    '********************************************************************************************************
    '****************************************** Lighting Functions ******************************************
    '********************************************************************************************************

    Private Function GetSlope(x, y)
        Dim n, p As Integer
        ' Cells on the top row or left column have no earlier neighbour and return 0; the Try
        ' returns 0 if the index is out of range.
        If x = 0 Or y = 0 Then GetSlope = 0 : Exit Function
        Try
            n = buffer(x, y) And &HFFFFFF
            p = n - (buffer(x - 1, y) And &HFFFFFF) + n - (buffer(x, y - 1) And &HFFFFFF)
            ' Sums the differences from the left and upper neighbours; under 4 in size counts as
            ' flat. For example, n=100, left=96 and up=98 give 6.
            If Abs(p) < 4 Then p = 0
            GetSlope = p
        Catch ex As Exception
            GetSlope = 0
        End Try
    End Function

    Private Function GetGradient(x, y)
        Dim n, p As Integer
        ' Returns the size of the level change toward the left and upper neighbours, or 0 on edges
        ' and where the cell value is 0.
        If x = 0 Or y = 0 Then GetGradient = 0 : Exit Function
        Try
            n = buffer(x, y) And &HFFFFFF
            If n = 0 Then GetGradient = 0 : Exit Function
            p = Math.Sqrt((n - (buffer(x - 1, y) And &HFFFFFF)) ^ 2 + (n - (buffer(x, y - 1) And &HFFFFFF)) ^ 2)
            If Abs(p) < 2 Then p = 0
            ' Differences under 2 count as none, then the value is scaled by 16 and offset by 1.
            ' For example, n=100, left=97 and up=96 give √25=5, so 81; a flat nonzero cell gives
            ' 1.
            GetGradient = p * 16 + 1
        Catch ex As Exception
            GetGradient = 0
        End Try
    End Function

    Private Function Contour(x, y)
        Dim n, m As Integer
        ' Border cells are excluded so that the 3×3 window stays inside the buffer.
        If x = 0 Or y = 0 Then Contour = False : Exit Function
        If x = bmsize - 1 Or y = bmsize - 1 Then Contour = False : Exit Function
        n = 0
        For a = -1 To 1
            For b = -1 To 1
                n += (buffer(x + a, y + b) And &HFFFFFF) >> 4
            Next b
        Next a
        ' The 3×3 sum of levels minus nine times the centre level; a difference above 1 marks a
        ' contour edge. If all nine are 5 except two neighbours at 6, m=2, which is a contour.
        m = n - 9 * ((buffer(x, y) And &HFFFFFF) >> 4)
        If Abs(m) > 1 Then Contour = True Else Contour = False
    End Function


    '********************************************************************************************************
    '****************************************** Draw Mode Functions *****************************************
    '********************************************************************************************************

    Private Sub SetRGBvalue(p As Integer, col As Color)
        ' Bytes are stored as blue, green, red at p, p+1 and p+2; the alpha byte at p+3 is left as
        ' it is.
        rgbvalues(p) = col.B
        rgbvalues(p + 1) = col.G
        rgbvalues(p + 2) = col.R
    End Sub

    Private Sub SetRGBvalues(p As Integer, R As Integer, G As Integer, B As Integer)
        ' Clamps components above 255 so that they fit a byte.
        If R > 255 Then R = 255
        If G > 255 Then G = 255
        If B > 255 Then B = 255
        rgbvalues(p) = B
        rgbvalues(p + 1) = G
        rgbvalues(p + 2) = R
    End Sub

    Private Sub DrawLobeLabels(hrflag As Boolean)
        ' Labels need display bit 128, bit 4 of AlgorithmOptions clear, Mag up to 100, and
        ' Mandelbrot mode with algorithm low byte 0.
        If (CurrentLocation.DisplayOptions And 128) = 0 Then Exit Sub
        If CurrentLocation.AlgorithmOptions And 4 Then Exit Sub
        If CurrentLocation.Mag > 100 Then Exit Sub
        If CurrentLocation.Mode <> Modes.Mandelbrot Or (CurrentLocation.Algorithm And 255) > 0 Then Exit Sub
        ' Not is applied to the comparison first, so this exits when bit 1 is set and
        ' AlgorithmOptions is not exactly 1.
        If CurrentLocation.AlgorithmOptions And 1 And Not CurrentLocation.AlgorithmOptions = 1 Then Exit Sub
        Dim font As Font
        font = New Font("TimesNewRoman", 32 * CurrentLocation.Mag)
        DrawLobeLabel("1", 0.1, 0, 32, hrflag)
        DrawLobeLabel("2", -1.0, 0, 24, hrflag)
        DrawLobeLabel("3", -0.12, +0.74, 16, hrflag)
        DrawLobeLabel("4", 0.281, 0.529, 8, hrflag)
        DrawLobeLabel("5", 0.38, 0.334, 4, hrflag)
        DrawLobeLabel("6", 0.39, 0.215, 2, hrflag)
        DrawLobeLabel("7", 0.377, 0.145, 1, hrflag)
        DrawLobeLabel("8", 0.36, 0.101, 0.8, hrflag)
        DrawLobeLabel("9", 0.344, 0.0725, 0.6, hrflag)
        DrawLobeLabel("10", 0.33, 0.054, 0.4, hrflag)
        ' With bit 1 set the labels are plain periods; otherwise they use the composite notation.
        ' The last argument is a base font size that DrawLobeLabel scales by Mag.
        If CurrentLocation.AlgorithmOptions And 1 Then
            DrawLobeLabel("3", -0.12, -0.75, 16, hrflag)
            DrawLobeLabel("4", 0.283, -0.533, 8, hrflag)
            DrawLobeLabel("5", -0.502, -0.567, 4, hrflag)
            DrawLobeLabel("4", -1.31, -0.002, 8, hrflag)
            DrawLobeLabel("8", -1.381, 0.0005, 1.4, hrflag)
            DrawLobeLabel("6", -1.137, 0.238, 3, hrflag)
            DrawLobeLabel("8", -1.0, 0.265, 2, hrflag)
            DrawLobeLabel("10", -0.919, 0.246, 1.3, hrflag)
            DrawLobeLabel("12", -0.871, 0.222, 1, hrflag)
            DrawLobeLabel("6", -1.137, -0.24, 2, hrflag)
            DrawLobeLabel("8", -1.0, -0.265, 1.4, hrflag)
            DrawLobeLabel("5", -0.502, 0.56, 4, hrflag)
            DrawLobeLabel("7", -0.621, 0.424, 2, hrflag)
            DrawLobeLabel("7", -0.621, -0.424, 2, hrflag)
            DrawLobeLabel("9", -0.672, 0.338, 1.5, hrflag)
            DrawLobeLabel("9", -0.672, -0.338, 1.5, hrflag)
            DrawLobeLabel("8", -0.358, 0.617, 1.2, hrflag)
            DrawLobeLabel("7", 0.123, 0.61, 2, hrflag)
            DrawLobeLabel("10", 0.051, 0.63, 1, hrflag)
            DrawLobeLabel("10", 0.011, 0.638, 0.7, hrflag)
            DrawLobeLabel("11", 0.173, 0.571, 0.5, hrflag)
            DrawLobeLabel("6", -0.112, 0.86, 3, hrflag)
            DrawLobeLabel("12", -0.11, 0.888, 0.5, hrflag)
            DrawLobeLabel("9", -0.032, 0.791, 1.5, hrflag)
            DrawLobeLabel("9", -0.21, 0.804, 1, hrflag)
            DrawLobeLabel("12", -0.025, 0.741, 0.8, hrflag)
            DrawLobeLabel("12", -0.225, 0.751, 0.6, hrflag)
        Else
            DrawLobeLabel("2›1", -0.12, -0.75, 12, hrflag)
            DrawLobeLabel("2›1²", 0.283, -0.533, 5, hrflag)
            DrawLobeLabel("(2›1)›2", -0.502, -0.567, 3, hrflag)
            DrawLobeLabel("2:2", -1.31, -0.002, 8, hrflag)
            DrawLobeLabel("2:2:2", -1.381, 0.0005, 1.4, hrflag)
            DrawLobeLabel("2:3", -1.137, 0.238, 3, hrflag)
            DrawLobeLabel("2:4", -1.0, 0.265, 2, hrflag)
            DrawLobeLabel("2:5", -0.919, 0.246, 1.3, hrflag)
            DrawLobeLabel("2:6", -0.871, 0.222, 1, hrflag)
            DrawLobeLabel("2:2›1", -1.137, -0.24, 2, hrflag)
            DrawLobeLabel("2:2›1²", -1.0, -0.265, 1.4, hrflag)
            DrawLobeLabel("3›2", -0.502, 0.56, 4, hrflag)
            DrawLobeLabel("3›2²", -0.621, 0.424, 2, hrflag)
            DrawLobeLabel("3›2³", -0.672, 0.338, 1.5, hrflag)
            DrawLobeLabel("(3›2)›3", -0.358, 0.617, 1.2, hrflag)
            DrawLobeLabel("4›3", 0.123, 0.61, 2, hrflag)
            DrawLobeLabel("4›3²", 0.051, 0.63, 1, hrflag)
            DrawLobeLabel("4›3³", 0.011, 0.638, 0.7, hrflag)
            DrawLobeLabel("4›3›4", 0.173, 0.571, 0.5, hrflag)
            DrawLobeLabel("4›3›4²", 0.195, 0.552, 0.3, hrflag)
            DrawLobeLabel("3:2", -0.112, 0.86, 3, hrflag)
            DrawLobeLabel("3:2:2", -0.11, 0.888, 0.5, hrflag)
            DrawLobeLabel("3:3", -0.032, 0.791, 1.5, hrflag)
            DrawLobeLabel("3:2›1", -0.21, 0.804, 1, hrflag)
            DrawLobeLabel("3:4", -0.025, 0.741, 0.8, hrflag)
            DrawLobeLabel("3:2›1²", -0.225, 0.751, 0.6, hrflag)
        End If
        font.Dispose()

    End Sub

    Private Sub DrawLobeLabel(Label As String, x As Double, y As Double, m As Double, hrflag As Boolean)
        Dim Brush As SolidBrush
        Dim font As Font
        Dim cr As Rectangle
        ' Bit 4096 gives white text for lobes "1" and "4" and black for the rest; otherwise the
        ' inverse of the palette's first colour is used.
        If CurrentLocation.AlgorithmOptions And 4096 Then
            If Label = "1" Or Label = "4" Then
                Brush = New SolidBrush(Color.White)
            Else
                Brush = New SolidBrush(Color.Black)
            End If
        Else
            Brush = New SolidBrush(Inversecolor(CurrentPallette.Colourlist(0)))
        End If
        ' Centring both ways on a zero-size rectangle centres the text on the lobe's point.
        Dim format = New StringFormat
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        m *= CurrentLocation.Mag
        If hrflag Then
            m *= 2
            ' Text under 4 points is skipped; for example, base 0.4 at Mag 4 gives 1.6 and is
            ' skipped, while at Mag 10 it gives 4 and is drawn. The brush and format are disposed
            ' on this exit as well.
            If m < 4 Then Brush.Dispose() : format.Dispose() : Exit Sub
            font = New Font("TimesNewRoman", m)
            cr = New Rectangle(hrCoords(x, y), New Size(0, 0))
            hrbitmapgraphics.DrawString(Label, font, Brush, cr, format)
        Else
            If m < 4 Then Brush.Dispose() : format.Dispose() : Exit Sub
            font = New Font("TimesNewRoman", m)
            cr = New Rectangle(Coords2(x, y, CurrentLocation, bmsize), New Size(0, 0))
            bitmapgraphics.DrawString(Label, font, Brush, cr, format)
        End If
        font.Dispose() : Brush.Dispose() : format.Dispose()
    End Sub

    Private Function hrCoords(p As Double, q As Double) As Point
        Dim x, y As Integer
        ' Maps to the high-resolution bitmap with y always inverted; unlike Coords2, it ignores
        ' the swap and flip boxes and the Julia origin.
        x = ((p - CurrentLocation.OriginX) * CurrentLocation.Mag / 4 + 0.5) * hrbmsize
        y = hrbmsize - ((q - CurrentLocation.OriginY) * CurrentLocation.Mag / 4 + 0.5) * hrbmsize

        Return New Point(x, y)

    End Function

    Private Function Coords(c As PointF, loc As Location) As Point
        Return Coords2(c.X, c.Y, loc, bmsize)

    End Function

    ''' <summary>
    ''' One unit spans bmsize·Mag/4 pixels with the origin at the centre. For example, bmsize=512,
    ''' Mag=1 and p=OriginX+1 give x=(0.25+0.5)·512=384.
    ''' </summary>
    Private Function Coords2(p As Double, q As Double, loc As Location, bmsize As Integer) As Point
        Dim x, y, a As Integer
        ' Bit 4 switches to the Julia view's own origin and magnification.
        If loc.AlgorithmOptions And 4 Then
            x = ((p - juliaoriginX) * juliamag / 4 + 0.5) * bmsize
            y = ((q - juliaoriginY) * juliamag / 4 + 0.5) * bmsize

        Else
            x = ((p - loc.OriginX) * loc.Mag / 4 + 0.5) * bmsize
            y = ((q - loc.OriginY) * loc.Mag / 4 + 0.5) * bmsize
        End If
        ' The swap happens before the flips, and y is inverted unless FlipYCB is checked, so by
        ' default larger q plots higher.
        If SwapXYCB.Checked Then a = x : x = y : y = a
        If FlipXCB.Checked Then x = bmsize - x
        If FlipYCB.Checked = False Then y = bmsize - y
        Return New Point(x, y)

    End Function

    ''' <summary>
    ''' Inverse of Coords2, apart from integer rounding: x=384 with bms=512 and Mag=1 gives
    ''' OriginX+1 again.
    ''' </summary>
    Private Function ReverseCoords(x As Integer, y As Integer, loc As Location, bms As Integer) As PointD
        Dim t As Double
        Dim tempo As Integer
        ' Coords2's steps are undone in reverse order: the y inversion, the X flip, then the swap.
        If FlipYCB.Checked = False Then y = bms - y
        If FlipXCB.Checked Then x = bms - x
        If SwapXYCB.Checked Then tempo = x : x = y : y = tempo
        If loc.AlgorithmOptions And 4 Then
            t = 4 * (x / bms - 0.5) / juliamag + juliaoriginX
            Return New PointD(t, 4 * (y / bms - 0.5) / juliamag + juliaoriginY)
        Else
            t = 4 * (x / bms - 0.5) / loc.Mag + loc.OriginX
            Return New PointD(t, 4 * (y / bms - 0.5) / loc.Mag + loc.OriginY)
        End If
    End Function


End Class
