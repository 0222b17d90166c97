''' <summary>
''' The detail view's settings dialogs, each opened by its button as the config panel opens it,
''' on sensor 5.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Runs the test on the main window after the search has shown every sensor, then hands it the
    ''' form, the config panel from the form's private _SensorConfigPanel member, and sensor 5's
    ''' drop, in that order.
    ''' </summary>
    Private Shared Sub OnDetail(ByVal test As Action(Of MainForm, SensorConfigPanel, SensorNetwork.SensorDrop))
        WithMainForm(Sub(f)
                         Dim d = Drop(f, 5)
                         ' This clicks sensor 5's panel through its protected OnClick, as a user's
                         ' click would. Invoke can find OnClick because it looks among non-public
                         ' instance methods.
                         Invoke(f.MultiSensorPanel.Controls.OfType(Of SensorPanel)().First(Function(p) p.NetworkDrop Is d), "OnClick", EventArgs.Empty)
                         test(f, CType(Member(f, "_SensorConfigPanel"), SensorConfigPanel), d)
                     End Sub)
    End Sub

    <Fact>
    Public Sub CommunicationsSavesTheNewAddressAndTheSearchFindsItThere()
        OnDetail(Sub(f, c, d)
                     Dim shown As String = Nothing
                     ' The handler has to be set up before the button is clicked. The click shows
                     ' the dialog modally and returns only once the dialog closes, so the timer
                     ' finds the dialog while its message loop runs.
                     WhenShown(Of CommOptionsForm)(Sub(dialog)
                                                       shown = dialog.BaudRateComboBox.Text & " " & dialog.DeviceAddressUpDown.Value
                                                       dialog.DeviceAddressUpDown.Value = 3
                                                       dialog.OKButton.PerformClick()
                                                   End Sub)
                     c.CommunicationsButton.PerformClick()
                     ' Sensor 5 starts at 9600 baud (0x2580 in register 0x201) and at address 5.
                     Assert.Equal("9600 5", shown)
                     ' Writing address 3 into the prefix registers moves the sensor to 3 on the
                     ' line. The panels afterwards are for 1, 2 and 3, and none is for 5.
                     Assert.Equal({1, 2, 3}, f.MultiSensorPanel.Controls.OfType(Of SensorPanel)().Select(Function(p) p.NetworkDrop.ID))
                     ' Each test ends by putting back what it changed, for the tests after it.
                     ' Here the sensor is moved from address 3 back to 5, so later tests find it
                     ' at 5 again.
                     Dim back As New SensorSettings.Communications With {.DeviceAddress = 5}
                     back.SaveSettings(Drop(f, 3))
                 End Sub)
    End Sub

    <Fact>
    Public Sub AdvancedShowsTheSameSettingsInTheGridAndSavesThem()
        OnDetail(Sub(f, c, d)
                     Dim address As Integer
                     ' Button1 opens the grid dialog on top of the communications dialog. Both
                     ' handlers are waiting before the click, and each timer matches only its own
                     ' form type.
                     WhenShown(Of CommOptionsForm)(Sub(dialog) dialog.Button1.PerformClick())
                     WhenShown(Of OptionsForm)(Sub(dialog)
                                                   ' Setting BusIdle on the selected object is what a
                                                   ' grid edit does, so OK then saves 7 to the bus idle
                                                   ' register 0x205.
                                                   Dim s = CType(dialog.OptionsPropertyGrid.SelectedObject, SensorSettings.Communications)
                                                   address = s.DeviceAddress
                                                   s.BusIdle = 7
                                                   dialog.OKButton.PerformClick()
                                               End Sub)
                     c.CommunicationsButton.PerformClick()
                     Assert.Equal(5, address)
                     Dim d5 = Drop(f, 5)
                     Assert.Equal(7, Register(d5, "0205"))
                     ' Bus idle starts at zero on the line's sensors.
                     d5.Request("w02050000")
                 End Sub)
    End Sub

    <Fact>
    Public Sub ProcessingSavesOnOkAndCancelLeavesTheSensor()
        OnDetail(Sub(f, c, d)
                     Dim shown As String = Nothing
                     WhenShown(Of ProcessingOptionsForm)(Sub(dialog)
                                                             shown = dialog.ResponseTimeComboBox.Text
                                                             dialog.LORadioButton.Checked = True
                                                             dialog.ACTCheckBox.Checked = True
                                                             dialog.OKButton.PerformClick()
                                                         End Sub)
                     c.ProcessingButton.PerformClick()
                     ' Response time register 0x300 starts at 125 (0x7D), which the dialog shows
                     ' as 125µs - Standard.
                     Assert.Equal("125µs - Standard", shown)
                     ' LO and ACT are saved as 1 in registers 0x304 and 0x305. On the line's
                     ' sensors, 0x304 = 1 makes the sensor detect when the signal is above the
                     ' setpoint.
                     Assert.Equal({1, 1}, {Register(d, "0304"), Register(d, "0305")})
                     WhenShown(Of ProcessingOptionsForm)(Sub(dialog)
                                                             dialog.DORadioButton.Checked = True
                                                             dialog.Button2.PerformClick()
                                                         End Sub)
                     c.ProcessingButton.PerformClick()
                     ' Button2 closes without saving: the dark-operate choice is dropped, and
                     ' 0x304 still reads 1 from the first dialog.
                     Assert.Equal(1, Register(d, "0304"))
                     ' One write of two words sets both 0x304 and 0x305 back to 0, which is their
                     ' value before any write.
                     d.Request("w030400000000")
                 End Sub)
    End Sub

    <Fact>
    Public Sub PostProcessingSavesTheTimersAndInversion()
        OnDetail(Sub(f, c, d)
                     WhenShown(Of PostProcessingOptionsForm)(Sub(dialog)
                                                                 dialog.LENumericUpDown.Value = 100
                                                                 dialog.InvertCheckBox.Checked = True
                                                                 dialog.OKButton.PerformClick()
                                                             End Sub)
                     c.PostProcessingButton.PerformClick()
                     ' The LE timer of 100 lands in 0x401 and the inversion lands as 1 in 0x306.
                     ' The two writes after put both back to 0.
                     Assert.Equal({100, 1}, {Register(d, "0401"), Register(d, "0306")})
                     d.Request("w04010000")
                     d.Request("w03060000")
                 End Sub)
    End Sub

    <Fact>
    Public Sub AutosetOptionsShowAndSaveTheSetPointPercentage()
        OnDetail(Sub(f, c, d)
                     Dim shown As Decimal
                     WhenShown(Of AutosetOptionsForm)(Sub(dialog)
                                                          shown = dialog.SetPointUpDown.Value
                                                          dialog.SetPointUpDown.Value = 35
                                                          dialog.OKButton.PerformClick()
                                                      End Sub)
                     c.AutosetOptionsButton.PerformClick()
                     ' The dialog shows the autoset percentage from 0x301, which is 20 (0x14) at
                     ' the start. Setting 35 goes into the options at once through the
                     ' value-changed handler, and OK saves it.
                     Assert.Equal(20D, shown)
                     Assert.Equal(35, Register(d, "0301"))
                     ' 0x14 restores the starting 20 percent.
                     d.Request("w03010014")
                 End Sub)
    End Sub

    <Fact>
    Public Sub AuxModeShowsTheActiveModeAndAButtonSetsIt()
        OnDetail(Sub(f, c, d)
                     Dim shown As String = Nothing
                     WhenShown(Of AUXForm)(Sub(dialog)
                                               shown = dialog.ActiveModeLabel.Text
                                               dialog.PNPOnButton.PerformClick()
                                           End Sub)
                     c.AUXModeButton.PerformClick()
                     ' Register 0x102 starts at 0xFFFF, which the dialog shows as Remote Autoset.
                     ' The PNP On button then stores mode 1.
                     Assert.Equal("Active Mode: Remote Autoset", shown)
                     Assert.Equal(1, Register(d, "0102"))
                     d.Request("w0102FFFF")
                 End Sub)
    End Sub

    <Fact>
    Public Sub MemoryShowsTheSlotAndANewSlotShowsAsMem()
        OnDetail(Sub(f, c, d)
                     Dim shown As Short
                     WhenShown(Of MemoryForm)(Sub(dialog)
                                                  shown = dialog.MemoryID
                                                  dialog.MemoryID = 3
                                                  dialog.OKButton.PerformClick()
                                              End Sub)
                     c.MemoryButton.PerformClick()
                     ' The slot starts at 1 from register 0x101. Choosing 3 shows as MEM 3 on the
                     ' config panel, and the write after sets slot 1 back.
                     Assert.Equal(1S, shown)
                     Assert.Equal("MEM 3", c.MemLabel.Text)
                     d.Request("w01010001")
                 End Sub)
    End Sub

    <Fact>
    Public Sub MiscOptionsEditTheRearIndicatorMode()
        OnDetail(Sub(f, c, d)
                     WhenShown(Of OptionsForm)(Sub(dialog)
                                                   ' The misc options grid holds a
                                                   ' SensorSettings.SensorOptions object. Manual_On is
                                                   ' saved as 5 in register 0x103 and sets the sensor
                                                   ' panel's private rear LED state to TriState.True.
                                                   CType(dialog.OptionsPropertyGrid.SelectedObject, SensorSettings.SensorOptions).RearIndicatorMode = SensorSettings.SensorOptions.RearModes.Manual_On
                                                   dialog.OKButton.PerformClick()
                                               End Sub)
                     ' The button is hidden in the designer; its handler is what it would run.
                     Invoke(c, "MiscButton_Click", c.Button1, EventArgs.Empty)
                     Assert.Equal(5, Register(d, "0103"))
                     Assert.Equal(TriState.True, CType(Member(c.TheSensorPanel, "_RearLed"), TriState))
                     d.Request("w0103FFFF")
                 End Sub)
    End Sub
