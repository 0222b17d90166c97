''' <summary>
''' Holds one timestamped reading: a 16-bit flag word, whose bits the read-only properties decode,
''' and a numeric signal, either parsed from a hex text record or given directly.
''' BelterioSampleHistory keeps these in a ring of 50000 and finds the sample in effect at a
''' timestamp by binary search over ascending timestamps. It returns time windows whose end samples
''' are copies restamped to the requested bounds.
''' </summary>
Public Class BelterioSample
    Public TimeStamp As Long        'in µs
    Public Flags As UShort
    Public Signal As Double
    Public Const TimeStampPerSecond As Long = 1000000
    Public ReadOnly Property Bargraph() As Integer
        Get
            Return Flags And &HF
        End Get
    End Property
    Public ReadOnly Property Detect() As Boolean
        Get
            Return (Flags And &H100) > 0
        End Get
    End Property
    Public ReadOnly Property Output() As Boolean
        Get
            Return (Flags And &H200) > 0
        End Get
    End Property
    Public ReadOnly Property Output2() As Boolean
        Get
            Return (Flags And &H400) > 0
        End Get
    End Property
    Public ReadOnly Property Aux() As Boolean
        Get
            Return (Flags And &H800) > 0
        End Get
    End Property
    Public ReadOnly Property ActionAlert() As Boolean
        Get
            Return (Flags And &H2000) > 0
        End Get
    End Property
    Public ReadOnly Property DeltaSettings() As Boolean
        Get
            Return (Flags And &H4000) > 0
        End Get
    End Property

    Public Sub New(ByVal inTime As Long, ByVal inData As String)
        TimeStamp = inTime
        ' Characters 5 to 8 are the flag word in hex. For example, "r0080" & "0305" & "0010" gives
        ' Flags &H305: Bargraph 5, with Detect and Output set. Input shorter than 9 characters, or
        ' with non-hex digits, throws.
        Flags = Convert.ToUInt16(inData.Substring(5, 4), 16)
        ' Only these two prefixes set Signal, which otherwise stays 0, and both need 13
        ' characters. "r0080" takes the hex value as is, so 0010 gives 16. "r00D0" divides it by 8
        ' as a Double, so 000C gives 1.5.
        If inData.StartsWith("r0080") Then
            Signal = Convert.ToUInt16(inData.Substring(9, 4), 16)
        ElseIf inData.StartsWith("r00D0") Then
            Signal = Convert.ToUInt16(inData.Substring(9, 4), 16) / 8
        End If
    End Sub

    Public Sub New(ByVal inTime As Long, ByVal inFlags As UShort, ByVal inSignal As Double)
        TimeStamp = inTime
        Flags = inFlags
        Signal = inSignal
    End Sub

    ''' <summary>
    ''' Copies Flags and Signal under a new timestamp, so GetTimestampRange can restamp window ends
    ''' without changing stored samples.
    ''' </summary>
    Public Sub New(ByVal inTime As Long, ByVal inSample As BelterioSample)
        TimeStamp = inTime
        Flags = inSample.Flags
        Signal = inSample.Signal
    End Sub
End Class

Public Class BelterioSampleHistory
    Inherits HistoryCollection(Of BelterioSample)
    Const DefaultCapacity As Integer = 50000

    Public Sub New()
        MyBase.New(DefaultCapacity)
    End Sub

    Public Sub New(ByVal Samples As BelterioSampleHistory)
        MyBase.New(Samples)
    End Sub

    Public ReadOnly Property TotalDuration() As Double
        Get
            If Me.Count >= 2 Then
                Return (Me.Item(Me.Count - 1).TimeStamp - Me.Item(0).TimeStamp) / BelterioSample.TimeStampPerSecond
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' StartTime must lie within the recorded span, or the result is Nothing. Duration is in
    ''' seconds and may be negative to look back. For example, with samples at 0, 1, 2 and 3 s,
    ''' StartTime 1.5 s and Duration 1 give the 1 s and 2 s samples restamped 1.5 s and 2.5 s.
    ''' </summary>
    Public Function GetTimestampRange(ByVal StartTime As Long, ByVal Duration As Double) As BelterioSample()
        Dim StopTime As Long
        Dim StopIndex As Integer
        Dim StartIndex As Integer = FindIndex(StartTime)
        Dim RetVal As BelterioSample()

        If StartIndex = -1 Then
            Return Nothing
        End If

        StopTime = StartTime + CLng(Duration * BelterioSample.TimeStampPerSecond)
        StopIndex = FindIndex(StopTime)

        If Duration > 0 Then
            ' A StopTime past the newest sample keeps everything to the end. A one-element window
            ' ends up stamped StartTime, since both restamps hit the same slot.
            If StopIndex = -1 Then
                RetVal = GetRange(StartIndex, Me.Count - StartIndex)
            Else
                RetVal = GetRange(StartIndex, StopIndex - StartIndex + 1)
                RetVal(RetVal.Length - 1) = New BelterioSample(StopTime, RetVal(RetVal.Length - 1))
            End If
            RetVal(0) = New BelterioSample(StartTime, RetVal(0))
        Else
            ' Zero or negative Duration comes here. A StopTime before the oldest sample takes
            ' everything from the start, and zero Duration yields one sample stamped StartTime.
            If StopIndex = -1 Then
                RetVal = GetRange(0, StartIndex + 1)
            Else
                RetVal = GetRange(StopIndex, StartIndex - StopIndex + 1)
                RetVal(0) = New BelterioSample(StopTime, RetVal(0))
            End If
            RetVal(RetVal.Length - 1) = New BelterioSample(StartTime, RetVal(RetVal.Length - 1))
        End If
        Return RetVal
    End Function

    Public Function FindIndex(ByVal timestamp As Long) As Integer
        If Me.Count = 0 Then Return -1
        Dim iMin As Integer = 0
        Dim iMax As Integer = Me.Count - 1
        Dim iMid As Integer
        Dim tsMin As Long = Me.Item(iMin).TimeStamp
        Dim tsMax As Long = Me.Item(iMax).TimeStamp
        If timestamp < tsMin Or timestamp > tsMax Then
            Return -1
        End If
        If timestamp = tsMin Then
            Return iMin
        End If
        If timestamp = tsMax Then
            Return iMax
        End If
        While iMin < iMax
            ' Rounding the midpoint up keeps iMin moving when iMax is iMin + 1. The loop ends on
            ' the last index whose timestamp is at or before the target: 25 searched in 0, 10, 20,
            ' 30 ends at index 2.
            iMid = Math.Ceiling((iMin + iMax) / 2)
            If Me.Item(iMid).TimeStamp > timestamp Then
                iMax = iMid - 1
            Else
                iMin = iMid
            End If
        End While
        Return iMax
    End Function

End Class
