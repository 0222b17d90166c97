''' <summary>
''' Mirrors blocks of settings held on a SensorNetwork.SensorDrop in nested classes, one class per
''' block of registers. Each class's LoadSettings sends a read request beginning with "r", drops the
''' first five characters of the reply and parses the rest as four-digit hex fields into private
''' fields. SaveSettings turns the same fields back into uppercase four-digit hex after a "w"
''' command prefix and sends them. The properties only read and write those fields, so edits reach
''' the device only through SaveSettings, and values loaded earlier are lost if SaveSettings runs on
''' a fresh instance. The System.ComponentModel attributes group and default the properties for a
''' property grid.
''' </summary>
Public Class SensorSettings
    ''' <summary>
    ''' DefaultProperty makes DeviceAddress the property a PropertyGrid selects first.
    ''' </summary>
    <System.ComponentModel.DefaultProperty("DeviceAddress")> _
    Public Class Communications
        ''' <summary>
        ''' Field initializers give the values used before LoadSettings runs; the prefix default is
        ''' exactly what SaveSettings builds for device address 1.
        ''' </summary>
        Private _ComFlags As UInt16
        Private _BaudRate As UInt16 = 9600
        Private _Prefix As String = "003A3031"
        Private _Postfix As String = "0D0A"

        Private _BusIdle As UInt16 = 0
        Private _DeviceAddress As Int32 = 1

        ''' <summary>
        ''' The last four digits of the read request, 0006, match the six four-digit fields parsed
        ''' below, 24 hex characters in all.
        ''' </summary>
        Public Sub LoadSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' read serial port settings from drop
            Dim global_settings As String = drop.Request("r02000006").Substring(5)
            ' Layout after the five dropped characters: 0-3 flags, 4-7 baud rate, 8-15 prefix,
            ' 16-19 postfix, 20-23 bus idle. A baud rate of 9600 arrives as 2580.
            _ComFlags = Convert.ToUInt16(global_settings.Substring(0, 4), 16)
            _BaudRate = Convert.ToUInt16(global_settings.Substring(4, 4), 16)
            ' Prefix and postfix are kept as hex text, not parsed, so they are written back
            ' exactly as read unless edited.
            _Prefix = global_settings.Substring(8, 8)
            _Postfix = global_settings.Substring(16, 4)
            _BusIdle = Convert.ToUInt16(global_settings.Substring(20, 4), 16)

            ' read the device address setting from the drop
            _DeviceAddress = Convert.ToInt32(drop.Request("r0211").Substring(5, 4), 16)
        End Sub
        ''' <summary>
        ''' Writes the serial block first, rebuilding the prefix from DeviceAddress; an address of
        ''' zero or less leaves the prefix untouched.
        ''' </summary>
        Public Sub SaveSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' write serial port settings to the drop
            If _DeviceAddress > 0 Then
                ' join the device address and the prefix together
                Dim addr As String = _DeviceAddress.ToString("X2")
                ' The last two prefix bytes are the ASCII codes of the address's hex digits:
                ' address 1 gives "01", which becomes 30 and 31, so "003A3031"; address 26 gives
                ' "1A", so "003A3141". Only the first two characters of addr are used.
                _Prefix = _Prefix.Substring(0, 4) & Asc(addr(0)).ToString("X2") & Asc(addr(1)).ToString("X2")
            End If

            ' Fields go out in the same order LoadSettings reads them. PadLeft only lengthens
            ' short strings, so a postfix of "A" is sent as "000A", while a longer string is sent
            ' whole and shifts every later field.
            Dim cmd As String = "w0200" & _
                _ComFlags.ToString("X4") & _
                _BaudRate.ToString("X4") & _
                _Prefix.PadLeft(8, "0"c) & _
                _Postfix.PadLeft(4, "0"c) & _
                _BusIdle.ToString("X4")
            ' The 2000 passed as a second argument sets this write apart from the single-argument
            ' reads above.
            drop.Request(cmd, 2000)


        End Sub
        ''' <summary>
        ''' Property setters only change fields; nothing is sent to the drop until SaveSettings.
        ''' </summary>
        <System.ComponentModel.DefaultValue(GetType(UInt16), "0")> _
        Public Property Flags() As UInt16
            Get
                Return _ComFlags
            End Get
            Set(ByVal value As UInt16)
                _ComFlags = value
            End Set
        End Property
        <System.ComponentModel.Category("Bus")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "9600")> _
        Public Property BaudRate() As UInt16
            Get
                Return _BaudRate
            End Get
            Set(ByVal value As UInt16)
                _BaudRate = value
            End Set
        End Property
        <System.ComponentModel.Category("Bus")> _
        <System.ComponentModel.DefaultValue("003A3031")> _
        Public Property Prefix() As String
            Get
                Return _Prefix
            End Get
            Set(ByVal value As String)
                _Prefix = value
            End Set
        End Property
        <System.ComponentModel.Category("Bus")> _
        <System.ComponentModel.DefaultValue("0D0A")> _
        Public Property Postfix() As String
            Get
                Return _Postfix
            End Get
            Set(ByVal value As String)
                _Postfix = value
            End Set
        End Property
        <System.ComponentModel.Category("Bus")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "0")> _
        Public Property BusIdle() As UInt16
            Get
                Return _BusIdle
            End Get
            Set(ByVal value As UInt16)
                _BusIdle = value
            End Set
        End Property
        <System.ComponentModel.Category("Sensor")> _
        <System.ComponentModel.DefaultValue(1)> _
        Public Property DeviceAddress() As Int32
            Get
                Return _DeviceAddress
            End Get
            Set(ByVal value As Int32)
                _DeviceAddress = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds two 16-bit values read from and written to the block at 0301, parsed and written in
    ''' the same order.
    ''' </summary>
    Public Class Autoset
        Private _SetPointPercentage As UInt16
        Private _HysteresisMultiplier As UInt16

        Public Sub LoadSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' Two fields, matching the 0002 count in the request: characters 0-3 and 4-7 of the
            ' data.
            Dim config As String = drop.Request("r03010002").Substring(5)
            _SetPointPercentage = Convert.ToUInt16(config.Substring(0, 4), 16)
            _HysteresisMultiplier = Convert.ToUInt16(config.Substring(4, 4), 16)
        End Sub
        Public Sub SaveSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' Example: percentage 20 and multiplier 1 produce "w030100140001".
            Dim config As String = "w0301"
            config &= _SetPointPercentage.ToString("X4")
            config &= _HysteresisMultiplier.ToString("X4")
            drop.Request(config)
        End Sub
        <System.ComponentModel.Category("Autoset")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "20")> _
        Public Property SetPointPercentage() As UInt16
            Get
                Return _SetPointPercentage
            End Get
            Set(ByVal value As UInt16)
                _SetPointPercentage = value
            End Set
        End Property
        <System.ComponentModel.Category("Autoset")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "1")> _
        Public Property HysteresisMultiplier() As UInt16
            Get
                Return _HysteresisMultiplier
            End Get
            Set(ByVal value As UInt16)
                _HysteresisMultiplier = value
            End Set
        End Property
    End Class

    Public Class SensorOptions
        ''' <summary>
        ''' Underlying type is UInt16, so &amp;HFFFF fits and Convert.ToUInt16 in SaveSettings
        ''' returns the raw code.
        ''' </summary>
        Public Enum AUXModes As UInt16
            RemoteAutoset = &HFFFF
            Output_OFF = 0
            Output_ON = 1
            ActionAlert = 2
            Input = 16
        End Enum
        Private _AUXMode As AUXModes = AUXModes.RemoteAutoset

        Public Enum RearModes As UInt16
            OutputIndicator = &HFFFF
            Runtime_Off = 0
            Runtime_On = 1
            Manual_Off = 4
            Manual_On = 5
        End Enum
        Private _RearIndicatorMode As RearModes = RearModes.OutputIndicator

        ''' <summary>
        ''' Any code not matched by the If chains leaves the current mode unchanged, so an unknown
        ''' value keeps the previous or initial setting.
        ''' </summary>
        Public Sub LoadSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' read the volatile settings
            Dim options As String = drop.Request("r01020002").Substring(5)

            ' frst ushort starts as DX DX
            Dim u As UInt16 = Convert.ToUInt16(options.Substring(0, 4), 16)
            If u = &HFFFF Then
                _AUXMode = AUXModes.RemoteAutoset
            ElseIf u = 0 Then
                _AUXMode = AUXModes.Output_OFF
            ElseIf u = 1 Then
                _AUXMode = AUXModes.Output_ON
            ElseIf (u = 2 Or u = 3) Then
                ' Both 2 and 3 become ActionAlert, so the low bit is not kept: a device value of 3
                ' is saved back as 0002.
                _AUXMode = AUXModes.ActionAlert
            ElseIf (u = 16 Or u = 17) Then
                ' Likewise 16 and 17 both become Input and are saved back as 0010.
                _AUXMode = AUXModes.Input
            End If

            ' second DX DY
            u = Convert.ToUInt16(options.Substring(4, 4), 16)
            ' Codes 2 and 3 have no rear mode here and leave the field as it was.
            If u = &HFFFF Then
                _RearIndicatorMode = RearModes.OutputIndicator
            ElseIf u = 0 Then
                _RearIndicatorMode = RearModes.Runtime_Off
            ElseIf u = 1 Then
                _RearIndicatorMode = RearModes.Runtime_On
            ElseIf u = 4 Then
                _RearIndicatorMode = RearModes.Manual_Off
            ElseIf u = 5 Then
                _RearIndicatorMode = RearModes.Manual_On
            End If
        End Sub
        ''' <summary>
        ''' Writes both modes in one command to the register read by LoadSettings, e.g.
        ''' RemoteAutoset with OutputIndicator gives "w0102FFFFFFFF".
        ''' </summary>
        Public Sub SaveSettings(ByVal drop As SensorNetwork.SensorDrop)
            Dim w As String = "w0102"
            w &= Convert.ToUInt16(_AUXMode).ToString("X4")
            w &= Convert.ToUInt16(_RearIndicatorMode).ToString("X4")
            drop.Request(w)
        End Sub
        <System.ComponentModel.Category("Options")> _
         <System.ComponentModel.DefaultValue(GetType(AUXModes), "RemoteAutoset")> _
         Public Property AUXMode() As AUXModes
            Get
                Return _AUXMode
            End Get
            Set(ByVal value As AUXModes)
                _AUXMode = value
            End Set
        End Property
        <System.ComponentModel.Category("Options")> _
         <System.ComponentModel.DefaultValue(GetType(RearModes), "OutputIndicator")> _
        Public Property RearIndicatorMode() As RearModes
            Get
                Return _RearIndicatorMode
            End Get
            Set(ByVal value As RearModes)
                _RearIndicatorMode = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Reads and writes three settings held in separate registers, 0300, 0304 and 0305, one request
    ''' each.
    ''' </summary>
    Public Class Processing
        ''' <summary>
        ''' Each ResponseTimeOption value equals its microsecond count, and that number is what goes
        ''' to the device as hex, e.g. 125 as 007D.
        ''' </summary>
        Private _ResponseTime As ResponseTimeOption = ResponseTimeOption.Standard_125µs
        Public Enum ResponseTimeOption
            High_Speed_60µs = 60
            Standard_125µs = 125
            High_Resolution_450µs = 450
        End Enum

        Private _DetectMode As DetectModeEnum
        Public Enum DetectModeEnum
            DarkOn
            LightOn
        End Enum

        Private _ContrastTracking As Boolean

        Public Sub LoadSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' read the volatile settings
            Dim response_time As UInt16 = Convert.ToUInt16(drop.Request("r0300").Substring(5), 16)
            ' The whole reply after the first five characters is parsed as hex; a value other than
            ' 60, 125 or 450 keeps the current option.
            If response_time = 60 Then
                _ResponseTime = ResponseTimeOption.High_Speed_60µs
            ElseIf response_time = 125 Then
                _ResponseTime = ResponseTimeOption.Standard_125µs
            ElseIf response_time = 450 Then
                _ResponseTime = ResponseTimeOption.High_Resolution_450µs
            End If


            ' Detect mode codes 0 and 1 match the enum's declaration order, so SaveSettings writes
            ' back the same code.
            Dim detect_mode As UInt16 = Convert.ToUInt16(drop.Request("r0304").Substring(5), 16)
            If detect_mode = 0 Then
                _DetectMode = DetectModeEnum.DarkOn
            ElseIf detect_mode = 1 Then
                _DetectMode = DetectModeEnum.LightOn
            End If

            ' True only when the data is exactly "0001"; any other text, including lowercase or a
            ' different length, reads as False.
            _ContrastTracking = drop.Request("r0305").Substring(5) = "0001"
        End Sub
        ''' <summary>
        ''' Response time is written last and is the only write here with a second argument, -2000.
        ''' </summary>
        Public Sub SaveSettings(ByVal drop As SensorNetwork.SensorDrop)
            drop.Request("w0304" & Convert.ToUInt16(_DetectMode).ToString("X4"))
            ' IIf returns Object, so ToString is needed to join the chosen text to the command.
            drop.Request("w0305" & IIf(_ContrastTracking, "0001", "0000").ToString)
            drop.Request("w0300" & Convert.ToUInt16(_ResponseTime).ToString("X4"), -2000)
        End Sub
        <System.ComponentModel.Category("Processing")> _
        <System.ComponentModel.DefaultValue(GetType(ResponseTimeOption), "Standard_125µs")> _
        Public Property ResponseTime() As ResponseTimeOption
            Get
                Return _ResponseTime
            End Get
            Set(ByVal value As ResponseTimeOption)
                _ResponseTime = value
            End Set
        End Property
        <System.ComponentModel.Category("Processing")> _
        Public Property DetectMode() As DetectModeEnum
            Get
                Return _DetectMode
            End Get
            Set(ByVal value As DetectModeEnum)
                _DetectMode = value
            End Set
        End Property
        <System.ComponentModel.Category("Options")> _
        <System.ComponentModel.DefaultValue(False)> _
        Public Property ContrastTracking() As Boolean
            Get
                Return _ContrastTracking
            End Get
            Set(ByVal value As Boolean)
                _ContrastTracking = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reads a four-field conditioning and timer block at 0400 plus the output mode at 0306, and
    ''' writes them back in two commands.
    ''' </summary>
    Public Class PostProcessing
        Public Enum ConditioningOptionsEnum
            DefaultEdgeDelays
            LeadingEdgeDebounce
            TrailingEdgeDebounce
            BothEdgeDebounce
        End Enum

        Private _ConditioningOptions As ConditioningOptionsEnum
        Private _LeadingEdgeTimer As UInt16
        Private _TrailingEdgeTimer As UInt16
        Private _BlindTimer As UInt16

        Public Enum OutputModes
            Normal
            Inverted
        End Enum
        Private _OutputMode As OutputModes


        Public Sub LoadSettings(ByVal drop As SensorNetwork.SensorDrop)
            ' Layout after the five dropped characters: 0-3 conditioning, 4-7 leading edge timer,
            ' 8-11 trailing edge timer, 12-15 blind timer.
            Dim c As String = drop.Request("r04000004").Substring(5)

            Dim conditioning_options As UInt16 = Convert.ToUInt16(c.Substring(0, 4), 16)
            ' Codes 0 to 3 follow the enum's declaration order, so the enum's integer value is the
            ' code; other codes keep the current option.
            If conditioning_options = 0 Then
                _ConditioningOptions = ConditioningOptionsEnum.DefaultEdgeDelays
            ElseIf conditioning_options = 1 Then
                _ConditioningOptions = ConditioningOptionsEnum.LeadingEdgeDebounce
            ElseIf conditioning_options = 2 Then
                _ConditioningOptions = ConditioningOptionsEnum.TrailingEdgeDebounce
            ElseIf conditioning_options = 3 Then
                _ConditioningOptions = ConditioningOptionsEnum.BothEdgeDebounce
            End If

            ' Timers are stored as raw 16-bit counts and written back unchanged, e.g. 500 goes out
            ' as 01F4.
            _LeadingEdgeTimer = Convert.ToUInt16(c.Substring(4, 4), 16)
            _TrailingEdgeTimer = Convert.ToUInt16(c.Substring(8, 4), 16)
            _BlindTimer = Convert.ToUInt16(c.Substring(12, 4), 16)

            Dim u As UInt16 = Convert.ToUInt16(drop.Request("r0306").Substring(5))
            If u = 0 Then
                _OutputMode = OutputModes.Normal
            ElseIf u = 1 Then
                _OutputMode = OutputModes.Inverted
            End If

        End Sub
        ''' <summary>
        ''' The block write uses the same field order as LoadSettings, so a load then save sends
        ''' back what was read.
        ''' </summary>
        Public Sub SaveSettings(ByVal drop As SensorNetwork.SensorDrop)
            Dim w As String = "w0400"
            w &= Convert.ToUInt16(_ConditioningOptions).ToString("X4")
            w &= _LeadingEdgeTimer.ToString("X4")
            w &= _TrailingEdgeTimer.ToString("X4")
            w &= _BlindTimer.ToString("X4")
            drop.Request(w)

            ' Output mode goes to its own register, Normal as 0000 and Inverted as 0001.
            drop.Request("w0306" & Convert.ToUInt16(_OutputMode).ToString("X4"))
        End Sub
        <System.ComponentModel.Category("Post-Processing : Flags")> _
        <System.ComponentModel.DefaultValue(GetType(ConditioningOptionsEnum), "DefaultEdgeDelays")> _
        Public Property ConditioningOptions() As ConditioningOptionsEnum
            Get
                Return _ConditioningOptions
            End Get
            Set(ByVal value As ConditioningOptionsEnum)
                _ConditioningOptions = value
            End Set
        End Property
        <System.ComponentModel.Category("Post-Processing : Timers")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "0")> _
        Public Property LeadingEdgeTimer() As UInt16
            Get
                Return _LeadingEdgeTimer
            End Get
            Set(ByVal value As UInt16)
                _LeadingEdgeTimer = value
            End Set
        End Property
        <System.ComponentModel.Category("Post-Processing : Timers")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "0")> _
        Public Property TrailingEdgeTimer() As UInt16
            Get
                Return _TrailingEdgeTimer
            End Get
            Set(ByVal value As UInt16)
                _TrailingEdgeTimer = value
            End Set
        End Property
        <System.ComponentModel.Category("Post-Processing : Timers")> _
        <System.ComponentModel.DefaultValue(GetType(UInt16), "0")> _
        Public Property BlindTimer() As UInt16
            Get
                Return _BlindTimer
            End Get
            Set(ByVal value As UInt16)
                _BlindTimer = value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(GetType(OutputModes), "Normal")> _
        Public Property OutputMode() As OutputModes
            Get
                Return _OutputMode
            End Get
            Set(ByVal value As OutputModes)
                _OutputMode = value
            End Set
        End Property
    End Class


End Class
