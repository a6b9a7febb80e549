''' <summary>
''' The palette editor: the name, the number of levels and the control points of EditPallette.
''' </summary>
Public Class PalletteEditor

    Public EditPallette As Pallette

    Private Sub PalletteEditor_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        NameTB.Text = EditPallette.Name
        ' The palette strip draws only powers of two up to 1024 levels.
        LevelsCB.Items.Clear()
        For i As Integer = 0 To 10
            LevelsCB.Items.Add(CStr(1 << i))
        Next
        LevelsCB.Text = CStr(EditPallette.Ncolourlevels)
        PointsTB.Text = EditPallette.CtrlPointString
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        EditPallette.Name = NameTB.Text
        EditPallette.Ncolourlevels = CInt(LevelsCB.Text)
        EditPallette.CtrlPointString = PointsTB.Text
        ' The window's own SetColourList builds the colour list from the control points.
        Dim w As MainWindow = Owner
        w.CurrentPallette = EditPallette
        w.SetColourList()
        EditPallette = w.CurrentPallette
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
    End Sub

End Class
