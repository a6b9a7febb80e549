''' <summary>
''' Tests that the two image-export buttons write PNG files. Each test answers the save dialog with
''' SaveAs, which types a temporary path and clicks the dialog's Save button. The low-resolution
''' file must be 800 pixels square and match the shown picture pixel for pixel. The high-resolution
''' file must be 1600 wide and hold more than ten colours, with a progress bar shown while it is
''' made.
''' </summary>
Public Class ImageTests

    ''' <summary>
    ''' Answers the save dialog as a user would: the full path typed into File name, then Save.
    ''' </summary>
    Private Function SaveAs(name As String) As Action(Of Form)
        Return Sub(f)
                   Xdo("type --delay 30 " & name)
                   ' Breadth-first walk starting from the dialog form itself; Exit Do stops at the
                   ' first button captioned Save, so at most one click is made.
                   Dim controls As New Queue(Of Control)({f})
                   Do While controls.Count > 0
                       Dim c As Control = controls.Dequeue()
                       If TypeOf c Is Button AndAlso c.Text = "Save" Then CType(c, Button).PerformClick() : Exit Do
                       For Each child As Control In c.Controls
                           controls.Enqueue(child)
                       Next
                   Loop
               End Sub
    End Function

    <Fact>
    Public Sub LowResolutionPng()
        ' A fresh GUID in the name keeps a run from reading a file left by an earlier one.
        Dim name As String = Path.Combine(Path.GetTempPath(), "lores" & Guid.NewGuid().ToString("N") & ".png")
        Dim w As MainWindow = Open()
        Answering(Sub() w.LoResBUT.PerformClick(), SaveAs(name))
        Using png As New Bitmap(name)
            Assert.Equal(800, png.Width)
            Assert.Equal(800, png.Height)
            Assert.Equal(0.0, Changed(Picture(w), png))
        End Using
        File.Delete(name)
        w.Close()
    End Sub

    <Fact>
    Public Sub HighResolutionPng()
        Dim name As String = Path.Combine(Path.GetTempPath(), "hires" & Guid.NewGuid().ToString("N") & ".png")
        Dim w As MainWindow = Open()
        Answering(Sub() w.HiResBUT.PerformClick(), SaveAs(name))
        Assert.True(w.HiResProgressBar.Visible)
        Dim limit As Date = Now.AddSeconds(300)
        ' Pumps events until the button is enabled again, giving up after 300 seconds and leaving
        ' the checks below to decide.
        Do Until w.HiResBUT.Enabled Or Now > limit
            Pump(0.2)
        Loop
        Assert.False(w.HiResProgressBar.Visible)
        Using png As New Bitmap(name)
            Assert.Equal(1600, png.Width)
            Assert.True(Colours(png) > 10)
        End Using
        File.Delete(name)
        w.Close()
    End Sub

End Class
