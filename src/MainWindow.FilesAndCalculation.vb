' Keeps the form's controls in step with the packed option words of CurrentLocation, loads the
' palette and location lists from text files in the startup folder, and drives the background
' render. SetCurrentLocationFlags and GetCurrentLocationFlags use the same bit masks, one to pack
' the controls into DisplayOptions and AlgorithmOptions and the other to unpack them.
' StartBackgroundWorker sets the depth limit and the critical points for the chosen algorithm,
' then starts BackgroundWorker1. Its DoWork handler fills the shared buffer in three passes of
' falling step through CalculatePoints and CalculatePoint. A negative buffer entry marks a point
' not yet computed, so the buffer must be reset before a fresh render. maxcount and mincount
' collect the range of levels seen during a render.
Option Explicit On

Imports System.ComponentModel
Imports System.Math
Imports System.IO

Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds both option words from scratch, so any bit without a control here, such as
    ''' &amp;H1000 in DisplayOptions or &amp;H2 in AlgorithmOptions, is cleared.
    ''' </summary>
    Private Sub SetCurrentLocationFlags()

        With CurrentLocation

            .DisplayOptions = 0

            ' CInt(True) is -1 in VB, all bits set, so ANDing with the mask gives exactly that
            ' mask bit when checked and 0 when not. For example a checked DepthCB contributes &H2.
            .DisplayOptions = .DisplayOptions Or ((CInt(ComplementaryCB.Checked) And &H1))
            .DisplayOptions = .DisplayOptions Or ((CInt(DepthCB.Checked) And &H2))
            .DisplayOptions = .DisplayOptions Or ((CInt(RepeatCB.Checked) And &H4))
            .DisplayOptions = .DisplayOptions Or ((CInt(MirrorCB.Checked) And &H8))
            .DisplayOptions = .DisplayOptions Or ((CInt(BandedCB.Checked) And &H10))
            .DisplayOptions = .DisplayOptions Or ((CInt(EmbossedCB.Checked) And &H20))
            .DisplayOptions = .DisplayOptions Or ((CInt(StretchCB.Checked) And &H40))
            .DisplayOptions = .DisplayOptions Or ((CInt(LabelsCB.Checked) And &H80))
            .DisplayOptions = .DisplayOptions Or ((CInt(ThreeDimCB.Checked) And &H100))
            .DisplayOptions = .DisplayOptions Or ((CInt(GridCB.Checked) And &H200))
            .DisplayOptions = .DisplayOptions Or ((CInt(MultipleColourCB.Checked) And &H400))
            .DisplayOptions = .DisplayOptions Or ((CInt(SmoothCB.Checked) And &H800))
            .DisplayOptions = .DisplayOptions Or ((CInt(ChaosMapCB.Checked) And &H2000))
            .DisplayOptions = .DisplayOptions Or ((CInt(ContoursCB.Checked) And &H8000))
            .DisplayOptions = .DisplayOptions Or ((CInt(GradientCB.Checked) And &H400000))

            .AlgorithmOptions = 0

            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(PeriodRB.Checked) And &H1))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(JuliaRB.Checked) And &H4))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(EpsilonRB.Checked) And &H10))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(InvertCB.Checked) And &H20))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(ModRB.Checked) And &H40))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(ArgRB.Checked) And &H80))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(SquareCB.Checked) And &H100))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(UpsilonRB.Checked) And &H200))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(SwapXYCB.Checked) And &H400))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(FlipXCB.Checked) And &H800))
            .AlgorithmOptions = .AlgorithmOptions Or ((CInt(FlipYCB.Checked) And &H1000))

            ' Bits 29 to 31 of DisplayOptions record which critical points to iterate: &H20000000
            ' is the first, &H40000000 the second and &H80000000 the third.
            Select Case True

                Case FirstcpRB.Checked

                    .DisplayOptions = .DisplayOptions Or &H20000000

                Case SecondcpRB.Checked

                    .DisplayOptions = .DisplayOptions Or &H40000000

                Case BothcpRB.Checked

                    ' Only these two algorithms in Mandelbrot mode get the third-point bit as
                    ' well, giving all three top bits. As an Integer literal, &HE0000000 is
                    ' negative.
                    If CurrentLocation.Mode = Modes.Mandelbrot And ((CurrentLocation.Algorithm And &HFF) = Algorithms.Feather_N Or (CurrentLocation.Algorithm And &HFF) = Algorithms.Tricorn) Then

                        .DisplayOptions = .DisplayOptions Or &HE0000000

                    Else
                        .DisplayOptions = .DisplayOptions Or &H60000000

                    End If

            End Select


        End With

    End Sub

    ''' <summary>
    ''' Inverse of SetCurrentLocationFlags: it pushes CurrentLocation back into the controls and
    ''' also sets CritPntsFlag, which CalculatePoint reads on every pixel.
    ''' </summary>
    Private Sub GetCurrentLocationFlags()

        With CurrentLocation
            ' The low byte of Algorithm is used directly as the combo box index, so the combo's
            ' item order must match the Algorithms values. Bit &H100 chooses between the add-C and
            ' times-C forms.
            AlgorithmComboBox.SelectedIndex = (.Algorithm And &HFF)
            AddCRB.Checked = Not (.Algorithm And &H100)
            TimesCRB.Checked = (.Algorithm And &H100) <> 0

            ' Passes whether the location is a Julia view: Mandelbrot mode with AlgorithmOptions
            ' bit &H4 set.
            UpdateLocationBoxes((.Mode = Modes.Mandelbrot) And (.AlgorithmOptions And &H4))

            rxNUD.Value = CDec(.ParameterA)
            ryNUD.Value = CDec(.ParameterB)


            ' A TrackBar throws when Value is set outside Minimum..Maximum, so a stored offset
            ' beyond the current range is clamped to the nearest end.
            Select Case True

                Case .ColourOffset > ColourOffsetTrackBar.Maximum

                    ColourOffsetTrackBar.Value = ColourOffsetTrackBar.Maximum

                Case .ColourOffset < ColourOffsetTrackBar.Minimum

                    ColourOffsetTrackBar.Value = ColourOffsetTrackBar.Minimum

                Case Else

                    ColourOffsetTrackBar.Value = .ColourOffset


            End Select

            ' ColourZoom is held as a power of two and the track bar shows its exponent. For
            ' example a ColourZoom of 8 gives 3.
            ColourZoomTrackBar.Value = CInt(Log2(.ColourZoom))

            ComplementaryCB.Checked = (.DisplayOptions And &H1) > 0

            DepthCB.Checked = (.DisplayOptions And &H2) > 0

            RepeatCB.Checked = (.DisplayOptions And &H4) > 0 'Bands

            MirrorCB.Checked = (.DisplayOptions And &H8) > 0
            'Fill With Colour
            BandedCB.Checked = (.DisplayOptions And &H10) > 0
            EmbossedCB.Checked = (.DisplayOptions And &H20) > 0
            StretchCB.Checked = (.DisplayOptions And &H40) > 0
            LabelsCB.Checked = (.DisplayOptions And &H80) > 0
            ThreeDimCB.Checked = (.DisplayOptions And &H100) > 0
            GridCB.Checked = (.DisplayOptions And &H200) > 0
            MultipleColourCB.Checked = (.DisplayOptions And &H400) > 0
            SmoothCB.Checked = (.DisplayOptions And &H800) > 0

            ChaosMapCB.Checked = (.DisplayOptions And &H2000) > 0
            ContoursCB.Checked = (.DisplayOptions And &H8000) > 0
            GradientCB.Checked = (.DisplayOptions And &H400000) > 0

            PeriodRB.Checked = (.AlgorithmOptions And &H1) > 0
            JuliaRB.Checked = (.AlgorithmOptions And &H4) > 0
            MandelbrotRB.Checked = Not JuliaRB.Checked
            EpsilonRB.Checked = (.AlgorithmOptions And &H10) > 0
            InvertCB.Checked = (.AlgorithmOptions And &H20) > 0
            ModRB.Checked = (.AlgorithmOptions And &H40) > 0
            ArgRB.Checked = (.AlgorithmOptions And &H80) > 0
            SquareCB.Checked = (.AlgorithmOptions And &H100) > 0
            UpsilonRB.Checked = (.AlgorithmOptions And &H200) > 0
            SwapXYCB.Checked = (.AlgorithmOptions And &H400) > 0
            FlipXCB.Checked = (.AlgorithmOptions And &H800) > 0
            FlipYCB.Checked = (.AlgorithmOptions And &H1000) > 0


            ' Arithmetic shift then mask pulls bits 29 to 31 out as 0 to 7, and the mask also
            ' removes the sign bits a negative word would bring. &HE0000000 gives 7 and &H60000000
            ' gives 3.
            CritPntsFlag = (.DisplayOptions >> 29) And &H7

            ' A location saved with none of these bits is treated as first critical point only.
            If CritPntsFlag = 0 Then CritPntsFlag = 1

            ' 2 selects the second point alone. Every other value, such as 3, 7 or 4, shows as
            ' Both. CritPntsFlag keeps the exact bits, so a 7 still iterates three points.
            Select Case CritPntsFlag

                Case 1

                    FirstcpRB.Checked = True

                Case 2

                    SecondcpRB.Checked = True

                Case Else

                    BothcpRB.Checked = True

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Each palette in the file takes two lines: a header of the form levels:name, then the control
    ''' point string. Blank lines between entries are skipped. A missing file raises
    ''' FileNotFoundException from FileStream.
    ''' </summary>
    Private Sub LoadPalletteFile()

        Dim path As String = Application.StartupPath & "\" & "Mandelbrot Explorer List of Pallettes.txt"
        Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)
        Dim n As Integer = 0

        ' Room for 101 entries while reading. The array is trimmed to the real count afterwards.
        ReDim PalletteList(100)
        Dim x As String

        'Open file to read 
        Do Until sr.EndOfStream

            x = sr.ReadLine

            If x = "" Then Continue Do
            'ignores blank lines such as note marker or odd blank line

            PalletteList(n).Ncolourlevels = CInt(Val(x))
            ' InStr is 1-based and Substring 0-based, so the colon's position is the index just
            ' after it. For example "256:Fire" gives 256 levels and the name "Fire". With no colon
            ' InStr returns 0 and the whole line becomes the name.
            PalletteList(n).Name = x.Substring(InStr(x, ":"))
            PalletteList(n).CtrlPointString = sr.ReadLine
            n += 1

        Loop
        sr.Close()

        NPallettes = n
        ' With no palettes, n is 0 and this leaves an empty array.
        ReDim Preserve PalletteList(n - 1)

        ' NPallettes must already hold the count, because the combo list loop runs up to it.
        UpdatePalletteComboList()

    End Sub

    ''' <summary>
    ''' M selects one of three location files, 0 to 2. Any other M leaves path empty, and FileStream
    ''' then raises ArgumentException.
    ''' </summary>
    Private Sub LoadLocationFile(ByVal M As Integer)

        Dim path As String = "" 'Initialised to "surpress build error message

        Select Case M

            Case 0

                path = Application.StartupPath + "\Mandelbrot Explorer List of Locations (1).txt"

            Case 1

                path = Application.StartupPath & "\" & "Mandelbrot Explorer List of Locations (2).txt"

            Case 2

                path = Application.StartupPath & "\" & "Mandelbrot Explorer List of Locations (3).txt"

        End Select

        ' Each record is ten lines. They are: name; mode:algorithm:algorithm name;
        ' originX;originY;mag;depth; A;B; C;D; levels:palette name; control points; offset;zoom;
        ' algorithm options; and display options.
        Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read)
        Dim sr As New StreamReader(fs)
        Dim s As String

        Dim n As Integer = 0

        ReDim LocationList(100)

        'Open file to read 
        Do Until sr.EndOfStream

            LocationList(n).Name = sr.ReadLine

            ' A name line with nothing after it ends the load without counting a record.
            If sr.EndOfStream Then Exit Do

            ' A blank name line is skipped, and the next line is read into the same slot.
            If LocationList(n).Name = "" Then Continue Do

            'ignores blank lines such as the note marker or odd blank line

            s = sr.ReadLine
            ' Val reads only the leading number and stops at the first separator, so each field is
            ' read and then the line is cut just past that separator.
            LocationList(n).Mode = CInt(Val(s))
            s = s.Substring(InStr(s, ":"))
            LocationList(n).Algorithm = CInt(Val(s))
            s = s.Substring(InStr(s, ":"))
            LocationList(n).AlgorithmName = s

            s = sr.ReadLine
            LocationList(n).OriginX = Val(s)
            s = s.Substring(InStr(s, ";")) 'chops off upto and including ";"
            ' The stored Y is negated on load. For example "-0.75;0.1;1;256" gives OriginX -0.75,
            ' OriginY -0.1, Mag 1 and DepthLimit 256.
            LocationList(n).OriginY = -Val(s)
            s = s.Substring(InStr(s, ";"))
            LocationList(n).Mag = Val(s)
            s = s.Substring(InStr(s, ";"))
            LocationList(n).DepthLimit = CInt(Val(s))

            s = sr.ReadLine
            LocationList(n).ParameterA = Val(s)
            s = s.Substring(InStr(s, ";"))
            LocationList(n).ParameterB = Val(s)

            s = sr.ReadLine
            LocationList(n).ParameterC = Val(s)
            s = s.Substring(InStr(s, ";"))
            LocationList(n).ParameterD = Val(s)

            s = sr.ReadLine
            LocationList(n).Ncolourlevels = CInt(Val(s))
            s = s.Substring(InStr(s, ":"))
            LocationList(n).PalletteName = s

            LocationList(n).CtrlPointString = sr.ReadLine

            s = sr.ReadLine
            LocationList(n).ColourOffset = CInt(Val(s))
            s = s.Substring(InStr(s, ";"))
            LocationList(n).ColourZoom = Val(s)

            s = sr.ReadLine
            LocationList(n).AlgorithmOptions = CInt(Val(s))

            s = sr.ReadLine
            LocationList(n).DisplayOptions = CInt(Val(s))

            n += 1

        Loop
        sr.Close()


        NLocations = n
        ' Same trimming as the palette list. NLocations must be set before UpdateLocationComboList
        ' runs.
        ReDim Preserve LocationList(n - 1)

        UpdateLocationComboList()

    End Sub

    ''' <summary>
    ''' Fits the colour offset track bar to the current palette's level count.
    ''' </summary>
    Private Sub UpdateTrackbar1()

        ' An offset of a whole cycle or more in either direction is reset to 0 before the range
        ' changes.
        If ColourOffsetTrackBar.Value >= CurrentPallette.Ncolourlevels Or ColourOffsetTrackBar.Value <= -CurrentPallette.Ncolourlevels Then

            ColourOffsetTrackBar.Value = 0

        End If

        ' With 1024 levels the range is held to ±256 with a tick every 32. Otherwise it covers one
        ' step short of a full cycle each way, so 16 levels give -15..15 with a tick at each step.
        If CurrentPallette.Ncolourlevels = &H400 Then

            ColourOffsetTrackBar.Maximum = 256
            ColourOffsetTrackBar.Minimum = -256
            ColourOffsetTrackBar.TickFrequency = 32
            ColourOffsetTrackBar.LargeChange = 1

        Else

            ColourOffsetTrackBar.Maximum = CurrentPallette.Ncolourlevels - 1
            ColourOffsetTrackBar.Minimum = -CurrentPallette.Ncolourlevels + 1
            ColourOffsetTrackBar.TickFrequency = 1
            ColourOffsetTrackBar.LargeChange = 1

        End If

    End Sub

    ''' <summary>
    ''' Linear search by exact name. It returns the index into the sorted PalletteList, or -1 when
    ''' there is no match.
    ''' </summary>
    Private Function GetPalletteNumber(ByVal name As String)

        ' A leading asterisk is dropped before comparing, so "*Fire" matches "Fire".
        If name.StartsWith("*") Then name = name.Substring(1)

        Dim i As Integer

        For i = 0 To NPallettes - 1
            If PalletteList(i).Name = name Then Return i
        Next

        Return -1

    End Function

    ''' <summary>
    ''' Sorts PalletteList by name before filling the combo. Combo item i is then PalletteList(i),
    ''' and indices taken from the combo can index the array directly.
    ''' </summary>
    Private Sub UpdatePalletteComboList()

        PalletteList = PalletteList.OrderBy(Function(c) c.Name).ToArray

        PalletteComboBox.Items.Clear()

        For i = 0 To NPallettes - 1
            PalletteComboBox.Items.Add(PalletteList(i).Name)
        Next

    End Sub

    ''' <summary>
    ''' Same as the palette list: sorting first keeps combo index and LocationList index the same.
    ''' </summary>
    Private Sub UpdateLocationComboList()

        LocationList = LocationList.OrderBy(Function(c) c.Name).ToArray

        LocationComboBox.Items.Clear()

        For i = 0 To NLocations - 1
            LocationComboBox.Items.Add(LocationList(i).Name)
        Next

    End Sub

    ''' <summary>
    ''' Returns at once while a render is running, so a second RunWorkerAsync is never attempted.
    ''' BackgroundWorkerRunning is cleared only in RunWorkerCompleted.
    ''' </summary>
    Private Sub StartBackgroundWorker()

        If BackgroundWorkerRunning Then

            Exit Sub

        End If

        'setup / start background worker
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.WorkerSupportsCancellation = True

        stopw.Reset()
        stopw.Start()

        DrawingProgressBar.Value = 0

        ' With periodicity (AlgorithmOptions bit &H1) the depth is fixed at 100. Otherwise it is 2
        ' raised to MaxDepthNUD, so a value of 10 gives 1024.
        If CurrentLocation.Mode = Modes.Mandelbrot Then
            If (CurrentLocation.AlgorithmOptions And &H1) <> 0 Then
                CurrentLocation.DepthLimit = 100
            Else
                'Sets depth limit if not periodicity

                CurrentLocation.DepthLimit = CInt(2 ^ MaxDepthNUD.Value)

            End If

            ' Reset so CalculatePoints can widen them from scratch: maxcount grows from 0 and
            ' mincount falls from 1000000.
            maxcount = 0
            mincount = 1000000

            ' The Julia preview box shows only for a plain Mandelbrot view. It is hidden in Julia
            ' view and for other modes.
            If CurrentLocation.Mode = Modes.Mandelbrot Then
                If (CurrentLocation.AlgorithmOptions And &H4) <> 0 Then
                    UpdateLocationBoxes(True)
                    JuliaPB.Hide()
                Else
                    UpdateLocationBoxes(False)
                    JuliaPB.Show()
                End If
            Else
                UpdateLocationBoxes(False)
                JuliaPB.Hide()
            End If

            ' Chooses the starting points that CalculatePoint iterates in Mandelbrot view.
            ' Branches that set only Crit1 leave Crit2 and Crit3 with whatever values they held
            ' before.
            Select Case (CurrentLocation.Algorithm And &HFF)

                Case Algorithms.Mandelbrot_Cubed

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                Case Algorithms.Phoenix

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                ' Critical point (A + iB)/2. For example A = 1, B = 0 gives (0.5, 0).
                Case Algorithms.Mandelbrot_Squared

                    CurrentLocation.Crit1X = CurrentLocation.ParameterA / 2
                    CurrentLocation.Crit1Y = CurrentLocation.ParameterB / 2

                Case Algorithms.Lambda

                    ' Crit1 is the square root of w = (A + iB)/3 by the half-angle formula, with r
                    ' = |w| and the sign of B. A = 3, B = 0 gives r = 1 and points (1, 0) and
                    ' (-1, 0).
                    Dim x = CurrentLocation.ParameterA / 3
                    Dim y = CurrentLocation.ParameterB / 3
                    Dim r = Math.Sqrt(x * x + y * y)

                    CurrentLocation.Crit1X = Math.Sqrt((r + x) / 2)
                    CurrentLocation.Crit1Y = If(y < 0, -1, 1) * Math.Sqrt((r - x) / 2)

                    CurrentLocation.Crit2X = -CurrentLocation.Crit1X
                    CurrentLocation.Crit2Y = -CurrentLocation.Crit1Y

                ' Points 0 and 2(A + iB)/3.
                Case Algorithms.Mandelbrot_Quartic

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                    CurrentLocation.Crit2X = 2 * CurrentLocation.ParameterA / 3
                    CurrentLocation.Crit2Y = 2 * CurrentLocation.ParameterB / 3

                ' Points 0 and 1.5(A + iB).
                Case Algorithms.Mandelbrot_N

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                    CurrentLocation.Crit2X = 1.5 * CurrentLocation.ParameterA
                    CurrentLocation.Crit2Y = 1.5 * CurrentLocation.ParameterB

                ' The two square roots of A + iB, one the negative of the other.
                Case Algorithms.Feather_N

                    Dim c As ComplexNumber = ComplexNumber.sqroot(New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB))

                    CurrentLocation.Crit1X = c.X
                    CurrentLocation.Crit1Y = c.Y

                    CurrentLocation.Crit2X = -c.X
                    CurrentLocation.Crit2Y = -c.Y

                ' Crit1 is ComplexNumber.cuberoot of (A + iB)/2. Crit2 and Crit3 are built from
                ' its parts with coefficients ±1/2 and ±√3/2.
                Case Algorithms.Tricorn

                    Dim c As ComplexNumber = ComplexNumber.cuberoot(New ComplexNumber(CurrentLocation.ParameterA / 2, CurrentLocation.ParameterB / 2))

                    CurrentLocation.Crit1X = c.X
                    CurrentLocation.Crit1Y = c.Y

                    CurrentLocation.Crit2X = -c.X / 2 - Math.Sqrt(3) * c.Y / 2
                    CurrentLocation.Crit2Y = Math.Sqrt(3) * c.X / 2 + c.Y / 2

                    CurrentLocation.Crit3X = -c.X / 2 + Math.Sqrt(3) * c.Y / 2
                    CurrentLocation.Crit3Y = -Math.Sqrt(3) * c.X / 2 + c.Y / 2

                ' Same construction as Tricorn, but the cube root is taken of 2(A + iB).
                Case Algorithms.Tricorn_N

                    Dim c As ComplexNumber = ComplexNumber.cuberoot(New ComplexNumber(CurrentLocation.ParameterA * 2, CurrentLocation.ParameterB * 2))

                    CurrentLocation.Crit1X = c.X
                    CurrentLocation.Crit1Y = c.Y

                    CurrentLocation.Crit2X = -c.X / 2 - Math.Sqrt(3) * c.Y / 2
                    CurrentLocation.Crit2Y = Math.Sqrt(3) * c.X / 2 + c.Y / 2

                    CurrentLocation.Crit3X = -c.X / 2 + Math.Sqrt(3) * c.Y / 2
                    CurrentLocation.Crit3Y = -Math.Sqrt(3) * c.X / 2 + c.Y / 2

                ' Logarithm of the conjugate A - iB.
                Case Algorithms.Log_w

                    Dim c As ComplexNumber = ComplexNumber.log(New ComplexNumber(CurrentLocation.ParameterA, -CurrentLocation.ParameterB))

                    CurrentLocation.Crit1X = c.X
                    CurrentLocation.Crit1Y = c.Y

                Case Algorithms.Mandelbrot_wth

                    CurrentLocation.Crit1X = -1
                    CurrentLocation.Crit1Y = 0


                ' ±(π/2)/(A + iB). For example A = 1, B = 0 gives (π/2, 0) and (-π/2, 0).
                Case Algorithms.Mandelbrot_e_to_w

                    Dim c As ComplexNumber = ComplexNumber.recip(New ComplexNumber(CurrentLocation.ParameterA, CurrentLocation.ParameterB))

                    CurrentLocation.Crit1X = Pi * c.X / 2
                    CurrentLocation.Crit1Y = Pi * c.Y / 2

                    CurrentLocation.Crit2X = -CurrentLocation.Crit1X
                    CurrentLocation.Crit2Y = -CurrentLocation.Crit1Y

                ' Points 0 and π on the real axis.
                Case Algorithms.E_to_w

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                    CurrentLocation.Crit2X = Pi
                    CurrentLocation.Crit2Y = 0

                Case Algorithms.Sine

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0


                ' Points 0 and iπ.
                Case Algorithms.Cosine

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                    CurrentLocation.Crit2X = 0
                    CurrentLocation.Crit2Y = Pi

                Case Algorithms.Inverse_Sine

                    CurrentLocation.Crit1X = -0.15
                    CurrentLocation.Crit1Y = 0

                Case Algorithms.Inverse_Cosine

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

                ' Algorithms not listed start from the origin.
                Case Else

                    CurrentLocation.Crit1X = 0
                    CurrentLocation.Crit1Y = 0

            End Select

        Else
            'Sets depth limit if not Mandelbrot/Julia set
            CurrentLocation.DepthLimit = CInt(2 ^ MaxDepthNUD.Value)

        End If

        ' The button text shows a render is under way. The running flag is set before the worker
        ' starts, so the guard above holds from this point.
        RedrawBUT.Text = "Halt"
        RedrawBUT.ForeColor = Color.Red
        BackgroundWorkerRunning = True
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Three passes at steps 4, 2 and 1 give a coarse picture first. For
    ''' example, with a 512-pixel buffer the passes compute 16384, 49152 and 196608 new points,
    ''' since points already filled are skipped.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        'work called asynchronously 
        'this routine is the main algorithmic procedure.

        If CurrentLocation.Mode = Modes.Newton_Raphson Then 'do preliminary calculations counting number of roots and adding to rootlist.

            'Find roots of fz = 1, the 3rd roots of 1

            Nroots = 0 'Nroots will be number of roots found so far.

            ' m is √3/2. The six seeds are the sixth roots of unity: the cube roots of 1, then
            ' their negatives. The return values of these calls are discarded.
            Dim m As Double = Math.Sqrt(3) / 2

            NewtonRaphson(1, 0, CurrentLocation.OriginX, CurrentLocation.OriginY, CurrentLocation.DepthLimit, CurrentLocation, False, False)
            NewtonRaphson(-0.5, m, CurrentLocation.OriginX, CurrentLocation.OriginY, CurrentLocation.DepthLimit, CurrentLocation, False, False)
            NewtonRaphson(-0.5, -m, CurrentLocation.OriginX, CurrentLocation.OriginY, CurrentLocation.DepthLimit, CurrentLocation, False, False)

            NewtonRaphson(-1, 0, CurrentLocation.OriginX, CurrentLocation.OriginY, CurrentLocation.DepthLimit, CurrentLocation, False, False)
            NewtonRaphson(0.5, m, CurrentLocation.OriginX, CurrentLocation.OriginY, CurrentLocation.DepthLimit, CurrentLocation, False, False)
            NewtonRaphson(0.5, -m, CurrentLocation.OriginX, CurrentLocation.OriginY, CurrentLocation.DepthLimit, CurrentLocation, False, False)

        End If

        ' firstpass is true only while the coarse step-4 pass runs.
        firstpass = True

        CalculatePoints(4)

        RedrawBitmap()

        MainPB.Invalidate()

        ' Cancellation is checked between passes as well as after each row, so Halt stops before
        ' the next refinement.
        If BackgroundWorker1.CancellationPending Then Exit Sub

        firstpass = False

        CalculatePoints(2)

        RedrawBitmap()

        MainPB.Invalidate()


        If BackgroundWorker1.CancellationPending Then Exit Sub

        CalculatePoints(1)

        RedrawBitmap()

        MainPB.Invalidate()

    End Sub

    ''' <summary>
    ''' Raised on the UI thread, so the progress bar can be set directly.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        DrawingProgressBar.Value = e.ProgressPercentage

    End Sub

    ''' <summary>
    ''' Runs on the UI thread when the worker finishes or is cancelled. It restores the button,
    ''' shows the stopwatch time and clears the running flag.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        DrawingProgressBar.Value = 0

        BackgroundWorkerRunning = False

        RedrawBUT.Text = "Redraw"
        RedrawBUT.ForeColor = Color.Black

        TimeL.Text = Str(stopw.ElapsedMilliseconds) & " ms"

        ' The flag is cleared before restarting. The whole buffer is reset so every point counts
        ' as uncomputed for the new render.
        If RedrawAgain Then
            RedrawAgain = False
            ResetBuffer(0, 0, bmsize, bmsize)
            StartBackgroundWorker()
        End If


    End Sub

    ''' <summary>
    ''' Visits every stp-th row and column of the square buffer and computes only entries still
    ''' negative, recording the range of levels.
    ''' </summary>
    Private Sub CalculatePoints(ByVal stp As Object)

        For J = 0 To bmsize - 1 Step CInt(stp)

            ' Integer division gives 0..99 across the rows. For example J = 256 of 512 reports 50.
            BackgroundWorker1.ReportProgress(100 * J \ bmsize)

            For I = 0 To bmsize - 1 Step CInt(stp)

                If buffer(I, J) < 0 Then

                    buffer(I, J) = CalculatePoint(I, J, CurrentLocation, bmsize, ManJulRB.Checked)

                    ' Only the low 24 bits count as the level. Higher bits carry flags such as
                    ' &H40000000.
                    Dim level As Integer = buffer(I, J) And &HFFFFFF

                    If maxcount < level Then maxcount = level

                    ' Zero levels are left out of the minimum, so mincount is the smallest nonzero
                    ' level.
                    If mincount > level And level > 0 Then mincount = level

                End If

            Next

            ' Checked once per row, so cancelling takes effect at the end of the current row.
            If BackgroundWorker1.CancellationPending Then Exit For

        Next

    End Sub

    ''' <summary>
    ''' Maps pixel (x, y) to the plane through ReverseCoords and returns one buffer value for the
    ''' location's mode.
    ''' </summary>
    Private Function CalculatePoint(ByVal x As Integer, ByVal y As Integer, ByVal Loc As Location, ByVal bms As Integer, ByVal ManJul As Boolean) As Integer

        ' Stop suspends execution when a debugger is attached, here on a zero magnification and
        ' below on a NaN coordinate.
        If Loc.Mag = 0 Then Stop

        Dim P As PointD = ReverseCoords(x, y, Loc, bms)

        Dim myoutput As Integer = 0
        Dim myx As Double = P.x, myy As Double = P.y


        If Double.IsNaN(P.x) Then Stop


        Select Case Loc.Mode


            Case Modes.Mandelbrot

                ' completeflag is true only when none of the epsilon, mod, arg or upsilon options
                ' (bits &H10, &H40, &H80, &H200) is set.
                Dim completeflag As Boolean = (Loc.AlgorithmOptions And (&H10 Or &H40 Or &H80 Or &H200)) = 0

                ' Julia view starts from the pixel with the origin as the constant. Mandelbrot
                ' view starts from each selected critical point with the pixel as the constant.
                If (Loc.AlgorithmOptions And &H4) <> 0 Then 'Geneate Julia Set

                    myoutput = Escape(myx, myy, Loc.OriginX, Loc.OriginY, Loc.DepthLimit, Loc, completeflag, False)

                Else 'geenrate Mandelbrot Set

                    Dim o1 As Integer, o2 As Integer, o3 As Integer
                    Dim t As Integer = 0

                    ' With overlap, unused points default to the &H40000000 flag with a zero
                    ' level. Without overlap they default to 0.
                    If OverlapCB.Checked Then
                        o1 = &H40000000
                        o2 = &H40000000
                        o3 = &H40000000
                    Else
                        o1 = 0
                        o2 = 0
                        o3 = 0
                    End If

                    ' A CritPntsFlag of 0 iterates the custom point instead of the critical
                    ' points.
                    If CritPntsFlag = 0 Then o1 = Escape(Loc.CustomX, Loc.CustomY, myx, myy, Loc.DepthLimit, Loc, completeflag, (Loc.AlgorithmOptions And &H1) <> 0)

                    If CritPntsFlag = 0 Then o1 = Escape(Loc.CustomX, Loc.CustomY, myx, myy, Loc.DepthLimit, Loc, completeflag, (Loc.AlgorithmOptions And &H1) <> 0)
                    If (CritPntsFlag And &H1) <> 0 Then o1 = Escape(Loc.Crit1X, Loc.Crit1Y, myx, myy, Loc.DepthLimit, Loc, completeflag, (Loc.AlgorithmOptions And &H1) <> 0)
                    If (CritPntsFlag And &H2) <> 0 Then o2 = Escape(Loc.Crit2X, Loc.Crit2Y, myx, myy, Loc.DepthLimit, Loc, completeflag, (Loc.AlgorithmOptions And &H1) <> 0)
                    If (CritPntsFlag And &H4) <> 0 Then o3 = Escape(Loc.Crit3X, Loc.Crit3Y, myx, myy, Loc.DepthLimit, Loc, completeflag, (Loc.AlgorithmOptions And &H1) <> 0)

                    ' Overlap adds the levels of all three points and gives &H40000000 only when
                    ' every point carries that flag. With only the first point chosen, t is o1's
                    ' level, or &H40000000 if o1 also has the flag.
                    If OverlapCB.Checked Then
                        t = (o1 And &HFFFFFF) + (o2 And &HFFFFFF) + (o3 And &HFFFFFF)
                        If (o1 And o2 And o3 And &H40000000) Then t = &H40000000
                    Else
                        ' Without overlap the result is the largest of the three outputs, but
                        ' &H40000000 replaces it if any point carries that flag.
                        t = CInt(Largest(o1, o2, o3))
                        If (o1 Or o2 Or o3) And &H40000000 Then t = &H40000000
                    End If

                    ' ManJul splits the bitmap into a 9 by 9 grid of small Julia sets, one per
                    ' tile, with its constant shifted from the origin by the tile's place. The
                    ' middle tile, m = n = 0, uses the origin itself.
                    If ManJul Then

                        '6 Nov 2021 Note.  There are problems with this procedure... the minimum levels of repeat generations isn't shown and it dosen't show on all cpu options.

                        Dim ms As Integer = 9
                        ' Tile size in pixels. m and n run from -4 to 4. For example bms = 900
                        ' gives 100-pixel tiles, and pixel x = 450 lands in tile m = 0.
                        Dim repeats As Integer = CInt(bms / ms)
                        Dim m = x \ repeats - ms \ 2
                        Dim n = y \ repeats - ms \ 2

                        ' Pixels per unit on the plane, so the full-size view spans about ±2.
                        Dim scale As Double = (bms / 4 + 1)

                        ' The position within the tile is scaled by 9 to full bitmap coordinates.
                        ' Continuing the example, x = 450 becomes 450 and myx = 0.
                        x = ms * (x Mod repeats)
                        y = ms * (y Mod repeats)

                        myx = (x - bms / 2) / scale
                        myy = -(y - bms / 2) / scale

                        o2 = Escape(myx, myy, Loc.OriginX + m * repeats / scale / Loc.Mag, Loc.OriginY - n * repeats / scale / Loc.Mag, Loc.DepthLimit, Loc, False, False)

                        ' The tile's Julia output is added to the Mandelbrot level, and any flag
                        ' bits of t are dropped.
                        myoutput = (t And &HFFFFFF) + o2

                    Else

                        myoutput = t

                    End If

                End If

            Case Modes.Newton_Raphson

                myoutput = NewtonRaphson(myx, myy, Loc.OriginX, Loc.OriginY, Loc.DepthLimit, Loc, False, False)


            Case Modes.Hopalong

                ' When PlotBasinFlag is False every pixel gets the constant &H40000000. Otherwise
                ' Hopalong runs with the low byte of Algorithm.
                If PlotBasinFlag = False Then
                    myoutput = &H40000000 'displays unfilled fractal structure
                Else
                    myoutput = Hopalong(myx, myy, Loc.DepthLimit, (Loc.Algorithm And &HFF))
                End If

            ' Other modes give 0.
            Case Else

                myoutput = 0

        End Select

        Return myoutput

    End Function

    ''' <summary>
    ''' Compares with late binding on Object values and returns the greatest of the three. When
    ''' values are equal, the earlier argument is kept.
    ''' </summary>
    Private Function Largest(ByVal a As Object, ByVal b As Object, ByVal c As Object)

        If b > a Then a = b

        If c > a Then a = c

        Return a

    End Function

End Class
