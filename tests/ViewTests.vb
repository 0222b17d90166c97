''' <summary>
''' The sensor panels, the detail view and the graph, as MainForm joins them.
''' </summary>
Public Class ViewTests

    Private Shared Function Panel(ByVal f As MainForm, ByVal id As Integer) As SensorPanel
        ' First throws when no panel carries that ID.
        Return f.MultiSensorPanel.Controls.OfType(Of SensorPanel)().First(Function(p) p.NetworkDrop.ID = id)
    End Function

    ''' <summary>
    ''' Clicks a sensor's panel, which opens its detail view, and gives the view's config panel.
    ''' </summary>
    Private Shared Function Detail(ByVal f As MainForm, ByVal id As Integer) As SensorConfigPanel
        ' OnClick is reached through Invoke, and DoEvents lets the form swap to the detail view
        ' before _SensorConfigPanel is read.
        Invoke(Panel(f, id), "OnClick", EventArgs.Empty)
        Application.DoEvents()
        Return CType(Member(f, "_SensorConfigPanel"), SensorConfigPanel)
    End Function

    <Fact>
    Public Sub PanelsKeepTheImageAspectAndFollowTheWindowSize()
        WithMainForm(Sub(f)
                         Dim p = Panel(f, 1)
                         Dim xpc = Global.AlraZo.My.Resources.xpc.Size
                         ' The scale is the panel height over the xpc image height; the width must
                         ' match the scaled image width within one pixel of rounding.
                         Dim scale = p.Height / xpc.Height
                         Assert.InRange(p.Width, xpc.Width * scale - 1, xpc.Width * scale + 1)
                         ' The Up button's bounds are its image-space rectangle 28, 171, 24, 24
                         ' scaled by the same factor through RectangleMultiply.
                         Assert.Equal(p.RectangleMultiply(New Rectangle(28, 171, 24, 24), CSng(scale)), p._Up.Bounds)
                         Dim before = p.Height
                         f.Height -= 200
                         ' DoEvents lets the resize lay out the panels again before they are
                         ' measured.
                         Application.DoEvents()
                         Assert.True(p.Height < before)
                         Assert.InRange(p.Width, xpc.Width * p.Height / xpc.Height - 1, xpc.Width * p.Height / xpc.Height + 1)
                     End Sub)
    End Sub

    <Fact>
    Public Sub UpAndDownStepTheSetpoint()
        WithMainForm(Sub(f)
                         Dim p = Panel(f, 2)
                         ' Register 0502 holds the setpoint, which the detail view shows in
                         ' SetpointLabel.
                         Dim sp = Register(p.NetworkDrop, "0502")
                         p._Up.PerformClick()
                         Assert.Equal(sp + 1, Register(p.NetworkDrop, "0502"))
                         p._Dn.PerformClick()
                         p._Dn.PerformClick()
                         ' From sp + 1, two Down clicks give sp - 1; the last Up click puts the
                         ' setpoint back to sp.
                         Assert.Equal(sp - 1, Register(p.NetworkDrop, "0502"))
                         p._Up.PerformClick()
                     End Sub)
    End Sub

    <Fact>
    Public Sub DetailViewShowsTheSensorAndBackReturns()
        WithMainForm(Sub(f)
                         Dim d = Drop(f, 1)
                         Dim c = Detail(f, 1)
                         ' Opening the detail view hides the multi-sensor panel.
                         Assert.False(f.MultiSensorPanel.Visible)
                         ' The setpoint label shows the register as four digits, so 1000 reads
                         ' "1000" and 5 reads "0005".
                         Assert.Equal(Register(d, "0502").ToString("D4"), c.SetpointLabel.Text)
                         Assert.StartsWith("Model: XPC4W", c.ModelLabel.Text)
                         Assert.Equal("MEM 1", c.MemLabel.Text)
                         Assert.Equal("Firm: 01.02.03", c.FirmLabel.Text)
                         Assert.Equal("SN: 123457", c.SNLabel.Text)
                         Dim graph = CType(Member(f, "_SensorGraph"), SensorGraph)
                         ' The graph is bound to the chosen drop and added to the form only while
                         ' the detail view is open.
                         Assert.Same(d, graph.NetworkDrop)
                         Assert.True(f.Controls.Contains(graph))
                         ' Only the chosen sensor is polled; its samples reach the labels and graph.
                         Assert.True(WaitFor(Function() c.SignalLabel.Text <> "0000" AndAlso graph.Samples.Count > 3))
                         ' Sensor 2 is not Active while sensor 1 is in the detail view.
                         Assert.False(Drop(f, 2).Active)
                         f.BackButton.PerformClick()
                         Assert.True(f.MultiSensorPanel.Visible)
                         Assert.False(f.Controls.Contains(graph))
                     End Sub)
    End Sub

    <Fact>
    Public Sub DetailButtonsTeachAndLockTheSensor()
        WithMainForm(Sub(f)
                         Dim d = Drop(f, 5)
                         Dim c = Detail(f, 5)
                         c.LOLSButton.PerformClick()
                         ' LOLS writes 1 to register 0304 and DODS writes 0.
                         Assert.Equal(1, Register(d, "0304"))
                         c.DODSButton.PerformClick()
                         Assert.Equal(0, Register(d, "0304"))
                         ' AUTOSET teaches the signal as it is, which swings around the setpoint.
                         d.Request("w05020BB8")
                         c.AutosetButton.PerformClick()
                         Assert.NotEqual(3000, Register(d, "0502"))
                         ' Each Lock click toggles register 0100 between 1 and 0, and locking also
                         ' turns on the panel's feature LED.
                         c.LockButton.PerformClick()
                         Assert.Equal(1, Register(d, "0100"))
                         Assert.True(CBool(Member(c.TheSensorPanel, "_FeatureLed")))
                         c.LockButton.PerformClick()
                         Assert.Equal(0, Register(d, "0100"))
                         ' The setpoint goes back to 1000 (hex 03E8), the value the graph test
                         ' reads from sensor 1.
                         d.Request("w050203E8")
                     End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickSetsTheGraphDurationFromANumberOnly()
        Dim settings = Global.AlraZo.My.MySettings.Default
        WithMainForm(Sub(f)
                         Dim graph = CType(Member(f, "_SensorGraph"), SensorGraph)
                         ' Answer comes before the double-click so the modal input box opened by
                         ' OnDoubleClick is filled and confirmed.
                         Answer("Graph Duration", "2", "OK")
                         Invoke(graph, "OnDoubleClick", EventArgs.Empty)
                         Assert.Equal(2.0, graph.GraphDuration)
                         ' A valid number also becomes the saved default duration.
                         Assert.Equal(2.0, settings.DefaultGraphDuration)
                         Answer("Graph Duration", "two", "OK")
                         Invoke(graph, "OnDoubleClick", EventArgs.Empty)
                         ' Text that is not a number leaves the duration at 2.
                         Assert.Equal(2.0, graph.GraphDuration)
                     End Sub)
        ' The saved default goes back to 5 once the form has closed.
        settings.DefaultGraphDuration = 5
        settings.Save()
    End Sub
End Class

''' <summary>
''' The graph's own rules, on a graph placed on a form of the test's.
''' </summary>
Public Class GraphTests

    Private Shared Sub OnGraph(ByVal test As Action(Of SensorGraph))
        Ui.Run(Sub()
                   ' A bare 600 by 400 form with the graph filled across it tests the graph apart
                   ' from MainForm; the form is closed in Finally.
                   Dim form As New Form With {.ClientSize = New Size(600, 400)}
                   Dim graph As New SensorGraph With {.Dock = DockStyle.Fill}
                   form.Controls.Add(graph)
                   form.Show()
                   Try
                       test(graph)
                   Finally
                       form.Close()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ResetSettingsReadsThresholdsAndSetpointFromTheSensor()
        OnGraph(Sub(graph)
                    Dim net = Search("1")
                    Try
                        ' The drop is read only while the network is open, and ResetSettings takes
                        ' everything it needs in that call.
                        graph.NetworkDrop = net.Drops(0)
                        graph.ResetSettings()
                    Finally
                        Close(net)
                    End Try
                    ' Thresholds A and B as held; C and D at the setpoint 1000 ± 256 * 5 / 8.
                    Assert.Equal({&H44C, &H384, 1160, 840}, CType(Member(graph, "mThresholds"), Integer()))
                    Assert.Equal(480, CInt(Member(graph, "_MidScale")))
                End Sub)
    End Sub

    <Fact>
    Public Sub AddedSamplesArePlottedOnTheSignalStrip()
        OnGraph(Sub(graph)
                    graph.DrawMode = SensorGraph.DrawModes.Linear
                    ' Sample times are in microseconds, so 2500000 is 2.5 s; a signal of 2048 is
                    ' the middle of the scale.
                    graph.AddSample(New BelterioSample(0, 0US, 2048))
                    graph.AddSample(New BelterioSample(2500000, 0US, 2048))
                    Assert.Equal(2, graph.Samples.Count)
                    ' Half of a 5 s window along, level with the mid-scale setpoint.
                    Dim signal = CType(Member(graph, "mSignalRect"), Rectangle)
                    Dim image = CType(Member(graph, "mPlotImage"), Bitmap)
                    ' The line runs from 0 to 2.5 s at mid-height, so a quarter of the way across
                    ' the strip is on the line, drawn in white.
                    Dim pixel = image.GetPixel(signal.Left + signal.Width \ 4, CInt(signal.Bottom - 0.5 * signal.Height))
                    Assert.Equal(Color.White.ToArgb(), pixel.ToArgb())
                End Sub)
    End Sub

    <Fact>
    Public Sub ZoomClipsToTheSnapshotAndUndoRestores()
        OnGraph(Sub(graph)
                    ' 101 samples cover 0 to 10 s in steps of 0.1 s.
                    For t As Long = 0 To 10000000 Step 100000
                        graph.AddSample(New BelterioSample(t, 0US, 2048))
                    Next
                    ' Live, an offset means nothing: the window stays at the end of the data.
                    graph.Zoom(2000000, 2)
                    Assert.Equal(SensorGraph.ReplayOffsetValue.EndOfData, CType(graph.ReplayOffset, SensorGraph.ReplayOffsetValue))
                    graph.Paused = True
                    ' While paused, the offset is kept as given, 3 s, with a 1 s window.
                    graph.Zoom(3000000, 1)
                    Assert.Equal({3000000L, 1L}, {graph.ReplayOffset, CLng(graph.GraphDuration)})
                    ' Before the first sample is the start; a window reaching the last is the end.
                    graph.Zoom(-5, 1)
                    Assert.Equal(SensorGraph.ReplayOffsetValue.StartOfData, CType(graph.ReplayOffset, SensorGraph.ReplayOffsetValue))
                    ' A 9.5 s start plus 1 s reaches past the last sample at 10 s, so it snaps to
                    ' EndOfData.
                    graph.Zoom(9500000, 1)
                    Assert.Equal(SensorGraph.ReplayOffsetValue.EndOfData, CType(graph.ReplayOffset, SensorGraph.ReplayOffsetValue))
                    graph.ZoomUndo()
                    Assert.Equal(SensorGraph.ReplayOffsetValue.StartOfData, CType(graph.ReplayOffset, SensorGraph.ReplayOffsetValue))
                    ' A second undo goes back to the 3 s zoom and moves PlotStart with it.
                    graph.ZoomUndo()
                    Assert.Equal({3000000L, 1L}, {graph.ReplayOffset, CLng(graph.GraphDuration)})
                    Assert.Equal(3000000L, graph.PlotStart)
                    ' Live, an undo that changes nothing takes its own entry only.
                    graph.Zoom(4000000, 1)
                    graph.Paused = False
                    graph.ZoomUndo()
                    Assert.Equal(2, graph.ZoomUndoCount)
                    ' GraphReset clears all samples.
                    graph.GraphReset()
                    Assert.Equal(0, graph.Samples.Count)
                End Sub)
    End Sub

    <Fact>
    Public Sub LayoutGivesRoomOnlyToTheShownStrips()
        OnGraph(Sub(graph)
                    Dim rect = Function(name As String) CType(Member(graph, name), Rectangle)
                    Dim allSignal = rect("mSignalRect").Height
                    ' With every strip shown, the signal strip is four times the bargraph strip's
                    ' height, within 2 pixels of rounding.
                    Assert.InRange(allSignal, rect("mBargraphRect").Height * 4 - 2, rect("mBargraphRect").Height * 4 + 2)
                    graph.ShowBargraph = False
                    Application.DoEvents()
                    ' Hiding the bargraph gives its room to the other strips, so its height is 0
                    ' and the signal strip grows.
                    Assert.Equal(0, rect("mBargraphRect").Height)
                    Assert.True(rect("mSignalRect").Height > allSignal)
                    Assert.True(rect("mOutputRect").Top > rect("mSignalRect").Bottom)
                    ' The output strip sits below the signal strip and ends within 3 pixels of the
                    ' bottom of the plot area.
                    Assert.InRange(rect("mOutputRect").Bottom, rect("mPlotAreaRect").Bottom - 3, rect("mPlotAreaRect").Bottom)
                End Sub)
    End Sub
End Class
