' Binds a sensor drop to a panel of labels, LED rectangles and setting buttons, and keeps the
' display in step with the drop's events. Assigning NetworkDrop passes the drop to the inner
' sensor panel and runs ResetSettings, which reads settings through hex request replies into the
' labels. Each SampleUpdated event feeds DisplaySample, which smooths the signal, updates the
' labels on the UI thread at a limited rate and fills only the LEDs whose state changed. Paint
' redraws all four LEDs from the cached states, and Layout recomputes their rectangles. Layout,
' Paint, DisplaySample and UpdateLabels all SyncLock Me around that shared drawing state.
Public Partial Class SensorConfigPanel
    Private Delegate Sub ResetSettingsDelegate()
    ''' <summary>
    ''' Declared WithEvents so the SampleUpdated and SettingsChanged handlers below follow whichever
    ''' drop is assigned, and stop firing when it is set to Nothing.
    ''' </summary>
    Private WithEvents _drop As SensorNetwork.SensorDrop ' underlying real sensor drop
    ''' <summary>
    ''' The setter passes the new drop to TheSensorPanel and then calls ResetSettings, which returns
    ''' at once when the value is Nothing.
    ''' </summary>
    Public Property NetworkDrop() As SensorNetwork.SensorDrop
        ' When the drop changes, link up panels to it.
        Get
            Return _drop
        End Get
        Set(ByVal value As SensorNetwork.SensorDrop)
            _drop = value
            Me.TheSensorPanel.NetworkDrop = _drop
            ResetSettings()
        End Set
    End Property

    Private WithEvents _IdentifyTimer As Timer ' timer to turn off identify mode

    Private WithEvents _UpdateTimer As Timer ' timer to refresh the sample display

    Public Sub New()
        InitializeComponent()
        ' Attached here so the LED rectangles are recomputed on every layout pass; until the first
        ' layout they are default, empty rectangles.
        AddHandler Me.Layout, AddressOf SensorConfigPanel_Layout
    End Sub

    ''' <summary>
    ''' Read from the drop in ResetSettings and used by UpdateLabels as the 100% reference for the
    ''' percentage label.
    ''' </summary>
    Private _SetPoint As Integer
    ' retrieves the current settings from the sensor drop and sets up the displays
    ' to show them.  It is assumed that the drop is connected at this point.
    Public Sub ResetSettings()
        Dim val As String
        Dim name As String
        Dim pair As String
        Dim n As UShort

        ' Without a drop there is nothing to query, so the labels keep their previous text.
        If _drop Is Nothing Then Return

        ' Replies carry their value after the first five characters; here four hex digits are
        ' parsed, so a value of 03E8 gives 1000, shown as "1000" by the D4 format.
        _SetPoint = Convert.ToInt16(_drop.Request("r0502").Substring(5, 4), 16)
        SetpointLabel.Text = _SetPoint.ToString("D4")

        ' get model from driver name string
        val = _drop.Request("r00260006").Substring(5)
        name = ""
        ' Each pair of hex digits becomes one character, so a reply value of 4142 builds the name
        ' "AB".
        While val.Length > 0
            pair = val.Substring(0, 2)
            name &= Chr(Convert.ToByte(pair, 16))
            val = val.Substring(2)
        End While
        ' Only names starting with "XPC" are shown; any other name blanks the model label.
        If name.StartsWith("XPC") Then
            ModelLabel.Text = "Model: " & name
        Else
            ModelLabel.Text = ""
        End If
        ' The memory number is parsed from hex and shown in decimal.
        MemLabel.Text = "MEM " & Convert.ToInt16(_drop.Request("r0101").Substring(5), 16)

        val = _drop.Request("r00200002").Substring(5)
        ' The firmware text takes three two-digit fields after the first two characters, so
        ' 00010203 shows as "Firm: 01.02.03".
        FirmLabel.Text = "Firm: " & val.Substring(2, 2) & "." & val.Substring(4, 2) & "." & val.Substring(6, 2)

        ' The serial is parsed as a hex Int32 and shown in decimal, so 00001F40 shows as "SN:
        ' 8000".
        SNLabel.Text = "SN: " & Convert.ToInt32(_drop.Request("r00240002").Substring(5), 16)

        ' This value picks the AUX LED's on colour; any value not listed leaves the current brush
        ' unchanged.
        n = Convert.ToUInt16(_drop.Request("r0102").Substring(5, 4), 16)
        If n = 0 OrElse n = 1 Then
            _AuxOnBrush = New SolidBrush(Color.FromArgb(200, 0, 0))
        ElseIf n = 2 OrElse n = 3 Then
            _AuxOnBrush = New SolidBrush(Color.DarkOrange)
        ElseIf n = 16 OrElse n = 17 OrElse n = 65535 Then
            _AuxOnBrush = New SolidBrush(Color.YellowGreen)
        End If

    End Sub

    ' Delegate type for threadsafe label manipulation
    Private Delegate Sub UpdateLabelsDelegate(ByVal s As Integer)

    ' Update the labels on the panel.
    Private Sub UpdateLabels(ByVal s As Integer)
        ' Runs on the UI thread through Invoke from DisplaySample, and shares the lock used for
        ' drawing and layout.
        SyncLock Me
            SignalLabel.Text = s.ToString("0000")
            ' VB's / operator is floating-point division, so with a set point of 1000 a signal of
            ' 1100 gives 0.1 * 100, shown as "10%".
            PctLabel.Text = ((s - _SetPoint) / _SetPoint * 100).ToString("f0") & "%"
        End SyncLock
    End Sub

    ''' <summary>
    ''' Smoothed signal, carried from one sample to the next.
    ''' </summary>
    Private _Signal As Double
    ''' <summary>
    ''' LED states last drawn; DisplaySample compares new samples against them, and Paint redraws
    ''' from them.
    ''' </summary>
    Private _Out1 As Boolean, _Out2 As Boolean, _AUX As Boolean, _Detect As Boolean
    Private _Out1Rect As Rectangle, _Out2Rect As Rectangle, _AuxRect As Rectangle, _DetectRect As Rectangle
    Private _OutOnBrush As New SolidBrush(Color.FromArgb(200, 0, 0))
    Private _OutOffBrush As New SolidBrush(Color.FromArgb(30, 0, 0))
    ''' <summary>
    ''' Starts as the same brush object as _OutOnBrush until ResetSettings assigns a colour for the
    ''' AUX mode.
    ''' </summary>
    Private _AuxOnBrush As SolidBrush = _OutOnBrush
    Private _DetectOnBrush As New SolidBrush(Color.DarkGreen)

    ' Place each LED just right of its right-aligned label.
    Private Sub SensorConfigPanel_Layout(ByVal sender As Object, ByVal e As LayoutEventArgs)
        SyncLock Me
            _Out1Rect = LedBeside(Out1Label)
            _Out2Rect = LedBeside(Out2Label)
            _AuxRect = LedBeside(AUXLabel)
            _DetectRect = LedBeside(DetectLabel)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The LED is a square inset 3 pixels from the label's height, so a label at Right 100, Top 10,
    ''' Height 20 gives a 14x14 square at (102, 13).
    ''' </summary>
    Private Shared Function LedBeside(ByVal l As Label) As Rectangle
        Return New Rectangle(l.Right + 2, l.Top + 3, l.Height - 6, l.Height - 6)
    End Function

    ' Display a sample on the panel.  Optimized to run fast (only redraw changes)
    ' since this is likely to be called at close to sample speed.
    Public Sub DisplaySample(ByVal s As BelterioSample)
        ' Static locals keep their values across calls; lastTime starts 100 ms in the past so the
        ' first sample passes the 50 ms check.
        Static lastSignal As Double = 0, lastTime As Date = Now.AddMilliseconds(-100)

        ' first update signal label
        Dim t As Double = s.Signal

        ' filter spurious updates up to 2 - MDS in automation mode puts garbage Packets out periodically
        If Math.Abs(t - _Signal) > 2 Then
            ' A jump of more than 2 is taken as is, while smaller moves are averaged 90/10, so 100
            ' followed by 101 gives 100.1, but 100 followed by 105 gives 105.
            _Signal = t
        Else
            ' otherwise just average
            _Signal = (_Signal * 0.9) + (t * 0.1)
        End If

        ' update the label if it differs by more than 0.5
        If Math.Abs(_Signal - lastSignal) > 0.5 Then
            ' The shown value only follows the smoothed signal once it has drifted more than 0.5
            ' from it, which stops the label flickering on small changes.
            lastSignal = _Signal
        End If

        ' update all the labels at a fixed interval of 50 ms
        If (Now - lastTime).TotalMilliseconds > 50 Then
            ' Invoke blocks until UpdateLabels has run on the UI thread, and CInt rounds the shown
            ' value to the nearest whole number.
            Me.Invoke(New UpdateLabelsDelegate(AddressOf UpdateLabels), CInt(lastSignal))
            lastTime = Now
        End If

        ' now update the graphic
        ' everything else is inside a graphic object since we draw to the screen...
        SyncLock Me
            ' Draws straight onto the control, outside Paint, and fills only the LEDs that
            ' changed; Paint restores the whole set when the control is repainted.
            Using x As Graphics = Me.CreateGraphics
                If _Out1 <> s.Output Then ' Draw output 1 if on or off
                    _Out1 = s.Output
                    If _Out1 Then
                        x.FillRectangle(_OutOnBrush, _Out1Rect)
                    Else
                        x.FillRectangle(_OutOffBrush, _Out1Rect)
                    End If
                End If
                If _Out2 <> s.Output2 Then ' Draw output 2 if on or off
                    _Out2 = s.Output2
                    If _Out2 Then
                        x.FillRectangle(_OutOnBrush, _Out2Rect)
                    Else
                        x.FillRectangle(_OutOffBrush, _Out2Rect)
                    End If
                End If
                If _AUX <> s.Aux Then ' Draw AUX if on or off
                    _AUX = s.Aux
                    If _AUX Then
                        x.FillRectangle(_AuxOnBrush, _AuxRect)
                    Else
                        x.FillRectangle(_OutOffBrush, _AuxRect)
                    End If
                End If
                If _Detect <> s.Detect Then ' Draw the Detect Led if on or off
                    _Detect = s.Detect
                    If _Detect Then
                        x.FillRectangle(_DetectOnBrush, _DetectRect)
                    Else
                        x.FillRectangle(_OutOffBrush, _DetectRect)
                    End If
                End If
            End Using
        End SyncLock

    End Sub

    Private Sub _drop_SampleUpdated(ByVal sender As Object, ByVal e As SensorNetwork.SensorDrop.SampleUpdatedEventArgs) Handles _drop.SampleUpdated
        ' DisplaySample needs the window handle for Invoke and CreateGraphics, so samples that
        ' arrive before it exists or after it is gone are dropped.
        If Not IsHandleCreated Then Return ' avoid exceptions on form close...

        DisplaySample(e.Sample)
    End Sub

    Private Sub _drop_SettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _drop.SettingsChanged
        If Not IsHandleCreated Then Return ' avoid exceptions on form close...

        ' ResetSettings sets label text, so it is moved to the UI thread when the event is raised
        ' on another thread.
        If InvokeRequired Then
            Invoke(New ResetSettingsDelegate(AddressOf ResetSettings))
        Else
            ResetSettings()
        End If
    End Sub

    Private Sub AutosetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutosetButton.Click
        ' The wait cursor stays up while the request blocks this handler, and the same pattern
        ' repeats in the four handlers below.
        Cursor = Cursors.WaitCursor
        _drop.Request("w2000FFFF")
        _drop.InvalidateSettings()
        Cursor = Cursors.Default
    End Sub

    Private Sub LOLSButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LOLSButton.Click
        Cursor = Cursors.WaitCursor
        _drop.Request("w20000003")
        _drop.InvalidateSettings()
        Cursor = Cursors.Default
    End Sub

    Private Sub LODSButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LODSButton.Click
        Cursor = Cursors.WaitCursor
        _drop.Request("w20000001")
        _drop.InvalidateSettings()
        Cursor = Cursors.Default
    End Sub

    Private Sub DOLSButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DOLSButton.Click
        Cursor = Cursors.WaitCursor
        _drop.Request("w20000002")
        _drop.InvalidateSettings()
        Cursor = Cursors.Default
    End Sub

    Private Sub DODSButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DODSButton.Click
        Cursor = Cursors.WaitCursor
        _drop.Request("w20000000")
        _drop.InvalidateSettings()
        Cursor = Cursors.Default
    End Sub

    Private Sub LockButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockButton.Click
        ' Reads the current value first and writes the opposite, so a reply value of 0001 leads to
        ' writing 0000, and anything else leads to writing 0001.
        _drop.Request("w0100" & IIf(_drop.Request("r0100").Substring(5) = "0001", "0000", "0001").ToString)
        _drop.InvalidateSettings()
    End Sub

    ''' <summary>
    ''' Redraws every LED from the cached states, so the display stays right after the control is
    ''' covered, resized or invalidated.
    ''' </summary>
    Private Sub SensorConfigPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        SyncLock Me
            With e.Graphics
                If _Out1 Then
                    .FillRectangle(_OutOnBrush, _Out1Rect)
                Else
                    .FillRectangle(_OutOffBrush, _Out1Rect)
                End If
                If _Out2 Then
                    .FillRectangle(_OutOnBrush, _Out2Rect)
                Else
                    .FillRectangle(_OutOffBrush, _Out2Rect)
                End If
                If _AUX Then
                    .FillRectangle(_AuxOnBrush, _AuxRect)
                Else
                    .FillRectangle(_OutOffBrush, _AuxRect)
                End If
                If _Detect Then
                    .FillRectangle(_DetectOnBrush, _DetectRect)
                Else
                    .FillRectangle(_OutOffBrush, _DetectRect)
                End If
            End With
        End SyncLock
    End Sub

    Private Sub CommunicationsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommunicationsButton.Click
        Dim s As New SensorSettings.Communications
        s.LoadSettings(_drop)
        CommOptionsForm.ShowDialog(s)
        ' Settings are written back only when the dialog closes with OK; on any other result the
        ' loaded copy is discarded.
        If CommOptionsForm.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The drop is made inactive before the new communication settings are saved, and then
            ' the sensor list is rebuilt through MainForm.
            _drop.Active = False
            s.SaveSettings(_drop)
            MainForm.FindAndShowAllSensors()
        End If
    End Sub

    Private Sub PostProcessingButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PostProcessingButton.Click
        Dim s As New SensorSettings.PostProcessing
        s.LoadSettings(_drop)
        PostProcessingOptionsForm.ShowDialog(s)
        If PostProcessingOptionsForm.DialogResult = Windows.Forms.DialogResult.OK Then
            s.SaveSettings(_drop)
            _drop.InvalidateSettings()
        End If
    End Sub

    Private Sub AutosetOptionsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AutosetOptionsButton.Click
        Dim s As New SensorSettings.Autoset
        s.LoadSettings(_drop)
        AutosetOptionsForm.ShowDialog(s)
        If AutosetOptionsForm.DialogResult = Windows.Forms.DialogResult.OK Then
            s.SaveSettings(_drop)
            _drop.InvalidateSettings()
        End If
    End Sub

    Private Sub ProcessingButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProcessingButton.Click
        Dim s As New SensorSettings.Processing
        s.LoadSettings(_drop)
        ProcessingOptionsForm.ShowDialog(s)
        If ProcessingOptionsForm.DialogResult = Windows.Forms.DialogResult.OK Then
            s.SaveSettings(_drop)
            _drop.InvalidateSettings()
        End If
    End Sub

    Private Sub MiscButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim s As New SensorSettings.SensorOptions
        s.LoadSettings(_drop)
        OptionsForm.ShowDialog(s)
        If OptionsForm.DialogResult = Windows.Forms.DialogResult.OK Then
            s.SaveSettings(_drop)
            _drop.InvalidateSettings()
        End If
    End Sub

    Private Sub AUXModeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AUXModeButton.Click
        AUXForm.StartPosition = FormStartPosition.Manual
        ' The point (0, -Height) relative to the button puts the dialog's bottom edge on the
        ' button's top edge.
        AUXForm.Location = AUXModeButton.PointToScreen(New Point(0, -AUXForm.Height))
        AUXForm.NetworkDrop = _drop
        AUXForm.ShowDialog(Me)
        AUXForm.NetworkDrop = Nothing ' avoid any danglers
    End Sub

    Private Sub MemoryButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemoryButton.Click
        ' Uses the same hex reply and parsing as the MEM label in ResetSettings.
        MemoryForm.MemoryID = Convert.ToInt16(_drop.Request("r0101").Substring(5), 16)
        MemoryForm.StartPosition = FormStartPosition.Manual
        MemoryForm.Location = MemoryButton.PointToScreen(Point.Empty)
        If MemoryForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The chosen ID is written as four hex digits, so 10 is sent as 000A.
            _drop.Request("w0101" & MemoryForm.MemoryID.ToString("X4"), -2000)
            _drop.InvalidateSettings()
        End If
    End Sub

End Class
