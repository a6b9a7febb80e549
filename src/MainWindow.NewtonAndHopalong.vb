' Iterates one start point under either a Newton root-finding map (sixteen variants,
' NewtonRaphson) or a real two-dimensional map (seventeen variants, Hopalong), with the variant
' chosen by an algorithm number. Both methods read their parameters A to D from CurrentLocation.
' NewtonRaphson also reads Mag from it, records up to 101 orbit points in ICoords with the count
' in IcoordsLimit, and packs the step count and a root number into one Integer, with separate flag
' bits for no result and for escape. Most root numbers come from FindRoot, which grows the shared
' roots table and Nroots across calls, so the numbering depends on the order in which points are
' computed. Hopalong updates its ByRef point and returns an escape count or a bounded flag.
' Polynomial evaluates a real polynomial of degree five by Horner's rule.
Partial Public Class MainWindow
    Inherits Form

#Region " Fields "

    'Twist added to Newton for wilder effects

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Worked example of the packing: 7 steps converging to root 3 give (7 &lt;&lt; 4) Or (3
    ''' &lt;&lt; 24) = 112 Or 50331648 = 50331760. FindRoot masks roots to 0..31, so the root field
    ''' uses bits 24 to 28 and never reaches the flag bits 29 and 30. The count field stays below
    ''' bit 24 only while the count is under 2^20. Results depend on CurrentLocation and on the
    ''' roots table filled by earlier calls.
    ''' </summary>
    Private Function NewtonRaphson( _
         ByVal x As Double, ByVal y As Double, _
         ByVal p As Double, ByVal q As Double, _
         ByVal depth As Integer, ByVal loc As Location, ByVal scf As Boolean, ByVal periodicity As Boolean) _
         As Integer

        'On entry:
        '   x,y   is the start point
        '   depth is the maximum number of iterations to try
        'On exit:
        '   1 << 30 = Newton has not converged within depth
        '   1 << 29 = the orbit has escaped (slow zone)
        '   otherwise (iterations << 4) Or (root << 24)

        Dim i, root As Integer
        ' a, b and d hold x², y² and 2xy, so z² = (a - b) + i.d, while a1 and b1 hold the real and
        ' imaginary parts of z³; only case 0 uses them.
        Dim a, b, c, d, a1, b1 As Double
        Dim fx, fy As Double   ' Function in terms of x,y
        Dim ux, uy As Double   ' Derivative function
        ' Example: Mag = 10 gives eps2 = 1.0E-8, so deeper zooms demand that the function value
        ' lie closer to zero before a root is accepted.
        Dim eps2 As Double
        Dim slowZone As Boolean
        ' bound limits the squared modulus |z|², so an orbit escapes once |z| exceeds 100.
        Dim bound As Double

        ' i counts Newton steps and also indexes ICoords. ICoords(0) holds the start point and
        ' steps 1 to 100 are added as they occur; later steps are counted but not stored.
        i = 0
        root = 0
        ICoords(i) = New PointF(CSng(x), CSng(y))

        'Bail out value
        bound = 10000.0

        ' Only the low 8 bits pick the case. Values with no Case leave i at 0 and return 1 <<
        ' 30. The parameters A to D and Mag come from CurrentLocation, not from loc.
        Dim algorithm As Integer = loc.Algorithm And &HFF
        loc.Epsilon = 10000.0F
        loc.Upsilon = 10000.0F

        ' slowZone becomes True only when an orbit leaves bound (or, in case 12, when exp
        ' overflows); it selects the 1 << 29 result.
        slowZone = False

        ' eps2 is compared with squared moduli and varies with the magnification
        eps2 = 1.0E-7 / CurrentLocation.Mag

        ' Twist factor exp(i.PI.D/2) applied to the Newton step for vortex effects
        twist = New ComplexNumber(Math.Cos(Math.PI * CurrentLocation.ParameterD / 2.0), Math.Sin(Math.PI * CurrentLocation.ParameterD / 2.0))

        ' Cases 1 to 7 multiply each Newton step by twist. ParameterD = 0 gives twist = 1, which
        ' is plain Newton, and ParameterD = 1 gives twist = i, which turns every step by a quarter
        ' turn. Cases 0 and 8 to 15 take unrotated steps.
        Select Case algorithm
            ' Case 0 works on real and imaginary parts directly: Newton for z³ = c simplifies to z
            ' -> (2z³ + c) / (3z²), which is what the loop computes.
            Case 0
                ' Newton for Z**3 - (A+iB) = 0, done inline here
                Dim rA As Double = CurrentLocation.ParameterA
                Dim rB As Double = CurrentLocation.ParameterB
                a = x * x
                b = y * y
                d = 2.0 * x * y
                a1 = x * (a - 3 * b)
                b1 = y * (3 * a - b)
                ' Stops when |z³ - c|² falls to eps2 or after depth steps. There is no escape
                ' test, so slowZone stays False in this case.
                Do While i < depth And (a1 - rA) * (a1 - rA) + (b1 - rB) * (b1 - rB) > eps2
                    ' fx + i.fy is the numerator 2z³ + c, and ux + i.uy is the denominator 3z² =
                    ' 3(a - b) + i.3d.
                    fx = 2.0 * a1 + rA
                    fy = 2.0 * b1 + rB
                    ux = 3.0 * (a - b)
                    uy = 3.0 * d
                    c = ux * ux + uy * uy
                    ' c is |3z²|². Flooring it keeps the division finite when z lands on or very
                    ' near the origin, where 3z² vanishes.
                    If (c < 1.0E-7) Then c = 1.0E-7
                    ' Complex division (fx + i.fy)/(ux + i.uy), done as the numerator times the
                    ' conjugate of the denominator, over c.
                    x = (fx * ux + fy * uy) / c
                    y = (fy * ux - fx * uy) / c
                    a = x * x
                    b = y * y
                    d = 2.0 * x * y
                    a1 = x * (a - 3 * b)
                    b1 = y * (3 * a - b)
                    i += 1
                    If i <= 100 Then ICoords(i) = New PointF(CSng(x), CSng(y))
                Loop
                ' FindRoot runs however the loop ended. A point that used up depth steps is
                ' therefore also entered into roots, and its result carries i and a root number
                ' rather than the 1 << 30 flag.
                root = FindRoot(New ComplexNumber(x, y))

            ' Cases 1 to 7 and 13 to 15 share one loop shape: store the point, count the step,
            ' give up at depth, test the function for a root, then take a Newton step, repeating
            ' until |z|² exceeds bound.
            Case 1

                ' Newton for z**(A+iB) - 1, computed as z**(A+iB-1)*z - 1

                Dim a1Cplx As New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB) ' slice coordinate in the complex plane
                Dim z As New ComplexNumber(x, y) ' Iterate z(n) -> z(n+1) under Newton

                Do
                    ' The point is stored before i is counted, so ICoords(i) holds the iterate
                    ' that step i starts from.
                    If (i <= 100) Then ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    i += 1
                    ' Running out of depth sets i to 0 and leaves the Select, which skips the
                    ' slowZone assignment after the loop, so the method returns 1 << 30.
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' zTozMinus1 becomes z^(A+iB-1). The same power serves both the function
                    ' z^(A+iB-1).z - 1 and its derivative.
                    Dim zTozMinus1 As ComplexNumber = CType(ComplexNumber.increment(a1Cplx, -1.0), ComplexNumber)
                    zTozMinus1 = CType(ComplexNumber.power(z, zTozMinus1), ComplexNumber)

                    Dim secondfunc As ComplexNumber = CType(ComplexNumber.increment(
                        CType(ComplexNumber.times(zTozMinus1, z), ComplexNumber),
                        -1.0), ComplexNumber)

                    ' A root found at the check of step i was reached after i - 1 Newton steps,
                    ' hence the decrement. Example: a start point already on a root gives i = 1
                    ' and then 0, so the method reports 1 << 30 rather than a count.
                    If (ComplexNumber.SqModulus(secondfunc) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of secondfunc is a1Cplx.zTozMinus1
                    Dim m As ComplexNumber = CType(ComplexNumber.times(a1Cplx, zTozMinus1), ComplexNumber)

                    ' z -> z - twist.f(z)/f'(z); with twist = 1 this is the ordinary Newton step.
                    z = CType(ComplexNumber.subtract(z, CType(ComplexNumber.times(twist, ComplexNumber.divide(secondfunc, m)), ComplexNumber)), ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound

                ' Reached only when Loop Until sees |z|² > bound, because the depth and root paths
                ' leave with Exit Select.
                slowZone = True

            ' For real A and B the roots are ±sqrt(A) and ±sqrt(B), which is four points when A
            ' and B are distinct and non-zero.
            Case 2

                ' Newton for the Laguerre-style function (z^2 - A)*(z^2 - B)
                ' The iterator is z -> z - twist * f(z)/f'(z)

                Dim a1Cplx As Double = CurrentLocation.ParameterA
                Dim b1Cplx As Double = CurrentLocation.ParameterB
                Dim z As New ComplexNumber(x, y)
                Dim aFactor, bFactor As ComplexNumber
                Dim zSquared As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' z² is computed once and shared by both factors.
                    zSquared = ComplexNumber.square(z)
                    aFactor = CType(ComplexNumber.increment(zSquared, -a1Cplx), ComplexNumber)
                    bFactor = CType(ComplexNumber.increment(zSquared, -b1Cplx), ComplexNumber)

                    'Value of the LaGuerre function
                    Dim funcComplex As ComplexNumber = CType(ComplexNumber.times(aFactor, bFactor), ComplexNumber)

                    'Terminate when function close to root
                    If (ComplexNumber.SqModulus(funcComplex) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    ' sp = 2z² - A - B. The product rule gives f'(z) = 2z(z² - B) + 2z(z² - A) =
                    ' 2z.sp.
                    Dim sp As ComplexNumber = CType(ComplexNumber.Add(aFactor, bFactor), ComplexNumber)

                    'Derivative of the Laguerre function
                    Dim der As ComplexNumber =
                        CType(ComplexNumber.scale(CType(ComplexNumber.times(z, sp), ComplexNumber), 2.0), ComplexNumber)

                    'Newton step
                    z = CType(ComplexNumber.subtract(z, CType(ComplexNumber.times(twist, ComplexNumber.divide(funcComplex, der)), ComplexNumber)), ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            ' The function vanishes where z^A = 1 or z^B = 1, so roots from both factors compete
            ' for each start point.
            Case 3

                ' Newton for the selector function (z^A - 1)*(z^B - 1)

                Dim a1Cplx As Double = CurrentLocation.ParameterA
                Dim b1Cplx As Double = CurrentLocation.ParameterB
                Dim z As New ComplexNumber(x, y)
                Dim aFactor, bFactor As ComplexNumber
                Dim selector As ComplexNumber
                Dim der, ap, bp As ComplexNumber
                Dim aDiv, bDiv As ComplexNumber

                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' aDiv and bDiv are z^(A-1) and z^(B-1). Multiplying by z gives z^A and z^B,
                    ' and the same powers reappear in the derivative.
                    aDiv = CType(ComplexNumber.power(z, a1Cplx - 1), ComplexNumber)
                    bDiv = CType(ComplexNumber.power(z, b1Cplx - 1), ComplexNumber)

                    aFactor = CType(ComplexNumber.increment(CType(ComplexNumber.times(aDiv, z), ComplexNumber), -1.0), ComplexNumber)
                    bFactor = CType(ComplexNumber.increment(CType(ComplexNumber.times(bDiv, z), ComplexNumber), -1.0), ComplexNumber)

                    'Value of the selector function
                    selector = CType(ComplexNumber.times(aFactor, bFactor), ComplexNumber)

                    'Terminate when function close to root
                    If (ComplexNumber.SqModulus(selector) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the selector function
                    bp = CType(ComplexNumber.scale(CType(ComplexNumber.times(bDiv, aFactor), ComplexNumber), b1Cplx), ComplexNumber)
                    ' Product rule: f'(z) = B.z^(B-1).(z^A - 1) + A.z^(A-1).(z^B - 1), built as bp
                    ' plus ap.
                    ap = CType(ComplexNumber.scale(CType(ComplexNumber.times(aDiv, bFactor), ComplexNumber), a1Cplx), ComplexNumber)

                    der = CType(ComplexNumber.Add(bp, ap), ComplexNumber)

                    'Newton step
                    z = CType(ComplexNumber.subtract(z, CType(ComplexNumber.times(twist, ComplexNumber.divide(selector, der)), ComplexNumber)), ComplexNumber)
                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            ' Roots are zeros of z^A - 1; at points where z^B + C = 0 the quotient blows up
            ' instead.
            Case 4

                ' Newton for the quotient (z^A - 1)/(z^B + C)

                Dim rA As Double = CurrentLocation.ParameterA
                Dim rB As Double = CurrentLocation.ParameterB
                Dim rC As Double = CurrentLocation.ParameterC
                Dim z As New ComplexNumber(x, y)
                Dim aDiv, bDiv As ComplexNumber
                Dim numerator, denominator As ComplexNumber
                Dim ff, ap, bp, der As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    aDiv = CType(ComplexNumber.power(z, rA - 1.0), ComplexNumber)
                    bDiv = CType(ComplexNumber.power(z, rB - 1.0), ComplexNumber)
                    numerator = CType(ComplexNumber.increment(CType(ComplexNumber.times(aDiv, z), ComplexNumber), -1.0), ComplexNumber)
                    ' numerator = z^A - 1 and denominator = z^B + C, both built from the shared
                    ' powers aDiv and bDiv.
                    denominator = CType(ComplexNumber.increment(CType(ComplexNumber.times(bDiv, z), ComplexNumber), rC), ComplexNumber)

                    'Value of the quotient
                    ff = ComplexNumber.divide(numerator, denominator)

                    ' The root test is applied to the quotient itself, so a point is accepted
                    ' where the numerator is small relative to the denominator.
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the quotient
                    ap = CType(ComplexNumber.scale(CType(ComplexNumber.times(aDiv, denominator), ComplexNumber), rA), ComplexNumber)
                    bp = CType(ComplexNumber.scale(CType(ComplexNumber.times(numerator, bDiv), ComplexNumber), rB), ComplexNumber)
                    ' Quotient rule: f' = (A.z^(A-1).den - num.B.z^(B-1)) / den², with ap and bp
                    ' as the two products.
                    der = ComplexNumber.divide(CType(ComplexNumber.subtract(ap, bp), ComplexNumber), ComplexNumber.square(denominator))

                    'Newton step
                    z = CType(ComplexNumber.subtract(z, CType(ComplexNumber.times(twist, ComplexNumber.divide(ff, der)), ComplexNumber)), ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            ' lambdaI holds B + iC. It is used in the function and as the constant part of the
            ' derivative A.z^(A-1) - (B + iC).
            Case 5

                ' Newton for z**A - (B+iC).z - 1

                Dim bDiv As ComplexNumber
                Dim z As New ComplexNumber(x, y)
                Dim lambdaI As New ComplexNumber(CurrentLocation.ParameterB, CurrentLocation.ParameterC)
                Dim rA As Double = CurrentLocation.ParameterA
                Dim der As ComplexNumber
                Dim ff As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' bDiv = z^(A-1) gives z^A as bDiv.z in the function and A.z^(A-1) in the
                    ' derivative.
                    bDiv = CType(ComplexNumber.power(z, rA - 1.0), ComplexNumber)
                    ff =
                        CType(
                            ComplexNumber.increment(
                                CType(
                                    ComplexNumber.subtract(CType(ComplexNumber.times(bDiv, z), ComplexNumber),
                                        CType(ComplexNumber.times(z, lambdaI), ComplexNumber)), ComplexNumber),
                                -1.0), ComplexNumber)
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the function
                    der =
                        CType(
                            ComplexNumber.subtract(CType(ComplexNumber.scale(bDiv, rA), ComplexNumber), lambdaI),
                            ComplexNumber)

                    'Newton step

                    z = CType(
                        ComplexNumber.subtract(z,
                            CType(ComplexNumber.times(twist, ComplexNumber.divide(ff, der)), ComplexNumber)),
                        ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            Case 6

                ' Newton for z**A - (B+iC).z**2 - 1

                Dim bDiv As ComplexNumber
                Dim z As New ComplexNumber(x, y)
                Dim lambdaI As New ComplexNumber(CurrentLocation.ParameterB, CurrentLocation.ParameterC)
                Dim rA As Double = CurrentLocation.ParameterA
                Dim der As ComplexNumber
                Dim ff As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' Same as case 5 except that the linear term is (B + iC).z², so the derivative
                    ' below subtracts 2(B + iC).z instead of B + iC.
                    bDiv = CType(ComplexNumber.power(z, rA - 1.0), ComplexNumber)
                    ff =
                        CType(
                            ComplexNumber.increment(
                                CType(
                                    ComplexNumber.subtract(
                                        CType(ComplexNumber.times(bDiv, z), ComplexNumber),
                                        CType(ComplexNumber.times(ComplexNumber.square(z), lambdaI), ComplexNumber)),
                                    ComplexNumber),
                                -1.0), ComplexNumber)
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the function
                    der =
                        CType(
                            ComplexNumber.subtract(CType(ComplexNumber.scale(bDiv, rA), ComplexNumber),
                                CType(ComplexNumber.scale(CType(ComplexNumber.times(lambdaI, z), ComplexNumber), 2.0),
                                    ComplexNumber)),
                            ComplexNumber)

                    'Newton step

                    z = CType(
                        ComplexNumber.subtract(z,
                            CType(ComplexNumber.times(twist, ComplexNumber.divide(ff, der)), ComplexNumber)),
                        ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            Case 7

                ' Newton for (B+iC)/(z**A + B+iC - 1) - 1

                Dim bDiv, cDiv As ComplexNumber
                Dim z As New ComplexNumber(x, y)
                Dim lambdaI As New ComplexNumber(CurrentLocation.ParameterB, CurrentLocation.ParameterC)
                Dim rA As Double = CurrentLocation.ParameterA
                Dim der As ComplexNumber
                Dim ff As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' In this case the names shift: ff holds the inner denominator z^A + (B + iC)
                    ' - 1, der holds the function value (B + iC)/ff - 1, and cDiv holds its
                    ' derivative -A.(B + iC).z^(A-1)/ff². The Newton step divides der by cDiv.
                    bDiv = CType(ComplexNumber.power(z, rA - 1.0), ComplexNumber)
                    ff =
                        CType(
                            ComplexNumber.increment(
                                CType(
                                    ComplexNumber.Add(CType(ComplexNumber.times(bDiv, z), ComplexNumber), lambdaI),
                                    ComplexNumber),
                                -1.0), ComplexNumber)

                    'Value of the function
                    der = CType(
                        ComplexNumber.increment(ComplexNumber.divide(lambdaI, ff), -1.0),
                        ComplexNumber)
                    ' The root test uses der because in this case der is the function value.
                    If (ComplexNumber.SqModulus(der) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the function
                    cDiv =
                        CType(
                            ComplexNumber.scale(
                                CType(
                                    ComplexNumber.times(ComplexNumber.divide(bDiv, ComplexNumber.square(ff)), lambdaI),
                                    ComplexNumber), -rA), ComplexNumber)

                    'Newton step

                    z = CType(
                        ComplexNumber.subtract(z,
                            CType(ComplexNumber.times(twist, ComplexNumber.divide(der, cDiv)), ComplexNumber)),
                        ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True


                ' Transcendental functions

            Case 8

                ' Newton for cos(z) - (A+iB)

                Dim z As New ComplexNumber(x, y)
                ' Cases 8, 9 and 10 leave their loops with Exit Do, so control reaches the end of
                ' the Select with slowZone still False.
                Dim zr As ComplexNumber
                Dim apb As ComplexNumber = CType(New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB),
                                                 ComplexNumber)
                Dim der As ComplexNumber
                Dim ff As ComplexNumber
                ' There is no bound test: an orbit that runs off ends only when depth is
                ' exhausted, giving i = 0 and 1 << 30.
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Do
                    End If

                    ' Solutions of cos(z) = A + iB come in ± pairs repeating every 2π along the
                    ' real axis, and FindRoot numbers each one separately.
                    zr = CType(ComplexNumber.cos(z), ComplexNumber)
                    ff = CType(ComplexNumber.subtract(zr, apb), ComplexNumber)
                    'Value of the function
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Do
                    End If

                    'Derivative of the function

                    der =
                        CType(ComplexNumber.negate(CType(ComplexNumber.sin(z), ComplexNumber)),
                            ComplexNumber)

                    'Newton step

                    z = CType(
                        ComplexNumber.subtract(z, ComplexNumber.divide(ff, der)),
                        ComplexNumber)

                Loop

            Case 9

                ' Newton for sin(z) + (A+iB).z

                Dim z As New ComplexNumber(x, y)
                Dim apb As ComplexNumber = CType(New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB),
                                                 ComplexNumber)
                Dim zr As ComplexNumber
                Dim der As ComplexNumber
                Dim ff As ComplexNumber

                ' As in case 8, the loop has no bound test, so only convergence or depth ends it.
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Do
                    End If

                    ' f(z) = sin(z) + (A + iB).z and f'(z) = cos(z) + (A + iB); z = 0 is always a
                    ' root.
                    zr = CType(ComplexNumber.sin(z), ComplexNumber)
                    ff =
                        CType(
                            ComplexNumber.Add(zr, CType(ComplexNumber.times(z, apb), ComplexNumber)), ComplexNumber)
                    'Value of the function
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Do
                    End If

                    'Derivative of the function

                    der = CType(ComplexNumber.Add(apb, CType(ComplexNumber.cos(z), ComplexNumber)), ComplexNumber)
                    'Newton step

                    z = CType(ComplexNumber.subtract(z, ComplexNumber.divide(ff, der)),
                        ComplexNumber)

                Loop


            Case 10

                ' Newton for sec(z) - (A+iB)

                Dim z As New ComplexNumber(x, y)
                Dim apb As ComplexNumber = CType(New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB),
                                                 ComplexNumber)
                Dim zr As ComplexNumber
                Dim der As ComplexNumber
                Dim ff As ComplexNumber

                Do
                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    ' The bound is tested at the top of each pass together with depth. Both go
                    ' through i = 0, so an escaping orbit is reported as 1 << 30, not as slow
                    ' zone.
                    If i >= depth Or ComplexNumber.SqModulus(z) > bound Then
                        i = 0
                        Exit Do
                    End If

                    ' sec'(z) = sec(z).tan(z), which is written below as tan(z)/cos(z).
                    zr = CType(ComplexNumber.recip(CType(ComplexNumber.cos(z), ComplexNumber)), ComplexNumber)
                    ff = CType(ComplexNumber.subtract(zr, apb), ComplexNumber)
                    'Value of the function
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Do
                    End If

                    'Derivative of the function

                    der =
                        ComplexNumber.divide(CType(ComplexNumber.tan(z), ComplexNumber),
                            CType(ComplexNumber.cos(z), ComplexNumber))

                    'Newton step

                    z = CType(
                        ComplexNumber.subtract(z, ComplexNumber.divide(ff, der)),
                        ComplexNumber)

                Loop

            Case 11

                ' Newton for tan(z) - (A+iB); the step uses 1/tan'(z) = cos(z)^2

                Dim apb As New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB)
                Dim z As New ComplexNumber(x, y)
                Dim cosSquared As ComplexNumber
                Dim ff As Object = ComplexNumber.subtract(CType(ComplexNumber.tan(z), ComplexNumber), apb)
                ' Unlike the Do loops, this While loop tests before stepping and counts after, so
                ' i is exactly the number of steps taken. An exact start point gives i = 0 and 1
                ' << 30.
                Do While i < depth And ComplexNumber.SqModulus(CType(ff, ComplexNumber)) > eps2 And ComplexNumber.SqModulus(z) < bound
                    cosSquared = ComplexNumber.square(CType(ComplexNumber.cos(z), ComplexNumber))
                    z = CType(ComplexNumber.subtract(z, CType(ComplexNumber.times(CType(ff, ComplexNumber), cosSquared), ComplexNumber)), ComplexNumber)
                    ff = ComplexNumber.subtract(CType(ComplexNumber.tan(z), ComplexNumber), apb)
                    i += 1
                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                Loop
                ' slowZone is derived from the final point, so it covers escape only. Stopping at
                ' depth leaves slowZone False and reports i with a root number.
                slowZone = ComplexNumber.SqModulus(z) >= bound
                If Not slowZone Then
                    ' Solutions of tan(z) = A + iB repeat every π in the real part, so the root
                    ' number comes from z.X/π instead of FindRoot, and roots is untouched. The
                    ' +100 keeps the value positive for z.X above -100π, and Mod 4 + 1 gives 1 to
                    ' 4. Example: z.X = 0.5 gives CInt(100.16) = 100, Mod 4 = 0, root 1; z.X = π +
                    ' 0.5 gives 101, root 2.
                    root = CInt(100.0 + z.X / Math.PI) Mod 4 + 1
                End If

            Case 12

                ' Newton for exp(z) - (A+iB)

                Dim apb As New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB)
                Dim z As New ComplexNumber(x, y)
                Dim zr As ComplexNumber
                Dim ff As Object = ComplexNumber.subtract(CType(ComplexNumber.exp(z), ComplexNumber), apb)
                ' There is no bound test here; the overflow check on exp below plays that part.
                Do While i < depth And ComplexNumber.SqModulus(CType(ff, ComplexNumber)) > eps2
                    zr = CType(ComplexNumber.exp(z), ComplexNumber)
                    ' exp(z) reaching infinity is taken as escape, and the loop stops before
                    ' dividing by it.
                    If Double.IsInfinity(zr.X) Then
                        slowZone = True
                        Exit Do
                    End If
                    ' The Newton step z - (exp(z) - c)/exp(z) simplifies to z + c/exp(z) - 1.
                    zr = ComplexNumber.divide(apb, zr)
                    z = CType(ComplexNumber.Add(z, CType(ComplexNumber.increment(zr, -1.0), ComplexNumber)), ComplexNumber)
                    ff = ComplexNumber.subtract(CType(ComplexNumber.exp(z), ComplexNumber), apb)
                    i += 1
                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                Loop
                If Not slowZone Then
                    Try
                        ' Solutions of exp(z) = c differ by 2πi, so z.Y/2π counts them. As in case
                        ' 11, the result is 1 to 4 and roots is untouched. Example: z.Y = 2π gives
                        ' 101, Mod 4 = 1, root 2. A conversion that throws, such as on NaN or a
                        ' value beyond the Integer range, leaves root at 0.
                        root = CInt(100.0 + z.Y / 2.0 / Math.PI) Mod 4 + 1
                    Catch ex As Exception
                        root = 0
                    End Try
                End If

            ' Roots lie where z^A is an odd integer, because cos((π/2).w) is zero exactly at odd
            ' integers w.
            Case 13

                ' Newton for cos(PI/2 . z**A)

                Dim rA As Double = CurrentLocation.ParameterA
                Dim z As New ComplexNumber(x, y)
                Dim zr, zArg, ff, der As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' zr = (π/2).z^(A-1), so zArg = zr.z = (π/2).z^A and the derivative is
                    ' -A.sin(zArg).zr.
                    zr = CType(ComplexNumber.scale(CType(ComplexNumber.power(z, rA - 1.0), ComplexNumber), Math.PI / 2.0), ComplexNumber)
                    zArg = CType(ComplexNumber.times(zr, z), ComplexNumber)
                    'Value of the function
                    ff = CType(ComplexNumber.cos(zArg), ComplexNumber)
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the function
                    der = CType(ComplexNumber.scale(CType(ComplexNumber.times(CType(ComplexNumber.sin(zArg), ComplexNumber), zr), ComplexNumber), -rA), ComplexNumber)

                    'Newton step
                    z = CType(ComplexNumber.subtract(z, ComplexNumber.divide(ff, der)), ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            ' Roots lie where z^(A+1) is a whole multiple of π, the zeros of tan.
            Case 14

                ' Newton for tan(z**(A+1))

                Dim rA As Double = CurrentLocation.ParameterA
                Dim z As New ComplexNumber(x, y)
                Dim zr, zArg, ff, der As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    zr = CType(ComplexNumber.power(z, rA), ComplexNumber)
                    zArg = CType(ComplexNumber.times(zr, z), ComplexNumber)
                    'Value of the function
                    ff = CType(ComplexNumber.tan(zArg), ComplexNumber)
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    ' Chain rule: d/dz tan(z^(A+1)) = (A+1).z^A / cos²(z^(A+1)).
                    der = ComplexNumber.divide(CType(ComplexNumber.scale(zr, rA + 1.0), ComplexNumber), ComplexNumber.square(CType(ComplexNumber.cos(zArg), ComplexNumber)))

                    'Newton step
                    z = CType(ComplexNumber.subtract(z, ComplexNumber.divide(ff, der)), ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

            ' exp(w) = 1 exactly when w = 2πik, so roots lie where z^A = 1 + 2πik.
            Case 15

                ' Newton for exp(z**A - 1) - 1

                Dim rA As Double = CurrentLocation.ParameterA
                Dim z As New ComplexNumber(x, y)
                Dim zr, expTerm, ff, der As ComplexNumber
                Do

                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(z.X), CSng(z.Y))
                    End If
                    i += 1
                    If i >= depth Then
                        i = 0
                        Exit Select
                    End If

                    ' zr = z^(A-1). The exponent is zr.z - 1 = z^A - 1, and the derivative
                    ' A.z^(A-1).exp(z^A - 1) reuses expTerm.
                    zr = CType(ComplexNumber.power(z, rA - 1.0), ComplexNumber)
                    expTerm = CType(ComplexNumber.exp(CType(ComplexNumber.increment(CType(ComplexNumber.times(zr, z), ComplexNumber), -1.0), ComplexNumber)), ComplexNumber)
                    'Value of the function
                    ff = CType(ComplexNumber.increment(expTerm, -1.0), ComplexNumber)
                    If (ComplexNumber.SqModulus(ff) < eps2) Then
                        root = FindRoot(z)
                        i -= 1
                        Exit Select
                    End If

                    'Derivative of the function
                    der = CType(ComplexNumber.scale(CType(ComplexNumber.times(expTerm, zr), ComplexNumber), rA), ComplexNumber)

                    'Newton step
                    z = CType(ComplexNumber.subtract(z, ComplexNumber.divide(ff, der)), ComplexNumber)

                Loop Until ComplexNumber.SqModulus(z) > bound
                slowZone = True

        End Select

        'Note how many iterations were used
        IcoordsLimit = i

        ' IcoordsLimit takes i as finally adjusted. It is 0 after a depth exit, and it can exceed
        ' 100, the last index this method fills. The results are distinct bit patterns: 1 << 30 =
        ' 1073741824, 1 << 29 = 536870912, or the count in bits 4 and up with the root in bits 24
        ' and up.
        Dim return_val As Integer

        'Gather together return values
        If i = 0 Then
            return_val = 1 << 30 'Length 0 orbit!
        Else
            ' i = 0 is tested before slowZone. An escape with i still 0, as in case 11 from an
            ' outside start or case 12 overflowing at once, therefore reports 1 << 30.
            If slowZone Then
                return_val = 1 << 29 'Slow zone
            Else
                return_val = (i << 4) Or (root << 24)
            End If
        End If

        Return return_val

    End Function

    ''' <summary>
    ''' Iterates until x² + y² reaches BOUND or depth steps are done, leaving the last point in x
    ''' and y. It returns 1 &lt;&lt; 30 if the orbit stayed inside for all depth steps, including
    ''' depth of 0 or less, and otherwise i &lt;&lt; 4, where i is the step at which it left. A
    ''' start point already outside, or an algorithm with no Case, gives i = 0 and returns 0 when
    ''' depth is positive. Only case 2 writes ICoords, and IcoordsLimit is not set here.
    ''' </summary>
    Private Function Hopalong(ByRef x As Double, ByRef y As Double, ByVal depth As Integer, ByVal algorithm As Integer) As Integer

        'Calculates Hopalong coordinates of point <x,y>
        'x,y are passed ByRef, and are updated while iterating the map
        'Depth is passed by value - it contains the maximum number of iterations

        Dim A As Double = CurrentLocation.ParameterA
        Dim B As Double = CurrentLocation.ParameterB
        Dim C As Double = CurrentLocation.ParameterC
        Dim D As Double = CurrentLocation.ParameterD

        Dim Xnew As Double = 0.0
        Dim Xsq As Double
        Dim Ysq As Double
        Dim Rsq As Double
        ' BOUND limits x² + y², so the orbit escapes once its distance from the origin reaches
        ' 100.
        Const BOUND As Double = 10000.0
        Dim i As Integer = 0

        ' Each case caches x², y² and their sum before the loop and after every step. The loop
        ' condition reads the cached Rsq, so all three must be refreshed after both coordinates
        ' change.
        Select Case algorithm
            Case 0
                'HOP: x -> 1 + A.x.x + y, y -> B.x

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' Xnew holds the new x because the y update still needs the old x.
                    Xnew = 1.0 + A * Xsq + y
                    y = B * x
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 1
                'HOP: x -> A.x + B.y - x^3, y -> x

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    Xnew = A * x + B * y - x * x * x
                    ' y takes the previous x, which makes this a second-order recurrence in x
                    ' alone.
                    y = x
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 2
                'HOP iterator
                '               x -> x**2 - y**2 + A.x + B.y
                '               y -> C.x.(y+1) + D.y

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    Xnew = Xsq - Ysq + A * x + B * y
                    ' Both updates use the old point: Xsq and Ysq are still the previous-step
                    ' squares, and x is replaced only after y is computed.
                    y = C * x * (y + 1.0) + D * y
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                    ' ICoords(0) is not set here, so index 0 holds whatever was last written
                    ' there.
                    If i <= 100 Then
                        ICoords(i) = New PointF(CSng(x), CSng(y))
                    End If
                End While

            Case 3
                'HOP: x -> sin(A.y) + C.cos(A.x), y -> sin(B.x) + D.cos(B.y)

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' Each coordinate stays within 1 + |C| or 1 + |D|. For |C| and |D| well under
                    ' 100 the bound is never reached, and the method returns 1 << 30 after depth
                    ' steps.
                    Xnew = Math.Sin(A * y) + C * Math.Cos(A * x)
                    y = Math.Sin(B * x) + D * Math.Cos(B * y)
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 4
                'HOP A pulsing vortex
                '                           x -> A.sin(x) - B.x.y
                '                           y -> C.cos(x) - D.x.x
                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    Xnew = A * Math.Sin(x) - B * x * y
                    y = C * Math.Cos(x) - D * x * x
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 5
                'HOP: x -> sin(A.y) - B.x, y -> -x - cos(2y)

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' y uses the old x and the old y; the cos(2y) term lies between -1 and 1.
                    Xnew = Math.Sin(A * y) - B * x
                    y = -x - Math.Cos(2.0 * y)
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While


            Case 7
                'HOP icon
                '          x -> x.(A + B.x.x + y.y)
                '          y -> y.(C + x.x - D.y.y)

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' x is updated in place, but the y factor reads Xsq and Ysq, which still hold
                    ' the previous squares until the refresh below, so both updates use the old
                    ' point. Once x is 0 it stays 0.
                    x *= A + B * Xsq + Ysq
                    y *= C + Xsq - D * Ysq
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While
            Case 6
                'HOP: x -> A.y - B.x, y -> C - D.x.x

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' y reads Xsq, the square of the x from before this step.
                    Xnew = A * y - B * x
                    y = C - D * Xsq
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While
            Case 8
                'HOP topsy-turvy


                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' Both the x and y updates read the previous x, y and their cached squares; x
                    ' is replaced last.
                    Xnew = A * x + B * x * y
                    y = -C * y - D * (Xsq - Ysq)
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 11
                'HOP type B

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' Both factors use squares from the previous step, because Xsq and Ysq are
                    ' refreshed only after x and y are both set.
                    Xnew = A * x + B * x * Ysq
                    y = C + D * y * (1.0 - Xsq)
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 12
                'HOP Type B favourite
                '                           y ->  c + d.y + x*x
                '                           x -> ax + b.x.y*y

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    Xnew = A * x + B * x * Ysq
                    y = C + D * y + Xsq
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 13
                'HOP icon

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' x's factor uses only the old y², and y's factor uses the old x² and y²; once
                    ' x is 0 it stays 0.
                    x *= A + B * Ysq
                    y *= C + Xsq + D * Ysq
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 14
                'HOP aga
                '               x -> x.y.(A + B.y)
                '               y -> C + D.x.x
                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' x is scaled by a factor built from the old y before y changes, and y reads
                    ' Xsq, still the old x², so the in-place update follows the map above. Once x
                    ' is 0, y goes straight to C.
                    x *= y * (A + B * y)
                    y = C + D * Xsq

                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 10
                'HOP: x -> x.y, y -> A + B.y + C.y.y + D.x.x

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' Once x is 0 it stays 0, leaving y -> A + B.y + C.y².
                    Xnew = x * y
                    y = A + B * y + C * Ysq + D * Xsq
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 15

                'HOP A is Hopalong,  B modifies A

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND

                    ' Once x is 0 it stays 0 here too, and y then follows y -> C + D.y.
                    Xnew = x * (-A * Xsq + B * Ysq)
                    y = C + D * y - Xsq
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 9
                'HOP is Hopalong variant
                '           x -> x.(A + B.y)
                '           y -> c.y + d.y*y + x.x
                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND
                    ' Once x is 0 it stays 0, and y then follows y -> C.y + D.y².
                    Xnew = x * (A + B * y)
                    y = C * y + D * Ysq + Xsq
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

            Case 16
                'Iterator is x-> x(1+ay + b.y*y)
                '             y-> 0.3 + y.(c + x.x) + d.y*y

                Xsq = x * x
                Ysq = y * y
                Rsq = Xsq + Ysq

                While i < depth And Rsq < BOUND
                    ' Once x is 0 it stays 0, and y then follows y -> 0.3 + C.y + D.y².
                    Xnew = x * (1.0 + A * y + B * Ysq)
                    y = 0.3 + y * (C + Xsq) + D * Ysq
                    x = Xnew
                    Xsq = x * x
                    Ysq = y * y
                    Rsq = Xsq + Ysq

                    i += 1
                End While

        End Select

        'Gather together return values
        If i >= depth Then
            ' i reaches depth only when the loop never saw Rsq reach BOUND.
            Return 1 << 30 'Orbit stayed bounded
        Else
            ' The count sits in bits 4 and up, the same layout NewtonRaphson uses for its count.
            Return ((i << 4))
        End If

    End Function

    ''' <summary>
    ''' Returns the number (modulo 32) of the stored root that lies at the point z.
    ''' If z is not yet a known root it is stored in roots as a new root, unless more
    ''' than 999 roots are already stored, in which case zero is returned.
    ''' </summary>
    ''' <param name="z">Complex number to be tested as a possible root</param>
    ''' <returns>The root number And 31, or 0 if more than 999 roots are stored.
    ''' </returns>
    Private Function FindRoot(ByVal z As ComplexNumber) As Integer

        ' The first root goes into slot 1, and slot 0 of roots is never used.
        If Nroots = 0 Then
            roots(1) = New ComplexNumber(z.X, z.Y)
            Nroots = 1 'Update the running total
            Return 1
        End If
        Dim cval As ComplexNumber

        ' The search runs in storage order. The first stored root within squared distance 0.001 (a
        ' distance under about 0.0316) wins, so a point near two close roots takes the earlier
        ' one.
        For j As Integer = 1 To Nroots
            cval = CType(ComplexNumber.subtract(z, roots(j)), ComplexNumber)
            If (ComplexNumber.SqModulus(cval) < 0.001) Then
                ' Masking to 5 bits fits the number into NewtonRaphson's root field; roots 1 and
                ' 33 both return 1.
                Return j And 31
            End If
        Next

        'Terminate if there are more than 999 roots
        If Nroots > 999 Then Return 0

        ' Nroots stops growing at 1000, because the check above returns 0 once it exceeds 999, so
        ' roots needs slots up to index 1000. The new root is stored as a fresh ComplexNumber
        ' built from z's parts.
        Nroots += 1
        roots(Nroots) = New ComplexNumber(z.X, z.Y)
        Return (Nroots And 31)
    End Function


    ''' <summary>
    ''' Calculates the value of the polynomial at the complex number z using 'c[0]' as lowest
    '''  and c[5] as the highest coefficient of the polynomial
    ''' </summary>
    ''' <param name="z">Complex number </param>
    ''' <param name="c">Array of 6 real coefficients, c[0] the constant term and c[5] the highest</param>
    ''' <returns>Complex number d:= c_5*z**5 + c_4*z**4 + ... + c_0</returns>
    Private Function Polynomial(ByVal z As ComplexNumber, ByVal c As Single()) As ComplexNumber

        ' d starts at the leading coefficient, converted to Double; c needs at least six elements.
        Dim d As New ComplexNumber(CDbl(c(5)), 0.0)
        ' startDone skips Horner steps while the leading coefficients are zero, since multiplying
        ' a zero d by z adds nothing.
        Dim startDone As Boolean = (c(5) <> 0.0)

        'Calculate the polynomial by starting with the highest coefficient
        For i As Integer = 4 To 0 Step -1
            If c(i) <> 0.0 Then startDone = True
            ' Horner step d -> d.z + c(i). Example: for c = {1, 0, 2, 0, 0, 0}, c(5) to c(3) are
            ' zero and skipped, c(2) starts d = 2, c(1) gives 2z, and c(0) gives 2z² + 1.
            If startDone Then d = CType(ComplexNumber.increment(CType(ComplexNumber.times(d, z), ComplexNumber), c(i)), ComplexNumber)
        Next

        Return d

    End Function

#End Region

End Class
