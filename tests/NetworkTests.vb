''' <summary>
''' Connect and search, polling, recipes and the debug log, over the sensor stand-in.
''' </summary>
Public Class NetworkTests

    ''' <summary>
    ''' The panels come out in ID order 1, 2, 5, and each panel's private _ID is the port name, " -
    ''' " and the ID, so the two lists must match position by position.
    ''' </summary>
    <Fact>
    Public Sub SensorsSearchShowsOnePanelPerSensor()
        WithMainForm(Sub(f)
                         Dim panels = f.MultiSensorPanel.Controls.OfType(Of SensorPanel)().ToList()
                         Assert.Equal({1, 2, 5}, panels.Select(Function(p) p.NetworkDrop.ID))
                         Assert.Equal({Port & " - 1", Port & " - 2", Port & " - 5"}, panels.Select(Function(p) CStr(Member(p, "_ID"))))
                     End Sub)
    End Sub

    <Fact>
    Public Sub AutoPortAndRangeFindEverySensorOnTheLine()
        Ui.Run(Sub()
                   ' Reset reads this saved default, so it is set before the dialog is built; with
                   ' AUTO the search may open buses on other serial ports as well as the test
                   ' port.
                   Global.AlraZo.My.MySettings.Default.DefaultPortName = "AUTO"
                   Dim dialog As New SensorConnectForm
                   dialog.Reset()
                   Dim net As New SensorNetwork
                   ' The range text asks the search to probe addresses 1 through 19, which covers
                   ' all three sensors the tests expect on the line.
                   net.Search(dialog.SelectedBusOptions, "AUTO: 1-19")
                   Try
                       ' Drops found on other ports are filtered out, so only the test port's
                       ' sensors are compared.
                       Assert.Equal({1, 2, 5}, net.Drops.Where(Function(d) d.Bus.PortName = Port).Select(Function(d) d.ID))
                   Finally
                       ' Close sits in Finally so a failed assertion still releases the serial bus
                       ' for the tests that follow.
                       Close(net)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub OneTypedAddressFindsOnlyThatSensor()
        Ui.Run(Sub()
                   Dim net = Search("2")
                   ' Closing before the assertion frees the port even when the check fails; Drops
                   ' can still be read afterwards.
                   Close(net)
                   Assert.Equal({2}, net.Drops.Select(Function(d) d.ID))
               End Sub)
    End Sub

    <Fact>
    Public Sub AddressWithNoSensorFindsNoneAndKeepsNoBus()
        Ui.Run(Sub()
                   Dim net = Search("7")
                   ' An address that does not answer leaves no drop, and the bus opened to probe
                   ' it is not kept in Buses either.
                   Assert.Empty(net.Drops)
                   Assert.Empty(net.Buses)
               End Sub)
    End Sub

    <Fact>
    Public Sub OverspeedSearchStillFindsEverySensor()
        Ui.Run(Sub()
                   Dim dialog As New SensorConnectForm
                   dialog.Reset()
                   ' The port is chosen explicitly here rather than left to AUTO, so Buses(0) is
                   ' the test port's bus.
                   dialog.PortNameComboBox.SelectedItem = Port
                   dialog.MaxRateCheckBox.Checked = True
                   Dim net As New SensorNetwork
                   net.Search(dialog.SelectedBusOptions, "AUTO: 1-19")
                   Try
                       Assert.Equal({1, 2, 5}, net.Drops.Select(Function(d) d.ID))
                       ' Bus options are held as strings, so the flag reads back as "True" rather
                       ' than as a Boolean.
                       Assert.Equal("True", net.Buses(0).BusOptions("UseFastBaudRate"))
                       ' Each sensor was sent the fast-baud command.
                       Assert.Equal(&H16, Register(net.Drops(0), "0221"))
                   Finally
                       Close(net)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub RescanThatCannotOpenItsBusKeepsTheWorkingOne()
        Ui.Run(Sub()
                   ' The first search gives a working bus and drop at address 1, and both later
                   ' searches reuse this network, so the test can check that Drops(0) survives
                   ' them.
                   Dim net = Search("1")
                   Try
                       ' No baud rate chosen: the new bus cannot open.
                       Dim dialog As New SensorConnectForm
                       dialog.Reset()
                       dialog.PortNameComboBox.SelectedItem = Port
                       dialog.BaudRateComboBox.SelectedIndex = -1
                       net.Search(dialog.SelectedBusOptions, "1")
                       ' A reply starting with F means Drops(0) still talks over the first bus
                       ' after the failed rescan.
                       Assert.StartsWith("F", net.Drops(0).Request("F"))
                       ' With overspeed it opens at the fast rate and fails on going back.
                       dialog.MaxRateCheckBox.Checked = True
                       ' This search fails at a different step from the one above, after the bus
                       ' has opened, and the working drop must survive it too.
                       net.Search(dialog.SelectedBusOptions, "1")
                       Assert.StartsWith("F", net.Drops(0).Request("F"))
                   Finally
                       Close(net)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub SensorWithACarriageReturnPostfixIsFoundWithThatPostfix()
        Ui.Run(Sub()
                   Dim first = Search("1")
                   ' The write switches sensor 1 to answering with the carriage-return postfix, so
                   ' the default options would no longer match its replies.
                   first.Drops(0).Request("w0204000D")
                   Close(first)
                   ' Options gives a fresh set of bus options in which only Postfix is changed.
                   Dim cr = Options()
                   cr("Postfix") = vbCr
                   Dim net As New SensorNetwork
                   Try
                       net.Search(cr, "1")
                       Assert.Equal({1}, net.Drops.Select(Function(d) d.ID))
                       ' A Signal between 1 and 4095 shows that replies are parsed with the CR
                       ' postfix, and not only detected.
                       Assert.InRange(net.Drops(0).RequestSample().Signal, 1.0, 4095.0)
                   Finally
                       Close(net)
                       ' Back to CR LF, answered or not.
                       Dim bus = SensorNetwork.SensorBus.Create(cr)
                       bus.Connect()
                       Try
                           Call New SensorNetwork.SensorDrop(bus, 1).Request("w02040D0A")
                       Catch ex As TimeoutException
                       End Try
                       bus.Disconnect()
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PolledSampleIsParsedAndAWriteFlagsChangedSettings()
        OnSensor("1", Sub(d)
                          Dim updated As BelterioSample = Nothing
                          Dim changed As Integer
                          AddHandler d.SampleUpdated, Sub(s, e) updated = e.Sample
                          AddHandler d.SettingsChanged, Sub(s, e) changed += 1
                          ' The counter is zeroed after the first sample, so only changes made by
                          ' the later write are counted.
                          d.RequestSample()
                          changed = 0
                          Dim sample = d.RequestSample()
                          ' SampleUpdated hands over the very object that RequestSample returns.
                          Assert.Same(sample, updated)
                          Assert.InRange(sample.Bargraph, 0, 10)
                          Assert.InRange(sample.Signal, 1.0, 4095.0)
                          Assert.Equal(0, changed)
                          ' A settings write makes the next sample's DeltaSettings true and raises
                          ' SettingsChanged exactly once.
                          d.Request("w01010001")
                          Assert.True(d.RequestSample().DeltaSettings)
                          Assert.Equal(1, changed)
                      End Sub)
    End Sub

    <Fact>
    Public Sub PollingSamplesEverySensorAndWarnsWhileOneIsSilent()
        WithMainForm(Sub(f)
                         Dim seen As New HashSet(Of Integer)
                         For Each d In CType(Member(f, "_SNet"), SensorNetwork).Drops
                             ' The ID is copied into a local so that each handler records its own
                             ' drop.
                             Dim id = d.ID
                             AddHandler d.SampleUpdated, Sub(s, e)
                                                             ' The handlers are raised by polling and may run off
                                                             ' the UI thread, so every access to the set is
                                                             ' locked.
                                                             SyncLock seen
                                                                 seen.Add(id)
                                                             End SyncLock
                                                         End Sub
                         Next
                         ' All three sensors must be sampled before the address change, so the
                         ' warning that follows comes from sensor 2 alone.
                         Assert.True(WaitFor(Function() seen.Count = 3))
                         ' Sensor 2 moves to address 7, so its drop stops answering.
                         Dim d2 = Drop(f, 2)
                         d2.Request("w02033037")
                         ' The 15000 ms wait gives polling time to notice the silent drop and put
                         ' up the warning.
                         Assert.True(WaitFor(Function() f.DebugLabel.Text.StartsWith("Warning"), 15000))
                         ' A temporary drop at address 7 on the same bus sends the write that
                         ' moves the sensor back to 2, after which the label returns to the
                         ' Version text.
                         Call New SensorNetwork.SensorDrop(d2.Bus, 7).Request("w02033032")
                         Assert.True(WaitFor(Function() f.DebugLabel.Text.StartsWith("Version"), 15000))
                     End Sub)
    End Sub

    <Fact>
    Public Sub SavedRecipeIsWrittenBackByLoad()
        WithMainForm(Sub(f)
                         ' A GUID file name in the temp folder keeps runs apart, and Answer is
                         ' called before the click so the modal Save As dialog gets this path.
                         Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".recipe")
                         Answer("Save As", path, "Save")
                         f.SaveButton.PerformClick()
                         ' The recipe file holds one sensor element per drop, carrying id, firm
                         ' and sn attributes.
                         Dim sensors = XDocument.Load(path).Root.Elements("sensor").ToList()
                         Assert.Equal({"1", "2", "5"}, sensors.Select(Function(s) s.Attribute("id").Value))
                         Dim first = sensors(0)
                         Assert.Equal("010203", first.Attribute("firm").Value)
                         Assert.Equal("123457", first.Attribute("sn").Value)
                         ' The comm element is a single write command that holds the whole
                         ' communications block, prefix included, as hex.
                         Assert.Equal("w0200" & "0000" & "2580" & "003A3031" & "0D0A" & "0000", first.Element("comm").Value)
                         Assert.StartsWith("w0100", first.Element("config").Value)
                         ' The recipe is a write starting at 1000 followed by 48 registers of four
                         ' hex digits, 192 zeros in all.
                         Assert.Equal("w1000" & New String("0"c, 48 * 4), first.Element("recipe").Value)

                         ' Register 1005 is changed before loading, so reading it back as 0 shows
                         ' that Load wrote the saved value.
                         Drop(f, 1).Request("w10050042")
                         Answer("Open", path, "Open")
                         f.LoadButton.PerformClick()
                         Assert.Equal(0, Register(Drop(f, 1), "1005"))
                         ' After Load the panels are rebuilt, and there are still three.
                         Assert.Equal(3, f.MultiSensorPanel.Controls.Count)
                         IO.File.Delete(path)
                     End Sub)
    End Sub

    ''' <summary>
    ''' Only TraceEvent messages are kept; Write and WriteLine do nothing, so Lines holds one entry
    ''' per logged event.
    ''' </summary>
    Private Class Entries
        Inherits TraceListener
        Public ReadOnly Lines As New List(Of String)
        Public Overrides Sub Write(ByVal message As String)
        End Sub
        Public Overrides Sub WriteLine(ByVal message As String)
        End Sub
        Public Overrides Sub TraceEvent(ByVal c As TraceEventCache, ByVal source As String, ByVal type As TraceEventType, ByVal id As Integer, ByVal message As String)
            Lines.Add(message)
        End Sub
    End Class

    <Fact>
    Public Sub DebugLogRecordsStartupSearchAndEachSensorFound()
        Dim log As New Entries
        Dim settings = Global.AlraZo.My.MySettings.Default
        ' My.Application is kept per thread: the log is the UI thread's, where the program runs.
        Ui.Run(Sub() Global.AlraZo.My.MyProject.Application.Log.TraceSource.Listeners.Add(log))
        ' DebugLog is set before the form starts, so startup and the automatic search are logged.
        settings.DebugLog = True
        Try
            ' The body is empty because startup and its search alone fill the log.
            WithMainForm(Sub(f)
                         End Sub)
        Finally
            ' Logging is turned off and the listener removed in Finally, so later tests neither
            ' log nor feed this list.
            settings.DebugLog = False
            Ui.Run(Sub() Global.AlraZo.My.MyProject.Application.Log.TraceSource.Listeners.Remove(log))
        End Try
        Assert.Contains(log.Lines, Function(l) l.StartsWith("Startup:"))
        Assert.Contains("Search Starting", log.Lines)
        Assert.Contains("Scanning:" & Port, log.Lines)
        ' Found devices are logged as the port and the ID joined by "-" with no spaces, unlike the
        ' panel's " - ".
        Assert.Contains("Device Found:" & Port & "-5", log.Lines)
        Assert.Contains("Search Complete", log.Lines)
    End Sub
End Class
