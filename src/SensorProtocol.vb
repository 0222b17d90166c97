''' <summary>
''' Base class for reading and writing 16-bit registers on a device addressed by a byte ID.
''' Subclasses supply single-register access and raw commands, and the multi-register methods loop
''' over consecutive registers through those.
''' </summary>
Public MustInherit Class SensorProtocol


    Public MustOverride Function GetSingle(ByVal id As Byte, ByVal reg As UShort) As Short
    Public MustOverride Sub SetSingle(ByVal id As Byte, ByVal reg As UShort, ByVal val As Short)
    Public MustOverride Function DoCommand(ByVal id As Byte, ByVal command As String) As String

    Public Overridable Function GetMultiple(ByVal id As Byte, ByVal reg As UShort, ByVal count As UShort) As Short()

        ' A count of 0 gives an empty array and no reads.
        Dim ar(count - 1) As Short

        For i As Integer = 0 To count - 1
            ar(i) = Me.GetSingle(id, reg + i)
        Next

        Return ar

    End Function

    Public Overridable Sub SetMultiple(ByVal id As Byte, ByVal reg As UShort, ByVal vals() As Short)

        For i As Integer = 0 To vals.Count - 1
            Me.SetSingle(id, reg + i, vals(i))
        Next

    End Sub
End Class
