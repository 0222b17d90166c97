' Draws a sensor panel over a background image scaled to the control's height, and mirrors the
' state of one network sensor drop on it. Load creates the brushes and label maker and then forces
' Layout, which scales every fixed rectangle and builds the texture brushes. Paint redraws
' everything from the state fields. DisplaySample draws only changed parts and is marshalled onto
' the control's thread with Invoke. Settings events re-read the rear and feature LED states and
' repaint. The Up and Down buttons write to the drop and flash when a reading taken before the
' write matches one taken after it.
Imports System.Threading


Partial Public Class SensorPanel


#Region " Properties & Initialisation "


    Public Event DetailModeRequested(ByVal sender As Object, ByVal e As EventArgs)

    ' Network Drop
    Private WithEvents _drop As SensorNetwork.SensorDrop

    ' Base Settings
    Private _BaseImage As Image
    ''' <summary>
    ''' Ratio of control height to image height; stays 1 until the first full layout pass.
    ''' </summary>
    Private _BaseScale As Single = 1

    ' Bargraph
    Private _BarRect As Rectangle
    Private _BarBrush As Drawing2D.LinearGradientBrush
    Private _BarValBrush As SolidBrush
    ''' <summary>
    ''' Lit bargraph segment, 1 at the bottom to 10 at the top, so the bottom segment shows before
    ''' any sample arrives.
    ''' </summary>
    Private _BarVal As Integer = 1

    ' Alert LED
    Private _AlertRect As Rectangle
    Private _AlertOnBrush As SolidBrush
    Private _AlertOffBrush As SolidBrush
    Private _AlertLed As Boolean = False

    ' Output LED
    Private _OutputRect As Rectangle
    Private _OutOnBrush As SolidBrush
    Private _OutOffBrush As SolidBrush
    Private _OutLed As Boolean = False

    ' Feature LED
    Private _FeatureRect As Rectangle
    Private _FeatureOnBrush As SolidBrush
    Private _FeatureOffBrush As SolidBrush
    Private _FeatureLed As Boolean = False

    ' ID
    Private _ID As String
    Private _IDLabelMaker As LabelMaker
    Private _IDRect As Rectangle

    ' Buttons
    Private _UpRect As Rectangle
    Private _DnRect As Rectangle

    ' Rear LED
    Private _RearRect As Rectangle
    Private _BaseBrush As TextureBrush
    Private _BaseOnBrush As TextureBrush
    ''' <summary>
    ''' UseDefault makes the rear LED follow the output LED; True and False force it lit or unlit
    ''' regardless of output, as set by ResetSettings.
    ''' </summary>
    Private _RearLed As TriState = TriState.UseDefault


    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Runs on every Layout, but does nothing until Load has set _BaseImage.
        AddHandler Me.Layout, AddressOf SensorPanel_Layout

    End Sub

#End Region


#Region " Network Drop Getting/Setting "

    Public Property NetworkDrop() As SensorNetwork.SensorDrop
        Get
            Return _drop
        End Get
        Set(ByVal value As SensorNetwork.SensorDrop)
            _drop = value
            If _drop Is Nothing Then
                _ID = ""
            Else
                ' Gives text such as "COM99 - 255", the same form as the sample string the label
                ' maker is built with.
                _ID = _drop.Bus.PortName & " - " & _drop.ID
            End If
            ' Assigning a WithEvents field moves the SampleUpdated and SettingsChanged handlers to
            ' the new drop, so only the label text needs a repaint here.
            Invalidate()
        End Set
    End Property

#End Region


#Region " Setup & Population "

    Private Sub SensorPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        _BaseImage = My.Resources.xpc

        _BarValBrush = New SolidBrush(Color.YellowGreen)

        _AlertOnBrush = New SolidBrush(Color.DarkOrange)
        _AlertOffBrush = New SolidBrush(Color.FromArgb(30, 20, 0))

        _OutOnBrush = New SolidBrush(Color.Red)
        _OutOffBrush = New SolidBrush(Color.FromArgb(30, 0, 0))

        _FeatureOnBrush = New SolidBrush(Color.Goldenrod)
        _FeatureOffBrush = New SolidBrush(Color.FromArgb(19, 15, 1))

        Dim labelfont As New Font("Arial", 24, FontStyle.Regular)
        _IDLabelMaker = New LabelMaker("COM99 - 255", labelfont, Brushes.White)
        _IDLabelMaker.Format.Alignment = StringAlignment.Center
        _IDLabelMaker.Format.LineAlignment = StringAlignment.Center

        ' Forces the first real Layout now that _BaseImage exists, so rectangles and texture
        ' brushes are ready before the first Paint.
        Me.PerformLayout()

    End Sub


    Public Function RectangleMultiply(ByVal rect As Rectangle, _
                                      ByVal factor As Single) As Rectangle

        ' Each Single product is converted to Integer on the way into the constructor; for example
        ' (12, 38, 16, 8) at factor 1.5 becomes (18, 57, 24, 12).
        Return New Rectangle(rect.X * factor, _
                             rect.Y * factor, _
                             rect.Width * factor, _
                             rect.Height * factor)

    End Function


    ''' <summary>
    ''' Scales the panel to the image's aspect at the height it is given, then places the brushes,
    ''' LEDs, label and buttons at their fixed positions on the image, scaled by _BaseScale.
    ''' </summary>
    Private Sub SensorPanel_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs)

        ' Nothing is placed until Load has set the image, nor while the panel has no height.
        If _BaseImage Is Nothing OrElse Me.Height = 0 Then
            Return
        End If

        ' For example, a 480-pixel-high panel over a 240-pixel-high image gives a scale of 2, and
        ' the width doubles to match.
        _BaseScale = CSng(Me.Height / _BaseImage.Height)
        ' Setting the width raises Layout again; that pass finds the same width and stops.
        Me.Width = CInt(_BaseImage.Width * _BaseScale)

        ' Stretching to the control's size maps the image one pixel to one pixel onto control
        ' coordinates, so filling any rectangle with _BaseBrush restores the background there,
        ' which is how the rear LED is turned off.
        Dim scaled As New Bitmap(_BaseImage, Me.Size)
        _BaseBrush = New TextureBrush(scaled)
        ' The lit copy shows the rear LED on: the image under a red glow.
        Dim lit As New Bitmap(scaled)
        Using g As Graphics = Graphics.FromImage(lit)
            g.FillRectangle(New SolidBrush(Color.FromArgb(140, Color.Red)), 0, 0, lit.Width, lit.Height)
        End Using
        _BaseOnBrush = New TextureBrush(lit)

        _IDRect = RectangleMultiply(New Rectangle(2, 6, 77, 24), _BaseScale)
        _AlertRect = RectangleMultiply(New Rectangle(12, 38, 16, 8), _BaseScale)
        _OutputRect = RectangleMultiply(New Rectangle(53, 38, 16, 8), _BaseScale)
        _BarRect = RectangleMultiply(New Rectangle(30, 52, 20, 110), _BaseScale)
        _UpRect = RectangleMultiply(New Rectangle(28, 171, 24, 24), _BaseScale)
        _FeatureRect = RectangleMultiply(New Rectangle(34, 211, 12, 12), _BaseScale)
        _DnRect = RectangleMultiply(New Rectangle(28, 239, 24, 24), _BaseScale)
        _RearRect = RectangleMultiply(New Rectangle(8, 400, 65, 24), _BaseScale)

        ' Built from points one pixel apart at least, so a tiny panel still gets a brush.
        _BarBrush = New Drawing2D.LinearGradientBrush(New Point(0, _BarRect.Top), New Point(0, _BarRect.Bottom + 1), Color.FromArgb(0, 40, 0), Color.Black)

        _Up.Bounds = _UpRect
        _Dn.Bounds = _DnRect

        Me.Invalidate()

    End Sub


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(e)

        If Not _BaseBrush Is Nothing Then
            ' Only the invalidated area is filled; because the brush matches the control's size,
            ' that area gets the matching part of the image.
            e.Graphics.FillRectangle(_BaseBrush, e.ClipRectangle)
        End If

    End Sub


    Private Sub SensorPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint


        ' No brush exists before the first full layout, so nothing is drawn yet.
        If _BaseBrush Is Nothing Then
            Return
        End If

        Dim g As Graphics = e.Graphics

        ' ID
        _IDLabelMaker.DrawLabel(g, _ID, _IDRect)

        ' Draw Bargraph
        g.FillRectangle(_BarBrush, _BarRect)
        For i As Integer = 1 To 10
            ' The height of i segments; on a 110-pixel bar, i = 3 gives 33, and the line marks the
            ' top of segment 3.
            Dim y As Integer = (_BarRect.Height / 10 * i)
            g.DrawLine(Pens.Black, _BarRect.Left, _BarRect.Bottom - y, _BarRect.Right, _BarRect.Bottom - y)
            If i = _BarVal Then
                FillBarSegment(g, _BarValBrush, i)
            End If
        Next

        If _AlertLed Then
            g.FillRectangle(_AlertOnBrush, _AlertRect)
        Else
            g.FillRectangle(_AlertOffBrush, _AlertRect)
        End If

        If _OutLed Then
            g.FillRectangle(_OutOnBrush, _OutputRect)
            ' The rear LED follows the output LED only in UseDefault; forced states are painted
            ' further down, after the feature LED.
            If _RearLed = TriState.UseDefault Then
                g.FillRectangle(_BaseOnBrush, _RearRect)
            End If
        Else
            g.FillRectangle(_OutOffBrush, _OutputRect)
            If _RearLed = TriState.UseDefault Then
                g.FillRectangle(_BaseBrush, _RearRect)
            End If
        End If

        If _FeatureLed Then
            g.FillRectangle(_FeatureOnBrush, _FeatureRect)
        Else
            g.FillRectangle(_FeatureOffBrush, _FeatureRect)
        End If

        If _RearLed = TriState.True Then
            g.FillRectangle(_BaseOnBrush, _RearRect)
        End If

        If _RearLed = TriState.False Then
            g.FillRectangle(_BaseBrush, _RearRect)
        End If

    End Sub


#End Region


#Region " Sample Parsing "

    ''' <summary>
    ''' Fills segment 1 (bottom) to 10 (top) of the bargraph, inset by one pixel; Paint and
    ''' DisplaySample both draw through here, so an erase covers what was drawn. A value of 0 or
    ''' above 10 has no segment.
    ''' </summary>
    Private Sub FillBarSegment(ByVal g As Graphics, ByVal b As Brush, ByVal segment As Integer)
        If segment < 1 OrElse segment > 10 Then Return
        g.FillRectangle(b, _BarRect.Left + 1, _BarRect.Bottom - CInt(_BarRect.Height / 10 * segment) + 1, _BarRect.Width - 2, CInt(_BarRect.Height / 10) - 2)
    End Sub

    Private Delegate Sub DisplaySampleDelegate(ByVal s As BelterioSample)
    Public Sub DisplaySample(ByVal s As BelterioSample)

        ' Draws straight onto the control outside Paint and touches only the pieces whose state
        ' changed, so the background is not repainted on each sample; this must run on the
        ' control's thread.
        Using g As Graphics = Me.CreateGraphics()

            ' Bargraph
            If _BarVal <> s.Bargraph Then

                ' Delete Value
                FillBarSegment(g, _BarBrush, _BarVal)

                ' The old segment is erased before this assignment because the erase uses the
                ' previous value.
                _BarVal = s.Bargraph

                ' Draw New Value
                FillBarSegment(g, _BarValBrush, _BarVal)

            End If

            ' Alert LED
            If _AlertLed <> s.ActionAlert Then
                ' Only the bargraph, alert and output states come from samples; the feature and
                ' rear LEDs change only through ResetSettings.
                _AlertLed = s.ActionAlert
                If _AlertLed Then
                    g.FillRectangle(_AlertOnBrush, _AlertRect)
                Else
                    g.FillRectangle(_AlertOffBrush, _AlertRect)
                End If
            End If

            ' Output LED
            If _OutLed <> s.Output Then
                _OutLed = s.Output
                If _OutLed Then
                    g.FillRectangle(_OutOnBrush, _OutputRect)
                    If _RearLed = TriState.UseDefault Then
                        g.FillRectangle(_BaseOnBrush, _RearRect)
                    End If
                Else
                    g.FillRectangle(_OutOffBrush, _OutputRect)
                    If _RearLed = TriState.UseDefault Then
                        g.FillRectangle(_BaseBrush, _RearRect)
                    End If
                End If
            End If


        End Using

    End Sub

    Private Sub _drop_SampleUpdated(ByVal sender As Object, ByVal e As SensorNetwork.SensorDrop.SampleUpdatedEventArgs) Handles _drop.SampleUpdated

        ' Invoke needs a window handle, so samples that arrive while there is none are dropped and
        ' their state is not stored.
        If Not Me.IsHandleCreated Then
            Exit Sub
        End If

        ' Invoke blocks the drop's raising thread until DisplaySample has finished on the
        ' control's thread.
        Me.Invoke(New DisplaySampleDelegate(AddressOf DisplaySample), e.Sample)

    End Sub


