' Main window that searches a sensor network, shows each found drop as a tiled panel, and swaps to
' a detail view (config panel plus graph) when one tile is clicked. A BackgroundWorker loops over
' the drops, polling each active one and resetting its bus when a poll throws. It reports through
' the shared fields _Error and _Rate, and a timer reads _Error to set the status label. Drops must
' not be rebuilt while the worker iterates them, so every search cancels the worker, waits for it
' to finish and starts it again afterwards. The Load and Save buttons move recipe XML files to and
' from the drops through request strings.
Imports System.Threading
Imports System.Math
Imports System.Drawing.Drawing2D

Public Class MainForm

    Private Const DEBUG_ENABLED As Boolean = False
#Region "members"


    Public WithEvents _SNet As SensorNetwork
    Dim _SensorConfigPanel As New SensorConfigPanel
    Private WithEvents _SensorGraph As New SensorGraph

    ''' <summary>
    ''' Average milliseconds per polling pass over the last 100 passes, or -1 after a failed poll;
    ''' written only by the worker.
    ''' </summary>
    Dim _Rate As Double
    Dim _Resets As Integer
    ''' <summary>
    ''' 1 while the latest polling pass had a failure, 0 after a clean pass; written by the worker
    ''' thread and read by Timer1_Tick on the UI thread.
    ''' </summary>
    Dim _Error As Integer

#End Region

#Region "startup,  logging"

    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only raises CancellationPending; the loop in DoWork notices it at its next pass.
        TheBackgroundWorker.CancelAsync()
    End Sub


    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' When the stored settings version differs from the running assembly, earlier user
            ' settings are carried forward once; any exception here is swallowed so startup
            ' continues.
            If My.Settings.SettingsVersion <> My.Application.Info.Version.ToString() Then
                'New version - tell the settings to upgrade
                My.Settings.Upgrade()

                'Update the version number
                My.Settings.SettingsVersion = My.Application.Info.Version.ToString()

                'Write the settings
                My.Settings.Save()

            End If
        Catch Ex As Exception
        End Try

        If My.Settings.DebugLog Then My.Application.Log.WriteEntry("Startup:" & Now.ToString)

        _SNet = New SensorNetwork


        With _SensorGraph
            .GraphDuration = My.Settings.DefaultGraphDuration
            .ShowDetect = True
            .Colors.ThesholdColor(0) = Drawing.Color.DarkRed
            .Colors.ThesholdColor(1) = Drawing.Color.DarkRed
            .Colors.ThesholdColor(2) = Drawing.Color.DarkGreen
            .Colors.ThesholdColor(3) = Drawing.Color.DarkGreen

            .Colors.DetectColor = Drawing.Color.DarkGreen
            .Colors.OutputColor = Drawing.Color.FromArgb(200, 0, 0)
        End With
    End Sub
#End Region

#Region "detection"


    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        SensorConnectForm.Reset()
        If My.Settings.AutoConnect Then
            ' Holding Shift while the window opens skips the automatic search, leaving the form
            ' empty until "Sensors..." is used.
            If (My.Computer.Keyboard.ShiftKeyDown) Then Exit Sub
            FindAndShowAllSensors()
        End If
    End Sub


    Private Sub DetectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetectButton.Click


        If (SensorConnectForm.ShowDialog() <> Windows.Forms.DialogResult.OK) Then Exit Sub
        ' Error state is cleared both before and after the search; the restarted worker sleeps 2
        ' seconds before polling, so the second clear lands before it can set _Error again.
        Me._Error = 0
        DebugLabel.Text = ""
        FindAndShowAllSensors()
        Me._Error = 0
        DebugLabel.Text = ""


    End Sub
    Sub FindAndShowAllSensors()
        ' DoWork enumerates _SNet.Drops, so it must be stopped before Search rebuilds the list.
        ' DoEvents is needed because the worker's completion is marshalled back to this UI thread,
        ' and a plain blocking wait would never see IsBusy turn false.
        TheBackgroundWorker.CancelAsync()
        While TheBackgroundWorker.IsBusy
            Application.DoEvents()
        End While

        Me.Cursor = Cursors.WaitCursor
        If My.Settings.DebugLog Then My.Application.Log.WriteEntry("Search Starting")
        Dim BusOption As SensorNetwork.BusOptions = SensorConnectForm.SelectedBusOptions
        Dim Unit As String = SensorConnectForm.SelectedUnitAddress
        ' Runs synchronously on the UI thread, hence the wait cursor.
        _SNet.Search(BusOption, Unit)

        If My.Settings.DebugLog Then My.Application.Log.WriteEntry("Search Complete")

        Me.Cursor = Cursors.Default

        ' With no drops found the tile view and worker still start, just over an empty list.
        If (_SNet.Drops.Count = 0) Then
            MessageBox.Show("No sensors detected.  Please check connections and communication parameters.  Click ""Sensors..."" to try again." _
                            , "AlraZo", MessageBoxButtons.OK)

        End If
        ShowAllSensors()
        TheBackgroundWorker.RunWorkerAsync()
    End Sub
