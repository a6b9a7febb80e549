Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Mandelbrot_Explorer.MainWindow
        End Sub

    End Class

End Namespace
