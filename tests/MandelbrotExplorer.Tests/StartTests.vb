Public Class StartTests

    <Fact>
    Public Sub StartDrawsTheDefaultLocation()
        Dim w As MainWindow = Open()
        Assert.Equal("Default", w.LocationComboBox.Text)
        Assert.Equal("Default", w.PalletteComboBox.Text)
        Assert.True(Colours(Picture(w)) > 10)
        Assert.True(w.Label3.Visible)
        Pump(5.5)
        Assert.False(w.Label3.Visible Or w.Label4.Visible Or w.Label12.Visible)
        w.Close()
    End Sub

    <Fact>
    Public Sub HelpShowsAndHides()
        Dim w As MainWindow = Open()
        Dim inFront = Function() w.Controls.GetChildIndex(w.RichTextBox1) < w.Controls.GetChildIndex(w.MainPB)
        Assert.False(inFront())
        Assert.Contains("Ctrl", w.RichTextBox1.Text)
        w.Button14.PerformClick()
        Assert.True(inFront())
        w.Button14.PerformClick()
        Assert.False(inFront())
        w.Button14.PerformClick()
        ClickAt(w.RichTextBox1, 200, 300)
        Assert.False(inFront())
        w.Close()
    End Sub

End Class
