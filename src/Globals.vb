Public Class ComplexNumber
    Public X As Double
    Public Y As Double
    Sub New(ByVal xx As Double, ByVal yy As Double)
        X = xx
        Y = yy
    End Sub

    Sub New(ByVal z As ComplexNumber)
        X = z.X
        Y = z.Y
    End Sub

    ReadOnly Property ToString() As String
        Get
            ' Str puts a leading space before non-negative numbers, so (1, 2) prints as " 1, 2".
            Return Str(X) + "," + Str(Y)
        End Get
    End Property

    ''' <summary>
    ''' The square of |a|, with no square root taken. Compare it against a squared bound.
    ''' </summary>
    Public Shared Function SqModulus(ByVal a As ComplexNumber) As Double
        SqModulus = a.X * a.X + a.Y * a.Y
    End Function

    Public Shared Function Add(ByVal a As ComplexNumber, ByVal b As ComplexNumber)
        Add = New ComplexNumber(a.X + b.X, a.Y + b.Y)      'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function subtract(ByVal a As ComplexNumber, ByVal b As ComplexNumber)
        subtract = New ComplexNumber(a.X - b.X, a.Y - b.Y)      'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function times(ByVal a As ComplexNumber, ByVal b As ComplexNumber)
        times = New ComplexNumber(a.X * b.X - a.Y * b.Y, a.X * b.Y + a.Y * b.X)      'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function divide(ByVal a As ComplexNumber, ByVal b As ComplexNumber) As ComplexNumber
        divide = New ComplexNumber(0.0, 0.0)
        Dim bMod As Double = b.X * b.X + b.Y * b.Y
        ' The squared modulus is floored at 1e-20 so the division stays finite. For b = (1e-11, 0)
        ' and a = (1, 0), X comes out as 1e-11 / 1e-20 = 1e9 rather than 1e11.
        If bMod < 0.00000000000000000001 Then bMod = 0.00000000000000000001
        'small denominators will produce extreme spikes in the results
        divide.X = (a.X * b.X + a.Y * b.Y) / bMod
        divide.Y = (a.Y * b.X - a.X * b.Y) / bMod
    End Function

    Public Shared Function increment(ByVal a As ComplexNumber, ByVal b As Double)
        ' Adds b to the real part only.
        increment = New ComplexNumber(a.X + b, a.Y)
    End Function

    Public Shared Function scale(ByVal a As ComplexNumber, ByVal b As Double)
        scale = New ComplexNumber(b * a.X, b * a.Y)
    End Function

    Public Shared Function negate(ByVal a As ComplexNumber)
        negate = New ComplexNumber(-a.X, -a.Y)
    End Function

    Public Shared Function recip(ByVal a As ComplexNumber)
        Dim s As Double = a.X * a.X + a.Y * a.Y
        recip = New ComplexNumber(a.X / s, -a.Y / s)
    End Function

    Public Shared Function power(ByVal a As ComplexNumber, ByVal b As Double)
        'deal with common situations efficiently
        If b = 2 Then
            power = square(a)
        ElseIf b = 3 Then
            power = cube(a)
        Else
            'first calculate modulus and argument
            Dim r As Double = Math.Log(a.X * a.X + a.Y * a.Y) / 2
            If Double.IsInfinity(r) Then
                power = New ComplexNumber(0.0, 0.0)
            Else
                ' The argument comes from ArcTan, in (-pi, pi], so a non-integer b gives the
                ' principal value.
                Dim t As Double = ArcTan(a.X, a.Y)                  'NB this is a costly procedure
                Dim x As Double = Math.Exp(b * r)
                ' If Exp overflows, zero is returned instead of infinity. Example: a = (0, 2), b =
                ' 0.5 gives r = ln 2 and t = pi/2, so x = 1.414 and y = pi/4, and the result is
                ' (1, 1).
                If Double.IsInfinity(x) Then
                    power = New ComplexNumber(0.0, 0.0)
                Else

                    Dim y As Double = b * t
                    'NB take account of path cut on negative x axis if b is not an integer
                    power = New ComplexNumber(x * Math.Cos(y), x * Math.Sin(y))        'Return value needs to be initialised as this is a function
                End If
            End If
        End If
    End Function

    Public Shared Function power(ByVal a As ComplexNumber, ByVal b As ComplexNumber)
        'first calculate modulus and argument
        Dim r As Double = Math.Log(a.X * a.X + a.Y * a.Y) / 2
        If Double.IsInfinity(r) Then
            power = New ComplexNumber(0.0, 0.0)
        Else
            Dim t As Double = ArcTan(a.X, a.Y)                  'NB this is a costly procedure
            ' This is a^b = exp(b * log a). The modulus is exp(b.X*r - b.Y*t) and the angle is
            ' b.X*t + b.Y*r. Example: a = (-1, 0), b = (0, 1) gives r = 0 and t = pi, so the
            ' result is (0.0432, 0).
            Dim x As Double = Math.Exp(b.X * r - b.Y * t)
            If Double.IsInfinity(x) Then
                power = New ComplexNumber(0.0, 0.0)
            Else

                Dim y As Double = b.X * t + b.Y * r
                'NB take account of path cut on negative x axis
                power = New ComplexNumber(x * Math.Cos(y), x * Math.Sin(y))        'Return value needs to be initialised as this is a function
            End If
        End If
    End Function

    Public Shared Function exp(ByVal a As ComplexNumber)
        Dim x As Double = Math.Exp(a.X) * Math.Cos(a.Y)
        Dim y As Double = Math.Exp(a.X) * Math.Sin(a.Y)
        exp = New ComplexNumber(x, y)                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function log(ByVal a As ComplexNumber)       'NB branch cut at Theta =pi
        log = New ComplexNumber(Math.Log(a.X * a.X + a.Y * a.Y) / 2, Math.Atan(a.Y / a.X))
        ' Atan alone gives an angle in (-pi/2, pi/2), so the left half-plane is shifted by pi.
        ' Below the axis, 2*pi is then taken off, keeping the angle in (-pi, pi]. Example: (-1,
        ' -1) gives pi/4 + pi - 2*pi = -3*pi/4.
        If a.X < 0 Then
            log.Y += Math.PI
            If a.Y < 0 Then log.Y -= Math.PI * 2
        End If
    End Function

    Public Shared Function cos(ByVal a As ComplexNumber)
        cos = New ComplexNumber(Math.Cos(a.X) * Math.Cosh(a.Y), -Math.Sin(a.X) * Math.Sinh(a.Y))                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function sin(ByVal a As ComplexNumber)
        sin = New ComplexNumber(Math.Sin(a.X) * Math.Cosh(a.Y), Math.Cos(a.X) * Math.Sinh(a.Y))                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function tan(ByVal a As ComplexNumber)
        ' tan(x+iy) = (sin 2x + i sinh 2y) / (cos 2x + cosh 2y). The denominator approaches zero
        ' only near the poles x = pi/2 + k*pi, y = 0. Clamping its size to 1e-4 keeps the result
        ' finite there.
        Dim d As Double = Math.Cos(2 * a.X) + Math.Cosh(2 * a.Y)
        If Math.Abs(d) < 0.0001 Then If d < 0.0 Then d = -0.0001 Else d = 0.0001
        tan = New ComplexNumber(Math.Sin(2 * a.X) / d, Math.Sinh(2 * a.Y) / d)                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function square(ByVal a As ComplexNumber) As ComplexNumber
        square = New ComplexNumber(a.X * a.X - a.Y * a.Y, 2 * a.X * a.Y)                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function cube(ByVal a As ComplexNumber) As ComplexNumber
        cube = New ComplexNumber(a.X * a.X * a.X - 3 * a.X * a.Y * a.Y, 3 * a.X * a.X * a.Y - a.Y * a.Y * a.Y)                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function sqroot(ByVal a As ComplexNumber)
        Dim r As Double = Math.Sqrt(a.X * a.X + a.Y * a.Y)
        ' Real part comes from (|a| + X) / 2 and imaginary part from (|a| - X) / 2, with the sign
        ' of Y. Example: (3, 4) has |a| = 5 and gives (2, 1), and (3, -4) gives (2, -1).
        sqroot = New ComplexNumber(Math.Sqrt((r + a.X) / 2), If(a.Y < 0, -1, 1) * Math.Sqrt((r - a.X) / 2))                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function cuberoot(ByVal a As ComplexNumber)
        ' The squared modulus raised to 1/6 is the cube root of the modulus. Example: (-8, 0)
        ' gives r = 2 and t = pi, so the result is (1, 1.732).
        Dim r As Double = (a.X * a.X + a.Y * a.Y) ^ (1 / 6)
        Dim t As Double = ArcTan(a.X, a.Y)
        cuberoot = New ComplexNumber(r * Math.Cos(t / 3), r * Math.Sin(t / 3))                  'Return value needs to be initialised as this is a function
    End Function

    Public Shared Function equal(ByVal b As ComplexNumber)
        ' Returns a new object, so the caller can change the result without altering b.
        equal = New ComplexNumber(b.X, b.Y)                  'Return value needs to be initialised as this is a function
    End Function

    ''' <summary>
    ''' Select Case True takes the first case that holds. The result lies in (-pi, pi], so the
    ''' negative real axis gives +pi and the origin gives 0. A NaN input fails every comparison and
    ''' reaches Case Else, which also gives 0.
    ''' </summary>
    Public Shared Function ArcTan(ByVal x As Double, ByVal y As Double)
        Dim [case] As Boolean = True
        Select Case [case]
            Case x = 0 And y > 0
                ArcTan = Math.PI * 0.5
            Case x = 0 And y < 0
                ArcTan = Math.PI * -0.5
            Case x = 0 And y = 0
                ArcTan = 0
            Case x > 0 And y >= 0
                ArcTan = Math.Atan(y / x)
            Case x > 0 And y < 0
                ArcTan = -Math.Atan(-y / x)
            Case x < 0 And y >= 0
                ArcTan = Math.PI - Math.Atan(y / -x)
            Case x < 0 And y < 0
                ArcTan = -Math.PI + Math.Atan(-y / -x)
            Case Else
                ArcTan = 0
        End Select
    End Function
