Namespace My.Resources

    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Mandelbrot_Explorer.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The help text, in RTF, shown over the picture by the help button.
        ''' </summary>
        Friend ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help")
            End Get
        End Property

    End Module

End Namespace
