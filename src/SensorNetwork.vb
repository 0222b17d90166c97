' Finds sensor devices on serial ports and keeps one open bus per port where at least one device
' answered. SensorNetwork.Search builds a SensorBus from a BusOptions string map through
' SensorBus.Create and opens it. It can switch the devices to a faster baud rate, then asks the
' bus to probe a range of device IDs; each ID that passes a status check becomes a SensorDrop held
' by that bus. A SensorDrop sends every request through its bus with its own ID. SerialBus frames
' each message with an ID-based prefix and the configured line ending, checks replies for that
' prefix, and reads most settings only when Connect opens the port, so option changes wait for
' Reset.
Imports System.Collections.Specialized
Imports System.IO.Ports
Imports System.Text.RegularExpressions
Public Class SensorNetwork
    ''' <summary>
    ''' Open buses keyed by their PortName option; a port is stored only after a search on it found
    ''' at least one device.
    ''' </summary>
    Protected _buses As New Dictionary(Of String, SensorBus)

    Public ReadOnly Property Buses() As List(Of SensorBus)
        Get
            ' A new list is built on each call, so adding or removing items in it doesn't change
            ' the stored buses.
            Return _buses.Values.ToList
        End Get
    End Property

    Public ReadOnly Property Drops() As List(Of SensorDrop)
        'Return something that can add to nested list of drops
        Get
            ' Built afresh on each call from every stored bus's drops; the drop objects are shared
            ' with the buses, but this list is not.
            Dim m_Drops As New List(Of SensorDrop)
            Dim bus As SensorBus
            For Each bus In _buses.Values
                m_Drops.AddRange(bus.Drops)
            Next
            Return m_Drops
        End Get
    End Property

    ''' <summary>
    ''' Probes one port, or every port name the system reports when PortName is AUTO, and keeps the
    ''' bus if any device answers; uid is the ID query handed to the bus search. A port that fails
    ''' to open or to switch baud is skipped, and whatever bus held the port before is reopened.
    ''' </summary>
    Public Sub Search(ByVal opt As BusOptions, ByVal uid As String)
        If opt("PortName") = "AUTO" Then
            'Replace PortName option with every available COM port
            Dim portname As String
            For Each portname In IO.Ports.SerialPort.GetPortNames
                ' Each port gets its own copy, so setting PortName leaves the caller's options and
                ' the other ports' copies untouched.
                Dim op_new As New BusOptions(opt)
                op_new("PortName") = portname
                Search(op_new, uid)
            Next
            Exit Sub
        End If
        Dim bus As SensorBus, prev_bus As SensorBus = Nothing
        '-------------------------------------------
        If _buses.ContainsKey(opt("PortName")) Then
            'Disconnect previous connection. (important to handover baud)
            prev_bus = _buses(opt("PortName"))
            ' A serial port can be open only once, so the old bus closes before the new one opens;
            ' every path that doesn't replace it reconnects it.
            prev_bus.Disconnect()
        End If
        '-------------------------------------------
        Try
            ' Create throws for names that don't start with COM or /dev/, which lands in the Catch
            ' just like a port that fails to open.
            bus = SensorBus.Create(opt)
            bus.Connect()
            If My.Settings.DebugLog Then My.Application.Log.WriteEntry("Scanning:" & opt("PortName"))
        Catch e As Exception
            If My.Settings.DebugLog Then My.Application.Log.WriteEntry("Skipping:" & opt("PortName") & " Reason:" & e.ToString)
            If prev_bus IsNot Nothing Then prev_bus.Connect()
            Exit Sub
        End Try
        '-------------------------------------------
        If bus.BusOptions("UseFastBaudRate") = "True" Then
            ' Two-stage start: open at the normal rate, find devices and send each one the
            ' FastBaudCommand, then reopen at the fast rate for the search that follows. The bus
            ' holds the very options object it was created from, so flipping UseFastBaudRate
            ' (stored as the text "False" or "True") is seen by the holder of that object while
            ' this runs.
            Try
                'Use the Fast Baud Rate to initiate Bus
                bus.BusOptions("UseFastBaudRate") = False
                bus.Reset()
                bus.Search(uid)
                '-------------------------------------------
                For Each drop In bus.Drops
                    drop.Request(bus.BusOptions("FastBaudCommand"))
                Next
                ' Drops found at the normal rate are discarded; the search below rebuilds the list
                ' at the fast rate, so a device that didn't switch is not kept.
                bus.Drops.Clear()
                '-------------------------------------------
                bus.BusOptions("UseFastBaudRate") = True
                bus.Reset()
                '-------------------------------------------
            Catch e As Exception
                ' A device that does not take the fast baud skips this port, as a port that fails
                ' to open does.
                bus.Disconnect()
                If prev_bus IsNot Nothing Then prev_bus.Connect()
                Exit Sub
            End Try
        End If
        bus.Search(uid)
        ' Found devices replace any earlier bus for this port, which stays closed; an empty result
        ' reopens the earlier bus instead.
        If bus.Drops.Count > 0 Then
            'Valid bus of devices found
            _buses(bus.BusOptions("PortName")) = bus
        Else
            'No valid devices found in this bus. disconnect
            bus.Disconnect()
            If prev_bus IsNot Nothing Then
                prev_bus.Connect()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Base for a transport that addresses devices by integer ID. Search appends to the live Drops
    ''' list, so SensorNetwork clears it between searches.
    ''' </summary>
    MustInherit Class SensorBus
        'Instance Variables
        Protected _drops As New List(Of SensorDrop)
        Protected _options As BusOptions
        Protected _timeout As Int32

        MustOverride Sub Connect()
        ''' <summary>
        ''' idle above zero waits that many milliseconds after the reply, below zero waits its
        ''' magnitude and then redoes the fast-baud switch, and zero does neither.
        ''' </summary>
        Protected Friend MustOverride Function Request(ByVal id As Int32, ByVal message As String, ByVal idle As Integer) As String
        Protected Friend MustOverride Function RequestSample(ByVal id As Int32) As BelterioSample
        MustOverride Sub Disconnect()
        MustOverride Sub Reset()
        'Methods
        MustOverride Sub Search(ByVal query As String)
        'Properties


        'Dynamic Properties
        Public MustOverride ReadOnly Property PortName() As String
        Public MustOverride Property ReadTimeout() As Int32

        Public ReadOnly Property BusOptions() As BusOptions
            Get
                Return _options
            End Get
        End Property

        Public ReadOnly Property Drops() As List(Of SensorDrop)
            Get
                ' The bus's own list, not a copy; SensorNetwork clears it through this property.
                Return _drops
            End Get
        End Property

        Protected Friend Function Request(ByVal id As Int32, ByVal message As String) As String
            Return Request(id, message, 0)
            '-------------------------------------------
        End Function

        ''' <summary>
        ''' Only names starting with "COM", or "/dev/" as serial ports are named under Mono, are
        ''' supported. Anything else throws, and Search treats that as a port to skip.
        ''' </summary>
        Public Shared Function Create(ByVal options As BusOptions) As SensorBus
            ' For example COM3 or /dev/ttyUSB0 gives a SerialBus; any other name throws.
            If options("PortName").StartsWith("COM") OrElse options("PortName").StartsWith("/dev/") Then
                Return New SerialBus(options)
                '-------------------------------------------
            Else
                Throw New NotSupportedException(options("PortName") & " is not supported")
            End If
            '-------------------------------------------
        End Function
    End Class
    Public Class BusOptions
        Inherits StringDictionary
        '-------------------------------------------
        Public Sub New()
        End Sub
        '-------------------------------------------
        Public Sub New(ByVal opt As BusOptions)
            ' StringDictionary stores keys in lower case but looks them up ignoring case, so the
            ' copy answers to the same names; the values are strings, so later edits to either
            ' dictionary don't reach the other.
            Dim s As String
            For Each s In opt.Keys
                Add(s, opt(s))
            Next
            '-------------------------------------------
        End Sub
    End Class
    ''' <summary>
    ''' Owns one serial port; every open, close, write and read happens inside _PortLock, so
    ''' concurrent Request and RequestSample calls can't pair a command with another caller's reply.
    ''' </summary>
    Private Class SerialBus
        Inherits SensorBus

        'Instance Variables
        Protected WithEvents _Port As SerialPort
        Protected _PortLock As New Object
        Protected _Prefix As String

        ''' <summary>
        ''' Started when the bus is created, so sample timestamps count from that moment.
        ''' </summary>
        Protected TheStopwatch As Stopwatch = Stopwatch.StartNew

        'Constructor
        Public Sub New(ByVal options As BusOptions)
            _options = options
            ' Connect overwrites the port name and baud rate from the options before each open.
            _Port = New SerialPort("COM1", 9600, Parity.None, 8, StopBits.One)
        End Sub


        'Methods
        Private Function GetPrefix(ByVal id As Int32) As String
            ' Replaces ## in the Prefix option with the ID as upper-case hex of at least two
            ' digits, e.g. prefix "@##" with ID 10 gives "@0A" and ID 256 gives "@100"; a prefix
            ' without ## is used unchanged.
            Return _Prefix.Replace("##", id.ToString("X2"))
            '-------------------------------------------
        End Function

        Public Overrides Sub Connect()
            SyncLock _PortLock
                ' Settings are applied only while the port is closed, so an open bus ignores
                ' option changes until Reset.
                If Not _Port.IsOpen Then
                    _Port.PortName = _options("PortName")
                    _Prefix = _options("Prefix")
                    _Port.NewLine = _options("Postfix")
                    '-------------------------------------------
                    'Setup baud based on mode
                    If _options("UseFastBaudRate") = "True" Then
                        _Port.BaudRate = Convert.ToInt32(_options("FastBaudRate"))
                    Else
                        _Port.BaudRate = Convert.ToInt32(_options("BaudRate"))
                    End If
                    If _options.ContainsKey("ReadTimeout") Then
                        ReadTimeout = Convert.ToInt32(_options("ReadTimeout"))
                    Else
                        ReadTimeout = 5000
                    End If
                    ' Bytes received before the open are dropped so the first ReadLine sees only
                    ' replies to this bus's own writes.
                    _Port.Open()
                    _Port.DiscardInBuffer()
                End If
            End SyncLock
        End Sub

        Public Overrides Sub Disconnect()
            SyncLock _PortLock
                If _Port.IsOpen Then
                    _Port.Close()
                End If
            End SyncLock
        End Sub

        Public Overrides Sub Reset()
            Disconnect()
            Connect()
        End Sub

        ''' <summary>
        ''' With ## in Prefix, "AUTO" probes IDs 1 to 247, "AUTO:3-10" becomes "3-10" once AUTO and
        ''' colons are removed and probes 3 to 10, and "5" probes only ID 5. Without ##, only ID 0
        ''' is probed. A query that is neither a number nor one of these AUTO forms makes Convert
        ''' throw out of this method.
        ''' </summary>
        Public Overrides Sub Search(ByVal query As String)
            Dim query_start As Integer = 1
            Dim query_end As Integer = 247
            If _options("Prefix").Contains("##") Then
                'topbus. Allow ID query
                If query.StartsWith("AUTO") Then
                    query = query.Remove(0, 4).Replace(":", "")
                    If query.Contains("-") Then
                        Dim id_query As String()
                        id_query = query.Split("-"c)
                        query_start = Convert.ToInt32(id_query(0))
                        query_end = Convert.ToInt32(id_query(1))
                    End If
                Else
                    query_start = Convert.ToInt16(query)
                    query_end = query_start
                End If
            Else
                'its a bottom bus. only run once.
                query_start = 0
                query_end = 0
            End If
            Dim old_timeout As Integer = ReadTimeout
            ' When set, DetectTimeout replaces the read timeout for the scan only, and the earlier
            ' timeout is restored afterwards; through the setter, 0 or less becomes 5000.
            If _options("DetectTimeout") IsNot Nothing Then
                ReadTimeout = Convert.ToInt32(_options("DetectTimeout"))
            End If
            For id As Integer = query_start To query_end
                ' Any failure for one ID, such as a read timeout, just skips that ID so the scan
                ' goes on.
                Try
                    Dim s As New SensorDrop(Me, id)
                    If s.CheckStatus Then
                        _drops.Add(s)
                        If My.Settings.DebugLog Then
                            My.Application.Log.WriteEntry("Device Found:" & s.Bus.PortName & "-" & s.ID)
                        End If
                    End If
                Catch e As Exception
                End Try
            Next
            ReadTimeout = old_timeout
        End Sub

        'Properties


        'Dynamic Properties
        Public Overrides ReadOnly Property PortName() As String
            Get
                Return _Port.PortName
            End Get
        End Property

        Public Overrides Property ReadTimeout() As Int32
            Get
                Return _Port.ReadTimeout
            End Get
            Set(ByVal value As Int32)
                SyncLock _PortLock
                    ' Zero or negative values become 5000 ms, so ReadLine always has a finite
                    ' positive wait.
                    If value <= 0 Then
                        _Port.ReadTimeout = 5000
                    Else
                        _Port.ReadTimeout = value
                    End If
                End SyncLock
            End Set
        End Property

        '-------------------------------------------


        '-------------------------------------------
        Protected Friend Overrides Function Request(ByVal id As Int32, ByVal message As String, ByVal idle As Integer) As String
            Dim pre = GetPrefix(id)
            Dim r_str As String = ""
            SyncLock _PortLock
                ' NewLine is reloaded from the options on each call, so a Postfix change applies
                ' without reopening, unlike the baud rate.
                _Port.NewLine = _options("Postfix")
                _Port.WriteLine(pre & message)
                r_str = _Port.ReadLine()
                ' After the wait, in fast-baud mode the FastBaudCommand is resent at the normal
                ' rate and its reply read and ignored, then the port is reopened fast, as
                ' SensorNetwork.Search does. Reset takes _PortLock again, which works because a
                ' SyncLock can be re-entered by the thread that holds it.
                If idle < 0 Then
                    System.Threading.Thread.Sleep(-idle)
                    ' Reset Baudrate to normal
                    If _options("UseFastBaudRate") = "True" Then
                        BusOptions("UseFastBaudRate") = False
                        Reset()
                        _Port.WriteLine(pre & BusOptions("FastBaudCommand"))
                        _Port.ReadLine()
                        BusOptions("UseFastBaudRate") = True
                        Reset()
                    End If
                End If
                ' The sleep happens while the lock is held, so every other request on this bus
                ' waits as well.
                If idle > 0 Then
                    System.Threading.Thread.Sleep(idle)
                    ' Add idle to prevent timeouts on the micro.
                End If
            End SyncLock
            ' For example, with prefix "@0A" a reply "@0AF1234" returns "F1234"; a reply carrying
            ' another ID's prefix or a garbled line throws, which CheckStatus turns into False.
            If r_str.StartsWith(pre) Then
                'Only return post-pre bit of serial result. check to ensure pre.
                Return r_str.Remove(0, pre.Length)
            Else
                Throw New ApplicationException("Invalid Message Received:" & r_str)
            End If
        End Function

        Protected Friend Overrides Function RequestSample(ByVal id As Int32) As BelterioSample
            ' Static, so the pattern is built once per bus instance rather than on every call.
            Static mRegex As New Regex("r00D0[0-9A-F]{8}")
            Dim pre = GetPrefix(id)
            Dim r_str As String = ""
            Dim timestamp As Long
            SyncLock _PortLock
                _Port.WriteLine(pre & "r00D00002")
                ' Taken between the write and the read. Stopwatch ticks become
                ' BelterioSample.TimeStampPerSecond units through floating-point division, and the
                ' result is rounded into a Long.
                timestamp = TheStopwatch.ElapsedTicks / Stopwatch.Frequency * BelterioSample.TimeStampPerSecond
                ' http://bytes.com/topic/c-sharp/answers/150431-high-performance-timing-built-c-get-time-microseconds-1-10-usec-resolution#post588678
                r_str = _Port.ReadLine()
            End SyncLock
            ' The line must begin with this device's prefix and the sample's register.
            If r_str.StartsWith(pre & "r00D0") AndAlso mRegex.IsMatch(r_str) Then
                ' The sample receives the line without the prefix, so its text starts with r00D0.
                Return New BelterioSample(timestamp, r_str.Substring(pre.Length))
            Else
                Throw New ApplicationException("Invalid Message Received:" & r_str)
            End If
        End Function

        '-------------------------------------------


    End Class
    ''' <summary>
    ''' One device on a bus, known by its ID; all its traffic goes through the bus, which adds the
    ''' prefix and holds the lock.
    ''' </summary>
    Public Class SensorDrop
        '-------------------------------------------
        Protected _bus As SensorBus
        Protected _id As Int32
        ''' <summary>
        ''' Lets outside code tell listeners to reload settings without taking a sample.
        ''' </summary>
        Public Sub InvalidateSettings()
            RaiseEvent SettingsChanged(Me, EventArgs.Empty)
        End Sub

        '-------------------------------------------
        Public Event SampleUpdated(ByVal sender As Object, ByVal e As SampleUpdatedEventArgs)
        Public Event SettingsChanged(ByVal sender As Object, ByVal e As EventArgs)

        '-------------------------------------------

        Private _active As Boolean

        '-------------------------------------------

        '---------------------------------------
        Public ReadOnly Property Bus() As SensorBus
            Get
                Return _bus
            End Get
        End Property

        Public ReadOnly Property ID() As Int32
            Get
                Return _id
            End Get
        End Property
        Public Property Active() As Boolean
            Get
                Return _active
            End Get
            Set(ByVal value As Boolean)
                _active = value
            End Set
        End Property
        Public Function Request(ByVal message As String, ByVal idle As Integer) As String
            Return _bus.Request(_id, message, idle)
        End Function
        Public Function Request(ByVal message As String) As String
            Return _bus.Request(_id, message)
        End Function
        Public Function RequestSample() As BelterioSample
            ' Will raise settings change and sample events.
            Dim s As BelterioSample = _bus.RequestSample(_id)
            ' SettingsChanged is raised before SampleUpdated, so settings listeners hear of a
            ' change before sample listeners receive the sample.
            If s.DeltaSettings Then
                RaiseEvent SettingsChanged(Me, EventArgs.Empty)
            End If
            RaiseEvent SampleUpdated(Me, New SampleUpdatedEventArgs(s))
            Return s
        End Function

        ''' <summary>
        ''' Sends F and accepts the device only if the reply contains F followed by 12 hex digits
        ''' anywhere in it, e.g. "F0123456789AB"; a timeout or prefix mismatch throws inside Request
        ''' and yields False.
        ''' </summary>
        Public Function CheckStatus() As Boolean
            Try
                Dim str = Request("F")
                If Regex.IsMatch(str, "F[0-9A-F]{12}") Then
                    Return True
                End If
            Catch ex As Exception
            End Try
            Return False
        End Function

        Public Sub New(ByVal b As SensorBus, ByVal id As Int32)
            _bus = b
            _id = id
            _active = False
            ' Just in case.
            InvalidateSettings()
        End Sub

        Public Class SampleUpdatedEventArgs
            Inherits EventArgs
            ''' <summary>
            ''' Public field carrying the sample to SampleUpdated handlers.
            ''' </summary>
            Public Sample As BelterioSample
            Public Sub New(ByVal s As BelterioSample)
                Sample = s
            End Sub
        End Class
    End Class


End Class
