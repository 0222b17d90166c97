''' <summary>
''' The sample history, the sample format and SensorProtocol.
''' </summary>
Public Class HistoryTests

    ''' <summary>
    ''' Builds a ring of the given capacity and adds the items in order, so only the newest items up
    ''' to the capacity stay.
    ''' </summary>
    Private Shared Function Ring(ByVal capacity As Integer, ParamArray items() As Integer) As HistoryCollection(Of Integer)
        Dim h As New HistoryCollection(Of Integer)(capacity)
        For Each i In items
            h.Add(i)
        Next
        Return h
    End Function

    ''' <summary>
    ''' Each sample's signal equals its timestamp, so a test can tell from Signal which stored
    ''' sample a range entry came from.
    ''' </summary>
    Private Shared Function Timed(ParamArray times() As Long) As BelterioSampleHistory
        Dim h As New BelterioSampleHistory
        For Each t In times
            h.Add(New BelterioSample(t, 0US, CDbl(t)))
        Next
        Return h
    End Function

    <Fact>
    Public Sub FullRingDropsTheOldestAndReadsAcrossTheWrap()
        ' Capacity 3 after A, B, C, D holds B, C, D.
        Dim h = Ring(3, 1, 2, 3, 4)
        Assert.Equal(3, h.Count)
        Assert.Equal({2, 3, 4}, h.GetRange(0, 3))
        ' After the wrap, index 0 is the oldest item kept, 2, so GetRange(1, 2) gives 3 and 4.
        Assert.Equal({3, 4}, h.GetRange(1, 2))
        Assert.Equal({2, 3, 4}, h.ToArray())
        ' copied(3) has four slots. Copying at offset 1 leaves slot 0 at 0.
        Dim copied(3) As Integer
        h.CopyTo(copied, 1)
        Assert.Equal({0, 2, 3, 4}, copied)
        ' A copy made after the wrap holds the same items.
        Assert.Equal({2, 3, 4}, New HistoryCollection(Of Integer)(h).ToArray())
        ' An empty range, and a copy of an empty ring, hold nothing.
        Assert.Empty(h.GetRange(1, 0))
        ' The test passes only if copying an empty ring into an empty array at offset 0 throws
        ' nothing.
        Ring(3).CopyTo(New Integer() {}, 0)
    End Sub

    <Fact>
    Public Sub ErrorsThrowTheirOwnTypesUnderThisRuntime()
        Dim h = Ring(3, 1, 2)
        Assert.Throws(Of InvalidOperationException)(Function() h.Remove(1))
        Assert.Equal("index", Assert.Throws(Of ArgumentOutOfRangeException)(Function() h.GetRange(-1, 1)).ParamName)
        Assert.Equal("count", Assert.Throws(Of ArgumentOutOfRangeException)(Function() h.GetRange(0, -1)).ParamName)
        ' Index 1 with count 2 runs past the two items, which throws ArgumentException rather than
        ' an out-of-range one.
        Assert.Throws(Of ArgumentException)(Function() h.GetRange(1, 2))
        Dim e = CType(h, IEnumerable(Of Integer)).GetEnumerator()
        ' Current throws both before the first MoveNext and after the last one.
        Assert.Throws(Of InvalidOperationException)(Function() e.Current)
        While e.MoveNext()
        End While
        Assert.Throws(Of InvalidOperationException)(Function() e.Current)
    End Sub

    <Fact>
    Public Sub FindIndexGivesTheLastSampleAtOrBefore()
        Dim h = Timed(0, 10, 20, 30)
        ' FindIndex gives the last sample at or before the time: 25 gives index 2 (time 20) and 19
        ' gives 1. Times after the newest sample or before the oldest give -1.
        Assert.Equal(2, h.FindIndex(25))
        Assert.Equal(0, h.FindIndex(0))
        Assert.Equal(3, h.FindIndex(30))
        Assert.Equal(1, h.FindIndex(19))
        Assert.Equal(-1, h.FindIndex(31))
        Assert.Equal(-1, h.FindIndex(-1))
        ' An empty history has no span: no index and no range.
        Assert.Equal(-1, Timed().FindIndex(0))
        Assert.Null(Timed().GetTimestampRange(0, 1))
    End Sub

    <Fact>
    Public Sub TimestampRangeEndsOnTheRequestedTimesBothWays()
        Dim h = Timed(0, 1000000, 2000000, 3000000)
        ' Timestamps count microseconds, so a span of 3,000,000 is 3.0 seconds.
        Assert.Equal(3.0, h.TotalDuration)
        ' Forward: 1,000,000 with 1.5 s stops at 2,500,000.
        Assert.Equal({1000000L, 2500000L}, h.GetTimestampRange(1000000, 1.5).Select(Function(s) s.TimeStamp))
        ' Backward: the samples before 2,500,000 back to 1,500,000.
        Dim back = h.GetTimestampRange(2500000, -1.0)
        ' Backward, the range runs from 2,500,000 back to 1,500,000.
        Assert.Equal({1500000L, 2500000L}, back.Select(Function(s) s.TimeStamp))
        ' Each end of the range carries the signal of the last sample at or before it: 1,000,000
        ' and 2,000,000.
        Assert.Equal({1000000.0, 2000000.0}, back.Select(Function(s) s.Signal))
        ' Past the newest sample the range runs to the end; outside the span there is none.
        Assert.Equal({2000000L, 3000000L}, h.GetTimestampRange(2000000, 5).Select(Function(s) s.TimeStamp))
        Assert.Null(h.GetTimestampRange(4000000, 1))
    End Sub

    <Fact>
    Public Sub SampleReplyIsReadAsFlagsAndSignal()
        ' Flags 0x0301 hold bargraph 1 in the low bits, plus detect (0x100) and output (0x200). In
        ' an r00D0 reply the signal word 0x0100, which is 256, is read as eighths, giving 32.
        Dim s As New BelterioSample(0, "r00D0" & "0301" & "0100")
        Assert.Equal(1, s.Bargraph)
        Assert.True(s.Detect And s.Output)
        Assert.False(s.Output2 Or s.Aux Or s.ActionAlert Or s.DeltaSettings)
        Assert.Equal(32.0, s.Signal)
        ' The same word in an r0080 reply is taken whole as 256.
        Assert.Equal(256.0, New BelterioSample(0, "r0080" & "0301" & "0100").Signal)
    End Sub

    ''' <summary>
    ''' A protocol over a dictionary keyed by id times 0x10000 plus the register, so each id has its
    ''' own registers. Reads are counted, and reading a register never set throws
    ''' KeyNotFoundException.
    ''' </summary>
    Private Class RegisterMap
        Inherits SensorProtocol
        Public ReadOnly Registers As New Dictionary(Of Integer, Short)
        Public Reads As Integer
        Public Overrides Function GetSingle(ByVal id As Byte, ByVal reg As UShort) As Short
            Reads += 1
            Return Registers(id * &H10000 + reg)
        End Function
        Public Overrides Sub SetSingle(ByVal id As Byte, ByVal reg As UShort, ByVal val As Short)
            Registers(id * &H10000 + reg) = val
        End Sub
        Public Overrides Function DoCommand(ByVal id As Byte, ByVal command As String) As String
            Return command
        End Function
    End Class

    <Fact>
    Public Sub MultipleRegistersGoThroughSingleCalls()
        Dim p As New RegisterMap
        p.SetMultiple(2, &H10, New Short() {5, 6, 7})
        Assert.Equal(New Short() {5, 6, 7}, p.GetMultiple(2, &H10, 3))
        Assert.Empty(p.GetMultiple(2, &H10, 0))
        ' Three reads for the three-register call and none for a count of zero show that
        ' GetMultiple makes one GetSingle call per register.
        Assert.Equal(3, p.Reads)
    End Sub
End Class