#End Region


#Region " Control Button Behaviours "

    Private Sub _Up_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _Up.Click

        ' The r0502 reply is read before and after the write; if the two are equal, the button
        ' darkens for 200 ms.
        Dim prepassthrough As String = _drop.Request("r0502")
        _drop.Request("w20010001")
        _drop.InvalidateSettings()
        If prepassthrough = _drop.Request("r0502") Then
            _Up.BackColor = Color.FromArgb(200, Color.Black)
            _Up.FlatAppearance.MouseOverBackColor = _Up.BackColor
            ' Refresh paints the dark colour right away, because Sleep then blocks the message
            ' loop and a normal invalidate would not be handled until after the colour is reset.
            _Up.Refresh()
            Thread.Sleep(200)
            _Up.BackColor = Color.Transparent
            _Up.FlatAppearance.MouseOverBackColor = _Up.BackColor
        End If

    End Sub


    ''' <summary>
    ''' Same flow as the Up button, with a different value written.
    ''' </summary>
    Private Sub _Dn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _Dn.Click

        Dim prepassthrough As String = _drop.Request("r0502")
        _drop.Request("w2001FFFF")
        _drop.InvalidateSettings()
        If prepassthrough = _drop.Request("r0502") Then
            _Dn.BackColor = Color.FromArgb(200, Color.Black)
            _Dn.FlatAppearance.MouseOverBackColor = _Dn.BackColor
            _Dn.Refresh()
            Thread.Sleep(200)
            _Dn.BackColor = Color.Transparent
            _Dn.FlatAppearance.MouseOverBackColor = _Dn.BackColor
        End If

    End Sub

#End Region


    Private Delegate Sub ResetSettingsDelegate()
    Public Sub ResetSettings()

        ' Reset Setting States
        Select Case Convert.ToUInt16(_drop.Request("r0103").Substring(5), 16)
            Case &HFFFF
                _RearLed = TriState.UseDefault
            Case 0, 4
                _RearLed = TriState.False
            Case 1, 5
                _RearLed = TriState.True
        End Select

        ' Lit only when the remaining text is exactly "0001".
        _FeatureLed = _drop.Request("r0100").Substring(5) = "0001"

        ' A full repaint is used because the rear and feature LED states are not drawn
        ' incrementally.
        Me.Invalidate()

    End Sub


    Private Sub _drop_SettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _drop.SettingsChanged

        If Not Me.IsHandleCreated Then
            Exit Sub
        End If

        ' Same handle guard and marshalling as the sample handler.
        Me.Invoke(New ResetSettingsDelegate(AddressOf ResetSettings))

    End Sub

End Class