#End Region

#Region "show one sensor / show all sensors"
    Private Sub MultiSensorPanel_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MultiSensorPanel.ControlRemoved
        Try
            ' Every control removed from the tile panel is disposed here, so Controls.Clear in
            ' ShowAllSensors also releases old SensorPanels; errors are ignored.
            e.Control.Dispose()
        Catch ex As Exception
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Leaves the detail view: detaches and removes the config panel and graph, rebuilds one tile
    ''' per drop, then reactivates every drop so the worker polls all of them again.
    ''' </summary>
    Private Sub ShowAllSensors()

        BackButton.Visible = False
        SaveButton.Visible = True
        LoadButton.Visible = True


        _SensorConfigPanel.NetworkDrop = Nothing
        If (Me.Controls.Contains(_SensorConfigPanel)) Then Me.Controls.Remove(_SensorConfigPanel)

        _SensorGraph.NetworkDrop = Nothing
        If (Me.Controls.Contains(_SensorGraph)) Then Me.Controls.Remove(_SensorGraph)


        'populate multisensor display
        MultiSensorPanel.SuspendLayout()
        MultiSensorPanel.Controls.Clear()
        MultiSensorPanel.Show()

        ' Repeats the whole set of tiles; the height calculation uses the same Drops.Count * copy
        ' product so tile sizes match the tile count.
        Dim copy As Integer = 1

        ' Margins of 10 pixels are taken off, and the xpc resource image supplies the tile aspect
        ' ratio.
        Dim PanelHeight As Integer = Me.GetPanelHeight(MultiSensorPanel.Size - New Size(10, 10), My.Resources.xpc.Size, _SNet.Drops.Count * copy)

        For c As Integer = 1 To copy
            For Each Drop As SensorNetwork.SensorDrop In _SNet.Drops
                Dim p As New SensorPanel
                p.Height = PanelHeight
                MultiSensorPanel.Controls.Add(p)

                p.NetworkDrop = Drop

                AddHandler p.Click, AddressOf SensorPanel_Select

            Next

        Next
        ' Layout stays suspended while tiles are added; the explicit PerformLayout then runs
        ' MultiSensorPanel_Layout once for the full set.
        MultiSensorPanel.ResumeLayout(False)
        MultiSensorPanel.PerformLayout()

        'resume requests for sensor for graph display
        For Each Drop As SensorNetwork.SensorDrop In _SNet.Drops
            Drop.Active = True
            Drop.InvalidateSettings()
        Next

    End Sub

    ''' <summary>
    ''' Opens the detail view for the clicked tile; sender must be a SensorPanel or the cast throws.
    ''' </summary>
    Private Sub SensorPanel_Select(ByVal sender As Object, ByVal e As System.EventArgs)
        'user has selected a sensor for more detailed view.


        '  display back button
        BackButton.Visible = True
        SaveButton.Visible = False
        LoadButton.Visible = False


        Dim Drop As SensorNetwork.SensorDrop = CType(sender, SensorPanel).NetworkDrop

        'set configuration panel
        Me.Controls.Add(_SensorConfigPanel)
        _SensorConfigPanel.NetworkDrop = Drop
        _SensorConfigPanel.PerformLayout()


        'set graph
        Me.Controls.Add(_SensorGraph)
        _SensorGraph.NetworkDrop = Drop
        Drop.InvalidateSettings()
        MultiSensorPanel.Hide()


        'stop refreshing of other sensors.
        For Each S As SensorPanel In MultiSensorPanel.Controls
            ' Tiles lose their drop so they stop refreshing while hidden.
            S.NetworkDrop = Nothing
        Next

        For Each xpcDrop As SensorNetwork.SensorDrop In _SNet.Drops
            ' Every drop is deactivated before the chosen one is reactivated; in the reverse order
            ' the chosen drop would end up inactive and never be polled.
            xpcDrop.Active = False
        Next

        'start refreshing requested sensor
        Drop.Active = True


        ' MultiSensorPanel is now hidden, so this layout pass positions the config panel and
        ' graph.
        Me.PerformLayout()

    End Sub

    Private Sub MainForm_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        If Not MultiSensorPanel.Visible Then
            'show configuration panel and device graph
            Dim r As Rectangle = Me.ClientRectangle
            r.Inflate(-10, -10)
            ' Example: an 800x600 client area gives r = (10,10,780,580), the config panel sits at
            ' (10,10) at its own size, and the graph fills from its right edge + 5 to x = 790,
            ' down to 590 minus the button height and 5.
            _SensorConfigPanel.Bounds = New Rectangle(r.X, r.Y, _SensorConfigPanel.Width, _SensorConfigPanel.Height)
            _SensorConfigPanel.Invalidate()

            _SensorGraph.Bounds = Rectangle.FromLTRB(_SensorConfigPanel.Right + 5, r.Top, r.Right, r.Bottom - DetectButton.Height - 5)
        End If
    End Sub

#End Region

#Region "backgroundworker"


    Private Sub TheBackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles TheBackgroundWorker.DoWork
        Dim Count As Integer = 0
        Dim Time As Date = Now
        ' Initial delay; cancellation is not checked until it ends.
        Thread.Sleep(2000)

        Do While Not TheBackgroundWorker.CancellationPending
            _Resets = 0
            For Each Drop As SensorNetwork.SensorDrop In _SNet.Drops


                ' Only active drops are polled, which is how the detail view limits polling to one
                ' sensor.
                If Not Drop.Active Then Continue For

                Try


                    Drop.RequestSample()


                Catch ex As Exception
                    _Resets += 1
                    _Error = 1
                    _Rate = -1

                    ' A failed drop's bus is reset and the pass continues with the next drop.
                    Drop.Bus.Reset()


                End Try

            Next

            If _Resets = 0 Then
                _Error = 0
            End If


            Count += 1
            ' Every 100 passes the rate is recomputed, e.g. 100 passes in 5000 ms gives _Rate =
            ' 50.
            If Count Mod 100 = 0 Then
                _Rate = (Now - Time).TotalMilliseconds / Count
                Time = Now
                Count = 0
            End If
            ' Count is 0 right after the rate reset, so this also fires on that pass; otherwise it
            ' fires every 10 passes.
            If Count Mod 10 = 0 Then
                My.Application.DoEvents()
            End If

        Loop

        ' The loop only exits on cancellation, so the result is always reported as cancelled.
        e.Cancel = True


    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Shows the warning while the worker's last pass had failures, otherwise the version.
        If (_Error > 0) Then
            DebugLabel.ForeColor = Color.Red
            DebugLabel.Text = "Warning: One or more sensors not communicating.  Click ""Sensors..."" to reconnect."

        Else
            DebugLabel.ForeColor = Color.Black
            DebugLabel.Text = "Version:" & My.Application.Info.Version.ToString()
        End If
        Timer1.Start()
    End Sub


#End Region

#Region "make panels resize nicely"
    Private Sub MainForm_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        ' Layout is held for the whole drag; ResumeLayout at the end then lays out the tiles once
        ' instead of at each step.
        Me.SuspendLayout()

    End Sub

    Private Sub MainForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Me.ResumeLayout()
    End Sub

    Private Sub MultiSensorPanel_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles MultiSensorPanel.Layout
        If Not MultiSensorPanel.Size.IsEmpty AndAlso MultiSensorPanel.HasChildren Then
            Dim ph As Integer = Me.GetPanelHeight(MultiSensorPanel.Size - New Size(10, 10), My.Resources.xpc.Size, MultiSensorPanel.Controls.Count)
            ' Tiles all share one height, so checking the first decides whether any need resizing.
            If (MultiSensorPanel.Controls(0).Height <> ph) Then
                For Each Ctrl As Control In MultiSensorPanel.Controls
                    If Ctrl.Height <> ph Then Ctrl.Height = ph
                Next
            End If

        End If
    End Sub
    ''' <summary>
    ''' Tries k = 1, 2, 3, ...: each tile gets width area.Width / ceil(count / k), and its height is
    ''' the smaller of that width scaled by the image aspect and area.Height / k. The first k whose
    ''' height falls below the previous one stops the search, and the previous height is returned
    ''' floored. Example: area 600x400, image 200x100, count 4: k=1 gives 75, k=2 gives 150, k=3
    ''' gives 133.3, so 150 is returned. With count 0 the width term is infinite and the result is
    ''' area.Height.
    ''' </summary>
    Private Function GetPanelHeight(ByVal area As Size, ByVal panelsize As Size, ByVal count As Integer) As Integer
        Dim h As Double
        Dim LastH As Double
        Dim ColCandidate As Integer

        ColCandidate = 1
        LastH = 0
        Do

            Dim w As Double = area.Width / CInt(Math.Ceiling(count / ColCandidate))

            h = Math.Min(panelsize.Height / panelsize.Width * w, area.Height / ColCandidate)

            If (h < LastH) Then
                Exit Do
            Else
                LastH = h
            End If

            ColCandidate += 1

        Loop

        Return CInt(Math.Floor(LastH))
    End Function

#End Region

#Region "buttons"

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click

        ShowAllSensors()
    End Sub

    Private Sub DemoInit()


        ' Sends a fixed request to drops with IDs 17, 11 or 12; other drops are left untouched.
        For Each d In _SNet.Drops
            Select Case d.ID
                Case 17
                    d.Request("w01020000")
                Case 11
                    d.Request("w01020001")
                Case 12
                    d.Request("w01020010")

            End Select
        Next
    End Sub
    Private Sub LoadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadButton.Click
        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialog.Filter = "xpc recipe files (*.recipe)|*.recipe|All files (*.*)|*.*"
        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            Dim doc As New Xml.XmlDocument
            ' External resources referenced by the file are not resolved.
            doc.XmlResolver = Nothing
            doc.Load(OpenFileDialog.FileName)
            Dim sensors As New Collections.Specialized.NameValueCollection
            For Each N As Xml.XmlNode In doc.DocumentElement.ChildNodes
                ' Each child of the root needs an id attribute and a recipe element, or this
                ' throws. A repeated id makes NameValueCollection join both recipes with a comma
                ' under that key.
                sensors.Add(N.Attributes("id").InnerText, N.Item("recipe").InnerText)
            Next

            For Each Drop As SensorNetwork.SensorDrop In _SNet.Drops
                Dim r As String = sensors(Drop.ID.ToString)
                ' Only recipes starting with "w1000" are sent. The drop is deactivated first so
                ' the worker skips it while it is written.
                If Not r Is Nothing AndAlso r.StartsWith("w1000") Then
                    Drop.Active = False
                    Drop.Request(r)


                End If
            Next
            Thread.Sleep(2000)
            ' After a pause, a full re-search rebuilds the view and reactivates the drops.
            FindAndShowAllSensors()
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Dim SaveFileDialog As New SaveFileDialog
        SaveFileDialog.Filter = "xpc recipe files (*.recipe)|*.recipe|All files (*.*)|*.*"
        If SaveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Using Writer As New Xml.XmlTextWriter(SaveFileDialog.FileName, System.Text.Encoding.UTF8)
                Writer.Formatting = Xml.Formatting.Indented
                Writer.WriteStartDocument()
                Writer.WriteStartElement("sensors")
                For Each Sensor As SensorNetwork.SensorDrop In _SNet.Drops
                    Writer.WriteStartElement("sensor")
                    Writer.WriteAttributeString("id", Sensor.ID.ToString)

                    ' Firmware text is taken from character 7 of the reply onward.
                    Writer.WriteAttributeString("firm", Sensor.Request("r00200002").Substring(7))
                    ' Characters from index 5 are parsed as hexadecimal and written in decimal,
                    ' e.g. "00FF" becomes 255.
                    Writer.WriteAttributeString("sn", Convert.ToInt32(Sensor.Request("r00240002").Substring(5), 16).ToString)


                    ' Every "r" in a read reply becomes "w", turning the saved values into write
                    ' requests that LoadButton_Click can send back.
                    Writer.WriteElementString("comm", Sensor.Request("r02000006").Replace("r", "w"))
                    Writer.WriteElementString("config", Sensor.Request("r01000004").Replace("r", "w"))
                    Writer.WriteElementString("recipe", Sensor.Request("r10000030").Replace("r", "w"))
                    Writer.WriteEndElement()

                Next

                Writer.WriteEndElement()
                Writer.WriteEndDocument()
            End Using
        End If
    End Sub

    Private Sub _SensorGraph_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _SensorGraph.DoubleClick
        Dim InputValue As String = InputBox("Graph duration in seconds:", "Graph Duration", _SensorGraph.GraphDuration.ToString)

        Try
            ' Text that is not a number, including the empty string InputBox returns on Cancel,
            ' makes CDbl throw; the catch then leaves the duration unchanged.
            My.Settings.DefaultGraphDuration = CDbl(InputValue)
            My.Settings.Save()
            _SensorGraph.GraphDuration = My.Settings.DefaultGraphDuration
        Catch ex As Exception

        End Try
    End Sub
    Private Sub HelpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpFileButton.Click
        Dim FileName As String = Application.StartupPath & "\AlraZo.pdf"

        ' Opens the PDF beside the executable with the shell's associated program; a missing file
        ' makes Process.Start throw, and that is not caught here.
        System.Diagnostics.Process.Start(FileName)

    End Sub

#End Region

End Class
