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
    Private _MaxMark As Double = -60
    Private _MinMark As Double = 90
    ''' <summary>
    ''' A max or min mark older than this follows the needle again.
    ''' </summary>
    Private Const MarkHoldSeconds As Double = 3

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
        ' Without a drop nothing is requested, as in Reset, which reads the values again.
        If _drop IsNot Nothing Then _drop.Request("I")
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

    ''' <summary>
    ''' The dial sits in the client area inset by _GagePad, below a strip _GageOffset high that
    ''' holds the LEDs. Its centre is at the bottom middle, since the needle never goes below
    ''' horizontal.
    ''' </summary>
    Private Sub SensorGage_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs)
        SyncLock Me
            _GageRectangle = Rectangle.FromLTRB(_GagePad, _GagePad + _GageOffset, Math.Max(Width - _GagePad, _GagePad + 2), Math.Max(Height - _GagePad, _GagePad + _GageOffset + 1))
            _GageRadius = Math.Min(_GageRectangle.Width \ 2, _GageRectangle.Height)
            _GageCenter = New Point(_GageRectangle.Left + _GageRectangle.Width \ 2, _GageRectangle.Bottom)
            _GageBand = Math.Max(_GageRadius \ 6, 2)
            _GageInnerRectangle = New Rectangle(_GageCenter.X - _GageRadius + _GageBand, _GageCenter.Y - _GageRadius + _GageBand, 2 * (_GageRadius - _GageBand), 2 * (_GageRadius - _GageBand))
            _Needle = NeedleVector(_NeedleAngle)
        End SyncLock
        Invalidate()
    End Sub

    ''' <summary>
    ''' Angles run clockwise from straight up: 0 is the setpoint. Ten bar scales (the width of the
    ''' ten-segment bargraph) away from the setpoint turn the needle as far as _MinAngle; where
    ''' the sensor reports no scale the setpoint itself does, so a signal of 0 rests there. The
    ''' needle stops at both ends.
    ''' </summary>
    Private Function SignalAngle(ByVal signal As Double) As Double
        Dim range As Double = Math.Max(If(_BarScale > 0, _BarScale * 10, _SetPoint), 1)
        Return Math.Max(_MinAngle, Math.Min(_MaxAngle, (signal - _SetPoint) / range * -_MinAngle))
    End Function

    ' The needle ends inside the band, so erasing it never touches the dial.
    Private Function NeedleVector(ByVal angle As Double) As Size
        Dim length As Double = _GageRadius - _GageBand - 3
        Dim r As Double = angle * Math.PI / 180
        Return New Size(CInt(Math.Sin(r) * length), CInt(-Math.Cos(r) * length))
    End Function

    ' A short stroke across the band at the given angle.
    Private Sub DrawMark(ByVal g As Graphics, ByVal p As Pen, ByVal angle As Double)
        Dim r As Double = angle * Math.PI / 180
        Dim inner As New Point(_GageCenter.X + CInt(Math.Sin(r) * (_GageRadius - _GageBand)), _GageCenter.Y - CInt(Math.Cos(r) * (_GageRadius - _GageBand)))
        Dim outer As New Point(_GageCenter.X + CInt(Math.Sin(r) * _GageRadius), _GageCenter.Y - CInt(Math.Cos(r) * _GageRadius))
        g.DrawLine(p, outer, inner)
    End Sub

    ' Ten segments along the band from _MinAngle to _MaxAngle; only the one equal to the
    ' bargraph value is lit.
    Private Sub DrawSegment(ByVal g As Graphics, ByVal segment As Integer, ByVal lit As Boolean)
        If segment < 1 OrElse segment > 10 OrElse _GageBand < 2 Then Return
        Dim sweep As Single = CSng((_MaxAngle - _MinAngle) / 10)
        Dim band As New Rectangle(_GageCenter.X - _GageRadius + _GageBand \ 2, _GageCenter.Y - _GageRadius + _GageBand \ 2, 2 * _GageRadius - _GageBand, 2 * _GageRadius - _GageBand)
        Using p As New Pen(If(lit, Color.YellowGreen, Color.DimGray), _GageBand - 1)
            g.DrawArc(p, band, CSng(_MinAngle - 90) + sweep * (segment - 1) + 1, sweep - 2)
        End Using
    End Sub

    ' The bargraph segments, then the setpoint, max and min marks across them.
    Private Sub DrawBand(ByVal g As Graphics)
        For i As Integer = 1 To 10
            DrawSegment(g, i, i = _BarVal)
        Next
        DrawMark(g, Pens.Black, 0)
        DrawMark(g, _MaxPen, _MaxMark)
        DrawMark(g, _MinPen, _MinMark)
    End Sub

    Private Sub DrawLeds(ByVal g As Graphics)
        g.FillEllipse(If(_OutLed, Brushes.Red, Brushes.Maroon), _GagePad, _GagePad \ 2, _GageOffset - 4, _GageOffset - 4)
        g.FillEllipse(If(_AlertLed, Brushes.DarkOrange, Brushes.SaddleBrown), Width - _GagePad - _GageOffset + 4, _GagePad \ 2, _GageOffset - 4, _GageOffset - 4)
    End Sub

    Private Sub SensorGage_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If _NeedlePen Is Nothing OrElse _GageRadius <= _GageBand Then Return
        SyncLock Me
            Dim g As Graphics = e.Graphics
            g.DrawArc(Pens.Gray, _GageInnerRectangle, CSng(_MinAngle - 90), CSng(_MaxAngle - _MinAngle))
            DrawBand(g)
            DrawLeds(g)
            g.DrawLine(_NeedlePen, _GageCenter, _GageCenter + _Needle)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the thread that polls the sensor: the state is kept whatever happens, and what
    ''' changed is drawn straight onto the control once it has a window.
    ''' </summary>
    Public Sub DisplaySample(ByVal s As BelterioSample)
        SyncLock Me
            _Signal = s.Signal
            Dim angle As Double = SignalAngle(_Signal)
            Dim oldMax As Double = _MaxMark, oldMin As Double = _MinMark
            If angle >= _MaxMark OrElse (Now - _MaxStamp).TotalSeconds > MarkHoldSeconds Then
                _MaxMark = angle
                _MaxStamp = Now
            End If
            If angle <= _MinMark OrElse (Now - _MinStamp).TotalSeconds > MarkHoldSeconds Then
                _MinMark = angle
                _MinStamp = Now
            End If
            Dim oldNeedle As Size = _Needle, oldBar As Integer = _BarVal
            Dim ledsChanged As Boolean = _OutLed <> s.Output OrElse _AlertLed <> s.ActionAlert
            _NeedleAngle = angle
            _Needle = NeedleVector(angle)
            _BarVal = s.Bargraph
            _OutLed = s.Output
            _AlertLed = s.ActionAlert

            If Not IsHandleCreated OrElse _NeedlePen Is Nothing OrElse _GageRadius <= _GageBand Then Return
            Using g As Graphics = CreateGraphics()
                If oldNeedle <> _Needle Then
                    g.DrawLine(_NeedleErasePen, _GageCenter, _GageCenter + oldNeedle)
                    g.DrawLine(_NeedlePen, _GageCenter, _GageCenter + _Needle)
                End If
                If oldMax <> _MaxMark OrElse oldMin <> _MinMark Then
                    DrawMark(g, _NeedleErasePen, oldMax)
                    DrawMark(g, _NeedleErasePen, oldMin)
                    DrawBand(g)
                ElseIf oldBar <> _BarVal Then
                    DrawSegment(g, oldBar, False)
                    DrawSegment(g, _BarVal, True)
                End If
                If ledsChanged Then DrawLeds(g)
            End Using
        End SyncLock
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
