Public Class MemoryForm

    ''' <summary>
    ''' The memory slot that the dialog shows and lets the user change.
    ''' </summary>
    Public Property MemoryID() As Short
        Get
            Return CShort(MemoryUpDown.Value)
        End Get
        Set(ByVal value As Short)
            MemoryUpDown.Value = value
        End Set
    End Property
End Class
