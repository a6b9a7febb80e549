''' <summary>
''' Drives the real window as a user would, and reads what it shows.
''' </summary>
Module Window

    Function Open() As MainWindow
        Dim w As New MainWindow()
        w.Show()
        WaitDrawn(w)
        Return w
    End Function

    ''' <summary>
    ''' Pumps the window's events until the drawing has finished.
    ''' </summary>
    Sub WaitDrawn(w As MainWindow)
        Dim limit As Date = Now.AddSeconds(600)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop Until (w.RedrawBUT.Text = "Redraw" And w.DrawingProgressBar.Value = 0) Or Now > limit
        Application.DoEvents()
    End Sub

    Sub Pump(seconds As Double)
        Dim limit As Date = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until Now > limit
    End Sub

    Function Picture(c As Control) As Bitmap
        Dim bmp As New Bitmap(Math.Min(c.Width, 800), Math.Min(c.Height, 800))
        c.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        Return bmp
    End Function

    Function Picture(w As MainWindow) As Bitmap
        Return Picture(w.MainPB)
    End Function

    ''' <summary>
    ''' The number of different colours on a 40 by 40 grid over the picture.
    ''' </summary>
    Function Colours(bmp As Bitmap) As Integer
        Dim seen As New HashSet(Of Integer)
        For x As Integer = 10 To bmp.Width - 10 Step 20
            For y As Integer = 10 To bmp.Height - 10 Step 20
                seen.Add(bmp.GetPixel(x, y).ToArgb())
            Next
        Next
        Return seen.Count
    End Function

    ''' <summary>
    ''' The share of pixels, on a grid of every fifth pixel, that differ between two pictures.
    ''' </summary>
    Function Changed(a As Bitmap, b As Bitmap) As Double
        Dim n, d As Integer
        For x As Integer = 0 To a.Width - 1 Step 5
            For y As Integer = 0 To a.Height - 1 Step 5
                n += 1
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then d += 1
            Next
        Next
        Return d / n
    End Function

    ''' <summary>
    ''' Runs xdotool, which acts on the display as a user's mouse and keyboard would.
    ''' </summary>
    Sub Xdo(args As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False})
        p.WaitForExit()
        Pump(0.3)
    End Sub

    ''' <summary>
    ''' Clicks mouse button (1 left, 2 middle, 3 right, 4 and 5 the wheel) at x, y on control c,
    ''' with key held. The title
    ''' labels lie over the picture's right half for the first five seconds.
    ''' </summary>
    Sub ClickAt(c As Control, x As Integer, y As Integer, Optional button As Integer = 1, Optional key As String = "")
        Dim p As Point = c.PointToScreen(New Point(x, y))
        Xdo("mousemove " & p.X & " " & p.Y)
        If key <> "" Then Xdo("keydown " & key)
        Xdo("mousedown " & button)
        Xdo("mouseup " & button)
        If key <> "" Then Xdo("keyup " & key)
    End Sub

    ''' <summary>
    ''' Types text into a box in place of what it holds, as a user would.
    ''' </summary>
    Sub TypeInto(c As Control, text As String)
        ClickAt(c, 20, 8)
        Xdo("key End")
        Xdo("key --repeat 30 BackSpace")
        Xdo("type " & text)
    End Sub

    ''' <summary>
    ''' Runs act while a timer answers each modal window that opens (a message box, the palette
    ''' editor, a file dialog) once, with answer. Returns how many it answered.
    ''' </summary>
    Function Answering(act As Action, answer As Action(Of Form)) As Integer
        Dim answered As New List(Of Form)
        Dim t As New Timer With {.Interval = 400}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If f.Modal And Not answered.Contains(f) Then
                                       answered.Add(f)
                                       answer(f)
                                   End If
                               Next
                           End Sub
        t.Start()
        act()
        Pump(1)
        t.Stop()
        Return answered.Count
    End Function

    Sub CloseMessage(f As Form)
        f.Close()
    End Sub

    ''' <summary>
    ''' Each refusal (a taken name for Add, an unknown name for Replace and Remove, and Default for
    ''' Remove) shows one message and leaves the list file as it was.
    ''' </summary>
    Sub AssertRefusals(names As ComboBox, add As Button, replace As Button, remove As Button, list As String)
        Dim original As String = File.ReadAllText(list)
        For Each refused In {({"Default", add}), ({"Nowhere", replace}), ({"Nowhere", remove}), ({"Default", remove})}
            names.Text = refused(0)
            Assert.Equal(1, Answering(Sub() CType(refused(1), Button).PerformClick(), AddressOf CloseMessage))
            Assert.Equal(original, File.ReadAllText(list))
        Next
    End Sub

    ''' <summary>
    ''' Keeps a copy of the data files and puts it back after act, so that each test starts from
    ''' the files the build ships.
    ''' </summary>
    Sub KeepingFiles(act As Action)
        Dim saved = Directory.GetFiles(Application.StartupPath, "Mandelbrot Explorer List*.txt").ToDictionary(Function(f) f, Function(f) File.ReadAllBytes(f))
        Try
            act()
        Finally
            For Each kv In saved
                File.WriteAllBytes(kv.Key, kv.Value)
            Next
        End Try
    End Sub

End Module
