' Iterates one starting point under one of seventeen formulas, picked by the low byte of the
' location's Algorithm, until the orbit escapes or the depth runs out, and turns the outcome into
' an integer colour value. The parameter (p, q) can first be inverted, squared and offset
' according to form controls. Each step of the orbit goes into the shared ICoords array (indices 0
' to 100), and IcoordsLimit receives the final count. The location's Epsilon and Upsilon collect
' the smallest coordinate and the smallest squared modulus seen along the way. The final block
' reads AlgorithmOptions and DisplayOptions to choose how the count, the traps or the final point
' become the returned value.
Imports Mandelbrot_Explorer.ColourFunctions

Partial Public Class MainWindow
    Inherits Form

    ''' <summary>
    ''' Starts from z = (x, y) with parameter (p, q). It returns &amp;H40000000 for a point that
    ''' never escapes (unless a trap or angle colouring mode is on) or for a point inside the main
    ''' cardioid or period-2 bulb. It returns &amp;H20000000 for an escaped point in radius mode,
    ''' and otherwise a value usually scaled by 16 per iteration. When periodicity is True and the
    ''' formula is case 0, it returns GetPeriod instead.
    ''' </summary>
    Private Function Escape(ByVal x As Double, ByVal y As Double, ByVal p As Double, ByVal q As Double, _
                            ByVal depth As Integer, ByVal loc As Location, ByVal scf As Boolean, _
                            ByVal periodicity As Boolean) As Integer

        Dim j As Integer = 0
        ' Index 0 always holds the unmodified start point, and later steps write up to index 100,
        ' so ICoords needs at least 101 slots.
        ICoords(j) = New PointF(x, y)

        Dim a As Double, b As Double, c As Double, d As Double, _
            z As Double, zre As Double, zim As Double, t As Double, theta As Double, _
            hsq As Double, h As Double
        ' Only the low eight bits choose the formula; bit 256 of Algorithm is tested inside most
        ' cases to choose between adding and multiplying by the parameter.
        Dim EscAl As Integer = loc.Algorithm And &HFF
        ' 10000 acts as a "not yet seen" value that any tracked iterate lowers. If nothing is
        ' tracked, Epsilon mode later gives CInt(1 / 10000) + 1 = 1.
        loc.Epsilon = 10000.0F
        loc.Upsilon = 10000.0F

        If Not (loc.AlgorithmOptions And &H4) Then
            If InvertCB.Checked Then
                ' Inversion uses 1/c = conj(c) / |c|^2. For example c = (2, 0) gives t = 4 and c
                ' becomes (0.5, 0).
                t = p * p + q * q
                p = p / t
                q = -q / t
            End If

            If SquareCB.Checked Then
                ' Squaring: t keeps the real part p² - q² so that p can be overwritten with 2pq
                ' first. For example (1, 1) becomes (0, 2).
                t = p * p - q * q
                p = 2.0 * p * q
                q = t
            End If

            ' The offset is added after inversion and squaring, so it shifts the transformed
            ' parameter rather than the raw one.
            p = p + Convert.ToDouble(OXNUD.Value)
            q = q + Convert.ToDouble(OYNUD.Value)
        End If

        Select Case EscAl
            Case 0 ' Standard Mandelbrot

                If periodicity Then
                    ' This early return leaves ICoords with only index 0, does not update
                    ' IcoordsLimit, and leaves Epsilon and Upsilon at 10000.
                    Return GetPeriod(p, q)

                ElseIf (loc.AlgorithmOptions And &H4) = 0 And CritPntsFlag > 0 And scf Then

                    ' Check for Cardioid
                    z = (p - 0.25) * (p - 0.25) + q * q
                    ' Cardioid membership test, with the next test covering the disc of radius 1/4
                    ' around -1; both skip iteration entirely. For c = (0, 0), z = 0.0625 and
                    ' 4·0.0625·(0.0625 - 0.25) = -0.047 < 0, so the origin returns at once.
                    If 4.0 * z * (z + p - 0.25) < q * q Then Return &H40000000

                    ' and 2-bulb as well

                    If 16.0 * ((p + 1.0) * (p + 1.0) + q * q) < 1.0 Then Return &H40000000

                End If

                j = 0

                ' Under inversion the count starts at 2, which allows two fewer iterations and
                ' makes the j > 1 trap test apply from the first step.
                If InvertCB.Checked Then j = 2

                ' a, b and c cache x², y² and 2xy of the current z (here c is not the parameter).
                ' Every step must refresh them at its end, because the next step builds z² from
                ' them.
                a = x * x
                b = y * y
                c = 2 * x * y
                hsq = a + b
                ' The loop ends when the iteration budget is spent or |z|² reaches sqlimit. The
                ' same pair of conditions governs every case.
                While j < depth And hsq < sqlimit

                    ' z² + c from the cached parts: real part x² - y² + p, imaginary part 2xy + q.
                    x = a - b + p
                    y = c + q
                    a = x * x
                    b = y * y
                    c = 2 * x * y
                    hsq = a + b

                    ' This case skips the first two steps before tracking traps; the other cases
                    ' skip only the first.
                    If j > 1 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If
                    j += 1

                    ' Steps past 100 still count toward j but are not stored.
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

                ' Only this case updates TrapX and TrapY; the other cases leave their previous
                ' values untouched.
                TrapX = x
                TrapY = y

            Case 1 ' Powers outside the C interval

                Dim r As Double, phi As Double, w As Double
                Dim wRe As Double, wIm As Double, pow As Double
                Dim Re, Im, mag As Double

                ' The exponent A = (ParameterA, ParameterB) is read from CurrentLocation here and
                ' in case 2, while the later cases read it from loc.
                Re = CurrentLocation.ParameterA
                Im = CurrentLocation.ParameterB


                a = x * x
                b = y * y
                hsq = a + b
                r = Math.Sqrt(hsq)
                ' The polar form (r, θ) of z is kept in step with x and y so that the power can be
                ' taken as r^A·e^{iAθ}.
                theta = Atan(x, y)

                While j < depth And hsq < sqlimit

                    If Im <> 0.0 Then

                        ' Complex exponent: z^A = exp(Re·ln r - Im·θ)·(cos t + i sin t) with t =
                        ' Re·θ + Im·ln r. At r = 0 the log is -infinity, and the power is set to 0
                        ' instead.
                        z = Math.Log(r)
                        If Double.IsInfinity(z) Then
                            wRe = 0.0
                            wIm = 0.0
                        Else
                            w = Re * z - Im * theta
                            pow = Math.Exp(w)
                            t = Re * theta + Im * z
                            wRe = pow * Math.Cos(t)
                            wIm = pow * Math.Sin(t)
                        End If

                    Else

                        ' Real exponent, done as a power of the modulus and a multiple of the
                        ' angle. For example r = 2, Re = 3, θ = π/4 gives a magnitude of 8 at
                        ' angle 3π/4.
                        mag = Math.Pow(r, Re)
                        phi = theta * Re
                        wRe = mag * Math.Cos(phi)
                        wIm = mag * Math.Sin(phi)

                    End If

                    ' When bit 256 is set, the parameter multiplies the power (x = w·c as a
                    ' complex product); otherwise it is added.
                    If (loc.Algorithm And 256) <> 0 Then
                        x = wRe * p - wIm * q
                        y = wRe * q + wIm * p
                    Else
                        x = wRe + p
                        y = wIm + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    ' The polar form is refreshed for the next pass from the new x and y.
                    r = Math.Sqrt(hsq)
                    theta = Atan(x, y)

                    j += 1

                    If j <= 100 Then ICoords(j) = New PointF(x, y)
                End While

            Case 2 ' Powers outside the C interval

                Dim wRe As Double, wIm As Double
                Dim pow1Re, pow1Im, pow2Re, pow2Im As Double
                Dim Re, Im As Double

                Re = CurrentLocation.ParameterA
                Im = CurrentLocation.ParameterB

                a = x * x
                b = y * y
                c = 2 * x * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    ' w = z² - A·z, with z² taken from the cached a, b and c and A·z as a complex
                    ' product.
                    pow2Re = a - b
                    pow2Im = c


                    pow1Re = Re * x - Im * y
                    pow1Im = Re * y + Im * x


                    wRe = pow2Re - pow1Re
                    wIm = pow2Im - pow1Im


                    If (loc.Algorithm And 256) <> 0 Then
                        x = wRe * p - wIm * q
                        y = wRe * q + wIm * p
                    Else
                        x = wRe + p
                        y = wIm + q
                    End If

                    a = x * x
                    b = y * y
                    c = 2 * x * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 3 ' Powers outside the C interval


                Dim t1 As Double, t2 As Double, x1 As Double, y1 As Double, x2 As Double, y2 As Double
                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB

                a = x * x
                b = y * y
                c = 2 * x * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    t1 = a - b
                    t2 = c
                    ' z³ is formed as z²·z, and A·z is subtracted below, giving z³ - A·z.
                    x2 = t1 * x - t2 * y
                    y2 = t1 * y + t2 * x

                    x1 = Re * x - Im * y
                    y1 = Re * y + Im * x
                    t1 = x2 - x1
                    t2 = y2 - y1

                    If (loc.Algorithm And 256) <> 0 Then
                        x = t1 * p - t2 * q
                        y = t1 * q + t2 * p
                    Else
                        x = t1 + p
                        y = t2 + q
                    End If

                    a = x * x
                    b = y * y
                    c = 2 * x * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 4 ' Powers outside the C interval

                Dim wRe As Double, wIm As Double
                Dim pow3Re, pow3Im, pow2Re, pow2Im, pow1Re, pow1Im As Double
                Dim Re, Im As Double

                Re = loc.ParameterA
                Im = loc.ParameterB

                a = x * x
                b = y * y
                c = 2 * x * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    pow2Re = a - b
                    pow2Im = c

                    ' z³ = z²·z, and the subtracted term below is A·z², giving z³ - A·z².
                    pow3Re = pow2Re * x - pow2Im * y
                    pow3Im = pow2Re * y + pow2Im * x

                    pow1Re = Re * pow2Re - Im * pow2Im
                    pow1Im = Re * pow2Im + Im * pow2Re


                    wRe = pow3Re - pow1Re
                    wIm = pow3Im - pow1Im


                    If (loc.Algorithm And 256) <> 0 Then
                        x = wRe * p - wIm * q
                        y = wRe * q + wIm * p
                    Else
                        x = wRe + p
                        y = wIm + q
                    End If

                    a = x * x
                    b = y * y
                    c = 2 * x * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 5 ' f(z) = z^3 / (z - a) + c (complex)

                Dim fReal As Double, fIm As Double, t1 As Double
                Dim gReal As Double, gIm As Double, den As Double

                Dim CritRe As Double = loc.ParameterA
                Dim CritIm As Double = loc.ParameterB

                a = x * x
                b = y * y
                hsq = a + b
                ' z³ is precomputed outside the loop and again at the end of each pass, so fReal
                ' and fIm always belong to the current z when a pass starts.
                fReal = x * (a - 3 * b)
                fIm = y * (3 * a - b)
                While j < depth And hsq < sqlimit

                    t1 = fReal
                    t = fIm

                    gReal = x - CritRe
                    gIm = y - CritIm

                    den = gReal * gReal + gIm * gIm
                    ' Clamping |z - A|² at 0.0001 keeps the division finite when z lands on A. The
                    ' quotient can still be large there.
                    If den < 0.0001 Then den = 0.0001

                    ' z³ / (z - A) is computed as z³·conj(z - A) / |z - A|².
                    fReal = (t1 * gReal + t * gIm) / den
                    fIm = (t * gReal - t1 * gIm) / den

                    If (loc.Algorithm And 256) <> 0 Then
                        x = fReal * p - fIm * q
                        y = fReal * q + fIm * p
                    Else
                        x = fReal + p
                        y = fIm + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    fReal = x * (a - 3 * b)
                    fIm = y * (3 * a - b)

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 6 ' f(z) = z + a/z + c (complex)


                Dim r As Double, r1 As Double
                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB

                a = x * x
                b = y * y
                hsq = a + b
                c = 2 * x * y
                While j < depth And hsq < sqlimit

                    ' Clamping |z|² keeps 1/z finite at the origin. hsq is overwritten here, but
                    ' it is recomputed before the loop test.
                    If hsq < 0.0001 Then hsq = 0.0001
                    ' 1/z = conj(z) / |z|², giving (x/|z|², -y/|z|²). The next two lines add A
                    ' times that to z.
                    r = x / hsq
                    r1 = -y / hsq

                    x = x + Re * r - Im * r1
                    y = y + Re * r1 + Im * r

                    If (loc.Algorithm And 256) <> 0 Then
                        ' t holds the new real part so that y can still use the old x in the
                        ' complex product with the parameter.
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    c = 2 * x * y
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 7 ' f(z) = z^2 + a/z + c (complex)


                Dim r As Double, r1 As Double
                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB

                a = x * x
                b = y * y
                hsq = a + b
                c = 2 * x * y
                While j < depth And hsq < sqlimit

                    ' z² is taken from the cached parts before x and y change, then A/z is added
                    ' to it.
                    t = a - b
                    Dim t1 As Double = c
                    If hsq < 0.0001 Then hsq = 0.0001
                    r = x / hsq
                    r1 = -y / hsq

                    x = t + Re * r - Im * r1
                    y = t1 + Re * r1 + Im * r

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    c = 2 * x * y
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 8 ' f(z) = z + a/z^2 + c (complex)


                Dim r As Double, r1 As Double, rhsq As Double
                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB

                a = x * x
                b = y * y
                c = 2 * x * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    t = a - b
                    r1 = c
                    ' 1/z² = conj(z²) / |z²|², with |z²|² clamped at 0.0001 just as |z|² is in
                    ' cases 6 and 7.
                    rhsq = t * t + r1 * r1
                    If rhsq < 0.0001 Then rhsq = 0.0001
                    r = t / rhsq
                    r1 = -r1 / rhsq

                    x = x + Re * r - Im * r1
                    y = y + Re * r1 + Im * r

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    c = 2 * x * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 9 ' f(z) = e^z - a z + c (complex)

                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB

                a = x * x
                b = y * y
                hsq = a + b
                While j < depth And hsq < sqlimit


                    ' A·z is computed from the old x and y before they are replaced by e^z, giving
                    ' e^z - A·z.
                    zre = Re * x - Im * y
                    zim = Re * y + Im * x

                    Dim expx As Double = Math.Exp(x)
                    x = expx * Math.Cos(y) - zre
                    y = expx * Math.Sin(y) - zim

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 10 ' f(z) = z e^z + c (complex)

                a = x * x
                b = y * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    Dim expz As Double = Math.Exp(x)
                    Dim cos As Double = Math.Cos(y)
                    Dim sin As Double = Math.Sin(y)

                    ' z·e^z with e^z = e^x(cos y + i sin y); t holds the real part while y still
                    ' needs the old x.
                    t = expz * (x * cos - y * sin)
                    y = expz * (y * cos + x * sin)
                    x = t

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 11 ' f(z) = sin(z) + c (complex)

                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB

                a = x * x
                b = y * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    ' Computes sin(A·z): zre is the real part of A·z, and expz is e raised to its
                    ' imaginary part. The next lines apply sin(u + iv) = sin u·cosh v + i·cos
                    ' u·sinh v.
                    zre = x * Re - y * Im
                    Dim expz As Double = Math.Exp(x * Im + y * Re)

                    x = Math.Sin(zre) * (expz + 1.0 / expz) / 2.0
                    y = Math.Cos(zre) * (expz - 1.0 / expz) / 2.0

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 12 ' f(z) = z - sin(z) + c (complex on z)

                a = x * x
                b = y * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    Dim expz As Double = Math.Exp(y)
                    Dim cos As Double = Math.Cos(x)
                    Dim sin As Double = Math.Sin(x)

                    ' z - sin(z), with cosh y and sinh y formed from e^y.
                    x = x - sin * (expz + 1.0 / expz) / 2.0
                    y = y - cos * (expz - 1.0 / expz) / 2.0

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 13 ' f(z) = z - tan(z) + c (complex)

                a = x * x
                b = y * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    ' tan(z) = (sin 2x + i·sinh 2y) / (cos 2x + cosh 2y). Because cosh 2y ≥ 1 the
                    ' denominator is never negative, and it reaches zero only where y = 0 and cos
                    ' 2x = -1.
                    Dim den As Double = Math.Cos(2.0 * x) + Math.Cosh(2.0 * y)
                    x = x - Math.Sin(2.0 * x) / den
                    y = y - Math.Sinh(2.0 * y) / den

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 14 ' f(z) = cosh(z) + c (complex)

                a = x * x
                b = y * y
                hsq = a + b
                While j < depth And hsq < sqlimit

                    ' cosh(z) = cosh x·cos y + i·sinh x·sin y; t keeps the real part while y uses
                    ' the old x.
                    t = Math.Cosh(x) * Math.Cos(y)
                    y = Math.Sinh(x) * Math.Sin(y)
                    x = t

                    If (loc.Algorithm And 256) <> 0 Then
                        t = x * p - y * q
                        y = x * q + y * p
                        x = t
                    Else
                        x = x + p
                        y = y + q
                    End If

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 15 ' f(z) = c ((2a+1) z + 2b - ((2a-1) z + 2b) cos(pi z)) / 4


                Dim Re As Double = loc.ParameterA, Im As Double = loc.ParameterB
                Dim t1 As Double

                ' hsq has not been assigned in this case, so it enters at its initial 0 and the
                ' first pass runs whatever the start point; case 16 behaves the same way.
                While j < depth And hsq < sqlimit

                    Dim ex As Double = Math.Exp(y * Math.PI)
                    Dim cos As Double = Math.Cos(x * Math.PI)
                    Dim sin As Double = Math.Sin(x * Math.PI)

                    ' (zre, zim) = cos(πz) = cos πx·cosh πy - i·sin πx·sinh πy, with cosh and sinh
                    ' built from ex = e^{πy}.
                    zre = cos * (ex + 1 / ex) / 2.0
                    zim = sin * (1 / ex - ex) / 2.0

                    ' (2a-1)z + 2b, treating ParameterA and ParameterB as real numbers a and b; 2b
                    ' shifts only the real part.
                    t = (2 * Re - 1) * x + 2 * Im
                    t1 = (2 * Re - 1) * y

                    ' a and b briefly hold this product rather than x² and y²; they are recomputed
                    ' as squares before the escape test.
                    a = t * zre - t1 * zim
                    b = t * zim + t1 * zre

                    zre = ((2 * Re + 1) * x + 2 * Im - a) / 4
                    zim = ((2 * Re + 1) * y - b) / 4

                    ' This case always multiplies by the parameter and ignores bit 256.
                    x = zre * p - zim * q
                    y = zre * q + zim * p

                    a = x * x
                    b = y * y
                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

            Case 16 ' New Julia algorithm

                Dim fz As ComplexNumber, fdz As ComplexNumber
                Dim zn As New ComplexNumber(x, y)

                While j < depth And hsq < sqlimit

                    zn.X = x
                    zn.Y = y

                    ' The next z is Polynomial(z, K1) / Polynomial(z, K2), computed through
                    ' ComplexNumber. zn is reloaded from x and y each pass because the combining
                    ' step works on x and y.
                    fz = Polynomial(zn, K1)
                    fdz = Polynomial(zn, K2)

                    zn = ComplexNumber.divide(fz, fdz)

                    If (loc.Algorithm And 256) <> 0 Then
                        x = zn.X * p - zn.Y * q
                        y = zn.X * q + zn.Y * p
                    Else
                        x = zn.X + p
                        y = zn.Y + q
                    End If

                    a = x * x
                    b = y * y

                    hsq = a + b
                    If j > 0 Then
                        If Math.Abs(x) < loc.Epsilon Then loc.Epsilon = Math.Abs(x)
                        If Math.Abs(y) < loc.Epsilon Then loc.Epsilon = Math.Abs(y)
                        If hsq < loc.Upsilon Then loc.Upsilon = hsq
                    End If

                    j += 1
                    If j <= 100 Then ICoords(j) = New PointF(x, y)

                End While

        End Select

        ' j may exceed 100, the last stored index, so readers of ICoords must cap at 100
        ' themselves.
        IcoordsLimit = j

        Dim k As Integer
        ' 720 = 16 + 64 + 128 + 512, the Epsilon, Radius, Atan2 and Upsilon bits. With any of
        ' these set, a point that reaches the depth still gets a colour from that mode instead of
        ' the interior marker.
        If j >= depth And (CurrentLocation.AlgorithmOptions And 720) = 0 Then
            k = &H40000000
        ElseIf (loc.AlgorithmOptions And 16) <> 0 Then ' Epsilon
            If loc.Epsilon < 0.001 Then loc.Epsilon = 0.001
            ' The floor of 0.001 caps the value at 1001. CInt rounds half to even, so Epsilon =
            ' 0.4 gives CInt(2.5) = 2 and k = 3.
            k = CInt((1.0F / loc.Epsilon)) + 1
        ElseIf (loc.AlgorithmOptions And 512) <> 0 Then ' Upsilon
            If loc.Upsilon < 0.001 Then loc.Upsilon = 0.001
            k = CInt((1.0F / loc.Upsilon)) + 1
        ElseIf (loc.AlgorithmOptions And 64) <> 0 Then  ' Radius
            ' A NaN modulus, from the origin under inversion, counts as escaped.
            If hsq > sqlimit Or Double.IsNaN(hsq) Then
                ' This marker keeps escaped points apart from the interior marker &H40000000 in
                ' radius mode.
                k = &H20000000
            Else
                h = Math.Sqrt(hsq)
                ' For points still inside the limit, the modulus is scaled by 256; for example |z|
                ' = 1.5 gives k = 384.
                k = CInt((256 * h))
            End If
        ElseIf (loc.AlgorithmOptions And 128) <> 0 Then ' Atan2
            theta = Atan(x, y) + Math.PI
            ' Adding π and scaling by 512/π maps each π of angle onto 512 steps; an angle of 0
            ' gives k = 512.
            k = CInt((512.0 * theta / Math.PI))
        ElseIf EscAl > 5 Then
            ' Cases above 5 have no degree for smoothing, so they use the plain count times 16.
            k = j << 4
        Else
            Select Case EscAl

                ' z is reused here as the degree that governs the growth rate of each formula;
                ' case 1 takes it from the rxNUD control.
                Case 0, 2, 5
                    z = 2.0
                Case 3, 4
                    z = 3.0
                Case 1
                    z = Convert.ToDouble(rxNUD.Value)

            End Select


            ' Add fractional part to k

            If (loc.DisplayOptions And &H800) <> 0 And (hsq > sqlimit) And (z > 1.0R) Then
                ' Fractional count: 16·(j - (ln|z|² / ln sqlimit - 1) / (degree - 1)). With
                ' sqlimit = 16, |z|² = 256, degree 2 and j = 10, this gives 16·(10 - 1) = 144
                ' instead of 160. A degree of 1 or less is excluded because it would make the
                ' divisor zero or negative.
                k = CInt((16.0 * (j - ((Math.Log(hsq) / Math.Log(sqlimit)) - 1.0) / (z - 1.0))))
            Else
                ' Without smoothing, or for a point that did not escape, the value is the count
                ' times 16, e.g. j = 10 gives 160.
                k = j << 4
            End If
        End If

        Return k

    End Function

#Region " Fields "

#End Region

End Class
