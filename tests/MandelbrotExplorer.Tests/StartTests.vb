''' <summary>
''' Tests the starting state and the help text. A new window shows Default location and palette,
''' with more than ten colours and title labels that are gone after 5.5 seconds. The Help button
''' toggles the help text in front of the picture, and a click on the text hides it.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartDrawsTheDefaultLocation()
        Dim w As MainWindow = Open()
        Assert.Equal("Default", w.LocationComboBox.Text)
        Assert.Equal("Default", w.PalletteComboBox.Text)
        Assert.True(Colours(Picture(w)) > 10)
        Assert.True(w.TitleL.Visible)
        Pump(5.5)
        Assert.False(w.TitleL.Visible Or w.AuthorL.Visible Or w.VersionL.Visible)
        w.Close()
    End Sub

    <Fact>
    Public Sub HelpShowsAndHides()
        Dim w As MainWindow = Open()
        ' A lower child index is nearer the front in the z-order, so this is true when the help
        ' text covers the picture.
        Dim inFront = Function() w.Controls.GetChildIndex(w.HelpTextBox) < w.Controls.GetChildIndex(w.MainPB)
        Assert.False(inFront())
        Assert.Contains("Ctrl", w.HelpTextBox.Text)
        w.HelpBUT.PerformClick()
        Assert.True(inFront())
        w.HelpBUT.PerformClick()
        Assert.False(inFront())
        w.HelpBUT.PerformClick()
        ' The third press shows the help again; a click on the text itself must hide it.
        ClickAt(w.HelpTextBox, 200, 300)
        Assert.False(inFront())
        w.Close()
    End Sub

End Class
