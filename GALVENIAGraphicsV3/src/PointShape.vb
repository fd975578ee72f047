' Defines named point markers and a shared catalogue of them. The Shapes module holds one
' clsAllPointShapes, filled with eight shapes in a fixed order and searched by index or by name.
' Each PointShape draws itself by matching its name in Draw, inside a square of side Size centred
' on the point. Image renders a shape off screen: it sizes a hidden PictureBox, makes it paint,
' and the Paint handler draws the shape and captures the result into a field that Image returns.
Imports System.Drawing.Drawing2D
Public Module Shapes
    Public AllPointShapes As New clsAllPointShapes
End Module
Public Class clsAllPointShapes
    Inherits CollectionBase
    Public Sub New()
        ' This order fixes the indexes, from "None" at 0 to "Cross" at 7. "None" matches no Case
        ' in Draw, so it draws nothing.
        List.Add(New PointShape("None"))
        List.Add(New PointShape("Circle"))
        List.Add(New PointShape("Square"))
        List.Add(New PointShape("Triangle"))
        List.Add(New PointShape("InvTriangle"))
        List.Add(New PointShape("Diamond"))
        List.Add(New PointShape("Plus"))
        List.Add(New PointShape("Cross"))
    End Sub
    Public Function Shape(ByVal Index As Integer) As PointShape
        ' An index outside 0 to Count-1 returns Nothing instead of throwing.
        If Index < 0 Or Index >= List.Count Then Return Nothing
        Return List.Item(Index)
    End Function
    ''' <summary>
    ''' Returns the first shape whose name equals ShapeName, or Nothing if no shape matches.
    ''' </summary>
    Public Function Shape(ByVal ShapeName As String) As PointShape
        Dim I As Integer
        Dim S As PointShape
        For I = 0 To List.Count - 1
            S = List.Item(I)
            If S.Name = ShapeName Then Return S
        Next
        Return Nothing
    End Function
End Class
<Serializable()> _
Public Class PointShape
    ''' <summary>
    ''' Used only by Image, and excluded from serialization.
    ''' </summary>
    <NonSerialized()> Private P As PictureBox
    Private pName As Object
    Private Ima As Image
    Public Sub New()
    End Sub
    Public Sub New(ByVal Name As String)
        pName = Name
    End Sub
    Public Property Name() As String
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property
    Public Sub Draw(ByVal G As Graphics, ByVal x As Single, ByVal y As Single, ByVal Size As Single, _
        ByVal Outline As Pen, ByVal Fill As Brush)
        Dim R As RectangleF
        Dim x1, y1, x2, y2 As Single
        Dim PP() As PointF
        Dim P1, P2, P3, P4 As PointF
        ' Sets the bounding square centred on (x, y): Size 20 at (50, 50) gives corners (40, 40)
        ' and (60, 60).
        x1 = x - Size / 2
        y1 = y - Size / 2
        x2 = x + Size / 2
        y2 = y + Size / 2
        R = New RectangleF(x1, y1, Size, Size)
        Select Case pName
            Case "Circle"
                ' The fill is painted after the outline, so it covers the inner half of the
                ' outline stroke.
                G.DrawEllipse(Outline, R)
                If Not Fill Is Nothing Then G.FillEllipse(Fill, R)
            Case "Square"
                G.DrawRectangle(Outline, x1, y1, Size, Size)
                If Not Fill Is Nothing Then G.FillRectangle(Fill, R)
            Case "Triangle"
                ' Screen y grows downward, so y1 is the top edge and this triangle points up;
                ' InvTriangle below swaps y1 and y2 to point down.
                ReDim PP(2)
                PP(0) = New PointF(x1, y2)
                PP(1) = New PointF(x, y1)
                PP(2) = New PointF(x2, y2)
                G.DrawPolygon(Outline, PP)
                If Not Fill Is Nothing Then G.FillPolygon(Fill, PP)
            Case "InvTriangle"
                ReDim PP(2)
                PP(0) = New PointF(x1, y1)
                PP(1) = New PointF(x, y2)
                PP(2) = New PointF(x2, y1)
                G.DrawPolygon(Outline, PP)
                If Not Fill Is Nothing Then G.FillPolygon(Fill, PP)
            Case "Diamond"
                ReDim PP(3)
                PP(0) = New PointF(x1, y)
                PP(1) = New PointF(x, y1)
                PP(2) = New PointF(x2, y)
                PP(3) = New PointF(x, y2)
                G.DrawPolygon(Outline, PP)
                If Not Fill Is Nothing Then G.FillPolygon(Fill, PP)
            ' Plus and Cross are drawn as two lines each and ignore Fill.
            Case "Plus"
                P1 = New PointF(x1, y)
                P2 = New PointF(x2, y)
                P3 = New PointF(x, y2)
                P4 = New PointF(x, y1)
                G.DrawLine(Outline, P1, P2)
                G.DrawLine(Outline, P3, P4)
            Case "Cross"
                P1 = New PointF(x1, y1)
                P2 = New PointF(x2, y2)
                P3 = New PointF(x1, y2)
                P4 = New PointF(x2, y1)
                G.DrawLine(Outline, P1, P2)
                G.DrawLine(Outline, P3, P4)
            ' Any other name draws nothing.
            Case Else
        End Select
    End Sub
    ''' <summary>
    ''' The box is twice Size on each side, and the handler passes half the box width, which equals
    ''' Size, as the shape size. Size 16 gives a 32×32 box with the shape centred at (16, 16), in
    ''' black and unfilled.
    ''' </summary>
    Public Function Image(ByVal Size As Single) As Image
        P = New PictureBox
        AddHandler P.Paint, AddressOf P_Paint
        P.Height = Size * 2
        P.Width = Size * 2
        ' The box is never shown, so it is painted here, which sets Ima.
        Using B As New Bitmap(P.Width, P.Height)
            ' B serves only as a render target and is disposed at once; the image returned comes
            ' from Ima, set by the Paint handler.
            P.DrawToBitmap(B, P.ClientRectangle)
        End Using
        Image = Ima
    End Function
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Draw(e.Graphics, P.Width / 2, P.Height / 2, P.Width / 2, New Pen(Color.Black), Nothing)
        ' Stores the captured image in Ima, where Image reads it once painting finishes.
        Ima = ImageFns.GetImage(e.Graphics, P.Width, P.Height)
    End Sub
End Class
