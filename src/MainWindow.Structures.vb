' Adds two private structures to the main form: a point with Double coordinates, and a control
' point with an integer index and red, green and blue values.
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Private Structure PointD
        Public x As Double
        Public y As Double
        ''' <summary>
        ''' The untyped arguments arrive as Object and are converted to Double when assigned.
        ''' </summary>
        Sub New(ByVal a, ByVal b)
            x = a
            y = b
        End Sub
    End Structure

    Private Structure CtrlPoint
        Public Index As Integer
        Public Red, Green, Blue As Integer
    End Structure

End Class