End Class


Public Structure Pallette
    Public Name As String
    Public Ncolourlevels As Integer
    Public CtrlPointString As String
    Public Colourlist() As Color
    Public IterationColour As Color
    ''' <summary>
    ''' Gives the copy its own Colourlist array. A plain structure copy would share one array, so
    ''' editing the copy's colours would change the original too. Entries 0 to Ncolourlevels are
    ''' copied.
    ''' </summary>
    Public Function Clone()
        Dim P As New Pallette(Ncolourlevels, CtrlPointString, IterationColour)
        P.Name = Name
        For n = 0 To Ncolourlevels
            P.Colourlist(n) = Colourlist(n)
        Next
        Return P
    End Function

    Sub New(ByVal N As Integer, ByVal Ctrlpnts As String, ByVal ITC As Color)
        Ncolourlevels = N
        CtrlPointString = Ctrlpnts
        ' ReDim with bound N makes N+1 entries, indices 0 to N.
        ReDim Colourlist(N)
        IterationColour = ITC
    End Sub
End Structure

Public Structure Location
    Public Name As String                           'Name (optional)
    Public Mode As Integer                          'input parameter for Algorithm
    Public Algorithm As Integer                     ' algortithm to be used
    Public AlgorithmName As String                  'name of algorithm (not saved)
    Public CustomX As Double                        'custom x value
    Public CustomY As Double                        'custom y value (0 for Mandelbrot and Julia sets)
    Public Crit1X As Double                         'coordinates of first critical point
    Public Crit1Y As Double
    Public Crit2X As Double                         'coordinates of second critical point
    Public Crit2Y As Double
    Public Crit3X As Double                         'coordinates of third critical point
    Public Crit3Y As Double
    Public ParameterA As Double                     'coefficients A,B,C,D
    Public ParameterB As Double
    Public ParameterC As Double
    Public ParameterD As Double
    Public OriginX As Double                        'give the implied origin of the coordinate system
    Public OriginY As Double
    Public Mag As Double                            'magnification (pixels/unit range in x)
    Public DepthLimit As Integer                    'depth iteration limit
    Public PalletteName As String                   'Name of Pallette (not saved)
    Public Ncolourlevels As Integer                 'No of colour levels (not saved)
    Public CtrlPointString As String                'String containing definition of control points for Pallette (not saved)
    Public ColourOffset As Integer
    Public ColourZoom As Double                     'offset and scaling for the use of colour
    Public AlgorithmOptions As Integer              'options used by Algorithm
    Public DisplayOptions As Integer                'various screen options and flags
    Public Epsilon As Single                        'breakout criteria
    Public Upsilon As Single                        'OOB path crietria

    ''' <summary>
    ''' Copies every field one at a time into a fresh value. A field added to Location must also be
    ''' added here, or the copy keeps its default.
    ''' </summary>
    Public Function Clone() As Location

        Clone.Name = Name                           'Name (optional)
        Clone.Mode = Mode                          'input parameter for Algorithm
        Clone.Algorithm = Algorithm                     ' algortithm to be used
        Clone.AlgorithmName = AlgorithmName                  'name of algorithm (not saved)
        Clone.CustomX = CustomX                        'custom x value
        Clone.CustomY = CustomY                       'custom y value (0 for Mandelbrot and Julia sets)
        Clone.Crit1X = Crit1X                        'coordinates of first critical point
        Clone.Crit1Y = Crit1Y
        Clone.Crit2X = Crit2X                         'coordinates of second critical point
        Clone.Crit2Y = Crit2Y
        Clone.Crit3X = Crit3X                         'coordinates of third critical point
        Clone.Crit3Y = Crit3Y
        Clone.ParameterA = ParameterA                              'coefficients A,B,C,D
        Clone.ParameterB = ParameterB
        Clone.ParameterC = ParameterC
        Clone.ParameterD = ParameterD
        Clone.OriginX = OriginX                        'give the implied origin of the coordinate system
        Clone.OriginY = OriginY
        Clone.Mag = Mag                            'magnification (pixels/unit range in x)
        Clone.DepthLimit = DepthLimit                    'depth iteration limit
        Clone.PalletteName = PalletteName                   'Name of Pallette (not saved)
        Clone.Ncolourlevels = Ncolourlevels                 'No of colour levels (not saved)
        Clone.CtrlPointString = CtrlPointString                'String containing definition of control points for Pallette (not saved)
        Clone.ColourZoom = ColourZoom                     'offset and scaling for the use of colour
        Clone.ColourOffset = ColourOffset
        Clone.DisplayOptions = DisplayOptions                'various screen options and flags
        Clone.AlgorithmOptions = AlgorithmOptions              'options used by Algorithm
        Clone.Epsilon = Epsilon                        'breakout criteria
        Clone.Upsilon = Upsilon                        'OOB path crietria
    End Function

End Structure

Public Enum Modes
    Mandelbrot = 0
    Newton_Raphson = 1
    Hopalong = 2
End Enum

Public Enum Algorithms
    Mandelbrot_Cubed = 0
    Phoenix = 1
    Mandelbrot_Squared = 2
    Lambda = 3
    Mandelbrot_Quartic = 4
    Mandelbrot_N = 5
    Feather_N = 6
    Tricorn = 7
    Tricorn_N = 8
    Log_w = 9
    Mandelbrot_wth = 10
    Mandelbrot_e_to_w = 11
    E_to_w = 12
    Sine = 13
    Cosine = 14
    Inverse_Sine = 15
    Inverse_Cosine = 16
End Enum

Public Enum AlgorithmNumber
    Newtonfractal = 16
End Enum

Public Module ColourFunctions
    Public Enum DisplayOptionNumber
        ShowSlope = &H20
        Contour = &H8000
        ShowGradient = &H400000
    End Enum
End Module
