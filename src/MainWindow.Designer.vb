Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me.MainPB = New System.Windows.Forms.PictureBox()
        Me.XcoordL = New System.Windows.Forms.Label()
        Me.MagL = New System.Windows.Forms.Label()
        Me.PallettePB = New System.Windows.Forms.PictureBox()
        Me.ColourOffsetTrackBar = New System.Windows.Forms.TrackBar()
        Me.ColourOffsetL = New System.Windows.Forms.Label()
        Me.ColourZoomTrackBar = New System.Windows.Forms.TrackBar()
        Me.ColourZoomL = New System.Windows.Forms.Label()
        Me.ResetBUT = New System.Windows.Forms.Button()
        Me.LocationComboBox = New System.Windows.Forms.ComboBox()
        Me.AddLocationBUT = New System.Windows.Forms.Button()
        Me.ReplaceLocationBUT = New System.Windows.Forms.Button()
        Me.RemoveLocationBUT = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PalletteGroupBox = New System.Windows.Forms.GroupBox()
        Me.ComplementaryCB = New System.Windows.Forms.CheckBox()
        Me.LakePB = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PalletteComboBox = New System.Windows.Forms.ComboBox()
        Me.RemovePalletteBUT = New System.Windows.Forms.Button()
        Me.ReplacePalletteBUT = New System.Windows.Forms.Button()
        Me.AddPalletteBUT = New System.Windows.Forms.Button()
        Me.EditPalletteBUT = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GradientCB = New System.Windows.Forms.CheckBox()
        Me.ChaosMapCB = New System.Windows.Forms.CheckBox()
        Me.ContourLevelNUD = New System.Windows.Forms.NumericUpDown()
        Me.ContoursCB = New System.Windows.Forms.CheckBox()
        Me.SmoothCB = New System.Windows.Forms.CheckBox()
        Me.EmbossedCB = New System.Windows.Forms.CheckBox()
        Me.BandedCB = New System.Windows.Forms.CheckBox()
        Me.StretchCB = New System.Windows.Forms.CheckBox()
        Me.RepeatCB = New System.Windows.Forms.CheckBox()
        Me.ZeroBUT = New System.Windows.Forms.Button()
        Me.NormaliseBUT = New System.Windows.Forms.Button()
        Me.MirrorCB = New System.Windows.Forms.CheckBox()
        Me.DepthCB = New System.Windows.Forms.CheckBox()
        Me.ThreeDimCB = New System.Windows.Forms.CheckBox()
        Me.LabelsCB = New System.Windows.Forms.CheckBox()
        Me.GridCB = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.MaxDepthNUD = New System.Windows.Forms.NumericUpDown()
        Me.Info = New System.Windows.Forms.Label()
        Me.MaxDepthL = New System.Windows.Forms.Label()
        Me.YcoordL = New System.Windows.Forms.Label()
        Me.MagTB = New System.Windows.Forms.TextBox()
        Me.YcoordTB = New System.Windows.Forms.TextBox()
        Me.XcoordTB = New System.Windows.Forms.TextBox()
        Me.TimeL = New System.Windows.Forms.Label()
        Me.RedrawBUT = New System.Windows.Forms.Button()
        Me.LoResBUT = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.JuliaPB = New System.Windows.Forms.PictureBox()
        Me.HiResBUT = New System.Windows.Forms.Button()
        Me.MandelbrotRB = New System.Windows.Forms.RadioButton()
        Me.JuliaRB = New System.Windows.Forms.RadioButton()
        Me.AlgorithmPanel = New System.Windows.Forms.GroupBox()
        Me.OYNUD = New System.Windows.Forms.NumericUpDown()
        Me.ryNUD = New System.Windows.Forms.NumericUpDown()
        Me.OYLB = New System.Windows.Forms.Label()
        Me.OXNUD = New System.Windows.Forms.NumericUpDown()
        Me.rxNUD = New System.Windows.Forms.NumericUpDown()
        Me.OXLB = New System.Windows.Forms.Label()
        Me.ryLB = New System.Windows.Forms.Label()
        Me.SwapPanel = New System.Windows.Forms.Panel()
        Me.FlipYCB = New System.Windows.Forms.CheckBox()
        Me.FlipXCB = New System.Windows.Forms.CheckBox()
        Me.SwapXYCB = New System.Windows.Forms.CheckBox()
        Me.rxLB = New System.Windows.Forms.Label()
        Me.AddTimesPanel = New System.Windows.Forms.Panel()
        Me.TimesCRB = New System.Windows.Forms.RadioButton()
        Me.AddCRB = New System.Windows.Forms.RadioButton()
        Me.InvertCBPanel = New System.Windows.Forms.Panel()
        Me.SquareCB = New System.Windows.Forms.CheckBox()
        Me.InvertCB = New System.Windows.Forms.CheckBox()
        Me.CountRBPanel = New System.Windows.Forms.Panel()
        Me.PeriodRB = New System.Windows.Forms.RadioButton()
        Me.UpsilonRB = New System.Windows.Forms.RadioButton()
        Me.EpsilonRB = New System.Windows.Forms.RadioButton()
        Me.ArgRB = New System.Windows.Forms.RadioButton()
        Me.ModRB = New System.Windows.Forms.RadioButton()
        Me.CountRB = New System.Windows.Forms.RadioButton()
        Me.ManJulPanel = New System.Windows.Forms.Panel()
        Me.ManJulRB = New System.Windows.Forms.RadioButton()
        Me.HopalongRB = New System.Windows.Forms.RadioButton()
        Me.NewtonRB = New System.Windows.Forms.RadioButton()
        Me.EscapeRB = New System.Windows.Forms.RadioButton()
        Me.MultipleColourCB = New System.Windows.Forms.CheckBox()
        Me.AlgorithmComboBox = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CritPointsPanel = New System.Windows.Forms.Panel()
        Me.OverlapCB = New System.Windows.Forms.CheckBox()
        Me.BothcpRB = New System.Windows.Forms.RadioButton()
        Me.SecondcpRB = New System.Windows.Forms.RadioButton()
        Me.FirstcpRB = New System.Windows.Forms.RadioButton()
        Me.HiResProgressBar = New System.Windows.Forms.ProgressBar()
        Me.ZoomInBUT = New System.Windows.Forms.Button()
        Me.BackBUT = New System.Windows.Forms.Button()
        Me.ZoomOutBUT = New System.Windows.Forms.Button()
        Me.DrawingProgressBar = New System.Windows.Forms.ProgressBar()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.TitleTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HelpBUT = New System.Windows.Forms.Button()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.TitleL = New System.Windows.Forms.Label()
        Me.AuthorL = New System.Windows.Forms.Label()
        Me.HelpTextBox = New System.Windows.Forms.RichTextBox()
        Me.VersionL = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.AppearanceOptionsPanel = New System.Windows.Forms.Panel()
        Me.BasinCB = New System.Windows.Forms.CheckBox()
        Me.RotateCB = New System.Windows.Forms.CheckBox()
        Me.RotateTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.MainPB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PallettePB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColourOffsetTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColourZoomTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.PalletteGroupBox.SuspendLayout()
        CType(Me.LakePB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContourLevelNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.MaxDepthNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JuliaPB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AlgorithmPanel.SuspendLayout()
        CType(Me.OYNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ryNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OXNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rxNUD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SwapPanel.SuspendLayout()
        Me.AddTimesPanel.SuspendLayout()
        Me.InvertCBPanel.SuspendLayout()
        Me.CountRBPanel.SuspendLayout()
        Me.ManJulPanel.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.CritPointsPanel.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.AppearanceOptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPB
        '
        Me.MainPB.BackColor = System.Drawing.Color.Black
        Me.MainPB.Location = New System.Drawing.Point(17, 8)
        Me.MainPB.Name = "MainPB"
        Me.MainPB.Size = New System.Drawing.Size(800, 800)
        Me.MainPB.TabIndex = 0
        Me.MainPB.TabStop = False
        '
        'XcoordL
        '
        Me.XcoordL.AutoSize = True
        Me.XcoordL.Location = New System.Drawing.Point(11, 20)
        Me.XcoordL.Name = "XcoordL"
        Me.XcoordL.Size = New System.Drawing.Size(67, 13)
        Me.XcoordL.TabIndex = 1
        Me.XcoordL.Text = "X coordinate"
        '
        'MagL
        '
        Me.MagL.AutoSize = True
        Me.MagL.Location = New System.Drawing.Point(11, 62)
        Me.MagL.Name = "MagL"
        Me.MagL.Size = New System.Drawing.Size(70, 13)
        Me.MagL.TabIndex = 2
        Me.MagL.Text = "Magnification"
        '
        'PallettePB
        '
        Me.PallettePB.Location = New System.Drawing.Point(20, 78)
        Me.PallettePB.Name = "PallettePB"
        Me.PallettePB.Size = New System.Drawing.Size(256, 32)
        Me.PallettePB.MaximumSize = New System.Drawing.Size(256, 32)
        Me.PallettePB.TabIndex = 5
        Me.PallettePB.TabStop = False
        '
        'ColourOffsetTrackBar
        '
        Me.ColourOffsetTrackBar.LargeChange = 16
        Me.ColourOffsetTrackBar.Location = New System.Drawing.Point(10, 89)
        Me.ColourOffsetTrackBar.Maximum = 256
        Me.ColourOffsetTrackBar.Minimum = -256
        Me.ColourOffsetTrackBar.Name = "ColourOffsetTrackBar"
        Me.ColourOffsetTrackBar.Size = New System.Drawing.Size(280, 45)
        Me.ColourOffsetTrackBar.TabIndex = 10
        Me.ColourOffsetTrackBar.TickFrequency = 32
        '
        'ColourOffsetL
        '
        Me.ColourOffsetL.AutoSize = True
        Me.ColourOffsetL.Location = New System.Drawing.Point(9, 62)
        Me.ColourOffsetL.Name = "ColourOffsetL"
        Me.ColourOffsetL.Size = New System.Drawing.Size(84, 13)
        Me.ColourOffsetL.TabIndex = 11
        Me.ColourOffsetL.Text = "Colour offset = 0"
        '
        'ColourZoomTrackBar
        '
        Me.ColourZoomTrackBar.LargeChange = 1
        Me.ColourZoomTrackBar.Location = New System.Drawing.Point(10, 30)
        Me.ColourZoomTrackBar.Maximum = 20
        Me.ColourZoomTrackBar.Name = "ColourZoomTrackBar"
        Me.ColourZoomTrackBar.Size = New System.Drawing.Size(280, 45)
        Me.ColourZoomTrackBar.TabIndex = 12
        '
        'ColourZoomL
        '
        Me.ColourZoomL.AutoSize = True
        Me.ColourZoomL.Location = New System.Drawing.Point(12, 15)
        Me.ColourZoomL.Name = "ColourZoomL"
        Me.ColourZoomL.Size = New System.Drawing.Size(106, 13)
        Me.ColourZoomL.TabIndex = 13
        Me.ColourZoomL.Text = "Levels per colour = 1"
        '
        'ResetBUT
        '
        Me.ResetBUT.Location = New System.Drawing.Point(12, 19)
        Me.ResetBUT.Name = "ResetBUT"
        Me.ResetBUT.Size = New System.Drawing.Size(53, 23)
        Me.ResetBUT.TabIndex = 14
        Me.ResetBUT.Text = "Reset"
        Me.ResetBUT.UseVisualStyleBackColor = True
        '
        'LocationComboBox
        '
        Me.LocationComboBox.FormattingEnabled = True
        Me.LocationComboBox.Location = New System.Drawing.Point(13, 19)
        Me.LocationComboBox.Name = "LocationComboBox"
        Me.LocationComboBox.Size = New System.Drawing.Size(274, 21)
        Me.LocationComboBox.TabIndex = 17
        '
        'AddLocationBUT
        '
        Me.AddLocationBUT.Location = New System.Drawing.Point(12, 47)
        Me.AddLocationBUT.Name = "AddLocationBUT"
        Me.AddLocationBUT.Size = New System.Drawing.Size(67, 23)
        Me.AddLocationBUT.TabIndex = 19
        Me.AddLocationBUT.Text = "Add"
        Me.AddLocationBUT.UseVisualStyleBackColor = True
        '
        'ReplaceLocationBUT
        '
        Me.ReplaceLocationBUT.Location = New System.Drawing.Point(114, 47)
        Me.ReplaceLocationBUT.Name = "ReplaceLocationBUT"
        Me.ReplaceLocationBUT.Size = New System.Drawing.Size(67, 23)
        Me.ReplaceLocationBUT.TabIndex = 20
        Me.ReplaceLocationBUT.Text = "Replace"
        Me.ReplaceLocationBUT.UseVisualStyleBackColor = True
        '
        'RemoveLocationBUT
        '
        Me.RemoveLocationBUT.Location = New System.Drawing.Point(220, 45)
        Me.RemoveLocationBUT.Name = "RemoveLocationBUT"
        Me.RemoveLocationBUT.Size = New System.Drawing.Size(67, 23)
        Me.RemoveLocationBUT.TabIndex = 21
        Me.RemoveLocationBUT.Text = "Remove"
        Me.RemoveLocationBUT.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LocationComboBox)
        Me.GroupBox1.Controls.Add(Me.RemoveLocationBUT)
        Me.GroupBox1.Controls.Add(Me.AddLocationBUT)
        Me.GroupBox1.Controls.Add(Me.ReplaceLocationBUT)
        Me.GroupBox1.Location = New System.Drawing.Point(833, 415)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(301, 74)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Location"
        '
        'PalletteGroupBox
        '
        Me.PalletteGroupBox.Controls.Add(Me.ComplementaryCB)
        Me.PalletteGroupBox.Controls.Add(Me.LakePB)
        Me.PalletteGroupBox.Controls.Add(Me.Label8)
        Me.PalletteGroupBox.Controls.Add(Me.PalletteComboBox)
        Me.PalletteGroupBox.Controls.Add(Me.RemovePalletteBUT)
        Me.PalletteGroupBox.Controls.Add(Me.ReplacePalletteBUT)
        Me.PalletteGroupBox.Controls.Add(Me.PallettePB)
        Me.PalletteGroupBox.Controls.Add(Me.AddPalletteBUT)
        Me.PalletteGroupBox.Controls.Add(Me.EditPalletteBUT)
        Me.PalletteGroupBox.Controls.Add(Me.Label9)
        Me.PalletteGroupBox.Location = New System.Drawing.Point(833, 495)
        Me.PalletteGroupBox.Name = "PalletteGroupBox"
        Me.PalletteGroupBox.Size = New System.Drawing.Size(301, 144)
        Me.PalletteGroupBox.TabIndex = 23
        Me.PalletteGroupBox.TabStop = False
        Me.PalletteGroupBox.Text = "Palette"
        '
        'ComplementaryCB
        '
        Me.ComplementaryCB.AutoSize = True
        Me.ComplementaryCB.Location = New System.Drawing.Point(192, 121)
        Me.ComplementaryCB.Name = "ComplementaryCB"
        Me.ComplementaryCB.Size = New System.Drawing.Size(98, 17)
        Me.ComplementaryCB.TabIndex = 25
        Me.ComplementaryCB.Text = "Complementary"
        Me.ComplementaryCB.UseVisualStyleBackColor = True
        '
        'LakePB
        '
        Me.LakePB.Location = New System.Drawing.Point(78, 116)
        Me.LakePB.Name = "LakePB"
        Me.LakePB.Size = New System.Drawing.Size(24, 24)
        Me.LakePB.TabIndex = 29
        Me.LakePB.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 121)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Lake colour"
        '
        'PalletteComboBox
        '
        Me.PalletteComboBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PalletteComboBox.FormattingEnabled = True
        Me.PalletteComboBox.Location = New System.Drawing.Point(14, 19)
        Me.PalletteComboBox.Name = "PalletteComboBox"
        Me.PalletteComboBox.Size = New System.Drawing.Size(273, 21)
        Me.PalletteComboBox.TabIndex = 15
        '
        'RemovePalletteBUT
        '
        Me.RemovePalletteBUT.Location = New System.Drawing.Point(220, 46)
        Me.RemovePalletteBUT.Name = "RemovePalletteBUT"
        Me.RemovePalletteBUT.Size = New System.Drawing.Size(67, 23)
        Me.RemovePalletteBUT.TabIndex = 24
        Me.RemovePalletteBUT.Text = "Remove"
        Me.RemovePalletteBUT.UseVisualStyleBackColor = True
        '
        'ReplacePalletteBUT
        '
        Me.ReplacePalletteBUT.Location = New System.Drawing.Point(115, 46)
        Me.ReplacePalletteBUT.Name = "ReplacePalletteBUT"
        Me.ReplacePalletteBUT.Size = New System.Drawing.Size(67, 23)
        Me.ReplacePalletteBUT.TabIndex = 23
        Me.ReplacePalletteBUT.Text = "Replace"
        Me.ReplacePalletteBUT.UseVisualStyleBackColor = True
        '
        'AddPalletteBUT
        '
        Me.AddPalletteBUT.Location = New System.Drawing.Point(14, 46)
        Me.AddPalletteBUT.Name = "AddPalletteBUT"
        Me.AddPalletteBUT.Size = New System.Drawing.Size(67, 23)
        Me.AddPalletteBUT.TabIndex = 22
        Me.AddPalletteBUT.Text = "Add"
        Me.AddPalletteBUT.UseVisualStyleBackColor = True
        '
        'EditPalletteBUT
        '
        Me.EditPalletteBUT.Location = New System.Drawing.Point(116, 117)
        Me.EditPalletteBUT.Name = "EditPalletteBUT"
        Me.EditPalletteBUT.Size = New System.Drawing.Size(67, 23)
        Me.EditPalletteBUT.TabIndex = 9
        Me.EditPalletteBUT.Text = "Edit"
        Me.EditPalletteBUT.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(85, 87)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(89, 13)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Automatic palette"
        '
        'GradientCB
        '
        Me.GradientCB.AutoSize = True
        Me.GradientCB.Location = New System.Drawing.Point(138, 26)
        Me.GradientCB.Name = "GradientCB"
        Me.GradientCB.Size = New System.Drawing.Size(66, 17)
        Me.GradientCB.TabIndex = 42
        Me.GradientCB.Text = "Gradient"
        Me.GradientCB.UseVisualStyleBackColor = True
        '
        'ChaosMapCB
        '
        Me.ChaosMapCB.AutoSize = True
        Me.ChaosMapCB.Location = New System.Drawing.Point(216, 26)
        Me.ChaosMapCB.Name = "ChaosMapCB"
        Me.ChaosMapCB.Size = New System.Drawing.Size(79, 17)
        Me.ChaosMapCB.TabIndex = 32
        Me.ChaosMapCB.Text = "Chaos map"
        Me.ChaosMapCB.UseVisualStyleBackColor = True
        '
        'ContourLevelNUD
        '
        Me.ContourLevelNUD.Location = New System.Drawing.Point(260, 49)
        Me.ContourLevelNUD.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.ContourLevelNUD.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.ContourLevelNUD.Name = "ContourLevelNUD"
        Me.ContourLevelNUD.Size = New System.Drawing.Size(33, 20)
        Me.ContourLevelNUD.TabIndex = 34
        Me.ContourLevelNUD.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'ContoursCB
        '
        Me.ContoursCB.AutoSize = True
        Me.ContoursCB.Location = New System.Drawing.Point(196, 50)
        Me.ContoursCB.Name = "ContoursCB"
        Me.ContoursCB.Size = New System.Drawing.Size(68, 17)
        Me.ContoursCB.TabIndex = 33
        Me.ContoursCB.Text = "Contours"
        Me.ContoursCB.UseVisualStyleBackColor = True
        '
        'SmoothCB
        '
        Me.SmoothCB.AutoSize = True
        Me.SmoothCB.Location = New System.Drawing.Point(3, 3)
        Me.SmoothCB.Name = "SmoothCB"
        Me.SmoothCB.Size = New System.Drawing.Size(62, 17)
        Me.SmoothCB.TabIndex = 32
        Me.SmoothCB.Text = "Smooth"
        Me.SmoothCB.UseVisualStyleBackColor = True
        '
        'EmbossedCB
        '
        Me.EmbossedCB.AutoSize = True
        Me.EmbossedCB.Location = New System.Drawing.Point(216, 3)
        Me.EmbossedCB.Name = "EmbossedCB"
        Me.EmbossedCB.Size = New System.Drawing.Size(75, 17)
        Me.EmbossedCB.TabIndex = 32
        Me.EmbossedCB.Text = "Embossed"
        Me.EmbossedCB.UseVisualStyleBackColor = True
        '
        'BandedCB
        '
        Me.BandedCB.AutoSize = True
        Me.BandedCB.Location = New System.Drawing.Point(136, 3)
        Me.BandedCB.Name = "BandedCB"
        Me.BandedCB.Size = New System.Drawing.Size(63, 17)
        Me.BandedCB.TabIndex = 31
        Me.BandedCB.Text = "Banded"
        Me.BandedCB.UseVisualStyleBackColor = True
        '
        'StretchCB
        '
        Me.StretchCB.AutoSize = True
        Me.StretchCB.Location = New System.Drawing.Point(65, 3)
        Me.StretchCB.Name = "StretchCB"
        Me.StretchCB.Size = New System.Drawing.Size(60, 17)
        Me.StretchCB.TabIndex = 29
        Me.StretchCB.Text = "Stretch"
        Me.StretchCB.UseVisualStyleBackColor = True
        '
        'RepeatCB
        '
        Me.RepeatCB.AutoSize = True
        Me.RepeatCB.Cursor = System.Windows.Forms.Cursors.Default
        Me.RepeatCB.Location = New System.Drawing.Point(214, 14)
        Me.RepeatCB.Name = "RepeatCB"
        Me.RepeatCB.Size = New System.Drawing.Size(61, 17)
        Me.RepeatCB.TabIndex = 26
        Me.RepeatCB.Text = "Repeat"
        Me.RepeatCB.UseVisualStyleBackColor = True
        '
        'ZeroBUT
        '
        Me.ZeroBUT.Location = New System.Drawing.Point(215, 57)
        Me.ZeroBUT.Name = "ZeroBUT"
        Me.ZeroBUT.Size = New System.Drawing.Size(67, 23)
        Me.ZeroBUT.TabIndex = 27
        Me.ZeroBUT.Text = "Zero"
        Me.ZeroBUT.UseVisualStyleBackColor = True
        '
        'NormaliseBUT
        '
        Me.NormaliseBUT.Location = New System.Drawing.Point(130, 57)
        Me.NormaliseBUT.Name = "NormaliseBUT"
        Me.NormaliseBUT.Size = New System.Drawing.Size(67, 23)
        Me.NormaliseBUT.TabIndex = 26
        Me.NormaliseBUT.Text = "Normalise"
        Me.NormaliseBUT.UseVisualStyleBackColor = True
        '
        'MirrorCB
        '
        Me.MirrorCB.AutoSize = True
        Me.MirrorCB.Location = New System.Drawing.Point(151, 14)
        Me.MirrorCB.Name = "MirrorCB"
        Me.MirrorCB.Size = New System.Drawing.Size(52, 17)
        Me.MirrorCB.TabIndex = 27
        Me.MirrorCB.Text = "Mirror"
        Me.MirrorCB.UseVisualStyleBackColor = True
        '
        'DepthCB
        '
        Me.DepthCB.AutoSize = True
        Me.DepthCB.Location = New System.Drawing.Point(4, 27)
        Me.DepthCB.Name = "DepthCB"
        Me.DepthCB.Size = New System.Drawing.Size(55, 17)
        Me.DepthCB.TabIndex = 26
        Me.DepthCB.Text = "Depth"
        Me.DepthCB.UseVisualStyleBackColor = True
        '
        'ThreeDimCB
        '
        Me.ThreeDimCB.AutoSize = True
        Me.ThreeDimCB.Location = New System.Drawing.Point(3, 50)
        Me.ThreeDimCB.Name = "ThreeDimCB"
        Me.ThreeDimCB.Size = New System.Drawing.Size(40, 17)
        Me.ThreeDimCB.TabIndex = 37
        Me.ThreeDimCB.Text = "3D"
        Me.ThreeDimCB.UseVisualStyleBackColor = True
        '
        'LabelsCB
        '
        Me.LabelsCB.AutoSize = True
        Me.LabelsCB.Location = New System.Drawing.Point(65, 26)
        Me.LabelsCB.Name = "LabelsCB"
        Me.LabelsCB.Size = New System.Drawing.Size(57, 17)
        Me.LabelsCB.TabIndex = 26
        Me.LabelsCB.Text = "Labels"
        Me.LabelsCB.UseVisualStyleBackColor = True
        '
        'GridCB
        '
        Me.GridCB.AutoSize = True
        Me.GridCB.Location = New System.Drawing.Point(771, 818)
        Me.GridCB.Name = "GridCB"
        Me.GridCB.Size = New System.Drawing.Size(45, 17)
        Me.GridCB.TabIndex = 41
        Me.GridCB.Text = "Grid"
        Me.GridCB.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.MaxDepthNUD)
        Me.GroupBox3.Controls.Add(Me.Info)
        Me.GroupBox3.Controls.Add(Me.MaxDepthL)
        Me.GroupBox3.Controls.Add(Me.YcoordL)
        Me.GroupBox3.Controls.Add(Me.MagTB)
        Me.GroupBox3.Controls.Add(Me.YcoordTB)
        Me.GroupBox3.Controls.Add(Me.XcoordTB)
        Me.GroupBox3.Controls.Add(Me.XcoordL)
        Me.GroupBox3.Controls.Add(Me.MagL)
        Me.GroupBox3.Controls.Add(Me.TimeL)
        Me.GroupBox3.Location = New System.Drawing.Point(833, 190)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(301, 109)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Main parameters"
        '
        'MaxDepthNUD
        '
        Me.MaxDepthNUD.DecimalPlaces = 1
        Me.MaxDepthNUD.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.MaxDepthNUD.Location = New System.Drawing.Point(90, 82)
        Me.MaxDepthNUD.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.MaxDepthNUD.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MaxDepthNUD.Name = "MaxDepthNUD"
        Me.MaxDepthNUD.Size = New System.Drawing.Size(44, 20)
        Me.MaxDepthNUD.TabIndex = 31
        Me.MaxDepthNUD.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Info
        '
        Me.Info.AutoSize = True
        Me.Info.Location = New System.Drawing.Point(140, 84)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(45, 13)
        Me.Info.TabIndex = 30
        Me.Info.Text = "Depth ="
        '
        'MaxDepthL
        '
        Me.MaxDepthL.AutoSize = True
        Me.MaxDepthL.Location = New System.Drawing.Point(11, 84)
        Me.MaxDepthL.Name = "MaxDepthL"
        Me.MaxDepthL.Size = New System.Drawing.Size(81, 13)
        Me.MaxDepthL.TabIndex = 28
        Me.MaxDepthL.Text = "Max depth  2 ^ "
        '
        'YcoordL
        '
        Me.YcoordL.AutoSize = True
        Me.YcoordL.Location = New System.Drawing.Point(11, 41)
        Me.YcoordL.Name = "YcoordL"
        Me.YcoordL.Size = New System.Drawing.Size(67, 13)
        Me.YcoordL.TabIndex = 27
        Me.YcoordL.Text = "Y coordinate"
        '
        'MagTB
        '
        Me.MagTB.Location = New System.Drawing.Point(87, 59)
        Me.MagTB.Name = "MagTB"
        Me.MagTB.Size = New System.Drawing.Size(200, 20)
        Me.MagTB.TabIndex = 11
        '
        'YcoordTB
        '
        Me.YcoordTB.Location = New System.Drawing.Point(87, 38)
        Me.YcoordTB.Name = "YcoordTB"
        Me.YcoordTB.Size = New System.Drawing.Size(200, 20)
        Me.YcoordTB.TabIndex = 10
        '
        'XcoordTB
        '
        Me.XcoordTB.Location = New System.Drawing.Point(87, 17)
        Me.XcoordTB.Name = "XcoordTB"
        Me.XcoordTB.Size = New System.Drawing.Size(200, 20)
        Me.XcoordTB.TabIndex = 9
        '
        'TimeL
        '
        Me.TimeL.AutoSize = True
        Me.TimeL.Location = New System.Drawing.Point(241, 84)
        Me.TimeL.Name = "TimeL"
        Me.TimeL.Size = New System.Drawing.Size(30, 13)
        Me.TimeL.TabIndex = 8
        Me.TimeL.Text = "Time"
        '
        'RedrawBUT
        '
        Me.RedrawBUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.RedrawBUT.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.RedrawBUT.Location = New System.Drawing.Point(78, 19)
        Me.RedrawBUT.Name = "RedrawBUT"
        Me.RedrawBUT.Size = New System.Drawing.Size(53, 23)
        Me.RedrawBUT.TabIndex = 12
        Me.RedrawBUT.Text = "Redraw"
        Me.RedrawBUT.UseVisualStyleBackColor = False
        '
        'LoResBUT
        '
        Me.LoResBUT.Location = New System.Drawing.Point(24, 73)
        Me.LoResBUT.Name = "LoResBUT"
        Me.LoResBUT.Size = New System.Drawing.Size(110, 23)
        Me.LoResBUT.TabIndex = 25
        Me.LoResBUT.Text = "Save Lo Res Image"
        Me.LoResBUT.UseVisualStyleBackColor = True
        '
        'JuliaPB
        '
        Me.JuliaPB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.JuliaPB.Location = New System.Drawing.Point(698, 694)
        Me.JuliaPB.Name = "JuliaPB"
        Me.JuliaPB.Size = New System.Drawing.Size(100, 100)
        Me.JuliaPB.TabIndex = 29
        Me.JuliaPB.TabStop = False
        '
        'HiResBUT
        '
        Me.HiResBUT.Location = New System.Drawing.Point(156, 74)
        Me.HiResBUT.Name = "HiResBUT"
        Me.HiResBUT.Size = New System.Drawing.Size(110, 23)
        Me.HiResBUT.TabIndex = 31
        Me.HiResBUT.Text = "Save Hi Res Image"
        Me.HiResBUT.UseVisualStyleBackColor = True
        '
        'MandelbrotRB
        '
        Me.MandelbrotRB.AutoSize = True
        Me.MandelbrotRB.Location = New System.Drawing.Point(12, 4)
        Me.MandelbrotRB.Name = "MandelbrotRB"
        Me.MandelbrotRB.Size = New System.Drawing.Size(78, 17)
        Me.MandelbrotRB.TabIndex = 32
        Me.MandelbrotRB.TabStop = True
        Me.MandelbrotRB.Text = "Mandelbrot"
        Me.MandelbrotRB.UseVisualStyleBackColor = True
        '
        'JuliaRB
        '
        Me.JuliaRB.AutoSize = True
        Me.JuliaRB.Location = New System.Drawing.Point(94, 4)
        Me.JuliaRB.Name = "JuliaRB"
        Me.JuliaRB.Size = New System.Drawing.Size(46, 17)
        Me.JuliaRB.TabIndex = 33
        Me.JuliaRB.TabStop = True
        Me.JuliaRB.Text = "Julia"
        Me.JuliaRB.UseVisualStyleBackColor = True
        '
        'AlgorithmPanel
        '
        Me.AlgorithmPanel.Controls.Add(Me.OYNUD)
        Me.AlgorithmPanel.Controls.Add(Me.ryNUD)
        Me.AlgorithmPanel.Controls.Add(Me.OYLB)
        Me.AlgorithmPanel.Controls.Add(Me.OXNUD)
        Me.AlgorithmPanel.Controls.Add(Me.rxNUD)
        Me.AlgorithmPanel.Controls.Add(Me.OXLB)
        Me.AlgorithmPanel.Controls.Add(Me.ryLB)
        Me.AlgorithmPanel.Controls.Add(Me.SwapPanel)
        Me.AlgorithmPanel.Controls.Add(Me.rxLB)
        Me.AlgorithmPanel.Controls.Add(Me.AddTimesPanel)
        Me.AlgorithmPanel.Controls.Add(Me.InvertCBPanel)
        Me.AlgorithmPanel.Controls.Add(Me.CountRBPanel)
        Me.AlgorithmPanel.Controls.Add(Me.ManJulPanel)
        Me.AlgorithmPanel.Controls.Add(Me.HopalongRB)
        Me.AlgorithmPanel.Controls.Add(Me.NewtonRB)
        Me.AlgorithmPanel.Controls.Add(Me.EscapeRB)
        Me.AlgorithmPanel.Controls.Add(Me.MultipleColourCB)
        Me.AlgorithmPanel.Controls.Add(Me.AlgorithmComboBox)
        Me.AlgorithmPanel.Location = New System.Drawing.Point(833, 8)
        Me.AlgorithmPanel.Name = "AlgorithmPanel"
        Me.AlgorithmPanel.Size = New System.Drawing.Size(301, 176)
        Me.AlgorithmPanel.TabIndex = 34
        Me.AlgorithmPanel.TabStop = False
        Me.AlgorithmPanel.Text = "Algorithm"
        '
        'OYNUD
        '
        Me.OYNUD.DecimalPlaces = 2
        Me.OYNUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.OYNUD.Location = New System.Drawing.Point(254, 64)
        Me.OYNUD.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OYNUD.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.OYNUD.Name = "OYNUD"
        Me.OYNUD.Size = New System.Drawing.Size(44, 20)
        Me.OYNUD.TabIndex = 50
        '
        'ryNUD
        '
        Me.ryNUD.DecimalPlaces = 3
        Me.ryNUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.ryNUD.Location = New System.Drawing.Point(102, 64)
        Me.ryNUD.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.ryNUD.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.ryNUD.Name = "ryNUD"
        Me.ryNUD.Size = New System.Drawing.Size(50, 20)
        Me.ryNUD.TabIndex = 4
        '
        'OYLB
        '
        Me.OYLB.AutoSize = True
        Me.OYLB.Location = New System.Drawing.Point(230, 65)
        Me.OYLB.Name = "OYLB"
        Me.OYLB.Size = New System.Drawing.Size(24, 13)
        Me.OYLB.TabIndex = 51
        Me.OYLB.Text = "R ="
        '
        'OXNUD
        '
        Me.OXNUD.DecimalPlaces = 2
        Me.OXNUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.OXNUD.Location = New System.Drawing.Point(186, 64)
        Me.OXNUD.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OXNUD.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.OXNUD.Name = "OXNUD"
        Me.OXNUD.Size = New System.Drawing.Size(44, 20)
        Me.OXNUD.TabIndex = 45
        '
        'rxNUD
        '
        Me.rxNUD.DecimalPlaces = 3
        Me.rxNUD.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.rxNUD.Location = New System.Drawing.Point(28, 64)
        Me.rxNUD.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.rxNUD.Minimum = New Decimal(New Integer() {10, 0, 0, -2147483648})
        Me.rxNUD.Name = "rxNUD"
        Me.rxNUD.Size = New System.Drawing.Size(50, 20)
        Me.rxNUD.TabIndex = 2
        '
        'OXLB
        '
        Me.OXLB.AutoSize = True
        Me.OXLB.Location = New System.Drawing.Point(162, 65)
        Me.OXLB.Name = "OXLB"
        Me.OXLB.Size = New System.Drawing.Size(24, 13)
        Me.OXLB.TabIndex = 32
        Me.OXLB.Text = "R ="
        '
        'ryLB
        '
        Me.ryLB.AutoSize = True
        Me.ryLB.Location = New System.Drawing.Point(78, 65)
        Me.ryLB.Name = "ryLB"
        Me.ryLB.Size = New System.Drawing.Size(24, 13)
        Me.ryLB.TabIndex = 3
        Me.ryLB.Text = "R ="
        '
        'SwapPanel
        '
        Me.SwapPanel.Controls.Add(Me.FlipYCB)
        Me.SwapPanel.Controls.Add(Me.FlipXCB)
        Me.SwapPanel.Controls.Add(Me.SwapXYCB)
        Me.SwapPanel.Location = New System.Drawing.Point(122, 92)
        Me.SwapPanel.Name = "SwapPanel"
        Me.SwapPanel.Size = New System.Drawing.Size(181, 20)
        Me.SwapPanel.TabIndex = 45
        '
        'FlipYCB
        '
        Me.FlipYCB.AutoSize = True
        Me.FlipYCB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.FlipYCB.Location = New System.Drawing.Point(123, 1)
        Me.FlipYCB.Name = "FlipYCB"
        Me.FlipYCB.Size = New System.Drawing.Size(52, 17)
        Me.FlipYCB.TabIndex = 49
        Me.FlipYCB.Text = "Flip Y"
        Me.FlipYCB.UseVisualStyleBackColor = True
        '
        'FlipXCB
        '
        Me.FlipXCB.AutoSize = True
        Me.FlipXCB.Location = New System.Drawing.Point(73, 1)
        Me.FlipXCB.Name = "FlipXCB"
        Me.FlipXCB.Size = New System.Drawing.Size(52, 17)
        Me.FlipXCB.TabIndex = 48
        Me.FlipXCB.Text = "Flip X"
        Me.FlipXCB.UseVisualStyleBackColor = True
        '
        'SwapXYCB
        '
        Me.SwapXYCB.AutoSize = True
        Me.SwapXYCB.Location = New System.Drawing.Point(2, 1)
        Me.SwapXYCB.Name = "SwapXYCB"
        Me.SwapXYCB.Size = New System.Drawing.Size(73, 17)
        Me.SwapXYCB.TabIndex = 47
        Me.SwapXYCB.Text = "Swap X-Y"
        Me.SwapXYCB.UseVisualStyleBackColor = True
        '
        'rxLB
        '
        Me.rxLB.AutoSize = True
        Me.rxLB.Location = New System.Drawing.Point(4, 65)
        Me.rxLB.Name = "rxLB"
        Me.rxLB.Size = New System.Drawing.Size(24, 13)
        Me.rxLB.TabIndex = 1
        Me.rxLB.Text = "R ="
        '
        'AddTimesPanel
        '
        Me.AddTimesPanel.Controls.Add(Me.TimesCRB)
        Me.AddTimesPanel.Controls.Add(Me.AddCRB)
        Me.AddTimesPanel.Enabled = False
        Me.AddTimesPanel.Location = New System.Drawing.Point(77, 11)
        Me.AddTimesPanel.Name = "AddTimesPanel"
        Me.AddTimesPanel.Size = New System.Drawing.Size(82, 23)
        Me.AddTimesPanel.TabIndex = 45
        '
        'TimesCRB
        '
        Me.TimesCRB.AutoSize = True
        Me.TimesCRB.Location = New System.Drawing.Point(42, 4)
        Me.TimesCRB.Name = "TimesCRB"
        Me.TimesCRB.Size = New System.Drawing.Size(38, 17)
        Me.TimesCRB.TabIndex = 1
        Me.TimesCRB.TabStop = True
        Me.TimesCRB.Text = "×C"
        Me.TimesCRB.UseVisualStyleBackColor = True
        '
        'AddCRB
        '
        Me.AddCRB.AutoSize = True
        Me.AddCRB.Location = New System.Drawing.Point(4, 4)
        Me.AddCRB.Name = "AddCRB"
        Me.AddCRB.Size = New System.Drawing.Size(38, 17)
        Me.AddCRB.TabIndex = 0
        Me.AddCRB.TabStop = True
        Me.AddCRB.Text = "+C"
        Me.AddCRB.UseVisualStyleBackColor = True
        '
        'InvertCBPanel
        '
        Me.InvertCBPanel.Controls.Add(Me.SquareCB)
        Me.InvertCBPanel.Controls.Add(Me.InvertCB)
        Me.InvertCBPanel.Location = New System.Drawing.Point(2, 88)
        Me.InvertCBPanel.Name = "InvertCBPanel"
        Me.InvertCBPanel.Size = New System.Drawing.Size(118, 22)
        Me.InvertCBPanel.TabIndex = 52
        '
        'SquareCB
        '
        Me.SquareCB.AutoSize = True
        Me.SquareCB.Location = New System.Drawing.Point(55, 5)
        Me.SquareCB.Name = "SquareCB"
        Me.SquareCB.Size = New System.Drawing.Size(60, 17)
        Me.SquareCB.TabIndex = 45
        Me.SquareCB.Text = "Square"
        Me.SquareCB.UseVisualStyleBackColor = True
        '
        'InvertCB
        '
        Me.InvertCB.AutoSize = True
        Me.InvertCB.Location = New System.Drawing.Point(5, 5)
        Me.InvertCB.Name = "InvertCB"
        Me.InvertCB.Size = New System.Drawing.Size(53, 17)
        Me.InvertCB.TabIndex = 44
        Me.InvertCB.Text = "Invert"
        Me.InvertCB.UseVisualStyleBackColor = True
        '
        'CountRBPanel
        '
        Me.CountRBPanel.Controls.Add(Me.PeriodRB)
        Me.CountRBPanel.Controls.Add(Me.UpsilonRB)
        Me.CountRBPanel.Controls.Add(Me.EpsilonRB)
        Me.CountRBPanel.Controls.Add(Me.ArgRB)
        Me.CountRBPanel.Controls.Add(Me.ModRB)
        Me.CountRBPanel.Controls.Add(Me.CountRB)
        Me.CountRBPanel.Location = New System.Drawing.Point(9, 146)
        Me.CountRBPanel.Name = "CountRBPanel"
        Me.CountRBPanel.Size = New System.Drawing.Size(278, 24)
        Me.CountRBPanel.TabIndex = 46
        '
        'PeriodRB
        '
        Me.PeriodRB.AutoSize = True
        Me.PeriodRB.Location = New System.Drawing.Point(208, 4)
        Me.PeriodRB.Name = "PeriodRB"
        Me.PeriodRB.Size = New System.Drawing.Size(73, 17)
        Me.PeriodRB.TabIndex = 45
        Me.PeriodRB.Text = "Periodicity"
        Me.PeriodRB.UseVisualStyleBackColor = True
        '
        'UpsilonRB
        '
        Me.UpsilonRB.AutoSize = True
        Me.UpsilonRB.Location = New System.Drawing.Point(176, 4)
        Me.UpsilonRB.Name = "UpsilonRB"
        Me.UpsilonRB.Size = New System.Drawing.Size(31, 17)
        Me.UpsilonRB.TabIndex = 46
        Me.UpsilonRB.Text = "u"
        Me.UpsilonRB.UseVisualStyleBackColor = True
        '
        'EpsilonRB
        '
        Me.EpsilonRB.AutoSize = True
        Me.EpsilonRB.Location = New System.Drawing.Point(142, 4)
        Me.EpsilonRB.Name = "EpsilonRB"
        Me.EpsilonRB.Size = New System.Drawing.Size(31, 17)
        Me.EpsilonRB.TabIndex = 45
        Me.EpsilonRB.Text = "e"
        Me.EpsilonRB.UseVisualStyleBackColor = True
        '
        'ArgRB
        '
        Me.ArgRB.AutoSize = True
        Me.ArgRB.Location = New System.Drawing.Point(102, 4)
        Me.ArgRB.Name = "ArgRB"
        Me.ArgRB.Size = New System.Drawing.Size(41, 17)
        Me.ArgRB.TabIndex = 45
        Me.ArgRB.Text = "Arg"
        Me.ArgRB.UseVisualStyleBackColor = True
        '
        'ModRB
        '
        Me.ModRB.AutoSize = True
        Me.ModRB.Location = New System.Drawing.Point(56, 4)
        Me.ModRB.Name = "ModRB"
        Me.ModRB.Size = New System.Drawing.Size(46, 17)
        Me.ModRB.TabIndex = 1
        Me.ModRB.Text = "Mod"
        Me.ModRB.UseVisualStyleBackColor = True
        '
        'CountRB
        '
        Me.CountRB.AutoSize = True
        Me.CountRB.Checked = True
        Me.CountRB.Location = New System.Drawing.Point(5, 4)
        Me.CountRB.Name = "CountRB"
        Me.CountRB.Size = New System.Drawing.Size(53, 17)
        Me.CountRB.TabIndex = 0
        Me.CountRB.TabStop = True
        Me.CountRB.Text = "Count"
        Me.CountRB.UseVisualStyleBackColor = True
        '
        'ManJulPanel
        '
        Me.ManJulPanel.Controls.Add(Me.ManJulRB)
        Me.ManJulPanel.Controls.Add(Me.JuliaRB)
        Me.ManJulPanel.Controls.Add(Me.MandelbrotRB)
        Me.ManJulPanel.Location = New System.Drawing.Point(1, 114)
        Me.ManJulPanel.Name = "ManJulPanel"
        Me.ManJulPanel.Size = New System.Drawing.Size(198, 24)
        Me.ManJulPanel.TabIndex = 43
        '
        'ManJulRB
        '
        Me.ManJulRB.AutoSize = True
        Me.ManJulRB.Location = New System.Drawing.Point(143, 4)
        Me.ManJulRB.Name = "ManJulRB"
        Me.ManJulRB.Size = New System.Drawing.Size(47, 17)
        Me.ManJulRB.TabIndex = 34
        Me.ManJulRB.TabStop = True
        Me.ManJulRB.Text = "Both"
        Me.ManJulRB.UseVisualStyleBackColor = True
        '
        'HopalongRB
        '
        Me.HopalongRB.AutoSize = True
        Me.HopalongRB.Location = New System.Drawing.Point(222, 15)
        Me.HopalongRB.Name = "HopalongRB"
        Me.HopalongRB.Size = New System.Drawing.Size(71, 17)
        Me.HopalongRB.TabIndex = 42
        Me.HopalongRB.TabStop = True
        Me.HopalongRB.Text = "Hopalong"
        Me.HopalongRB.UseVisualStyleBackColor = True
        '
        'NewtonRB
        '
        Me.NewtonRB.AutoSize = True
        Me.NewtonRB.Location = New System.Drawing.Point(168, 15)
        Me.NewtonRB.Name = "NewtonRB"
        Me.NewtonRB.Size = New System.Drawing.Size(44, 17)
        Me.NewtonRB.TabIndex = 41
        Me.NewtonRB.TabStop = True
        Me.NewtonRB.Text = "N-R"
        Me.NewtonRB.UseVisualStyleBackColor = True
        '
        'EscapeRB
        '
        Me.EscapeRB.AutoSize = True
        Me.EscapeRB.Location = New System.Drawing.Point(14, 15)
        Me.EscapeRB.Name = "EscapeRB"
        Me.EscapeRB.Size = New System.Drawing.Size(61, 17)
        Me.EscapeRB.TabIndex = 40
        Me.EscapeRB.TabStop = True
        Me.EscapeRB.Text = "Escape"
        Me.EscapeRB.UseVisualStyleBackColor = True
        '
        'MultipleColourCB
        '
        Me.MultipleColourCB.AutoSize = True
        Me.MultipleColourCB.Location = New System.Drawing.Point(205, 118)
        Me.MultipleColourCB.Name = "MultipleColourCB"
        Me.MultipleColourCB.Size = New System.Drawing.Size(94, 17)
        Me.MultipleColourCB.TabIndex = 38
        Me.MultipleColourCB.Text = "Multiple colour"
        Me.MultipleColourCB.UseVisualStyleBackColor = True
        '
        'AlgorithmComboBox
        '
        Me.AlgorithmComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlgorithmComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AlgorithmComboBox.FormattingEnabled = True
        Me.AlgorithmComboBox.Location = New System.Drawing.Point(11, 34)
        Me.AlgorithmComboBox.Name = "AlgorithmComboBox"
        Me.AlgorithmComboBox.Size = New System.Drawing.Size(290, 24)
        Me.AlgorithmComboBox.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CritPointsPanel)
        Me.GroupBox4.Controls.Add(Me.HiResProgressBar)
        Me.GroupBox4.Controls.Add(Me.ZoomInBUT)
        Me.GroupBox4.Controls.Add(Me.BackBUT)
        Me.GroupBox4.Controls.Add(Me.ResetBUT)
        Me.GroupBox4.Controls.Add(Me.LoResBUT)
        Me.GroupBox4.Controls.Add(Me.RedrawBUT)
        Me.GroupBox4.Controls.Add(Me.HiResBUT)
        Me.GroupBox4.Controls.Add(Me.ZoomOutBUT)
        Me.GroupBox4.Location = New System.Drawing.Point(833, 305)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(301, 104)
        Me.GroupBox4.TabIndex = 35
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Actions"
        '
        'CritPointsPanel
        '
        Me.CritPointsPanel.Controls.Add(Me.OverlapCB)
        Me.CritPointsPanel.Controls.Add(Me.BothcpRB)
        Me.CritPointsPanel.Controls.Add(Me.SecondcpRB)
        Me.CritPointsPanel.Controls.Add(Me.FirstcpRB)
        Me.CritPointsPanel.Location = New System.Drawing.Point(14, 46)
        Me.CritPointsPanel.Name = "CritPointsPanel"
        Me.CritPointsPanel.Size = New System.Drawing.Size(273, 23)
        Me.CritPointsPanel.TabIndex = 45
        '
        'OverlapCB
        '
        Me.OverlapCB.AutoSize = True
        Me.OverlapCB.Location = New System.Drawing.Point(208, 4)
        Me.OverlapCB.Name = "OverlapCB"
        Me.OverlapCB.Size = New System.Drawing.Size(63, 17)
        Me.OverlapCB.TabIndex = 45
        Me.OverlapCB.Text = "Overlap"
        Me.OverlapCB.UseVisualStyleBackColor = True
        '
        'BothcpRB
        '
        Me.BothcpRB.AutoSize = True
        Me.BothcpRB.Location = New System.Drawing.Point(145, 3)
        Me.BothcpRB.Name = "BothcpRB"
        Me.BothcpRB.Size = New System.Drawing.Size(60, 17)
        Me.BothcpRB.TabIndex = 47
        Me.BothcpRB.TabStop = True
        Me.BothcpRB.Text = "All CP's"
        Me.BothcpRB.UseVisualStyleBackColor = True
        '
        'SecondcpRB
        '
        Me.SecondcpRB.AutoSize = True
        Me.SecondcpRB.Location = New System.Drawing.Point(64, 3)
        Me.SecondcpRB.Name = "SecondcpRB"
        Me.SecondcpRB.Size = New System.Drawing.Size(79, 17)
        Me.SecondcpRB.TabIndex = 46
        Me.SecondcpRB.TabStop = True
        Me.SecondcpRB.Text = "Second CP"
        Me.SecondcpRB.UseVisualStyleBackColor = True
        '
        'FirstcpRB
        '
        Me.FirstcpRB.AutoSize = True
        Me.FirstcpRB.Location = New System.Drawing.Point(4, 3)
        Me.FirstcpRB.Name = "FirstcpRB"
        Me.FirstcpRB.Size = New System.Drawing.Size(61, 17)
        Me.FirstcpRB.TabIndex = 45
        Me.FirstcpRB.TabStop = True
        Me.FirstcpRB.Text = "First CP"
        Me.FirstcpRB.UseVisualStyleBackColor = True
        '
        'HiResProgressBar
        '
        Me.HiResProgressBar.Location = New System.Drawing.Point(156, 73)
        Me.HiResProgressBar.Name = "HiResProgressBar"
        Me.HiResProgressBar.Size = New System.Drawing.Size(110, 23)
        Me.HiResProgressBar.TabIndex = 43
        '
        'ZoomInBUT
        '
        Me.ZoomInBUT.Location = New System.Drawing.Point(142, 19)
        Me.ZoomInBUT.Name = "ZoomInBUT"
        Me.ZoomInBUT.Size = New System.Drawing.Size(53, 23)
        Me.ZoomInBUT.TabIndex = 33
        Me.ZoomInBUT.Text = "Zoom in"
        Me.ZoomInBUT.UseVisualStyleBackColor = True
        '
        'BackBUT
        '
        Me.BackBUT.Location = New System.Drawing.Point(234, 19)
        Me.BackBUT.Name = "BackBUT"
        Me.BackBUT.Size = New System.Drawing.Size(53, 23)
        Me.BackBUT.TabIndex = 32
        Me.BackBUT.Text = "Back"
        Me.BackBUT.UseVisualStyleBackColor = True
        '
        'ZoomOutBUT
        '
        Me.ZoomOutBUT.Location = New System.Drawing.Point(189, 19)
        Me.ZoomOutBUT.Name = "ZoomOutBUT"
        Me.ZoomOutBUT.Size = New System.Drawing.Size(36, 23)
        Me.ZoomOutBUT.TabIndex = 44
        Me.ZoomOutBUT.Text = "out"
        Me.ZoomOutBUT.UseVisualStyleBackColor = True
        '
        'DrawingProgressBar
        '
        Me.DrawingProgressBar.Location = New System.Drawing.Point(17, 814)
        Me.DrawingProgressBar.Name = "DrawingProgressBar"
        Me.DrawingProgressBar.Size = New System.Drawing.Size(740, 23)
        Me.DrawingProgressBar.TabIndex = 36
        '
        'HelpBUT
        '
        Me.HelpBUT.Image = CType(resources.GetObject("HelpBUT.Image"), System.Drawing.Image)
        Me.HelpBUT.Location = New System.Drawing.Point(771, 20)
        Me.HelpBUT.Name = "HelpBUT"
        Me.HelpBUT.Size = New System.Drawing.Size(32, 32)
        Me.HelpBUT.TabIndex = 38
        Me.HelpBUT.UseVisualStyleBackColor = True
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerReportsProgress = True
        '
        'TitleL
        '
        Me.TitleL.BackColor = System.Drawing.Color.Black
        Me.TitleL.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleL.ForeColor = System.Drawing.Color.LightBlue
        Me.TitleL.Location = New System.Drawing.Point(493, 291)
        Me.TitleL.Name = "TitleL"
        Me.TitleL.Size = New System.Drawing.Size(229, 120)
        Me.TitleL.TabIndex = 39
        Me.TitleL.Text = "Mandelbrot Explorer"
        Me.TitleL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AuthorL
        '
        Me.AuthorL.AutoSize = True
        Me.AuthorL.BackColor = System.Drawing.Color.Black
        Me.AuthorL.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AuthorL.ForeColor = System.Drawing.Color.White
        Me.AuthorL.Location = New System.Drawing.Point(528, 482)
        Me.AuthorL.Name = "AuthorL"
        Me.AuthorL.Size = New System.Drawing.Size(166, 31)
        Me.AuthorL.TabIndex = 40
        Me.AuthorL.Text = "Sam Carter"
        '
        'HelpTextBox
        '
        Me.HelpTextBox.Location = New System.Drawing.Point(17, 8)
        Me.HelpTextBox.Name = "HelpTextBox"
        Me.HelpTextBox.Size = New System.Drawing.Size(800, 800)
        Me.HelpTextBox.TabIndex = 43
        Me.HelpTextBox.Text = ""
        '
        'VersionL
        '
        Me.VersionL.AutoSize = True
        Me.VersionL.BackColor = System.Drawing.Color.Black
        Me.VersionL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionL.ForeColor = System.Drawing.Color.White
        Me.VersionL.Location = New System.Drawing.Point(566, 426)
        Me.VersionL.Name = "VersionL"
        Me.VersionL.Size = New System.Drawing.Size(93, 20)
        Me.VersionL.TabIndex = 44
        Me.VersionL.Text = "Version X.X"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.AppearanceOptionsPanel)
        Me.GroupBox5.Controls.Add(Me.ZeroBUT)
        Me.GroupBox5.Controls.Add(Me.ColourZoomL)
        Me.GroupBox5.Controls.Add(Me.ColourOffsetL)
        Me.GroupBox5.Controls.Add(Me.MirrorCB)
        Me.GroupBox5.Controls.Add(Me.NormaliseBUT)
        Me.GroupBox5.Controls.Add(Me.RepeatCB)
        Me.GroupBox5.Controls.Add(Me.ColourOffsetTrackBar)
        Me.GroupBox5.Controls.Add(Me.ColourZoomTrackBar)
        Me.GroupBox5.Location = New System.Drawing.Point(833, 647)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(303, 188)
        Me.GroupBox5.TabIndex = 45
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Appearance"
        '
        'AppearanceOptionsPanel
        '
        Me.AppearanceOptionsPanel.Controls.Add(Me.BasinCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.RotateCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.GradientCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.SmoothCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.ThreeDimCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.LabelsCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.ChaosMapCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.ContourLevelNUD)
        Me.AppearanceOptionsPanel.Controls.Add(Me.DepthCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.ContoursCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.StretchCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.BandedCB)
        Me.AppearanceOptionsPanel.Controls.Add(Me.EmbossedCB)
        Me.AppearanceOptionsPanel.Location = New System.Drawing.Point(3, 120)
        Me.AppearanceOptionsPanel.Name = "AppearanceOptionsPanel"
        Me.AppearanceOptionsPanel.Size = New System.Drawing.Size(297, 76)
        Me.AppearanceOptionsPanel.TabIndex = 46
        '
        'BasinCB
        '
        Me.BasinCB.AutoSize = True
        Me.BasinCB.Location = New System.Drawing.Point(56, 49)
        Me.BasinCB.Name = "BasinCB"
        Me.BasinCB.Size = New System.Drawing.Size(52, 17)
        Me.BasinCB.TabIndex = 47
        Me.BasinCB.Text = "Basin"
        Me.BasinCB.UseVisualStyleBackColor = True
        '
        'RotateCB
        '
        Me.RotateCB.AutoSize = True
        Me.RotateCB.Location = New System.Drawing.Point(130, 50)
        Me.RotateCB.Name = "RotateCB"
        Me.RotateCB.Size = New System.Drawing.Size(58, 17)
        Me.RotateCB.TabIndex = 43
        Me.RotateCB.Text = "Rotate"
        Me.RotateCB.UseVisualStyleBackColor = True
        '
        'MainWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1146, 843)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.VersionL)
        Me.Controls.Add(Me.AuthorL)
        Me.Controls.Add(Me.TitleL)
        Me.Controls.Add(Me.HelpBUT)
        Me.Controls.Add(Me.DrawingProgressBar)
        Me.Controls.Add(Me.GridCB)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.AlgorithmPanel)
        Me.Controls.Add(Me.JuliaPB)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.PalletteGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.MainPB)
        Me.Controls.Add(Me.HelpTextBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Mandelbrot Explorer"
        CType(Me.MainPB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PallettePB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColourOffsetTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColourZoomTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.PalletteGroupBox.ResumeLayout(False)
        Me.PalletteGroupBox.PerformLayout()
        CType(Me.LakePB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContourLevelNUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.MaxDepthNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JuliaPB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AlgorithmPanel.ResumeLayout(False)
        Me.AlgorithmPanel.PerformLayout()
        CType(Me.OYNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ryNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OXNUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rxNUD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SwapPanel.ResumeLayout(False)
        Me.SwapPanel.PerformLayout()
        Me.AddTimesPanel.ResumeLayout(False)
        Me.AddTimesPanel.PerformLayout()
        Me.InvertCBPanel.ResumeLayout(False)
        Me.InvertCBPanel.PerformLayout()
        Me.CountRBPanel.ResumeLayout(False)
        Me.CountRBPanel.PerformLayout()
        Me.ManJulPanel.ResumeLayout(False)
        Me.ManJulPanel.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.CritPointsPanel.ResumeLayout(False)
        Me.CritPointsPanel.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.AppearanceOptionsPanel.ResumeLayout(False)
        Me.AppearanceOptionsPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MainPB As PictureBox
    Friend WithEvents XcoordL As Label
    Friend WithEvents MagL As Label
    Friend WithEvents PallettePB As PictureBox
    Friend WithEvents ColourOffsetTrackBar As TrackBar
    Friend WithEvents ColourOffsetL As Label
    Friend WithEvents ColourZoomTrackBar As TrackBar
    Friend WithEvents ColourZoomL As Label
    Friend WithEvents ResetBUT As Button
    Friend WithEvents LocationComboBox As ComboBox
    Friend WithEvents AddLocationBUT As Button
    Friend WithEvents ReplaceLocationBUT As Button
    Friend WithEvents RemoveLocationBUT As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents PalletteGroupBox As GroupBox
    Friend WithEvents PalletteComboBox As ComboBox
    Friend WithEvents EditPalletteBUT As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RemovePalletteBUT As Button
    Friend WithEvents AddPalletteBUT As Button
    Friend WithEvents ReplacePalletteBUT As Button
    Friend WithEvents ComplementaryCB As CheckBox
    Friend WithEvents LoResBUT As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents DepthCB As CheckBox
    Friend WithEvents LakePB As PictureBox
    Friend WithEvents Label8 As Label
    Friend WithEvents MirrorCB As CheckBox
    Friend WithEvents RepeatCB As CheckBox
    Friend WithEvents NormaliseBUT As Button
    Friend WithEvents LabelsCB As CheckBox
    Friend WithEvents RedrawBUT As Button
    Friend WithEvents MagTB As TextBox
    Friend WithEvents YcoordTB As TextBox
    Friend WithEvents XcoordTB As TextBox
    Friend WithEvents YcoordL As Label
    Friend WithEvents ZeroBUT As Button
    Friend WithEvents MaxDepthL As Label
    Friend WithEvents StretchCB As CheckBox
    Friend WithEvents JuliaPB As PictureBox
    Friend WithEvents BandedCB As CheckBox
    Friend WithEvents HiResBUT As Button
    Friend WithEvents EmbossedCB As CheckBox
    Friend WithEvents MandelbrotRB As RadioButton
    Friend WithEvents JuliaRB As RadioButton
    Friend WithEvents AlgorithmPanel As GroupBox
    Friend WithEvents AlgorithmComboBox As ComboBox
    Friend WithEvents ryNUD As NumericUpDown
    Friend WithEvents ryLB As Label
    Friend WithEvents rxNUD As NumericUpDown
    Friend WithEvents rxLB As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents DrawingProgressBar As ProgressBar
    Friend WithEvents ThreeDimCB As CheckBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TitleTimer As Timer
    Friend WithEvents HelpBUT As Button
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents TitleL As Label
    Friend WithEvents AuthorL As Label
    Friend WithEvents GridCB As CheckBox
    Friend WithEvents SmoothCB As CheckBox
    Friend WithEvents Info As Label
    Friend WithEvents ChaosMapCB As CheckBox
    Friend WithEvents BackBUT As Button
    Friend WithEvents ZoomInBUT As Button
    Friend WithEvents MaxDepthNUD As NumericUpDown
    Friend WithEvents HiResProgressBar As ProgressBar
    Friend WithEvents ZoomOutBUT As Button
    Friend WithEvents BothcpRB As RadioButton
    Friend WithEvents SecondcpRB As RadioButton
    Friend WithEvents FirstcpRB As RadioButton
    Friend WithEvents MultipleColourCB As CheckBox
    Friend WithEvents HelpTextBox As RichTextBox
    Friend WithEvents ContoursCB As CheckBox
    Friend WithEvents ContourLevelNUD As NumericUpDown
    Friend WithEvents VersionL As Label
    Friend WithEvents ManJulPanel As Panel
    Friend WithEvents HopalongRB As RadioButton
    Friend WithEvents NewtonRB As RadioButton
    Friend WithEvents EscapeRB As RadioButton
    Friend WithEvents InvertCB As CheckBox
    Friend WithEvents OXNUD As NumericUpDown
    Friend WithEvents CountRBPanel As Panel
    Friend WithEvents PeriodRB As RadioButton
    Friend WithEvents EpsilonRB As RadioButton
    Friend WithEvents ArgRB As RadioButton
    Friend WithEvents ModRB As RadioButton
    Friend WithEvents CountRB As RadioButton
    Friend WithEvents SwapXYCB As CheckBox
    Friend WithEvents FlipXCB As CheckBox
    Friend WithEvents FlipYCB As CheckBox
    Friend WithEvents OYNUD As NumericUpDown
    Friend WithEvents OXLB As Label
    Friend WithEvents OYLB As Label
    Friend WithEvents InvertCBPanel As Panel
    Friend WithEvents SquareCB As CheckBox
End Class
