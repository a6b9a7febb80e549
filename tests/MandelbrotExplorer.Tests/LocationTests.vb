''' <summary>
''' Tests the escape-time location list. Adding the current view under a typed name writes it to the
''' list file, and choosing it back restores coordinates, magnification, algorithm, critical-point
''' choice and the exact picture. Replace and Remove change the file, and refused requests leave it
''' untouched. KeepingFiles puts the shipped data files back after each writing test, and Choose
''' selects an entry and waits for its redraw.
''' </summary>
Public Class LocationTests

    Private ReadOnly EscapeFile As String = Path.Combine(Application.StartupPath, "Mandelbrot Explorer List of Locations (1).txt")

    Private Sub Choose(w As MainWindow, name As String)
        w.LocationComboBox.SelectedItem = name
        WaitDrawn(w)
    End Sub

    <Fact>
    Public Sub AddedLocationComesBackWithItsViewAndCriticalPoints()
        KeepingFiles(
            Sub()
                Dim w As MainWindow = Open()
                ' Algorithm index 3 and both critical points differ from Default, so seeing them
                ' again after Choose proves they were stored with the location.
                w.AlgorithmComboBox.SelectedIndex = 3
                WaitDrawn(w)
                w.BothcpRB.Checked = True
                WaitDrawn(w)
                w.ZoomInBUT.PerformClick()
                WaitDrawn(w)
                Dim spot As Bitmap = Picture(w)
                w.LocationComboBox.Text = "Cubic spot"
                Answering(Sub() w.AddLocationBUT.PerformClick(), AddressOf CloseMessage)
                Assert.Contains("Cubic spot", File.ReadAllLines(EscapeFile))
                Choose(w, "Default")
                Assert.Equal("-0.5", w.XcoordTB.Text)
                Assert.True(w.FirstcpRB.Checked)
                Choose(w, "Cubic spot")
                ' Zoom in multiplies magnification by 8, so the stored 12 comes from 1.5, and Zoom
                ' out below divides it back to 12 / 8 = 1.5.
                Assert.Equal("12", w.MagTB.Text)
                Assert.Equal(3, w.AlgorithmComboBox.SelectedIndex)
                Assert.True(w.BothcpRB.Checked)
                Assert.Equal(0.0, Changed(spot, Picture(w)))
                ' Replace writes the current view under the name.
                w.ZoomOutBUT.PerformClick()
                WaitDrawn(w)
                Answering(Sub() w.ReplaceLocationBUT.PerformClick(), AddressOf CloseMessage)
                ' Choosing another entry and then this one makes the replaced values be read again
                ' rather than merely left on screen.
                Choose(w, "Default")
                Choose(w, "Cubic spot")
                Assert.Equal("1.5", w.MagTB.Text)
                ' Remove takes it out of the file.
                w.LocationComboBox.Text = "Cubic spot"
                Answering(Sub() w.RemoveLocationBUT.PerformClick(), AddressOf CloseMessage)
                Assert.DoesNotContain("Cubic spot", File.ReadAllLines(EscapeFile))
                ' Switching to Newton and back to escape time rebuilds the combo box items, so the
                ' removed name must also be absent from the rebuilt list.
                w.EscapeRB.Checked = False
                w.NewtonRB.Checked = True
                WaitDrawn(w)
                w.EscapeRB.Checked = True
                WaitDrawn(w)
                Assert.DoesNotContain("Cubic spot", w.LocationComboBox.Items.Cast(Of String))
                w.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub ChoosingTheShownLocationAgainAfterAZoomGoesBack()
        Dim w As MainWindow = Open()
        Dim start As Bitmap = Picture(w)
        ' The click zooms away from Default; selecting Default again must then redraw the starting
        ' view exactly.
        ClickAt(w.MainPB, 200, 400)
        WaitDrawn(w)
        Choose(w, "Default")
        Assert.Equal("-0.5", w.XcoordTB.Text)
        Assert.Equal(0.0, Changed(start, Picture(w)))
        w.Close()
    End Sub

    <Fact>
    Public Sub RefusalsLeaveTheFile()
        KeepingFiles(
            Sub()
                Dim w As MainWindow = Open()
                ' Runs the shared refusal checks with this list's box, buttons and file.
                AssertRefusals(w.LocationComboBox, w.AddLocationBUT, w.ReplaceLocationBUT, w.RemoveLocationBUT, EscapeFile)
                w.Close()
            End Sub)
    End Sub

End Class
