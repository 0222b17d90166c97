Namespace My.Resources

    ''' <summary>
    ''' The program's images: xpc, the sensor face that SensorPanel draws on, and metal, the main
    ''' window's background. Both are blank placeholders for the missing art.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("AlraZo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property metal() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("metal"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property xpc() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("xpc"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
