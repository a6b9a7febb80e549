<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PalletteEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents NameL As Label
    Friend WithEvents NameTB As TextBox
    Friend WithEvents LevelsL As Label
    Friend WithEvents LevelsCB As ComboBox
    Friend WithEvents PointsL As Label
    Friend WithEvents PointsTB As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NameL = New System.Windows.Forms.Label()
        Me.NameTB = New System.Windows.Forms.TextBox()
        Me.LevelsL = New System.Windows.Forms.Label()
        Me.LevelsCB = New System.Windows.Forms.ComboBox()
        Me.PointsL = New System.Windows.Forms.Label()
        Me.PointsTB = New System.Windows.Forms.TextBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'NameL
        '
        Me.NameL.AutoSize = True
        Me.NameL.Location = New System.Drawing.Point(12, 15)
        Me.NameL.Text = "Name"
        '
        'NameTB
        '
        Me.NameTB.Location = New System.Drawing.Point(120, 12)
        Me.NameTB.Size = New System.Drawing.Size(250, 20)
        '
        'LevelsL
        '
        Me.LevelsL.AutoSize = True
        Me.LevelsL.Location = New System.Drawing.Point(12, 43)
        Me.LevelsL.Text = "Colour levels"
        '
        'LevelsCB
        '
        Me.LevelsCB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LevelsCB.Location = New System.Drawing.Point(120, 40)
        Me.LevelsCB.Size = New System.Drawing.Size(100, 21)
        '
        'PointsL
        '
        Me.PointsL.AutoSize = True
        Me.PointsL.Location = New System.Drawing.Point(12, 71)
        Me.PointsL.Text = "Control points" & vbCrLf & "index,red,green,blue;"
        '
        'PointsTB
        '
        Me.PointsTB.Location = New System.Drawing.Point(12, 100)
        Me.PointsTB.Multiline = True
        Me.PointsTB.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PointsTB.Size = New System.Drawing.Size(358, 80)
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(214, 190)
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(295, 190)
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Text = "Cancel"
        '
        'PalletteEditor
        '
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(382, 225)
        Me.Controls.Add(Me.NameL)
        Me.Controls.Add(Me.NameTB)
        Me.Controls.Add(Me.LevelsL)
        Me.Controls.Add(Me.LevelsCB)
        Me.Controls.Add(Me.PointsL)
        Me.Controls.Add(Me.PointsTB)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit palette"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
