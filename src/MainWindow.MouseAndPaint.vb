' Turns mouse actions on the main picture box into changes of view, and paints the computed image
' with an optional coordinate grid. A click, wheel turn or ctrl-drag changes the origin and
' magnification of CurrentLocation (or juliaorigin and juliamag when AlgorithmOptions bit 4 is
' set), then the buffer is reset and StartBackgroundWorker redraws. Each buffer cell packs three
' flag bits, a 5-bit mode in bits 24–28 and a 24-bit count; GetColour turns cells into colours and
' MouseMove reports them as text. A drag runs MouseDown (start), MouseMove (bmorigin preview),
' then MouseUp (origin shift, buffer slide, strip reset).
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Copies the view into the text boxes; f chooses the Julia values (juliamag, juliaorigin) over
    ''' those of CurrentLocation.
    ''' </summary>
    Private Sub UpdateLocationBoxes(ByVal f As Boolean)

        ' Shows the depth limit as a rounded power of two, e.g. DepthLimit 1000 gives log2 ≈ 9.97,
        ' plus 0.5 is 10.47, which CInt turns into 10.
        MaxDepthNUD.Value = CInt(Math.Log(CurrentLocation.DepthLimit) / Math.Log(2) + 0.5)

        Dim mag As Double
        If f Then
            mag = juliamag
            ' Str puts a leading space before non-negative numbers, unlike the implicit conversion
            ' in the other branch.
            XcoordTB.Text = Str(juliaoriginX)
            YcoordTB.Text = Str(juliaoriginY)
        Else
            mag = CurrentLocation.Mag
            XcoordTB.Text = CurrentLocation.OriginX
            YcoordTB.Text = CurrentLocation.OriginY
        End If

        ' Magnitudes under 10000 are shown in full; larger ones are divided down and given a word,
        ' e.g. 2500000 is divided by 1000000 and shows as "2.5 million".
        If mag < 20 Then
            MagTB.Text = mag
        ElseIf mag < 10000 Then
            MagTB.Text = mag
        ElseIf mag < 1000000 Then
            mag = mag / 1000
            MagTB.Text = mag & " thousand"
        ElseIf mag < 1000000000 Then
            mag = mag / 1000000
            MagTB.Text = mag & " million"
        Else
            mag = mag / 1000000000
            MagTB.Text = mag & " billion"
        End If

    End Sub


    ''' <summary>
    ''' Maps one packed buffer cell to a colour; slope brightens the result and JuliaBox skips the
    ''' colour offset and uses a zoom factor of 1.
    ''' </summary>
    Private Function GetColour(ByVal count As Integer, ByVal slope As Integer, ByVal JuliaBox As Boolean) As Color

        ' The flag bits are tested in this order, so a cell with several flags set takes the
        ' colour of the first one found.
        If (count And &H20000000) <> 0 Then
            Return Color.Black
        ElseIf (count And &H40000000) <> 0 Then
            Return CurrentPallette.Colourlist(0)
        ElseIf (count And &H80000000) <> 0 Then
            Return Color.DarkSlateGray
        End If

        ' Splits the cell, e.g. &H03000150 gives mode 3 and count &H150 = 336.
        Dim mode As Integer = (count >> 24) And &H1F
        count = count And &HFFFFFF

        ' DisplayOptions bit 1024 shades by mode through ColourBase; otherwise the count indexes
        ' the palette.
        If (CurrentLocation.DisplayOptions And 1024) <> 0 Then

            Dim hueshift As Integer
            Dim valueshift As Integer
            Dim lumshift As Integer
            Dim thisshade As Integer = 255


            ' The division is floating-point and its result is rounded back into the Integer
            ' count.
            count = count / CurrentLocation.ColourZoom
            If mode = 0 Then
                Return Color.White
            Else
                ' Since 309 is one less than a multiple of 31, offset 0 leaves modes 1–31
                ' unchanged and offset 1 sends 31 to 1; the sum stays non-negative for any
                ' ColourOffset of -310 or more.
                mode = ((mode + CurrentLocation.ColourOffset + 309) Mod 31) + 1
                ' ColourBase(mode) packs three 2-bit multipliers, in bits 4–5, 2–3 and 0–1, which
                ' become the red, green and blue channels passed to FromArgb.
                hueshift = (ColourBase(mode) >> 4) And &H3
                valueshift = (ColourBase(mode) >> 2) And &H3
                lumshift = ColourBase(mode) And &H3
                ' Bit 4 wraps count into 0..255 with Mod 256; without it count is clamped at 255.
                If (CurrentLocation.DisplayOptions And 4) <> 0 Then
                    count = count Mod (thisshade + 1)
                Else
                    If count > thisshade Then
                        count = thisshade
                    End If
                End If
                ' Unless bit 8 is set the scale is reversed, so count 0 gives the darkest shade.
                If (CurrentLocation.DisplayOptions And 8) = 0 Then
                    count = thisshade - count
                End If
                ' Each channel becomes 255 minus count times its multiplier, floored at 0: count
                ' 100 with multiplier 2 gives 55, with 3 gives 0, and multiplier 0 leaves 255.
                hueshift = count * hueshift
                valueshift = count * valueshift
                lumshift = count * lumshift
                hueshift = &HFF - hueshift
                valueshift = &HFF - valueshift
                lumshift = &HFF - lumshift
                If hueshift < 0 Then hueshift = 0
                If valueshift < 0 Then valueshift = 0
                If lumshift < 0 Then lumshift = 0
                Return Color.FromArgb(hueshift, valueshift, lumshift)
            End If

        Else

            Dim depth As Integer
            Dim zoomfactor As Single

            If JuliaBox Then
                zoomfactor = 1
            Else
                zoomfactor = CurrentLocation.ColourZoom
            End If
            ' Palettes with any level count other than 1024 get a zoom factor 16 times larger, so
            ' counts are divided down further.
            If CurrentPallette.Ncolourlevels <> 1024 Then zoomfactor = 16 * zoomfactor
            ' E.g. count 500, ColourOffset 2, ColourZoom 1 and a 256-level palette: zoomfactor is
            ' 16 and (500 - 32 - 1) / 16 = 29.19 is stored as 29.
            If Not JuliaBox Then count = (count - 16 * CurrentLocation.ColourOffset - 1) / zoomfactor
            ' A count pushed below zero by the offset takes palette entry 1.
            If count < 0 Then
                Return CurrentPallette.Colourlist(1)
            Else
                ' depth is measured from mincount, is never negative and feeds only
                ' DepthPerspective below.
                depth = (count - mincount) * CurrentLocation.ColourZoom \ 16
                If depth < 0 Then depth = 0

                ' Bit 64 compresses count towards denom by denom*count/(denom+count), e.g. denom
                ' 256 and count 100 give 71.9, plus 0.5 stored as 72; denom is doubled when bit 4
                ' wraps and never below 128.
                If (CurrentLocation.DisplayOptions And 64) <> 0 Then
                    Dim denom As Integer = CurrentPallette.Ncolourlevels
                    If (CurrentLocation.DisplayOptions And 4) <> 0 Then denom = 2 * denom
                    If denom < 128 Then denom = 128
                    count = denom * (count / (denom + count)) + 1 / 2
                End If


                ' Bit 16 draws stripes: q is count divided by ColourZoom (or multiplied when it is
                ' 1 or less), and every other run of 16 values of q returns palette entry 0.
                If (CurrentLocation.DisplayOptions And 16) <> 0 Then
                    Dim q As Integer
                    q = count * CurrentLocation.ColourZoom
                    If CurrentLocation.ColourZoom > 1 Then
                        q = count \ CurrentLocation.ColourZoom
                    Else
                        q = count * CurrentLocation.ColourZoom
                    End If
                    If (q And 16) <> 0 Then
                        Return CurrentPallette.Colourlist(0)
                    End If
                End If
                ' Brings count into 0..Ncolourlevels-1, by wrapping when bit 4 is set and by
                ' clamping otherwise.
                If (CurrentLocation.DisplayOptions And 4) <> 0 Then
                    If count > 0 Then count = count Mod CurrentPallette.Ncolourlevels
                Else
                    If count >= CurrentPallette.Ncolourlevels Then
                        count = CurrentPallette.Ncolourlevels - 1
                    End If
                End If
                ' Bit 8 reverses the palette order, but count 0 is left as it is.
                If (CurrentLocation.DisplayOptions And 8) <> 0 Then
                    If count > 0 Then count = CurrentPallette.Ncolourlevels - 1 - count
                End If
                ' count is at least 0 here, so entries are read from index 1 up and entry 0 is
                ' reached only through the flag and stripe returns above.
                Dim thiscolour As Color = CurrentPallette.Colourlist(count + 1)
                Dim redlevel, greenlevel, bluelevel As Integer
                redlevel = thiscolour.R
                greenlevel = thiscolour.G
                bluelevel = thiscolour.B
                ' Bit 1 inverts each channel.
                If (CurrentLocation.DisplayOptions And 1) <> 0 Then
                    redlevel = &HFF - redlevel
                    greenlevel = &HFF - greenlevel
                    bluelevel = &HFF - bluelevel
                End If
                ' Bit 2 fades channels towards grey level 200 as depth grows.
                If (CurrentLocation.DisplayOptions And 2) <> 0 Then
                    redlevel = DepthPerspective(redlevel, depth)
                    greenlevel = DepthPerspective(greenlevel, depth)
                    bluelevel = DepthPerspective(bluelevel, depth)
                End If
                ' Only a positive slope is applied, brightening all three channels by the same
                ' amount and clamping at 255.
                If slope > 0 Then
                    redlevel = redlevel + slope
                    greenlevel = greenlevel + slope
                    bluelevel = bluelevel + slope
                    If redlevel < 0 Then redlevel = 0
                    If greenlevel < 0 Then greenlevel = 0
                    If bluelevel < 0 Then bluelevel = 0
                    If redlevel > &HFF Then redlevel = &HFF
                    If greenlevel > &HFF Then greenlevel = &HFF
                    If bluelevel > &HFF Then bluelevel = &HFF
                End If
                Return Color.FromArgb(redlevel, greenlevel, bluelevel)
            End If
        End If
    End Function

    ''' <summary>
    ''' Blends X towards 200 by a factor 1 - (256*c/maxcount)^2 floored at 0, e.g. maxcount 1024 and
    ''' depth 2 give factor 0.75, so X = 40 becomes 200 - 160*0.75 = 80; from depth maxcount/256
    ''' onward the result is 200.
    ''' </summary>
    Private Function DepthPerspective(ByVal X, ByVal c)
        c = 1 - (256 * c / maxcount) ^ 2
        If c < 0 Then c = 0
        Return 200 + (X - 200) * c
    End Function

    'Given a color, returns its inverse color

    Private Function Inversecolor(ByVal c As Color) As Color
        Return Color.FromArgb(c.R Xor &HFF, c.G Xor &HFF, c.B Xor &HFF)
    End Function

    ''' <summary>
    ''' An alt-click acts at the point by mode and button; any other click zooms, centred on the
    ''' clicked point.
    ''' </summary>
    Private Sub MainPB_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPB.MouseClick

        ' Any running redraw is asked to stop before the view changes.
        If BackgroundWorkerRunning Then BackgroundWorker1.CancelAsync()
        TitleL.Hide()
        AuthorL.Hide()
        Dim clickpoint As PointD = ReverseCoords(e.X, e.Y, CurrentLocation, bmsize)

        ' WinForms raises MouseClick before MouseUp, so during a ctrl-drag the click does nothing
        ' and MouseUp applies the drag.
        If Not Dragging Then

            If My.Computer.Keyboard.AltKeyDown Then
                Select Case CurrentLocation.Mode
                    Case Modes.Mandelbrot
                        Select Case e.Button
                            Case MouseButtons.Left
                                ' Left button draws the orbit of the clicked point over the
                                ' current bitmap and returns without a redraw.
                                PlotIterations(clickpoint.x, clickpoint.y, bitmapgraphics, CurrentPallette.IterationColour)
                                MainPB.Invalidate()
                                Return
                            Case MouseButtons.Middle
                                ' Middle button makes the clicked point the parameters and
                                ' recomputes the critical points; like the right button it has no
                                ' Return, so it goes on to the full redraw below.
                                CurrentLocation.ParameterA = clickpoint.x
                                CurrentLocation.ParameterB = clickpoint.y
                                AbortInterruptFlag = True
                                SetCritPntsFlag()
                                GetRvalues()
                                AbortInterruptFlag = False
                            Case MouseButtons.Right
                                ' Right button sets a custom start point, and clearing
                                ' CritPntsFlag makes PlotIterations iterate from it.
                                CritPntsFlag = 0
                                CurrentLocation.CustomX = clickpoint.x
                                CurrentLocation.CustomY = clickpoint.y
                        End Select
                    ' Alt-clicks in Newton-Raphson and Hopalong mode always return without
                    ' starting a redraw.
                    Case Modes.Newton_Raphson
                        Select Case e.Button
                            Case MouseButtons.Left
                                PlotIterations(clickpoint.x, clickpoint.y, bitmapgraphics, CurrentPallette.IterationColour)
                                MainPB.Invalidate()
                        End Select
                        Return
                    Case Modes.Hopalong
                        Select Case e.Button
                            Case MouseButtons.Left
                                PlotHopalongIterations(CurrentPallette.IterationColour, CurrentLocation.Algorithm)
                                MainPB.Invalidate()
                        End Select
                        Return
                End Select
            Else
                ' Zoom in by 2, or by 8 with shift held; the right button divides instead, zooming
                ' out.
                Dim MagFactor As Double = 2
                If My.Computer.Keyboard.ShiftKeyDown Then
                    MagFactor = 2 ^ 3
                End If
                If e.Button = MouseButtons.Right Then
                    MagFactor = 1 / MagFactor
                End If

                ' In the Julia view a click only recentres and rescales the Julia values;
                ' otherwise the previous location is pushed on LocationStack and the Julia values
                ' are reset.
                If CurrentLocation.AlgorithmOptions And 4 Then

                    juliaoriginX = clickpoint.x
                    juliaoriginY = clickpoint.y
                    juliamag *= MagFactor

                Else
                    LocationStack.Push(CurrentLocation)
                    CurrentLocation.OriginX = clickpoint.x
                    CurrentLocation.OriginY = clickpoint.y
                    CurrentLocation.Mag *= MagFactor
                    juliamag = 1
                    juliaoriginX = 0
                    juliaoriginY = 0
                    UpdateLocationBoxes(False)
                End If

            End If


            ' The view no longer matches a saved location, so the combo box is cleared to
            ' "Untitled" while AbortInterruptFlag is held true.
            AbortInterruptFlag = True
            LocationComboBox.SelectedIndex = -1
            LocationComboBox.Text = "Untitled"
            AbortInterruptFlag = False

            ' Instead of starting a second worker while one is still stopping, RedrawAgain is set.
            If BackgroundWorkerRunning Then
                BackgroundWorker1.CancelAsync()
                RedrawAgain = True
            Else
                If Not Dragging Then
                    ResetBuffer(0, 0, bmsize, bmsize)
                    StartBackgroundWorker()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Each wheel event zooms by a fixed 1.1, whatever the size of Delta; scrolling towards the
    ''' user zooms out.
    ''' </summary>
    Private Sub MainPB_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPB.MouseWheel

        Dim MagFactor As Double = 1.1

        TitleL.Hide()
        AuthorL.Hide()

        If e.Delta < 0 Then MagFactor = 1 / MagFactor

        If CurrentLocation.AlgorithmOptions And 4 Then
            juliamag *= MagFactor
        Else
            CurrentLocation.Mag *= MagFactor
        End If

        AbortInterruptFlag = True
        LocationComboBox.SelectedIndex = -1
        LocationComboBox.Text = "Untitled"
        AbortInterruptFlag = False
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()

    End Sub


    ''' <summary>
    ''' Ctrl starts a drag and records its start pixel; with alt held nothing happens, so alt-clicks
    ''' are never taken as drags.
    ''' </summary>
    Private Sub MainPB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPB.MouseDown

        If My.Computer.Keyboard.AltKeyDown Then Return
        If My.Computer.Keyboard.CtrlKeyDown Then
            Dragging = True
            DragStartX = e.X
            DragStartY = e.Y
        End If

    End Sub


    Private Sub MainPB_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainPB.MouseEnter
        ' Taking focus on entry lets MainPB receive MouseWheel events, which go to the focused
        ' control.
        MainPB.Focus()
    End Sub


    ''' <summary>
    ''' Updates the status text and drag preview; the mouse position is taken from the screen minus
    ''' the form location and fixed margins, since e carries no coordinates.
    ''' </summary>
    Private Sub MainPB_MouseMove(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainPB.MouseMove

        If Not BackgroundWorkerRunning Then

            Dim PBx, PBy, leftmargin, topmargin As Integer
            leftmargin = 27
            topmargin = 42
            PBx = MousePosition.X - Location.X - leftmargin
            PBy = MousePosition.Y - Location.Y - topmargin

            ' Undoes the 3D perspective, e.g. bmsize 800, PBx 600 and PBy 400 give Y0 = 800/1200 =
            ' 0.667, PBx = 400 + 200/0.667 = 700 and PBy = 400/0.667 = 600.
            If ThreeDimCB.Checked Then
                Dim Y0 As Double = bmsize
                Y0 = bmsize / (2 * bmsize - PBy)
                PBx = bmsize / 2 + (PBx - bmsize / 2) / Y0
                PBy = (2 * PBy - bmsize / 2) / Y0
            End If

            ' While dragging only the bitmap offset moves; nothing is recomputed until MouseUp.
            If Dragging Then
                bmorigin = New Point(PBx - DragStartX, PBy - DragStartY)
                MainPB.Invalidate()
                Return
            End If
            If (CurrentLocation.AlgorithmOptions And -1 And (CurrentLocation.Algorithm And 255) = 0 And (CurrentLocation.DisplayOptions And 0)) <> 0 Then
                MainPB.Invalidate()
            End If
            ' Unless AlgorithmOptions bit 1 is set, the plane point under the cursor goes to
            ' MousePoint and JuliaPB is repainted.
            If (CurrentLocation.AlgorithmOptions And 1) = 0 Then
                MousePoint = ReverseCoords(PBx, PBy, CurrentLocation, bmsize)
                JuliaPB.Invalidate()
            End If

            ' Flags are reported first; otherwise the low 24 bits are shown as the selected
            ' algorithm option reads them, with most values shifted right by 4.
            If PBx >= 0 And PBx < bmsize And PBy >= 0 And PBy < bmsize Then
                Select Case True
                    Case (buffer(PBx, PBy) And &H20000000) <> 0
                        Info.Text = "Escaped"
                    Case (buffer(PBx, PBy) And &H40000000) <> 0
                        ' The comparison yields True (-1) or False (0), so And-ing it keeps bit 1
                        ' only when the low byte of Algorithm is 0.
                        If (CurrentLocation.AlgorithmOptions And 1 And (CurrentLocation.Algorithm And 255) = 0) <> 0 Then
                            Info.Text = "Escaped"
                        Else
                            Info.Text = "Trapped"
                        End If
                    Case (buffer(PBx, PBy) And &H80000000) <> 0
                        Info.Text = "Invalid"
                    Case (CurrentLocation.AlgorithmOptions And 1 And (CurrentLocation.Algorithm And 255) = 0) <> 0
                        Info.Text = "Period =" & Str((buffer(PBx, PBy) And &HFFFFFF) >> 4)

                    Case (CurrentLocation.AlgorithmOptions And 64) <> 0
                        Info.Text = "Distance =" & Str((buffer(PBx, PBy) And &HFFFFFF) >> 4)
                    Case (CurrentLocation.AlgorithmOptions And 128) <> 0
                        ' The 24-bit value is scaled from 0..1023 to degrees, e.g. 512 shows as
                        ' 180.
                        Info.Text = "Angle =" & Str((((buffer(PBx, PBy) And &HFFFFFF) * 360) \ 1024))
                    ' 528 is bits 512 and 16; either one shows the reciprocal of the stored value
                    ' as a distance.
                    Case (CurrentLocation.AlgorithmOptions And 528) <> 0

                        Info.Text = "Distance =" & Format(1 / (buffer(PBx, PBy) And &HFFFFFF), "0.000")

                    Case Else
                        Info.Text = "Depth =" & Str((buffer(PBx, PBy) And &HFFFFFF) >> 4)
                End Select
            Else
                Info.Text = ""
            End If
        End If
    End Sub


    Private Sub MainPB_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MainPB.MouseUp

        Dim t As Double = 0
        ' A drag let go while a drawing runs is dropped.
        If BackgroundWorkerRunning Then Dragging = False : Return

        ' The plane shifts by 4/(Mag*bmsize) per pixel, e.g. bmsize 800, Mag 2 and a 100-pixel
        ' drag to the right lower OriginX by 0.25; y is added because screen y grows downward.
        If Dragging Then
            Dim dragX, dragY As Integer
            dragX = e.X - DragStartX
            dragY = e.Y - DragStartY
            ' The flip and swap checkboxes map the screen drag onto the plane axes.
            If FlipXCB.Checked Then dragX = -dragX
            If FlipYCB.Checked Then dragY = -dragY
            If SwapXYCB.Checked Then
                t = dragX
                dragX = -dragY
                dragY = -t
            End If
            If CurrentLocation.AlgorithmOptions And 4 Then
                juliaoriginX -= 4 * dragX / juliamag / bmsize
                juliaoriginY += 4 * dragY / juliamag / bmsize
                UpdateLocationBoxes(True)
            Else
                CurrentLocation.OriginX -= 4 * dragX / CurrentLocation.Mag / bmsize
                CurrentLocation.OriginY += 4 * dragY / CurrentLocation.Mag / bmsize
                UpdateLocationBoxes(False)
            End If
            AbortInterruptFlag = True
            LocationComboBox.SelectedIndex = -1
            LocationComboBox.Text = "Untitled"
            AbortInterruptFlag = False
            bmorigin = New Point(0, 0)
            ' The swap and flips are undone, in reverse order, to give back the screen drag that
            ' drives the pixel shift below.
            If SwapXYCB.Checked Then
                t = dragX
                dragX = -dragY
                dragY = -t
            End If
            If FlipXCB.Checked Then dragX = -dragX
            If FlipYCB.Checked Then dragY = -dragY

            ' The part of the image that stays visible is moved in buffer by the drag, and only
            ' the strips left uncovered go to ResetBuffer, e.g. dragX 30 with bmsize 800 moves
            ' columns 0..769 to 30..799 and resets columns 0..29.
            Select Case True

                ' A drag that ends where it began ends the drag with no redraw.
                Case dragX = 0 And dragY = 0
                    Dragging = False
                    Return

                Case dragX = 0 And dragY < 0
                    Dim w, h As Integer
                    w = bmsize
                    h = bmsize + dragY
                    ' The block goes through buffer2 because source and destination overlap in
                    ' buffer, and a direct copy would overwrite cells not yet read.
                    ReDim buffer2(w, h)
                    CopyFromBuffer(0, -dragY, w, h)
                    CopyToBuffer(0, 0, w, h)
                    ResetBuffer(0, h, bmsize, -dragY)

                Case dragX = 0 And dragY > 0
                    Dim w, h As Integer
                    w = bmsize
                    h = bmsize - dragY
                    ReDim buffer2(w, h)
                    CopyFromBuffer(0, 0, w, h)
                    CopyToBuffer(0, dragY, w, h)
                    ResetBuffer(0, 0, bmsize, dragY)

                Case dragY = 0 And dragX < 0
                    Dim w, h As Integer
                    w = bmsize + dragX
                    h = bmsize
                    ReDim buffer2(w, h)
                    CopyFromBuffer(-dragX, 0, w, h)
                    CopyToBuffer(0, 0, w, h)
                    ResetBuffer(w, 0, -dragX, bmsize)

                Case dragY = 0 And dragX > 0
                    Dim w, h As Integer
                    w = bmsize - dragX
                    h = bmsize
                    ReDim buffer2(w, h)
                    CopyFromBuffer(0, 0, w, h)
                    CopyToBuffer(dragX, 0, w, h)
                    ResetBuffer(0, 0, dragX, bmsize)

                Case dragX < 0 And dragY < 0
                    Dim w, h As Integer
                    w = bmsize + dragX
                    h = bmsize + dragY
                    ReDim buffer2(w, h)
                    CopyFromBuffer(-dragX, -dragY, w, h)
                    CopyToBuffer(0, 0, w, h)
                    ' Diagonal drags reset two strips: a full-width band on the uncovered side,
                    ' then a side band of height h only, so no cell is reset twice.
                    ResetBuffer(0, h, bmsize, -dragY)
                    ResetBuffer(w, 0, -dragX, h)

                Case dragX < 0 And dragY > 0
                    Dim w, h As Integer
                    w = bmsize + dragX
                    h = bmsize - dragY
                    ReDim buffer2(w, h)
                    CopyFromBuffer(-dragX, 0, w, h)
                    CopyToBuffer(0, dragY, w, h)
                    ResetBuffer(0, 0, bmsize, dragY)
                    ResetBuffer(w, dragY, -dragX, h)

                Case dragX > 0 And dragY < 0
                    Dim w, h As Integer
                    w = bmsize - dragX
                    h = bmsize + dragY
                    ReDim buffer2(w, h)
                    CopyFromBuffer(0, -dragY, w, h)
                    CopyToBuffer(dragX, 0, w, h)
                    ResetBuffer(0, h, bmsize, -dragY)
                    ResetBuffer(0, 0, dragX, h)

                Case dragX > 0 And dragY > 0
                    Dim w, h As Integer
                    w = bmsize - dragX
                    h = bmsize - dragY
                    ReDim buffer2(w, h)
                    CopyFromBuffer(0, 0, w, h)
                    CopyToBuffer(dragX, dragY, w, h)

                    ResetBuffer(0, 0, bmsize, dragY)
                    ResetBuffer(0, dragY, dragX, h)
            End Select
            ' Dragging must be cleared before the worker starts, or MouseMove would keep moving
            ' bmorigin.
            Dragging = False

            StartBackgroundWorker()

        End If
    End Sub

    ''' <summary>
    ''' Copies the w x h block at (a, b) of buffer into buffer2 at (0, 0). CopyToBuffer writes it
    ''' back at (a, b). The parameters are untyped, so indexing is late-bound.
    ''' </summary>
    Private Sub CopyFromBuffer(ByVal a, ByVal b, ByVal w, ByVal h)
        ' A w or h of 0 or less copies nothing.
        For i As Integer = 0 To w - 1
            For j As Integer = 0 To h - 1
                buffer2(i, j) = buffer(a + i, b + j)
            Next
        Next
    End Sub
    Private Sub CopyToBuffer(ByVal a, ByVal b, ByVal w, ByVal h)
        For i As Integer = 0 To w - 1
            For j As Integer = 0 To h - 1
                buffer(a + i, b + j) = buffer2(i, j)
            Next
        Next
    End Sub


    Private Sub MainPB_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MainPB.Paint

        ' Nothing is drawn while the bitmap is locked, as it is during PlotHopalongIterations.
        If Not bmplocked Then
            e.Graphics.DrawImage(bitmap, bmorigin)
            ' The grid is drawn when DisplayOptions bit 512 is set and no bit of 7424 is set in
            ' AlgorithmOptions, using the same True/False masking as in MouseMove.
            If (CurrentLocation.DisplayOptions And 512 And (CurrentLocation.AlgorithmOptions And 7424) = 0) <> 0 Then
                Dim topleft As PointD = ReverseCoords(0, 0, CurrentLocation, bmsize)
                Dim bottomright As PointD = ReverseCoords(800, 800, CurrentLocation, bmsize)
                Dim scale As Single = CurrentLocation.Mag
                If (CurrentLocation.AlgorithmOptions And 4) <> 0 Then
                    scale = juliamag
                End If
                ' Grid spacing is 1, 2 or 5 times a power of ten: Mag 30 gives power 10, scale 3
                ' rounded down to 2, and spacing 1/20 = 0.05.
                Dim power As Single = 10 ^ Int(Math.Log10(scale))
                scale /= power
                Dim spacing As Single
                Select Case True
                    Case scale > 5
                        scale = 5
                    Case scale > 2
                        scale = 2
                    Case Else
                        scale = 1
                End Select
                spacing = 1 / (scale * power)
                If spacing > 0 Then
                    ' A line is drawn at each multiple of spacing between the two corners; the y
                    ' loop runs from bottomright.y up to topleft.y.
                    For k As Single = Int(topleft.x / spacing) To Int(bottomright.x / spacing)
                        DrawVLine(e.Graphics, k * spacing)
                    Next
                    For m As Single = Int(bottomright.y / spacing) To Int(topleft.y / spacing)
                        DrawHLine(e.Graphics, m * spacing)
                    Next
                    DrawOrigin(e.Graphics, 10)
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Draws a vertical grid line at plane x = p in the inverse of palette entry 0, solid for whole
    ''' numbers and dashed 10 on, 10 off otherwise, with its label near the bottom.
    ''' </summary>
    Private Sub DrawVLine(ByVal e As Graphics, ByVal p As Single)

        Dim pd As Point = Coords2(p, 0, CurrentLocation, bmsize)
        Dim Pen1 As New Pen(Inversecolor(CurrentPallette.Colourlist(0)))
        If Not NearInt(p) Then
            Pen1.DashPattern = New Single() {10, 10}
            Pen1.DashStyle = Drawing2D.DashStyle.Custom
        End If
        e.DrawLine(Pen1, pd.x, 0, pd.x, 800)
        Dim Brush1 As New SolidBrush(Inversecolor(CurrentPallette.Colourlist(0)))
        e.DrawString(Str(p), Font, Brush1, pd.x - 16, 780)
        Pen1.Dispose() : Brush1.Dispose()
    End Sub
    ''' <summary>
    ''' Same as DrawVLine for a horizontal line at plane y = q, labelled at the left edge.
    ''' </summary>
    Private Sub DrawHLine(ByVal e As Graphics, ByVal q As Single)

        Dim pd As Point = Coords2(0, q, CurrentLocation, bmsize)
        Dim Pen1 As New Pen(Inversecolor(CurrentPallette.Colourlist(0)))
        If Not NearInt(q) Then
            Pen1.DashPattern = New Single() {10, 10}
            Pen1.DashStyle = Drawing2D.DashStyle.Custom
        End If
        e.DrawLine(Pen1, 0, pd.y, 800, pd.y)
        Dim Brush1 As New SolidBrush(Inversecolor(CurrentPallette.Colourlist(0)))
        e.DrawString(Str(q), Font, Brush1, 4, pd.y - 16)
        Pen1.Dispose() : Brush1.Dispose()

    End Sub

    ''' <summary>
    ''' Circles the plane origin with radius r pixels.
    ''' </summary>
    Private Sub DrawOrigin(ByVal e As Graphics, ByVal r As Single)
        Dim Origin As Point = Coords2(0, 0, CurrentLocation, bmsize)
        Dim Pen1 As New Pen(Inversecolor(CurrentPallette.Colourlist(0)))
        e.DrawEllipse(Pen1, Origin.x - r, Origin.y - r, 2 * r, 2 * r)
        Pen1.Dispose()
    End Sub


    ''' <summary>
    ''' Draws a 20-pixel cross at plane point (p, q) labelled with its coordinates.
    ''' </summary>
    Private Sub DrawCross(ByVal e As Graphics, ByVal p As Double, ByVal q As Single)

        Dim pd As Point = Coords2(p, q, CurrentLocation, bmsize)
        Dim Pen1 As New Pen(Inversecolor(CurrentPallette.Colourlist(0)))
        Dim Brush1 As New SolidBrush(Inversecolor(CurrentPallette.Colourlist(0)))
        e.DrawLine(Pen1, pd.x - 10, pd.y, pd.x + 10, pd.y)
        e.DrawLine(Pen1, pd.x, pd.y - 10, pd.x, pd.y + 10)
        e.DrawString(Str(p) & ", " & Str(q), Font, Brush1, pd.x + 4, pd.y - 16)
    End Sub

    Private Function NearInt(ByVal p As Single) As Boolean
        ' True within 0.01 of the nearest whole number, e.g. 2.995 is near 3 and 0.05 is not.
        Return Math.Abs(p - Int(p + 0.5)) < 0.01
    End Function

    ''' <summary>
    ''' Draws the orbit of a point by computing its depth and passing it to PlotStoredIterations;
    ''' Hopalong mode draws nothing here.
    ''' </summary>
    Private Sub PlotIterations(ByVal p As Double, ByVal q As Double, ByVal g As Graphics, ByVal c As Color)
        Try
            Dim Depth As Integer = 0
            Select Case CurrentLocation.Mode
                Case Modes.Mandelbrot
                    ' In the Julia view the clicked point is the start and the origin is the
                    ' parameter; otherwise the clicked point is the parameter and each start
                    ' chosen by CritPntsFlag bits 1, 2 and 4, or the custom start when the flag is
                    ' 0, gets its own orbit.
                    If CurrentLocation.AlgorithmOptions And 4 Then
                        Depth = (Escape(p, q, CurrentLocation.OriginX, CurrentLocation.OriginY, 100, CurrentLocation, False, False) And &HFFFFFF) >> 4
                        PlotStoredIterations(g, Depth, c)
                    Else
                        If CritPntsFlag = 0 Then
                            Depth = (Escape(CurrentLocation.CustomX, CurrentLocation.CustomY, p, q, 100, CurrentLocation, False, False) And &HFFFFFF) >> 4
                            PlotStoredIterations(g, Depth, c)
                        End If
                        If CritPntsFlag And 1 Then
                            Depth = (Escape(CurrentLocation.Crit1X, CurrentLocation.Crit1Y, p, q, 100, CurrentLocation, False, False) And &HFFFFFF) >> 4
                            PlotStoredIterations(g, Depth, c)
                        End If
                        If CritPntsFlag And 2 Then
                            Depth = (Escape(CurrentLocation.Crit2X, CurrentLocation.Crit2Y, p, q, 100, CurrentLocation, False, False) And &HFFFFFF) >> 4
                            PlotStoredIterations(g, Depth, c)
                        End If
                        If CritPntsFlag And 4 Then
                            Depth = (Escape(CurrentLocation.Crit3X, CurrentLocation.Crit3Y, p, q, 100, CurrentLocation, False, False) And &HFFFFFF) >> 4
                            PlotStoredIterations(g, Depth, c)
                        End If
                    End If
                Case Modes.Newton_Raphson
                    Depth = (NewtonRaphson(p, q, CurrentLocation.OriginX, CurrentLocation.OriginY, 100, CurrentLocation, False, False) And &HFFFFFF) >> 4
                    PlotStoredIterations(g, Depth, c)
                Case Modes.Hopalong
            End Select

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Draws 10 orbits of 40000 points each, the first from (0, 0) and the rest from random starts
    ''' within ±0.5; the bitmap stays locked from start to end.
    ''' </summary>
    Private Sub PlotHopalongIterations(ByVal c As Color, ByVal algorithm As Integer)
        LockBitmap(bitmap)
        Dim p2 As Point
        Dim sintheta, d, y As Double
        Dim roi, b, r, j As Integer
        Dim offset As Integer
        Dim OX, OY, TX As Double

        sintheta = Math.Sin(theta)
        d = Math.Cos(theta)
        For j = 1 To 10
            OX = RND.NextDouble - 0.5
            OY = RND.NextDouble - 0.5
            If j = 1 Then
                OX = 0
                OY = 0
            End If
            For i As Integer = 1 To 100
                ' The first 100 steps of each orbit are run but not drawn.
                Hopalong(OX, OY, 1, algorithm)
            Next
            For i As Integer = 1 To 40000
                y = OY
                Hopalong(OX, OY, 1, algorithm)
                ' x is rotated by theta using the y from before the step.
                TX = OX * d + y * sintheta
                p2 = Coords2(TX, OY, CurrentLocation, bmsize)
                If p2.x > 0 And p2.x < bmsize And p2.y > 0 And p2.y < bmsize Then
                    ' Pixels are 4 bytes each, laid out row by row, so (x, y) starts at byte
                    ' 4*(y*bmsize + x).
                    offset = 4 * (p2.y * bmsize + p2.x)
                    ' Above magnification 2 each hit pixel is set to c; otherwise repeated hits
                    ' build up by adding 40, 20 and 10 to its three bytes.
                    If CurrentLocation.Mag > 2 Then
                        SetRGBvalue(offset, c)
                    Else
                        r = rgbvalues(offset) + 40
                        b = rgbvalues(offset + 1) + 20
                        roi = rgbvalues(offset + 2) + 10
                        SetRGBvalues(offset, roi, b, r)
                    End If
                End If
            Next
        Next
        UnlockBitmap(bitmap)
    End Sub
End Class
