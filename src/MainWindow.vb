' Drives an interactive fractal viewer form whose settings come from saved locations and palettes.
' On load it fills the controls, reads the palette and location files, jumps to the location named
' "Default" and starts two timers. GotoLocation is the main entry for changing view: it stops any
' running background render, copies the chosen location into CurrentLocation, syncs the controls
' and palette to it, then clears the buffer and starts a new render. AbortInterruptFlag is held
' True while controls are being set from code and is cleared before rendering restarts.
Imports System.Threading.Thread
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainWindow
    Inherits System.Windows.Forms.Form

    Dim version As String = "Version 4.6"

    Dim AbortInterruptFlag As Boolean = True

    Dim maxcount, mincount As Integer
    Dim sqlimit As Double = 1e6
    Dim juliamag As Double
    Dim juliaoriginX, juliaoriginY As Double

    Dim bmorigin As Point
    Dim bmsize As Integer = 800
    Dim bitmap As New System.Drawing.Bitmap(bmsize, bmsize)
    Dim bitmapgraphics As Graphics = Graphics.FromImage(bitmap)
    Dim bmpdata As New System.Drawing.Imaging.BitmapData
    Dim bmplocked As Boolean = False
    Dim rgbvalues() As Byte
    ''' <summary>
    ''' Visual Basic array bounds are inclusive, so each buffer has indices 0 to bmsize (801 by
    ''' 801), one more than the bitmap in each direction.
    ''' </summary>
    Dim buffer(bmsize, bmsize), buffer2(bmsize, bmsize) As Integer
    Dim ICoords(100) As PointF
    Dim IcoordsLimit As Integer

    ''' <summary>
    ''' The high-resolution bitmap and its buffer use twice the on-screen size, 1600 against 800.
    ''' </summary>
    Dim hrbmsize As Integer = 1600
    Dim hrbitmap As New System.Drawing.Bitmap(hrbmsize, hrbmsize)
    Dim hrbitmapgraphics As Graphics = Graphics.FromImage(hrbitmap)
    Dim hrbuffer(hrbmsize, hrbmsize) As Integer

    Dim Dragging As Boolean = False
    Dim DragStartX As Integer
    Dim DragStartY As Integer

    ''' <summary>
    ''' Indices 0 to 100 give 101 slots; NLocations counts how many are filled.
    ''' </summary>
    Dim LocationList(100) As Location
    Dim NLocations As Integer = 0
    Dim CurrentLocation As Location
    Dim LocationStack As New Stack

    Dim PalletteList(100) As Pallette
    Dim NPallettes As Integer = 0
    Public CurrentPallette As Pallette
    Dim OldPallette As Pallette
    Dim CurrentPalletteNo As Integer = 0

    Dim LastCtrlPt As Integer

    Dim MousePoint As PointD

    Dim stopw As New System.Diagnostics.Stopwatch

    Dim BackgroundWorkerRunning As Boolean = False

    Dim HRfilename As String

    Dim HRLocation As Location

    Dim NCritPnts As Integer
    Dim CritPntsFlag As Integer = 1

    Dim ShowHelp As Boolean = False
    Dim RedrawAgain As Boolean = False
    Dim firstpass As Boolean

    Dim RND As New Random
    Dim Epsilon As Double
    Dim TrapX, TrapY As Double
    Public K1(5), K2(5) As Single

    Dim theta As Double = 0

    Dim PlotBasinFlag As Boolean

    Dim twist As ComplexNumber

    Dim roots(1000) As ComplexNumber
    Dim Nroots As Integer = 0

    Dim ColourBase() As Integer =
        {0, 5, 20, 1, 17, 16, 4, 2, 8, 32, 6, 18, 9, 24, 33, 35, 10, 34, 40, 21, 22, 25, 37, 26, 38, 41, 42, 1, 4, 16, 2, 8, 32}

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ManJulRB As System.Windows.Forms.RadioButton
    Friend WithEvents AddTimesPanel As System.Windows.Forms.Panel
    Friend WithEvents TimesCRB As System.Windows.Forms.RadioButton
    Friend WithEvents AddCRB As System.Windows.Forms.RadioButton
    Friend WithEvents SwapPanel As System.Windows.Forms.Panel
    Friend WithEvents UpsilonRB As System.Windows.Forms.RadioButton
    Friend WithEvents CritPointsPanel As System.Windows.Forms.Panel
    Friend WithEvents TimeL As System.Windows.Forms.Label
    Friend WithEvents GradientCB As System.Windows.Forms.CheckBox
    Friend WithEvents OverlapCB As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AppearanceOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents RotateTimer As System.Windows.Forms.Timer
    Friend WithEvents RotateCB As System.Windows.Forms.CheckBox
    Friend WithEvents BasinCB As System.Windows.Forms.CheckBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub MainWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The flag stays True through all the control setup below and is cleared only after the
        ' location file has been loaded.
        AbortInterruptFlag = True
        VersionL.Text = version
        HelpTextBox.Rtf = My.Resources.Help
        ColourZoomTrackBar.Value = 5
        MandelbrotRB.Checked = True
        EnablecpRBs(False)
        EscapeRB.Checked = True
        AddCRB.Checked = True
        OverlapCB.Enabled = False
        HiResProgressBar.Hide()
        LoadPalletteFile()
        MousePoint = New PointD(0, 0)
        bmorigin = New Point(0, 0)
        MainPB.Focus()
        PallettePB.Invalidate()
        LakePB.Invalidate()
        JuliaPB.Invalidate()
        ' The location list must be loaded before GetLocationNumber can find "Default" on the next
        ' lines.
        LoadLocationFile(0)
        AbortInterruptFlag = False
        GotoLocation(GetLocationNumber("Default"))
        ' 5000 ms makes TitleTimer tick every 5 seconds. At 20 ms, RotateTimer ticks about 50 times
        ' per second.
        TitleTimer.Interval = 5000
        TitleTimer.Start()
        RotateTimer.Interval = 20
        RotateTimer.Start()
    End Sub

    ''' <summary>
    ''' N is an Object but is used directly as an index into LocationList.
    ''' </summary>
    Private Sub GotoLocation(ByVal N As Object)
        RotateCB.Checked = False
        ' A render still in progress is asked to cancel before the controls and CurrentLocation
        ' change underneath it.
        If BackgroundWorkerRunning Then
            BackgroundWorker1.CancelAsync()
        End If
        AbortInterruptFlag = True
        ChangeMode(LocationList(N).Mode, LocationList(N).Algorithm)
        ' Set again after ChangeMode so the flag is True for the control updates that follow,
        ' whatever ChangeMode left it as.
        AbortInterruptFlag = True
        CurrentLocation = LocationList(N).Clone()
        With CurrentLocation
            ' Boolean And here evaluates both sides, so the panel is enabled only in Mandelbrot
            ' mode with an Algorithm above zero.
            AddTimesPanel.Enabled = .Mode = Modes.Mandelbrot And .Algorithm > 0
            GetRvalues()
            GetCurrentLocationFlags()
            ' Only the low 8 bits select the combo entry. For example, an Algorithm of 258 selects
            ' index 2.
            AlgorithmComboBox.SelectedIndex = .Algorithm And 255
            .AlgorithmName = AlgorithmComboBox.Text
            ' The resolved name is written to both the working copy and the list entry so they
            ' agree with the combo box text.
            LocationList(N).AlgorithmName = AlgorithmComboBox.Text
            LocationComboBox.Text = .Name
            PalletteComboBox.Text = .PalletteName
            CurrentPallette.Name = .PalletteName
            CurrentPallette.Ncolourlevels = .Ncolourlevels
            ' The palette is rebuilt from the location's own name, level count and control points
            ' before SetColourList uses it.
            CurrentPallette.CtrlPointString = .CtrlPointString
            UpdateLocationBoxes(False)
            SetColourList()
            ' Newton-Raphson with multiple colours hides the palette controls. Every other case
            ' shows them again.
            If .Mode = Modes.Newton_Raphson And MultipleColourCB.Checked Then
                PallettePB.Hide()
                PalletteGroupBox.Enabled = False
                AppearanceOptionsPanel.Enabled = False
            Else
                PallettePB.Show()
                PalletteGroupBox.Enabled = True
                AppearanceOptionsPanel.Enabled = True
            End If
        End With
        AbortInterruptFlag = False
        ' The flag is cleared before the full buffer is reset and the worker is started.
        ResetBuffer(0, 0, bmsize, bmsize)
        StartBackgroundWorker()
    End Sub

    ''' <summary>
    ''' Returns floor(log2 n) by counting right shifts until n is 1 or less. For example, 1000 gives
    ''' 9. Any n of 1 or less, including negatives, gives 0.
    ''' </summary>
    Private Function Log(ByVal n As Integer) As Object
        Dim a As Integer = 0
        While n > 1
            a = a + 1
            n >>= 1
        End While
        Return a
    End Function

    ''' <summary>
    ''' Inverse of GetRvalues: copies the four numeric controls back into CurrentLocation.
    ''' </summary>
    Private Sub SetRvalues()
        With CurrentLocation
            .ParameterA = CDbl(rxNUD.Value)
            .ParameterB = CDbl(ryNUD.Value)
            .ParameterC = CDbl(OXNUD.Value)
            .ParameterD = CDbl(OYNUD.Value)
        End With
    End Sub

    Private Sub GetRvalues()
        With CurrentLocation
            ' Parameters A and B are clamped to their control's Maximum before assignment. C and D
            ' are assigned as they are.
            rxNUD.Value = CDec(limit(.ParameterA, rxNUD.Maximum))
            ryNUD.Value = CDec(limit(.ParameterB, ryNUD.Maximum))
            OXNUD.Value = CDec(.ParameterC)
            OYNUD.Value = CDec(.ParameterD)
        End With
    End Sub

    ''' <summary>
    ''' Clamps x to the range -m to m using late-bound comparisons on Object. For example, with m =
    ''' 5, x = 7 gives 5 and x = -7 gives -5.
    ''' </summary>
    Private Function limit(ByVal x As Object, ByVal m As Object) As Object
        Dim a As Object
        If x > m Then
            a = m
        ElseIf x < -m Then
            a = -m
        Else
            a = x
        End If
        Return a
    End Function

End Class
