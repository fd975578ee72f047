' Defines the drawing style of a line shape (pen colour, width, fill colour, highlight colour,
' transparency and an optional point marker) and a simple holder of area style fields.
' DrawInfoLine keeps its colours inside a live Pen and SolidBrush. Each colour is exposed twice:
' as an XmlIgnore'd Color and as an ARGB Integer, so XML serialization goes through the integer
' form. Draw renders a short horizontal sample of the style, with the marker drawn on top when one
' is set.
Option Explicit On 

Imports System.Xml.Serialization
Imports Microsoft.VisualBasic

Public Class DrawInfoLine

    ''' <summary>
    ''' The constructor sets the marker shape to "None", which Draw treats as "no marker".
    ''' </summary>
    Private _points As New DrawInfoPoint
    Private _line As New System.Drawing.Pen(System.Drawing.Color.Black)
    Private _fill As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
    ''' <summary>
    ''' Draw builds a fresh pen from this width on each call, so the width of the _line pen itself
    ''' is never used for drawing here.
    ''' </summary>
    Private _width As Integer = 1
    Private _colorHL As System.Drawing.Color = System.Drawing.Color.Red
    Private _transparency As Single = 0.0!

    Public Sub New()
        _points.Shape = Shapes.AllPointShapes.Shape("None") 'DEFAULT
    End Sub

    Public Property Points() As DrawInfoPoint
        Get
            Return _points
        End Get
        Set(ByVal Value As DrawInfoPoint)
            _points = Value
        End Set
    End Property

    ''' <summary>
    ''' The Color form is excluded from XML; LineColorArgb below carries the same value through
    ''' serialization.
    ''' </summary>
    <XmlIgnore()> _
    Public Property LineColor() As System.Drawing.Color
        Get
            Return _line.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _line.Color = Value
        End Set
    End Property

    ''' <summary>
    ''' ToArgb and FromArgb keep the alpha channel, so a colour round-trips exactly; opaque black,
    ''' for example, is stored as -16777216.
    ''' </summary>
    Public Property LineColorArgb() As Integer
        Get
            Return _line.Color.ToArgb
        End Get
        Set(ByVal Value As Integer)
            _line.Color = System.Drawing.Color.FromArgb(Value)
        End Set
    End Property

    Public Property LineWidth() As Integer
        Get
            Return _width
        End Get
        Set(ByVal Value As Integer)
            _width = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live pen, so changing its Color through this reference also changes LineColor
    ''' and LineColorArgb.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property Line() As System.Drawing.Pen
        Get
            Return _line
        End Get
    End Property

    <XmlIgnore()> _
    Public Property FillColor() As System.Drawing.Color
        Get
            Return _fill.Color
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _fill.Color = Value
        End Set
    End Property

    Public Property FillColorArgb() As Integer
        Get
            Return _fill.Color.ToArgb
        End Get
        Set(ByVal Value As Integer)
            _fill.Color = System.Drawing.Color.FromArgb(Value)
        End Set
    End Property

    <XmlIgnore()> _
    Public Property HLColor() As System.Drawing.Color
        Get
            Return _colorHL
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _colorHL = Value
        End Set
    End Property

    Public Property HLColorArgb() As Integer
        Get
            Return _colorHL.ToArgb
        End Get
        Set(ByVal Value As Integer)
            _colorHL = System.Drawing.Color.FromArgb(Value)
        End Set
    End Property

    Public Property Transparency() As Single
        Get
            Return _transparency
        End Get
        Set(ByVal Value As Single)
            _transparency = Value
        End Set
    End Property

    Public Sub Draw(ByVal G As System.Drawing.Graphics, _
                    ByVal x As Single, _
                    ByVal y As Single, _
                    ByVal Highlight As Boolean)
        ' Both colours are faded by the same Transparency through GraphicsFns.TransparentColor,
        ' and Highlight picks which one is used.
        Dim c As System.Drawing.Color = GraphicsFns.TransparentColor(_line.Color, Transparency)
        Dim h As System.Drawing.Color = GraphicsFns.TransparentColor(_colorHL, Transparency)
        If Not Highlight Then
            ' draw line, do not highlight
            Using P As New System.Drawing.Pen(c, _width)
                G.DrawLine(P, x - 50, y, x + 50, y)
            End Using
        Else
            ' draw line, with highlight
            Using P As New System.Drawing.Pen(h, _width)
                G.DrawLine(P, x - 50, y, x + 50, y)
            End Using
        End If
        ' With the default "None" shape, only the line is drawn; otherwise the marker is drawn at
        ' the same centre and with the same highlight state.
        If _points.Shape.Name <> "None" Then
            _points.Draw(G, x, y, Highlight)
        End If
    End Sub

End Class

''' <summary>
''' Plain area style values with no behaviour. Transparency here is an Integer, whereas DrawInfoLine
''' uses a Single.
''' </summary>
Public Class DrawInfoArea
    Public Outline As New System.Drawing.Pen(System.Drawing.Color.Black)
    Public Fill As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
    Public Shade As System.Drawing.Drawing2D.PathGradientBrush
    Public ColourHL As System.Drawing.Color = System.Drawing.Color.Red
    Public Transparency As Integer = 0
End Class
