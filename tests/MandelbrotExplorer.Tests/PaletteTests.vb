''' <summary>
''' Tests the palette controls: choosing a palette from the list, and the strip that shows the
''' palette and picks the orbit colour. It also covers the editor dialog's OK and Cancel, and Add,
''' Replace and Remove against the palette list file. Dialogs are answered through Answering, and
''' KeepingFiles restores the list file for the tests that write it.
''' </summary>
Public Class PaletteTests

    ''' <summary>
    ''' The name is spelled as the file on disk spells it.
    ''' </summary>
    Private ReadOnly PaletteFile As String = Path.Combine(Application.StartupPath, "Mandelbrot Explorer List of Pallettes.txt")

    <Fact>
    Public Sub ChoosingAPaletteRecoloursAndTheStripSetsTheOrbitColour()
        Dim w As MainWindow = Open()
        Dim plain As Bitmap = Picture(w)
        Dim strip As Bitmap = Picture(w.PallettePB)
        ' With Ctrl held only the palette views change.
        Dim p As Point = w.PalletteComboBox.PointToScreen(New Point(5, 5))
        Xdo("mousemove " & p.X & " " & p.Y)
        Xdo("keydown ctrl")
        w.PalletteComboBox.SelectedItem = "16 Colour"
        Xdo("keyup ctrl")
        ' Under Ctrl the main picture stays identical while more than 30 percent of the strip
        ' changes.
        Assert.Equal(0.0, Changed(plain, Picture(w)))
        Assert.True(Changed(strip, Picture(w.PallettePB)) > 0.3)
        ' Default first, because setting SelectedItem to the item already selected raises no
        ' change; the Pump lets the recolouring finish.
        w.PalletteComboBox.SelectedItem = "Default"
        w.PalletteComboBox.SelectedItem = "16 Colour"
        Pump(0.3)
        Assert.True(Changed(plain, Picture(w)) > 0.3)
        ' A click on the strip's third band makes its colour the orbit colour, shown in the lake square.
        ClickAt(w.PallettePB, 40, 16)
        ' The lake square shows the orbit colour, read at pixel (8, 12).
        Assert.Equal(Color.FromArgb(0, 200, 200), Picture(w.LakePB).GetPixel(8, 12))
        ' The strip's last column is the palette's last colour, and a click there leaves the window open.
        ClickAt(w.PallettePB, w.PallettePB.Width - 1, 16)
        ' Column 255 of the strip's picture is compared with the lake square after the click at
        ' Width - 1.
        Assert.Equal(Picture(w.PallettePB).GetPixel(255, 16), Picture(w.LakePB).GetPixel(8, 12))
        Assert.True(w.Visible)
        w.Close()
    End Sub

    <Fact>
    Public Sub EditorOkAppliesAndCancelRestores()
        KeepingFiles(
            Sub()
                Dim w As MainWindow = Open()
                Dim plain As Bitmap = Picture(w)
                Dim strip As Bitmap = Picture(w.PallettePB)
                Dim shown As New List(Of String)
                ' The first editor is expected to open with name and levels "Default 1024". OK is
                ' pressed after setting 256 levels, a new name and three point entries of four
                ' numbers each.
                Answering(Sub() w.EditPalletteBUT.PerformClick(),
                          Sub(f)
                              Dim d As PalletteEditor = f
                              shown.Add(d.NameTB.Text & " " & d.LevelsCB.Text)
                              d.NameTB.Text = "Reds"
                              d.LevelsCB.Text = "256"
                              d.PointsTB.Text = "0,0,0,0;1,255,0,0;128,60,0,0;"
                              d.OK_Button.PerformClick()
                          End Sub)
                Assert.Equal("Reds", w.PalletteComboBox.Text)
                Dim red As Bitmap = Picture(w)
                Assert.True(Changed(plain, red) > 0.3)
                Assert.True(Changed(strip, Picture(w.PallettePB)) > 0.3)
                ' Add writes the palette as a levels:name line, here 256:Reds.
                Answering(Sub() w.AddPalletteBUT.PerformClick(), AddressOf CloseMessage)
                Assert.Contains("256:Reds", File.ReadAllLines(PaletteFile))
                ' Two cancelled editor sessions: each must open on Reds, and Cancel must leave the
                ' picture identical to the red one.
                For i As Integer = 1 To 2
                    Answering(Sub() w.EditPalletteBUT.PerformClick(),
                              Sub(f)
                                  shown.Add(CType(f, PalletteEditor).NameTB.Text)
                                  CType(f, PalletteEditor).Cancel_Button.PerformClick()
                              End Sub)
                Next
                Assert.Equal({"Default 1024", "Reds", "Reds"}, shown)
                Assert.Equal(0.0, Changed(red, Picture(w)))
                w.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub AddReplaceRemoveAndRefusals()
        KeepingFiles(
            Sub()
                Dim w As MainWindow = Open()
                ' Refusals are checked first, while the file is still as shipped.
                AssertRefusals(w.PalletteComboBox, w.AddPalletteBUT, w.ReplacePalletteBUT, w.RemovePalletteBUT, PaletteFile)
                w.PalletteComboBox.Text = "Copy"
                Answering(Sub() w.AddPalletteBUT.PerformClick(), AddressOf CloseMessage)
                Assert.Contains("1024:Copy", File.ReadAllLines(PaletteFile))
                w.PalletteComboBox.SelectedItem = "16 Colour"
                ' Typing the name as a user would; Replace then stores the selected 16-colour
                ' palette under Copy, giving 16:Copy.
                TypeInto(w.PalletteComboBox, "Copy")
                Answering(Sub() w.ReplacePalletteBUT.PerformClick(), AddressOf CloseMessage)
                Assert.Contains("16:Copy", File.ReadAllLines(PaletteFile))
                w.Close()
                ' The list is read back at the next start.
                w = Open()
                Assert.Contains("Copy", w.PalletteComboBox.Items.Cast(Of String))
                w.PalletteComboBox.Text = "Copy"
                Answering(Sub() w.RemovePalletteBUT.PerformClick(), AddressOf CloseMessage)
                Assert.DoesNotContain("16:Copy", File.ReadAllLines(PaletteFile))
                Assert.DoesNotContain("Copy", w.PalletteComboBox.Items.Cast(Of String))
                w.Close()
            End Sub)
    End Sub

End Class
