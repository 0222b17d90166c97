''' <summary>
''' Draws a text label inside a rectangle with a stored brush and StringFormat. When the base text
''' would overflow, the font shrinks: the text's measured width is compared with the rectangle's
''' width, or with its height when the format is vertical.
''' </summary>
Public Class LabelMaker

    'attributes

    Private _basefont As Font
    Private _basetext As String
    Private _format As StringFormat
    Private _brush As Brush

    'properties
    Public Property BaseFont() As Font
        Get
            Return _basefont
        End Get
        Set(ByVal value As Font)
            _basefont = value
        End Set
    End Property

    Public Property BaseText() As String
        Get
            Return _basetext
        End Get
        Set(ByVal value As String)
            _basetext = value
        End Set
    End Property

    Public Property Format() As StringFormat
        Get
            Return _format
        End Get
        Set(ByVal value As StringFormat)
            _format = value
        End Set
    End Property

    Private Property Brush() As Brush
        Get
            Return _brush
        End Get
        Set(ByVal value As Brush)
            _brush = value
        End Set
    End Property

    ''' <summary>
    ''' Scales the font size by the ratio of available space to text width. Text 200 wide at size 12
    ''' in a 150-wide rectangle gives 150 / 200 * 12 = 9, while text that fits keeps BaseFont. Each
    ''' call that shrinks the font creates a new Font object.
    ''' </summary>
    Public Function DrawFont(ByVal g As Graphics, ByVal r As Rectangle) As Font
        Dim s As SizeF

        s = g.MeasureString(_basetext, _basefont)
        If (_format.FormatFlags And StringFormatFlags.DirectionVertical) > 0 Then
            If s.Width > r.Height Then
                Return New Font(_basefont.FontFamily, r.Height / s.Width * _basefont.Size, _basefont.Style)
            End If
        Else
            If s.Width > r.Width Then
                Return New Font(_basefont.FontFamily, r.Width / s.Width * _basefont.Size, _basefont.Style)
            End If
        End If
        Return _basefont
    End Function

    'constructor
    Sub New(ByVal s As String, ByVal f As Font, ByVal b As Brush)
        _basetext = s
        _basefont = f
        _brush = b
        _format = New StringFormat
    End Sub

    Public Sub DrawLabel(ByVal g As Graphics, ByVal r As Rectangle)
        g.DrawString(_basetext, DrawFont(g, r), _brush, r, _format)
    End Sub

    ''' <summary>
    ''' The font is fitted to BaseText, not to s, so a longer s can still overflow the rectangle.
    ''' </summary>
    Public Sub DrawLabel(ByVal g As Graphics, ByVal s As String, ByVal r As Rectangle)
        g.DrawString(s, DrawFont(g, r), _brush, r, _format)
    End Sub

    Public Sub DrawLabel(ByVal g As Graphics, ByVal s As String, ByVal b As Brush, ByVal r As Rectangle)
        g.DrawString(s, DrawFont(g, r), b, r, _format)
    End Sub

End Class