End Class

''' <summary>
''' SensorGage on a form of the test's, since the program places none.
''' </summary>
Public Class GageTests

    <Fact>
    Public Sub GageFollowsSamplesAndAClickReloadsTheSetpoint()
        Ui.Run(Sub()
                   ' Only address 2 is searched, and the gage sits on a form of its own.
                   Dim net = Search("2")
                   Dim form As New Form With {.ClientSize = New Size(220, 180)}
                   Try
                       Dim d = net.Drops(0)
                       Dim gage As New SensorGage(form, d)
                       form.Show()
                       Assert.StartsWith("F", CStr(gage.Tag))
                       ' Setpoint 1000 and bar scale 256 / 8: ten bar scales turn the needle 60 degrees.
                       Dim s = d.RequestSample()
                       ' Sensor 2's signal swings between 500 and 1500 around setpoint 1000, so
                       ' either clamp can apply. A signal of 500 gives -93.75, kept at -60, and
                       ' 1500 gives 93.75, kept at 90. Because the signal moves with time, this
                       ' holds only if the gage shows the very sample that RequestSample returned.
                       Assert.Equal(Math.Max(-60, Math.Min(90, (s.Signal - 1000) / 320 * 60)), gage.NeedleAngle, 6)
                       gage.DisplaySample(New BelterioSample(0, 0US, 1160))
                       ' 1160 is 160 above the setpoint, half of 320, so the needle turns 30
                       ' degrees.
                       Assert.Equal(30.0, gage.NeedleAngle, 6)
                       ' A click identifies the sensor and reads its setpoint again.
                       d.Request("w05020488")
                       Invoke(gage, "OnClick", EventArgs.Empty)
                       gage.DisplaySample(New BelterioSample(0, 0US, 1160))
                       ' With the setpoint written as 1160 (0x488) and reloaded by the click, the
                       ' same sample now sits on the setpoint, so the needle reads 0.
                       Assert.Equal(0.0, gage.NeedleAngle, 6)
                       ' 0x3E8 puts setpoint 1000 back.
                       d.Request("w050203E8")
                   Finally
                       form.Close()
                       ' Disconnects every bus the search opened.
                       Close(net)
                   End Try
               End Sub)
    End Sub
End Class
