' Holds the appearance of a plotted point (marker shape, size, outline pen, fill brush, highlight
' colour, optional icon and transparency) and draws one point at given coordinates. Each colour
' comes as a pair: a Color property marked XmlIgnore, and an Integer ARGB property that XML
' serialization writes instead. The fill brush doubles as a flag, where Nothing means unfilled,
' and every member that reads it checks for that. Draw prefers the icon when one is set and
' otherwise hands pens and brushes to the shape.
Imports System.Drawing.Drawing2D
<Serializable()> _
Public Class DrawInfoPoint
    ''' <summary>
    ''' Looked up by name in the shared catalogue, and the lookup returns Nothing for an unknown
    ''' name; "Circle" is one of the names that catalogue adds.
    ''' </summary>
    Private _shape As PointShape = Shapes.AllPointShapes.Shape("Circle")
    Private _size As Integer = 20
    Private _outline As New Pen(Color.Black)
    Private _fill As New SolidBrush(Color.Black)
    Private _colorHL As Color = Color.Red
    Private _icon As Icon = Nothing
    Private _transparency As Single = 0

    Public Property Shape() As PointShape
        Get
            Return _shape
        End Get
        Set(ByVal Value As PointShape)
            _shape = Value
        End Set
    End Property
    Public Property Size() As Integer
        Get
            Return _size
        End Get
        Set(ByVal Value As Integer)
            _size = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> _
    Public Property OutlineColor() As Color
        Get
            Return _outline.Color
        End Get
        Set(ByVal Value As Color)
            _outline.Color = Value
        End Set
    End Property
    ''' <summary>
    ''' ToArgb packs alpha into the top byte, so opaque colours are negative: opaque black reads as
    ''' &amp;HFF000000, which is -16777216.
    ''' </summary>
    Public Property OutlineColorArgb() As Integer
        Get
            Return _outline.Color.ToArgb
        End Get
        Set(ByVal Value As Integer)
            _outline.Color = Color.FromArgb(Value)
        End Set
    End Property
    ''' <summary>
    ''' Pen.Width is a Single, so the getter rounds it: a width of 1.5 reads back as 2.
    ''' </summary>
    Public Property OutlineWidth() As Integer
        Get
            Return _outline.Width
        End Get
        Set(ByVal Value As Integer)
            _outline.Width = Value
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> _
    Public Property FillColor() As Color
        Get
            If _fill Is Nothing Then Return Nothing
            Return _fill.Color
        End Get
        Set(ByVal Value As Color)
            ' Replaces the brush rather than changing its colour, so this also restores a fill
            ' after SetNoFill.
            _fill = New SolidBrush(Value)
        End Set
    End Property
    ''' <summary>
    ''' Clears the brush; FillColor then returns Color.Empty and FillColorArgb returns 0.
    ''' </summary>
    Public Function SetNoFill()
        _fill = Nothing
    End Function
    ''' <summary>
    ''' 0, fully transparent black, means no fill both ways: the getter returns it when the brush is
    ''' Nothing, and the setter clears the brush when given it. Opaque white is -1, a fill.
    ''' </summary>
    Public Property FillColorArgb() As Integer
        Get
            If _fill Is Nothing Then Return 0
            Return _fill.Color.ToArgb
        End Get
        Set(ByVal Value As Integer)
            ' For example, &H80FF0000 (half-transparent red) creates a brush, but 0 clears it, so
            ' transparent black cannot be stored as a fill.
            If Value = 0 Then
                _fill = Nothing
            Else
                _fill = New SolidBrush(Color.FromArgb(Value))
            End If
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> _
    Public Property HLColor() As Color
        Get
            Return _colorHL
        End Get
        Set(ByVal Value As Color)
            _colorHL = Value
        End Set
    End Property
    Public Property HLColorArgb() As Integer
        Get
            Return _colorHL.ToArgb
        End Get
        Set(ByVal Value As Integer)
            _colorHL = Color.FromArgb(Value)
        End Set
    End Property
    <Xml.Serialization.XmlIgnore()> _
    Public Property Icon() As Icon
        Get
            Return _icon
        End Get
        Set(ByVal Value As Icon)
            _icon = Value
        End Set
    End Property
    Public Property Transparency() As Single
        Get
            Return _transparency
        End Get
        Set(ByVal Value As Single)
            ' Rewrites the stored outline, fill and highlight colours through
            ' GraphicsFns.TransparentColor; the fill is skipped while the brush is Nothing.
            _transparency = Value
            _outline.Color = GraphicsFns.TransparentColor(_outline.Color, _transparency)
            If Not _fill Is Nothing Then _fill.Color = GraphicsFns.TransparentColor(_fill.Color, _transparency)
            _colorHL = GraphicsFns.TransparentColor(_colorHL, _transparency)
        End Set
    End Property
    Public Sub Draw(ByVal G As Graphics, ByVal x As Single, ByVal y As Single, ByVal Highlight As Boolean)
        ' Draw passes the stored colours through TransparentColor again with the current
        ' Transparency, into new locals, leaving the stored colours unchanged.
        Dim clr As Color = GraphicsFns.TransparentColor(_outline.Color, Transparency)
        Dim clrF As Color
        ' clrF is assigned only when a brush exists, and it is read only in the branch where the
        ' brush is not Nothing.
        If Not _fill Is Nothing Then clrF = GraphicsFns.TransparentColor(_fill.Color, Transparency)
        Dim clrHL As Color = GraphicsFns.TransparentColor(_colorHL, Transparency)
        If _icon Is Nothing Then
            ' When highlighted, both outline and fill take the highlight colour, and an unfilled
            ' point stays unfilled.
            If Highlight Then
                If _fill Is Nothing Then
                    _shape.Draw(G, x, y, _size, New Pen(clrHL, _outline.Width), Nothing)
                Else
                    _shape.Draw(G, x, y, _size, New Pen(clrHL, _outline.Width), New SolidBrush(clrHL))
                End If
            Else
                If _fill Is Nothing Then
                    _shape.Draw(G, x, y, _size, New Pen(clr, _outline.Width), Nothing)
                Else
                    _shape.Draw(G, x, y, _size, New Pen(clr, _outline.Width), New SolidBrush(clrF))
                End If
            End If
        Else
            ' Centres the icon on (x, y), so a 32×32 icon at (100, 50) gets the rectangle (84, 34,
            ' 32, 32). With an icon set, the shape and Size are not used.
            Dim r As New Rectangle(x - _icon.Width / 2, y - _icon.Height / 2, _icon.Width, _icon.Height)
            G.DrawIcon(_icon, r)
            ' A highlighted icon gets a box in the highlight colour, drawn at the outline width.
            If Highlight Then G.DrawRectangle(New Pen(clrHL, _outline.Width), r)
        End If
    End Sub
End Class
