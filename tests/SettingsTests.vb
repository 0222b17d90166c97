''' <summary>
''' Each SensorSettings class loaded from a sensor and saved to it, read back by a fresh load.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub CommunicationsMoveTheSensorToAnAddressWrittenIntoThePrefix()
        ' Address 5 is the sensor moved here, so the other sensors stay where they are.
        OnSensor("5", Sub(d)
                          Dim s As New SensorSettings.Communications
                          s.LoadSettings(d)
                          ' A fresh load gives 9600 baud and address 5.
                          Assert.Equal({9600, 5}, {CInt(s.BaudRate), s.DeviceAddress})
                          ' The prefix ends with the address as two hex digits written as ASCII
                          ' codes, so address 5 gives 30 35.
                          Assert.Equal("003A3035", s.Prefix)
                          ' Address 26 is "1A", sent as the ASCII codes 31 41.
                          s.DeviceAddress = 26
                          s.SaveSettings(d)
                          ' After the save the sensor answers only at 26, so a new drop on the
                          ' same bus reads it back, and the old drop d fails CheckStatus.
                          Dim moved As New SensorNetwork.SensorDrop(d.Bus, 26)
                          Dim back As New SensorSettings.Communications
                          back.LoadSettings(moved)
                          Assert.Equal("003A3141", back.Prefix)
                          Assert.Equal(26, back.DeviceAddress)
                          Assert.False(d.CheckStatus())
                          back.DeviceAddress = 5
                          ' Saving address 5 through the moved drop puts the sensor back where the
                          ' other tests expect it.
                          back.SaveSettings(moved)
                          Assert.True(d.CheckStatus())
                      End Sub)
    End Sub

    <Fact>
    Public Sub AutosetReadsBackWhatItSaved()
        OnSensor("1", Sub(d)
                          Dim s As New SensorSettings.Autoset
                          s.LoadSettings(d)
                          ' Both values are UShort, so the expected array uses US literals.
                          Assert.Equal({20US, 1US}, {s.SetPointPercentage, s.HysteresisMultiplier})
                          s.SetPointPercentage = 30
                          s.HysteresisMultiplier = 2
                          s.SaveSettings(d)
                          Dim back As New SensorSettings.Autoset
                          back.LoadSettings(d)
                          Assert.Equal({30US, 2US}, {back.SetPointPercentage, back.HysteresisMultiplier})
                          ' The raw write puts back the values read at the start, so later tests
                          ' find the sensor unchanged.
                          d.Request("w030100140001")
                      End Sub)
    End Sub

    <Fact>
    Public Sub ProcessingReadsBackWhatItSaved()
        OnSensor("1", Sub(d)
                          Dim s As New SensorSettings.Processing
                          s.LoadSettings(d)
                          ' Standard_125µs is the value a fresh sensor reports.
                          Assert.Equal(SensorSettings.Processing.ResponseTimeOption.Standard_125µs, s.ResponseTime)
                          s.ResponseTime = SensorSettings.Processing.ResponseTimeOption.High_Resolution_450µs
                          s.DetectMode = SensorSettings.Processing.DetectModeEnum.LightOn
                          s.ContrastTracking = True
                          s.SaveSettings(d)
                          Dim back As New SensorSettings.Processing
                          back.LoadSettings(d)
                          Assert.Equal(SensorSettings.Processing.ResponseTimeOption.High_Resolution_450µs, back.ResponseTime)
                          Assert.Equal(SensorSettings.Processing.DetectModeEnum.LightOn, back.DetectMode)
                          Assert.True(back.ContrastTracking)
                          ' These two raw writes undo the three processing changes for the tests
                          ' that follow.
                          d.Request("w0300007D")
                          d.Request("w030400000000")
                      End Sub)
    End Sub

    <Fact>
    Public Sub PostProcessingReadsBackWhatItSaved()
        OnSensor("1", Sub(d)
                          ' No LoadSettings call comes first, so the save writes every
                          ' post-processing field, and the ones set here are checked on a fresh
                          ' load.
                          Dim s As New SensorSettings.PostProcessing
                          s.ConditioningOptions = SensorSettings.PostProcessing.ConditioningOptionsEnum.BothEdgeDebounce
                          s.LeadingEdgeTimer = 10
                          s.TrailingEdgeTimer = 20
                          s.BlindTimer = 30
                          s.OutputMode = SensorSettings.PostProcessing.OutputModes.Inverted
                          s.SaveSettings(d)
                          Dim back As New SensorSettings.PostProcessing
                          back.LoadSettings(d)
                          Assert.Equal(SensorSettings.PostProcessing.ConditioningOptionsEnum.BothEdgeDebounce, back.ConditioningOptions)
                          Assert.Equal({10US, 20US, 30US}, {back.LeadingEdgeTimer, back.TrailingEdgeTimer, back.BlindTimer})
                          Assert.Equal(SensorSettings.PostProcessing.OutputModes.Inverted, back.OutputMode)
                          ' The raw writes reset the post-processing registers after the check.
                          d.Request("w04000000000000000000")
                          d.Request("w03060000")
                      End Sub)
    End Sub

    <Fact>
    Public Sub SensorOptionsSaveTheCodeOfTheModeRead()
        OnSensor("1", Sub(d)
                          Dim s As New SensorSettings.SensorOptions
                          ' AUX code 3 is read as ActionAlert, which is saved as 2.
                          d.Request("w010200030000")
                          s.LoadSettings(d)
                          Assert.Equal(SensorSettings.SensorOptions.AUXModes.ActionAlert, s.AUXMode)
                          s.RearIndicatorMode = SensorSettings.SensorOptions.RearModes.Manual_On
                          s.SaveSettings(d)
                          ' The reply repeats the read command and then gives the AUX and
                          ' rear-indicator codes, so one compare checks both saved codes.
                          Assert.Equal("r010200020005", d.Request("r01020002"))
                          d.Request("w0102FFFFFFFF")
                      End Sub)
    End Sub
End Class
