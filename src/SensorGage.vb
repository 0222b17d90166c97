Imports System.IO.Ports
Imports System.Drawing.Drawing2D
Public Class SensorGage

    ''' <summary>
    ''' Because of WithEvents, setting a new drop moves the SampleUpdated handler onto it.
    ''' </summary>
    Private WithEvents _drop As SensorNetwork.SensorDrop
    Private _Signal As Double = 4095
    Private _SetPoint As Integer = 4095
    Private _Gear As Integer = 0
    Private _BarVal As Integer = 1
    Private _BarScale As Double = 0
    Private _OutLed As Boolean = False
    Private _AlertLed As Boolean = True
    Private _GagePad As Integer = 10
    Private _GageOffset As Integer = 20
    Private _GageRectangle As Rectangle
    Private _GageBand As Integer
    Private _GageInnerRectangle As Rectangle
    Private _GageCenter As Point
    Private _GageRadius As Integer
    Private _NeedleAngle As Double = 0
    Private _Needle As Size
    Private _NeedlePen As Pen
    Private _NeedleErasePen As Pen
    Private _MaxAngle As Double = 90
    Private _MinAngle As Double = -60
    Private _MaxPen As Pen
    Private _MinPen As Pen
    Private _MaxStamp As DateTime
    Private _MinStamp As DateTime

    Public Property NetworkDrop() As SensorNetwork.SensorDrop
        Get
            Return _drop
        End Get
        Set(ByVal value As SensorNetwork.SensorDrop)
            _drop = value
            Reset()
        End Set
    End Property

    Private Sub Reset()
        ' With no drop, nothing is requested and the previous values stay.
        If _drop IsNot Nothing Then
            Tag = _drop.Request("F")
            ' Each reply is read as four hex digits from index 5, so a shorter reply makes
            ' Substring throw.
            _SetPoint = Convert.ToInt16(_drop.Request("r0502").Substring(5, 4), 16)
            Dim configdata As String = _drop.Request("r05100002")
            _Gear = Convert.ToInt16(configdata.Substring(5, 4), 16)
            ' The hex is parsed as a signed 16-bit value and then divided by 8: "0010" gives 2.0,
            ' and "FFF8" gives -8 / 8 = -1.0.
            _BarScale = Convert.ToInt16(configdata.Substring(9, 4), 16) / 8
            ' A scale of -1.0 is treated as no scale.
            If _BarScale = -1.0 Then _BarScale = 0
            Me.Invalidate()
        End If
    End Sub

    Public Property NeedleAngle() As Double
        Get
            Return _NeedleAngle
        End Get
        Set(ByVal value As Double)
            _NeedleAngle = value
            Invalidate()
        End Set
    End Property

    Private Sub SensorGage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' NetworkDrop must be set here; Reset then reads the values again after the request.
        _drop.Request("I")
        Reset()
    End Sub

    Private Sub SensorGage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _NeedlePen = New Pen(Color.Maroon, 3)
        _NeedlePen.StartCap = Drawing2D.LineCap.Round
        _NeedlePen.CustomEndCap = New System.Drawing.Drawing2D.AdjustableArrowCap(_NeedlePen.Width, 5)
        ' The erase pen shares the needle's width and caps, so drawing with it covers the same
        ' pixels in the background colour.
        _NeedleErasePen = CType(_NeedlePen.Clone, Pen)
        _NeedleErasePen.Color = BackColor
        _MaxPen = CType(_NeedlePen.Clone, Pen)
        _MaxPen.Color = Color.Red
        _MinPen = CType(_NeedlePen.Clone, Pen)
        _MinPen.Color = Color.DarkBlue
        PerformLayout()
        Invalidate()
    End Sub

    Private Sub _drop_SampleUpdated(ByVal sender As Object, ByVal e As SensorNetwork.SensorDrop.SampleUpdatedEventArgs) Handles _drop.SampleUpdated
        DisplaySample(e.Sample)
    End Sub

    Public Sub New(ByVal parent As Control, ByVal drop As SensorNetwork.SensorDrop)
        InitializeComponent()
        Me.Parent = parent
        ' Setting NetworkDrop runs Reset, which sends requests to the drop while the control is
        ' still being constructed.
        NetworkDrop = drop
        AddHandler Me.Layout, AddressOf SensorGage_Layout
        AddHandler Me.Paint, AddressOf SensorGage_Paint
    End Sub

End Class
