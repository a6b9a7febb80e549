Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    '********* Code for PLOT ITERATION ************

    Private Sub PlotStoredIterations(ByVal g As Graphics, ByVal count As Integer, ByVal c As Color)
        'Does plotting of iteration count plot using GDI graphics
        Dim start, n As Integer
        Dim p As Pen = New Pen(c, 2)

        start = 0
        n = count
        ' A count of 0 means the default of 40 points. The result is also capped by IcoordsLimit.
        If (n = 0) Or (n > 40) Then n = 40
        If n > IcoordsLimit Then n = IcoordsLimit

        'Switch on slow plotting of up to 100 iterations if ctrl key is down
        If (count = 0) And My.Computer.Keyboard.CtrlKeyDown Then
            ' These values are set after the IcoordsLimit cap, so the Ctrl path always plots
            ' points 80 to 100.
            start = 80
            n = 100
        End If

        'Plot iteration count
        Dim p1 As Point = Coords(ICoords(start), CurrentLocation)
        Dim p2 As Point
        For j As Integer = start + 1 To n
            p2 = Coords(ICoords(j), CurrentLocation)
            g.DrawLine(p, p1, p2)
            p1 = p2
        Next
        p.Dispose()

    End Sub

    '********* End of code for PLOT ITERATION ************

    '********* Code for PALLETTE EDITOR ************

    Private Sub PallettePB_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PallettePB.Paint

        'Draw pallette colours
        'Number of colours per pixel
        Dim k As Integer = 1024 \ CurrentPallette.Ncolourlevels

        'Index for colour list (1 to 256)
        Dim j As Integer

        For i As Integer = 0 To 255
            ' This maps 256 pixels onto the colour levels. With 16 levels k = 64, so each colour
            ' is a 16-pixel band (i = 0..15 gives j = 1, i = 16 gives j = 2). With 1024 levels k =
            ' 1 and every fourth colour is shown. Ncolourlevels must be between 1 and 1024.
            j = (4 * i) \ k + 1
            Using pen As New Pen(CurrentPallette.Colourlist(j))
                e.Graphics.DrawLine(pen, i, 0, i, 32)
            End Using

        Next

        'Label colour levels if there are 16

        If CurrentPallette.Ncolourlevels = 16 Then
            Dim f As Font = New Font("Ariel", 8)
            Dim p As Brush

            For i As Integer = 1 To 16
                If (i = 1) Or (i = 4) Or (i = 10) Then
                    p = Brushes.White
                Else
                    p = Brushes.Black
                End If
                'The next line is a bit droll. 4 * CInt(i > 9) subtracts 4 from x if i > 9 (i.e 10 to 16)
                e.Graphics.DrawString(Str(i), f, p, 16 * i + 4 * CInt(i > 9), 8)
            Next
        End If

    End Sub

    Private Sub LakePB_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LakePB.Paint
        ' Colourlist(0) is the lake colour, and the small square shows the iteration colour.
        e.Graphics.FillRectangle(New SolidBrush(CurrentPallette.Colourlist(0)), 0, 0, 24, 24)
        e.Graphics.DrawRectangle(New Pen(CurrentPallette.IterationColour, 2), 8, 8, 8, 8)
    End Sub
    Private Sub JuliaPB_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles JuliaPB.Paint
        ' Bit value 4 in AlgorithmOptions suppresses this preview entirely.
        If (CurrentLocation.AlgorithmOptions And 4) = 0 Then

            Dim x, y As Double
            Dim iterations As Integer
            Dim clr As Color

            'Scale for looking at JuliaPB = 25 for most algorithms
            Dim scale As Integer = 25

            'except Newton fractal where it is 2
            If (CurrentLocation.Algorithm And 255) = AlgorithmNumber.Newtonfractal Then scale = 2

            'Draw escape values around the mouse point
            Dim pen As Pen
            ' The box is 100 rows by 99 columns of one-pixel lines, covering x from 0 to 99. With
            ' scale 25, x runs from -2 to 1.96 and y from 2 down to -1.96, with y inverted so up
            ' is positive.
            For m As Integer = 0 To 99
                y = (50 - m) / scale

                For n As Integer = 0 To 98
                    x = (n - 50) / scale
                    iterations = Escape(x, y, MousePoint.x, MousePoint.y, 100, CurrentLocation, False, False)
                    clr = GetColour(iterations, 0, True)
                    pen = New Pen(clr)
                    e.Graphics.DrawLine(pen, n, m, n + 1, m)
                    pen.Dispose()
                Next

            Next

        End If
    End Sub


    Private Sub ColourOffsetTrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColourOffsetTrackBar.ValueChanged
        'Change colour offset
        CurrentLocation.ColourOffset = ColourOffsetTrackBar.Value
        ' Offset and label change even while an interrupt is asserted; only the redraw is skipped.
        ColourOffsetL.Text = "Colour offset = " & Str(CurrentLocation.ColourOffset)

        'If an interrupt is asserted wait for it to be resolved
        If AbortInterruptFlag = True Then Exit Sub

        'Redraw colours with new offset and plot
        RedrawBitmap()
        MainPB.Invalidate()

    End Sub

    Private Sub ColourZoomTrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColourZoomTrackBar.ValueChanged
        'Change colour zoom
        Dim z As Double

        'If an interrupt is asserted wait for it to be resolved
        If AbortInterruptFlag = True Then Exit Sub

        'New colour magnification
        z = ColourZoomTrackBar.Value - 10

        ' Trackbar value 10 gives zoom 1, and each step multiplies it by the square root of 2.
        ' Value 6 gives 0.25, shown as 4 colours per level, and value 14 gives 4.
        CurrentLocation.ColourZoom = 2 ^ (z / 2)
        If CurrentLocation.ColourZoom < 1 Then
            ColourZoomL.Text = "Colours per level = " + Format(1 / CurrentLocation.ColourZoom, "0.00")
        Else
            ColourZoomL.Text = "Levels per colour = " + Format(CurrentLocation.ColourZoom, "0.00")
        End If

        'Redraw colours with new offset and plot
        SetCurrentLocationFlags()
        RedrawBitmap()
        MainPB.Invalidate()


    End Sub

    Private Function Log2(ByVal p As Double)
        Dim j As Integer
        Dim a As Integer

        ' Returns the smallest a with 2^a >= p * p * 1024, or 0 when that value is at most 1. For
        ' example, p = 1 gives 10 and p = 0.5 gives 8. p must not exceed 1024, or j doubles beyond
        ' Integer range.
        p = p * p * 1024
        a = 0
        j = 1
        While j < p
            a = a + 1
            j = j * 2
        End While

        Log2 = a

    End Function

    '********* GOTO LOCATION ***************

    Private Sub LocationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocationComboBox.SelectedIndexChanged
        'If an interrupt is asserted wait for it to be resolved
        If AbortInterruptFlag = True Then Exit Sub
        TitleL.Hide()
        AuthorL.Hide()
        For j As Integer = 0 To NLocations - 1
            If LocationList(j).Name = LocationComboBox.Text Then
                ' The location's palette fields are copied before GotoLocation is called.
                CurrentPallette.Ncolourlevels = LocationList(j).Ncolourlevels
                CurrentPallette.Name = LocationList(j).PalletteName
                CurrentPallette.CtrlPointString = LocationList(j).CtrlPointString
                UpdateTrackbar1()


                GotoLocation(j)
                PallettePB.Invalidate()
                LakePB.Invalidate()
                Exit For
            End If
        Next
    End Sub

    Private Function GetLocationNumber(ByVal name)
        For j As Integer = 0 To NLocations - 1
            If LocationList(j).Name = name Then
                GetLocationNumber = j
                Exit Function
            End If
        Next
        ' Returns the first exact name match, or -1 when none exists.
        GetLocationNumber = -1

    End Function

    Private Sub AddLocationBUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddLocationBUT.Click
        If GetLocationNumber(LocationComboBox.Text) >= 0 Then
            MsgBox("There Is already a location With this name. Enter a different name into the Combo Box And Try again.")
            Exit Sub
        End If

        ReDim Preserve LocationList(0 To NLocations)
        CurrentLocation.Name = LocationComboBox.Text
        SetCurrentLocationFlags()
        LocationList(NLocations) = CurrentLocation.Clone
        LocationComboBox.Items.Add(LocationComboBox.Text)
        NLocations += 1
        UpdateLocationComboList()
        SaveLocationFile(CurrentLocation.Mode)
    End Sub

    Private Sub ReplaceLocationBUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplaceLocationBUT.Click
        'Replace a location in the location list
        Dim j As Integer
        j = GetLocationNumber(LocationComboBox.Text)
        If (j < 0) Then
            MsgBox("I cannot find a location With this name. Enter the name Of the location which you wish To replace into the Combo Box And Try again.")
            Exit Sub
        End If
        CurrentLocation.Name = LocationComboBox.Text
        SetCurrentLocationFlags()
        LocationList(j) = CurrentLocation.Clone
        SaveLocationFile(CurrentLocation.Mode)
    End Sub


    Private Sub RemoveLocationBUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveLocationBUT.Click
        'Remove a location from the list
        Dim j As Integer

        'Does location exist?
        j = GetLocationNumber(LocationComboBox.Text)
        If (j < 0) Then
            MsgBox("I cannot find a location With this name. Enter the name Of the location which you wish To remove into the Combo Box And Try again.")
            Exit Sub
        End If

        'Is this the last or default location?
        If (NLocations = 1) Or (LocationComboBox.Text = "Default") Then
            MsgBox("You cannot delete the Default location.")
            Exit Sub
        End If

        'remove location

        LocationComboBox.Items().Remove(LocationComboBox.Text)
        If (j < NLocations - 1) Then
            For i As Integer = j + 1 To NLocations - 1
                LocationList(i - 1) = LocationList(i)
            Next
        End If
        NLocations -= 1
        ReDim Preserve LocationList(0 To NLocations - 1)
        ' Lookups go by name, so the sorted combo order need not match LocationList order.
        LocationComboBox.Sorted = True

        'write new locations list to file
        SaveLocationFile(CurrentLocation.Mode)
    End Sub

    Private Sub SaveLocationFile(ByVal M As Integer)
        'Save location list to disk.

        Dim fname As String = ""
        Dim FS As System.IO.FileStream
        Dim sw As System.IO.StreamWriter

        ' Any M outside 0 to 2 leaves fname empty, and the FileStream constructor then throws.
        Select Case M
            '  In next three cases Application.Startup has to be set in debug
            Case 0
                fname = Application.StartupPath & "\Mandelbrot Explorer List of Locations (1).txt"
            Case 1
                fname = Application.StartupPath & "\Mandelbrot Explorer List of Locations (2).txt"
            Case 2
                fname = Application.StartupPath & "\Mandelbrot Explorer List of Locations (3).txt"
        End Select


        ' FileMode.Create truncates any existing file, so the whole list is rewritten on every
        ' save.
        FS = New System.IO.FileStream(fname, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        sw = New System.IO.StreamWriter(FS)

        For i As Integer = 0 To NLocations - 1
            ' Each record is ten lines, with a blank line between records and none after the last.
            sw.WriteLine(LocationList(i).Name)
            'to write out List of Locations to the file we need to write this item in this form
            sw.WriteLine(LocationList(i).Mode & ":" & LocationList(i).Algorithm & ":" & LocationList(i).AlgorithmName)
            sw.WriteLine(LocationList(i).OriginX & ";" & -LocationList(i).OriginY & ";" & LocationList(i).Mag & ";" & LocationList(i).DepthLimit)
            sw.WriteLine(LocationList(i).ParameterA & ";" & LocationList(i).ParameterB)
            sw.WriteLine(LocationList(i).ParameterC & ";" & LocationList(i).ParameterD)
            sw.WriteLine(LocationList(i).Ncolourlevels & ":" & LocationList(i).PalletteName)
            sw.WriteLine(LocationList(i).CtrlPointString)
            sw.WriteLine(LocationList(i).ColourOffset & ";" & LocationList(i).ColourZoom)
            sw.WriteLine(LocationList(i).AlgorithmOptions)
            sw.WriteLine(LocationList(i).DisplayOptions)
            If (i < NLocations - 1) Then sw.WriteLine("")
        Next
        ' Closing the writer also closes FS.
        sw.Close()
        MsgBox("Location file saved.", MsgBoxStyle.Information)

    End Sub


    '********* Code for LOAD NEW PALLETTE ************

    Private Sub ChangePallette(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PalletteComboBox.SelectedIndexChanged

        'If an interrupt is asserted wait for it to be resolved
        If AbortInterruptFlag = True Then Exit Sub

        SetPallette(PalletteComboBox.SelectedIndex)
        ' With Ctrl held, only the palette views update and the main image keeps its old colours.
        If Not My.Computer.Keyboard.CtrlKeyDown Then
            RedrawBitmap()
            MainPB.Invalidate()
        End If
        UpdateTrackbar1()
        PallettePB.Invalidate()
        LakePB.Invalidate()
        JuliaPB.Invalidate()

    End Sub


    Private Function FindPallette(ByVal name As String)
        'Sets the pallette by finding the pallette number with a given name.
        For j As Integer = 0 To NPallettes - 1
            If PalletteList(j).Name = name Then
                FindPallette = j
                Exit Function
            End If
        Next
        ' An unknown name falls back to palette 0.
        FindPallette = 0
    End Function

    Private Sub SetPallette(ByVal pal As Integer)
        ' pal must be a valid index into PalletteList, so SelectedIndex -1 cannot be passed.
        CurrentPalletteNo = pal
        CurrentPallette.Ncolourlevels = PalletteList(CurrentPalletteNo).Ncolourlevels
        CurrentPallette.Name = PalletteList(CurrentPalletteNo).Name
        CurrentPallette.CtrlPointString = PalletteList(CurrentPalletteNo).CtrlPointString
        CurrentLocation.PalletteName = CurrentPallette.Name
        CurrentLocation.Ncolourlevels = CurrentPallette.Ncolourlevels
        CurrentLocation.CtrlPointString = CurrentPallette.CtrlPointString
        CurrentLocation.PalletteName = CurrentPallette.Name

        SetColourList()

    End Sub

    Private Sub SetupPallette(ByVal p As String)
        'Set colour palette (p = name of palette)
        SetPallette(FindPallette(p))

    End Sub

    Friend Sub SetColourList()
        'Size the colour list
        ReDim CurrentPallette.Colourlist(0 To CurrentPallette.Ncolourlevels)

        'define a list of control points
        Dim CtrlPointList(0 To 17) As CtrlPoint
        Dim ctrlpt As Integer = 0


        ' The format is "index,red,green,blue;" repeated. Val reads the leading number, and InStr
        ' is 1-based, so Substring(InStr(...)) drops everything up to and including the delimiter.
        ' Every point needs all three commas and its closing semicolon.
        Dim cps As String = CurrentPallette.CtrlPointString
        'make sure it ends with ";"
        If cps.EndsWith(";") = False Then cps = cps & ";"

        'read in control points from control point string until cps is empty
        While (Len(cps) > 0)

            With CtrlPointList(ctrlpt)

                'Read colour from control point string
                .Index = Val(cps)
                cps = cps.Substring(InStr(cps, ","))
                .Red = Val(cps)
                cps = cps.Substring(InStr(cps, ","))
                .Green = Val(cps)
                cps = cps.Substring(InStr(cps, ","))
                .Blue = Val(cps)
                cps = cps.Substring(InStr(cps, ";"))

            End With

            ' LastCtrlPt ends up holding the index of the last point read from the string.
            LastCtrlPt = CtrlPointList(ctrlpt).Index
            ctrlpt += 1

        End While

        'first colour is set from control point 0
        CurrentPallette.Colourlist(0) = Color.FromArgb(CtrlPointList(0).Red, CtrlPointList(0).Green, CtrlPointList(0).Blue)


        'control point 1 starts at colour 1; a last control point with its colour closes the loop in colours
        CtrlPointList(1).Index = 1
        ' ctrlpt now holds the number of points parsed, so the closing point goes into the first
        ' unused slot. It sits at index Ncolourlevels with point 1's colour, so the last level
        ' blends back into the first and the palette cycles without a seam.
        If ctrlpt < CurrentPallette.Ncolourlevels Then
            With CtrlPointList(ctrlpt)
                .Index = CurrentPallette.Ncolourlevels
                .Red = CtrlPointList(1).Red
                .Green = CtrlPointList(1).Green
                .Blue = CtrlPointList(1).Blue
            End With
        End If

        'Fill up the CurrentPallette.Colourlist
        'n is the colour number (index), i the control point.
        Dim i As Integer = 1
        Dim j As Integer = CtrlPointList(i).Index
        Dim k As Integer = CtrlPointList(i + 1).Index
        ' Stops a division by zero when two consecutive points share an index. The same guard is
        ' not repeated when the segment advances further down.
        If k <= j Then k = j + 1

        Dim red As Integer
        Dim blue As Integer
        Dim green As Integer
        For n As Integer = 1 To CurrentPallette.Ncolourlevels

            'red component
            red = CInt((CtrlPointList(i).Red + ((CtrlPointList(i + 1).Red - CtrlPointList(i).Red) * (n - j)) / (k - j)))

            'green component
            green = CInt((CtrlPointList(i).Green + ((CtrlPointList(i + 1).Green - CtrlPointList(i).Green) * (n - j)) / (k - j)))

            'blue component
            blue = CInt(CtrlPointList(i).Blue + ((CtrlPointList(i + 1).Blue - CtrlPointList(i).Blue) * (n - j)) / (k - j))

            ' Color.FromArgb throws unless every component lies in 0 to 255, so control point
            ' colours must stay in that range.
            CurrentPallette.Colourlist(n) = Color.FromArgb(red, green, blue)

            ' When n reaches the next point's index, the next segment starts there. Example: point
            ' 1 at index 1 with red 0 and point 2 at index 5 with red 200 give n = 3 a red of 0 +
            ' 200 * 2 / 4 = 100. "/" divides as Double and CInt then rounds.
            If n = k Then
                i += 1
                j = CtrlPointList(i).Index
                k = CtrlPointList(i + 1).Index
            End If

        Next

        'Set iteration colour to white
        CurrentPallette.IterationColour = Color.White

        'Redraw colours
        UpdateTrackbar1()
        PallettePB.Invalidate()
        LakePB.Invalidate()

    End Sub

    '********* Code for PALLETTE EDITOR ************

    Private Sub EditPalletteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditPalletteBUT.Click
        PalletteEditor.EditPallette = CurrentPallette
        ' The snapshot is taken before the dialog opens so that Cancel can restore it. The restore
        ' clones it again, which leaves OldPallette intact.
        OldPallette = CType(CurrentPallette.Clone(), Pallette)
        If PalletteEditor.ShowDialog(Me) = DialogResult.OK Then
            'OK, if the dialog is exited with the OK button
            CurrentPallette = PalletteEditor.EditPallette
            PalletteComboBox.Text = CurrentPallette.Name
            CurrentLocation.PalletteName = CurrentPallette.Name
            CurrentLocation.Ncolourlevels = CurrentPallette.Ncolourlevels
            CurrentLocation.CtrlPointString = CurrentPallette.CtrlPointString

            'plot with current pallette
            RedrawBitmap()
            MainPB.Invalidate()
            PallettePB.Invalidate()
            LakePB.Invalidate()
        Else
            'if the dialog is exited by cancel, plot with old pallette
            CurrentPallette = CType(OldPallette.Clone(), Pallette)
            RedrawBitmap()
            MainPB.Invalidate()

        End If

    End Sub


    '*********** Load new pallette, Add, Replace, Remove, Save-----------

    Private Sub AddPalletteBUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPalletteBUT.Click
        If GetPalletteNumber(PalletteComboBox.Text) >= 0 Then
            MsgBox("There is already a pallette with this name. Enter a different name into the Combo Box and try again.")
            Exit Sub
        End If

        ReDim Preserve PalletteList(0 To NPallettes)
        PalletteList(NPallettes) = CurrentPallette
        PalletteList(NPallettes).Name = PalletteComboBox.Text
        NPallettes += 1
        UpdatePalletteComboList()
        SavePalletteFile()

    End Sub


    Private Sub ReplacePalletteBUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReplacePalletteBUT.Click
        'Replace a pallette in the pallette list
        Dim j As Integer
        j = GetPalletteNumber(PalletteComboBox.Text)
        If j < 0 Then
            MsgBox("I cannot find a pallette with this name. Enter the name of the pallette which you wish to replace into the Combo Box and try again.")
            Exit Sub
        End If
        CurrentPallette.Name = PalletteComboBox.Text
        PalletteList(j) = CurrentPallette
        SavePalletteFile()

    End Sub

    Private Sub RemovePalletteBUT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePalletteBUT.Click
        'Remove a pallette from the list
        Dim j As Integer

        j = GetPalletteNumber(PalletteComboBox.Text)
        If (j < 0) Then
            MsgBox("I cannot find a pallette with this name. Enter the name of the pallette which you wish to remove into the Combo Box and try again.")
            Exit Sub
        End If

        'Is this the last or default pallette?
        If (NPallettes = 1) Or (PalletteComboBox.Text = "Default") Then
            MsgBox("You cannot delete the default pallette.")
            Exit Sub
        End If

        ' Under Mono, removing the selected item raises SelectedIndexChanged with index -1.
        AbortInterruptFlag = True
        PalletteComboBox.Items().Remove(PalletteComboBox.Text)
        AbortInterruptFlag = False

        'Delete pallette from list and Update list
        If (j < NPallettes - 1) Then
            For i As Integer = j + 1 To NPallettes - 1
                PalletteList(i - 1) = PalletteList(i)
            Next
        End If
        NPallettes -= 1
        ReDim Preserve PalletteList(0 To NPallettes - 1)
        UpdatePalletteComboList()

        'write new pallettes list to file
        SavePalletteFile()
    End Sub

    Private Sub SavePalletteFile()
        'Save pallette list to disk.

        Dim fname As String

        'Startup Path needs to be set in Debug
        fname = Application.StartupPath & "\Mandelbrot Explorer List of Pallettes.txt"

        Dim FS As New System.IO.FileStream(fname, System.IO.FileMode.Create, System.IO.FileAccess.Write)
        Dim sw As New System.IO.StreamWriter(FS)

        For i As Integer = 0 To NPallettes - 1
            ' Each palette is two lines, "levels:name" followed by the control point string, with
            ' a blank line between palettes.
            sw.WriteLine(PalletteList(i).Ncolourlevels & ":" & PalletteList(i).Name)
            sw.WriteLine(PalletteList(i).CtrlPointString)
            If (i < NPallettes - 1) Then sw.WriteLine("")
        Next
        sw.Close()
        MsgBox("Pallette file saved.", MsgBoxStyle.Information)

    End Sub


    Private Sub PallettePB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PallettePB.MouseDown
        'Set iteration colour from pallette
        Dim n As Integer
        n = CurrentPallette.Ncolourlevels
        If n = 1024 Then
            CurrentPallette.IterationColour = CurrentPallette.Colourlist(e.X * 4 + 1)
        Else
            ' This uses the same pixel-to-colour mapping as the palette strip. For example, 16
            ' levels with e.X = 100 gives 1600 \ 256 + 1 = 7, which is the band drawn there. e.X
            ' must stay within 0 to 255.
            CurrentPallette.IterationColour = CurrentPallette.Colourlist(e.X * n \ 256 + 1)
        End If

        LakePB.Invalidate()

    End Sub

    '*******SUBROUTINE TO SAVE PICTURE TO DISK *******

    Private Sub SaveImage(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoResBUT.Click
        'Save current bitmap as PNG
        'Bitmap stored in variable bitmap

        Dim f As String = CurrentLocation.Name

        SaveFileDialog1.FileName = f
        SaveFileDialog1.Filter = "Png files (*.png)|*.png"

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' can still cancel out from the file save dialog so need this line
            f = SaveFileDialog1.FileName
            If Not f.EndsWith(".png") Then
                f = f & ".png"
            End If
            bitmap.Save(f, System.Drawing.Imaging.ImageFormat.Png)
        End If


    End Sub

    Private Sub SaveHiResImage(ByVal sender As Object, ByVal e As System.EventArgs) Handles HiResBUT.Click
        'Save a Hi res image of the current location as a PNG
        'Current location is stored in variable HRLocation

        'set globals. CalculatePoint calculates escape values from HRLocation into the global buffer hrbuffer
        'RedrawHRBitmap converts hrbuffer to a bitmap hrbitmap which is saved to a file as PNG

        HRfilename = CurrentLocation.Name
        ' The worker computes from HRLocation rather than CurrentLocation, so this must be set
        ' before RunWorkerAsync.
        HRLocation = CurrentLocation.Clone()


        SaveFileDialog1.FileName = HRfilename
        SaveFileDialog1.Filter = "Png files (*.png)|*.png"

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'can also choose to cancel from the file save dialog so this If selects out that possibility
            HRfilename = SaveFileDialog1.FileName
            If Not HRfilename.EndsWith(".png") Then
                HRfilename = HRfilename & ".png"
            End If


            ' Disabling the button prevents a second RunWorkerAsync, which throws while the worker
            ' is busy.
            HiResBUT.Enabled = False
            HiResProgressBar.Value = 0
            HiResProgressBar.Show()

            BackgroundWorker2.WorkerReportsProgress = True
            BackgroundWorker2.WorkerSupportsCancellation = False
            BackgroundWorker2.RunWorkerAsync()
        End If

    End Sub


    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        'Background process to calculate escape values ensures that user can still use the GUI while the calculation is happening
        'Store escape values in hrbuffer


        Dim N As Integer

        For j As Integer = 0 To hrbmsize - 1
            'Report progress every 200 rows
            If (j Mod 200) = 0 Then
                ' The percentage runs from 0 to 99 and is reported every 200 rows.
                BackgroundWorker2.ReportProgress((100 * j) \ hrbmsize)
            End If

            For i As Integer = 0 To hrbmsize - 1

                ' hrbuffer is written here on the worker thread. It is read only in
                ' RunWorkerCompleted, which runs after DoWork has finished.
                N = CalculatePoint(i, j, HRLocation, hrbmsize, False)
                hrbuffer(i, j) = N

            Next

        Next

    End Sub

    Private Sub BackgroundWorker2_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        'Update the progress bar
        HiResProgressBar.Value = e.ProgressPercentage
    End Sub


    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        'executed when backgroundworker2 has finished its task.
        'RedrawHRBitmap converts the contents of hrbuffer to a bitmap hrbitmap which is saved to a file as a PNG

        RedrawHRBitmap()
        ' The image is saved only after RedrawHRBitmap has converted the finished buffer.
        hrbitmap.Save(HRfilename, System.Drawing.Imaging.ImageFormat.Png)

        HiResBUT.Enabled = True
        HiResProgressBar.Hide()

    End Sub

    Private Sub RedrawHRBitmap()
        Dim N As Integer
        Dim i, j As Integer
        Dim dx As Integer
        Dim clr As Color

        If ThreeDimCB.Checked = True Then

            'Do 3D rendering

            'Converts hrbuffer to hrbitmap and does 3D rendering of Mandelbrot set.
            'The method is the same as the one for RedrawBitMap but simplified as we are not panning or zooming

            LockBitmap(hrbitmap)

            'Clear all to black
            Array.Clear(rgbvalues, 0, rgbvalues.Length)
            For i = 3 To rgbvalues.Length - 1 Step 4 : rgbvalues(i) = 255 : Next

            Dim c As Color
            Dim x0, y0, v As Integer
            Dim s As Double
            Dim centre As Integer = hrbmsize \ 2

            'loop through one row at a time
            For j = 0 To hrbmsize - 1
                ' Perspective factor: row 0 is squeezed to half width, and the last row comes
                ' close to full width. With hrbmsize = 1000, j = 0 gives 0.5 and j = 999 gives
                ' 1000 / 1001.
                s = hrbmsize / (2 * hrbmsize - j)
                dx = 4 * j * hrbmsize
                For i = 0 To hrbmsize - 1
                    'v is the iteration count
                    v = hrbuffer(i, j)

                    'c is the colour at this escape value
                    c = GetColour(v, -GetSlopeHR(i, j), False)

                    ' In-set points (0) and high counts are flattened to height 100, which draws a
                    ' single pixel below.
                    If v = 0 Or v > 100 Then v = 100

                    x0 = CInt(s * (i - centre) + centre)
                    y0 = CInt((s * (j + v) + centre) / 2)
                    dx = 4 * (y0 * hrbmsize + x0)

                    ' Each step moves down two rows (4 bytes per pixel, 4 * hrbmsize per row). The
                    ' column is (103 - v) \ 4 + 1 pixels long, so v = 1 gives 26 pixels and v =
                    ' 100 gives 1.
                    While v <= 103
                        SetRGBvalue(dx, c)
                        dx += 8 * hrbmsize
                        v += 4
                    End While

                Next

            Next


            UnlockBitmap(hrbitmap)

            bitmapgraphics.FillRectangle(Brushes.Black, 0, 3 * hrbmsize \ 4, hrbmsize - 1, hrbmsize - 1)

            Exit Sub

        End If

        LockBitmap(hrbitmap)

        If HRLocation.Mode < 2 Or HRLocation.Algorithm < 6 Then
            'in mandelbrot algorithm

            For j = 0 To hrbmsize - 1

                dx = 4 * j * hrbmsize

                For i = 0 To hrbmsize - 1

                    ' When several display bits are set, ShowSlope wins over ShowGradient, and
                    ' ShowGradient wins over Contour.
                    If CBool(HRLocation.DisplayOptions And DisplayOptionNumber.ShowSlope) = True Then
                        clr = GetColour(hrbuffer(i, j), GetSlopeHR(i, j), False)
                    ElseIf CBool(HRLocation.DisplayOptions And DisplayOptionNumber.ShowGradient) = True Then
                        clr = GetColour(GetGradientHR(i, j), 0, False)
                    ElseIf CBool(HRLocation.DisplayOptions And DisplayOptionNumber.Contour) = True Then
                        'in contour method the pixel is black if it is on a contour
                        If CBool(((hrbuffer(i, j) And 16777215) >> 4 < ContourLevelNUD.Value) And ContourHR(i, j)) = True Then
                            clr = Color.Black
                        Else
                            clr = GetColour(hrbuffer(i, j), 0, False)
                        End If

                    Else
                        clr = GetColour(hrbuffer(i, j), 0, False)
                    End If

                    SetRGBvalue(dx, clr)
                    dx += 4
                Next

            Next

        End If


        If HRLocation.Mode = Modes.Hopalong Then
            'Hopalong map

            Dim p As Point
            Dim x, y As Double

            clr = Inversecolor(CurrentPallette.Colourlist(0))

            x = 0.1
            y = 0.1
            For N = 1 To 100000
                Hopalong(x, y, 1, HRLocation.Algorithm)

                p = Coords2(x, y, HRLocation, hrbmsize)
                ' Points on row 0 or column 0 are excluded as well as those outside the bitmap.
                If (p.X > 0) And (p.X < hrbmsize) And (p.Y > 0) And (p.Y < hrbmsize) Then
                    SetRGBvalue(4 * (p.Y * hrbmsize + p.X), clr)
                End If
            Next

        End If

        If ChaosMapCB.Checked = True Then
            'Bifurcation chaos map = plot iteration against C

            Dim M, z As Double

            ' Plotting Bifurcation chaos map

            clr = Inversecolor(CurrentPallette.Colourlist(0))


            For i = 10 To hrbmsize - 10
                ' At Mag = 1 the bitmap width spans 4 units of c, centred on OriginX.
                M = (i - hrbmsize / 2) / (hrbmsize / 4 * HRLocation.Mag) + HRLocation.OriginX
                z = 0
                ' Only real c in (-2, 0.25), the real-axis span of the Mandelbrot set, is
                ' iterated, because there z stays bounded.
                If (M < 0.25) And (M > -2) Then
                    For N = 1 To 500

                        z = z * z + M
                        ' z is halved before mapping, so the vertical scale is half the
                        ' horizontal.
                        j = CInt(-(z / 2 + HRLocation.OriginY) * (hrbmsize / 4 * HRLocation.Mag) + hrbmsize / 2)
                        ' The 10-pixel margin on both axes keeps the 2 x 2 block, which reaches j
                        ' + 1 and i + 1, inside the bitmap.
                        If (j >= 10) And (j < hrbmsize - 10) Then
                            ' The first 400 iterations are discarded as transient, so only the
                            ' settled orbit values from the last 100 are plotted.
                            If (N > 400) Then
                                'plot a block of 2 x 2 pixels
                                dx = 4 * j * hrbmsize + 4 * i
                                SetRGBvalue(dx, clr)
                                dx += 4

                                SetRGBvalue(dx, clr)
                                dx += 4 * hrbmsize

                                SetRGBvalue(dx, clr)
                                dx -= 4

                                SetRGBvalue(dx, clr)
                            End If
                        End If

                    Next
                End If


            Next

        End If

        UnlockBitmap(hrbitmap)

        'Draw lobe labels
        DrawLobeLabels(True)


    End Sub

End Class
