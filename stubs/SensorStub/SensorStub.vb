' Stand-in for the sensors, not part of the program: it plays one or more sensors on one serial
' line, reading requests from standard input and answering on standard output (the line script
' joins these to a pseudo-terminal). It answers the commands and registers as the program uses
' them (see SENSOR-PROTOCOL.md): plain start values, writes stored and read back, and a signal
' that moves with time.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text

Module SensorStub

    Class Sensor
        Public Address As Integer
        Public Registers As New Dictionary(Of Integer, UShort)
        Public Changed As Boolean
        Private ReadOnly _clock As Stopwatch = Stopwatch.StartNew()

        Public Sub New(ByVal address As Integer)
            Me.Address = address
            Store(&H20, "00010203")                         ' firmware 01.02.03
            Store(&H24, (123456 + address).ToString("X8"))  ' serial number
            Store(&H26, String.Concat(Encoding.ASCII.GetBytes("XPC4W       ").Select(Function(c) c.ToString("X2"))))
            Store(&H100, "0000" & "0001" & "FFFF" & "FFFF") ' lockout, memory, AUX, rear
            ' flags, 9600 baud, prefix ":##", CR LF, bus idle
            Store(&H200, "0000" & "2580" & "003A" & PrefixWord(address).ToString("X4") & "0D0A" & "0000")
            Registers(&H211) = CUShort(address)
            Store(&H300, "007D" & "0014" & "0001")          ' response time, autoset %, hysteresis
            Store(&H500, "044C" & "0384" & "03E8")          ' thresholds A and B, setpoint 1000
            Store(&H511, "0100")                            ' bar scale / midscale
        End Sub

        ' The prefix's address bytes: the two hex digits of the address as ASCII codes.
        Public Shared Function PrefixWord(ByVal address As Integer) As UShort
            Dim a As String = address.ToString("X2")
            Return CUShort(AscW(a(0)) << 8 Or AscW(a(1)))
        End Function

        Public Sub Store(ByVal register As Integer, ByVal hex As String)
            For i As Integer = 0 To hex.Length \ 4 - 1
                Registers(register + i) = Convert.ToUInt16(hex.Substring(i * 4, 4), 16)
            Next
        End Sub

        Public Function Read(ByVal register As Integer) As UShort
            Dim v As UShort
            Registers.TryGetValue(register, v)
            Return v
        End Function

        ' The line ending of its answers, from its postfix register (0D0A is CR LF, 000D is CR).
        Public Function Postfix() As String
            Dim word As UShort = Read(&H204)
            Return If(word >> 8 = 0, "", ChrW(word >> 8)) & ChrW(word And &HFF)
        End Function

        Public ReadOnly Property SetPoint() As Integer
            Get
                Return Read(&H502)
            End Get
        End Property

        ' The signal swings between half and one and a half times the setpoint, each sensor at its
        ' own pace.
        Public Function Signal() As Double
            Dim t As Double = _clock.Elapsed.TotalSeconds
            Return Math.Max(0, Math.Min(4095, SetPoint * (1 + 0.5 * Math.Sin(2 * Math.PI * t / (3 + Address)))))
        End Function

        ' The flag word of a sample: bargraph, detect, outputs, AUX, action alert and the
        ' settings-changed bit, which a write sets for the next sample.
        Public Function Flags(ByVal signal As Double) As Integer
            Dim sp As Integer = Math.Max(SetPoint, 1)
            Dim f As Integer = CInt(Math.Max(0, Math.Min(10, Math.Round(signal / sp * 5))))
            Dim detect As Boolean = If(Read(&H304) = 1, signal > sp, signal < sp)
            Dim output As Boolean = detect Xor Read(&H306) = 1
            Dim alert As Boolean = Math.Abs(signal - sp) < sp * 0.05
            Dim aux As Boolean
            Select Case Read(&H102)
                Case 1 : aux = True
                Case 2, 3 : aux = alert
                Case &HFFFF, &H10, &H11 : aux = False
            End Select
            If detect Then f = f Or &H100
            If output Then f = f Or &H200 Or &H400
            If aux Then f = f Or &H800
            If alert Then f = f Or &H2000
            If Changed Then f = f Or &H4000
            Changed = False
            Return f
        End Function
    End Class

    Private ReadOnly Sensors As New Dictionary(Of Integer, Sensor)

    ''' <summary>
    ''' The answer of a sensor to one command, without its prefix.
    ''' </summary>
    Function Answer(ByVal s As Sensor, ByVal command As String) As String
        If command = "F" Then
            Dim sig As Double = s.Signal()
            Return "F" & s.Flags(sig).ToString("X4") & CInt(sig * 8).ToString("X4") & s.SetPoint.ToString("X4")
        End If
        If command = "I" Then Return "I"
        If command.StartsWith("r00D0") Then
            Dim sig As Double = s.Signal()
            Return "r00D0" & s.Flags(sig).ToString("X4") & CInt(sig * 8).ToString("X4")
        End If
        If command.StartsWith("r") AndAlso command.Length >= 5 Then
            Dim register As Integer = Convert.ToInt32(command.Substring(1, 4), 16)
            Dim count As Integer = If(command.Length >= 9, Convert.ToInt32(command.Substring(5, 4), 16), 1)
            Dim reply As New StringBuilder(command.Substring(0, 5))
            For i As Integer = 0 To count - 1
                reply.Append(s.Read(register + i).ToString("X4"))
            Next
            Return reply.ToString()
        End If
        If command.StartsWith("w") AndAlso command.Length >= 9 Then
            Write(s, Convert.ToInt32(command.Substring(1, 4), 16), command.Substring(5))
            Return command
        End If
        Return Nothing
    End Function

    Sub Write(ByVal s As Sensor, ByVal register As Integer, ByVal data As String)
        s.Changed = True
        Dim code As Integer = Convert.ToInt32(data.Substring(0, 4), 16)
        Select Case register
            Case &H2000
                ' AUTOSET teaches the signal as it is; a quickset sets the detect mode (bit 0,
                ' light on) and places the setpoint the autoset percentage below a light state
                ' (bit 1) or above a dark one.
                Dim sig As Double = s.Signal()
                If code = &HFFFF Then
                    s.Registers(&H502) = CUShort(Math.Round(sig))
                Else
                    Dim pct As Double = s.Read(&H301) / 100
                    s.Registers(&H304) = CUShort(code And 1)
                    s.Registers(&H502) = CUShort(Math.Min(4095, Math.Round(sig * If((code And 2) <> 0, 1 - pct, 1 + pct))))
                End If
            Case &H2001
                ' The setpoint steps by one and stays within 0 to 4095.
                Dim sp As Integer = s.SetPoint + If(code = &HFFFF, -1, 1)
                If sp >= 0 AndAlso sp <= 4095 Then s.Registers(&H502) = CUShort(sp)
            Case Else
                s.Store(register, data)
                ' A new address in the prefix moves the sensor there.
                If register <= &H203 AndAlso register + data.Length \ 4 > &H203 Then
                    Dim word As UShort = s.Read(&H203)
                    Dim moved As Integer = Convert.ToInt32(ChrW(word >> 8) & ChrW(word And &HFF), 16)
                    Sensors.Remove(s.Address)
                    s.Address = moved
                    s.Registers(&H211) = CUShort(moved)
                    Sensors(moved) = s
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Finds the sensor a request is for by its prefix (":##", "##_", or "^" for a line of one
    ''' sensor) and gives the whole reply line, ended by the postfix that the sensor had when the
    ''' request came, or Nothing where no sensor answers.
    ''' </summary>
    Function Reply(ByVal request As String) As String
        If request.StartsWith("^") Then
            For Each s As Sensor In Sensors.Values
                Dim lineEnd As String = s.Postfix()
                Dim a As String = Answer(s, request.Substring(1))
                Return If(a Is Nothing, Nothing, "^" & a & lineEnd)
            Next
            Return Nothing
        End If
        If request.Length < 3 OrElse (request(0) <> ":"c AndAlso request(2) <> "_"c) Then Return Nothing
        Dim prefix As String = request.Substring(0, 3)
        Dim digits As String = If(request(0) = ":"c, request.Substring(1, 2), request.Substring(0, 2))
        Dim address As Integer
        If Not Integer.TryParse(digits, Globalization.NumberStyles.HexNumber, Nothing, address) Then Return Nothing
        Dim sensor As Sensor = Nothing
        If Not Sensors.TryGetValue(address, sensor) Then Return Nothing
        Dim ending As String = sensor.Postfix()
        Dim answerText As String = Answer(sensor, request.Substring(3))
        Return If(answerText Is Nothing, Nothing, prefix & answerText & ending)
    End Function

    Sub Main(ByVal args As String())
        For Each a As String In args
            Sensors(CInt(a)) = New Sensor(CInt(a))
        Next
        Dim input As Stream = Console.OpenStandardInput()
        Dim output As Stream = Console.OpenStandardOutput()
        Dim line As New StringBuilder
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b <> 13 AndAlso b <> 10 Then
                line.Append(ChrW(b))
                Continue Do
            End If
            If line.Length = 0 Then Continue Do
            Dim r As String = Nothing
            Try
                r = Reply(line.ToString())
            Catch ex As Exception
                Console.Error.WriteLine("sensor stand-in: " & line.ToString() & ": " & ex.Message)
            End Try
            line.Clear()
            If r IsNot Nothing Then
                Dim bytes As Byte() = Encoding.ASCII.GetBytes(r)
                output.Write(bytes, 0, bytes.Length)
                output.Flush()
            End If
        Loop
    End Sub
End Module
