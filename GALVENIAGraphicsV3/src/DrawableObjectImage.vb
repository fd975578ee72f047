' Shows a bitmap file stretched over a rectangle given in world coordinates. The constructor loads
' the bitmap at once. Draw maps the template's visible scale range to a source rectangle in bitmap
' pixels and stretches that onto the template's plot area. DrawRange reports the world rectangle.
Imports System.Drawing.Drawing2D
Public Class DrawableObjectImage
    Implements DrawableObject
    Public pFileName As String
    Public pBoundary As Bounds
    Public pVisible As Boolean = True
    Public pDrawMode As New DrawModeClass(DrawModeType.Normal)
    Public pLayer As Layer
    Private bmp As Bitmap

    Public Sub New(ByVal FileName As String, ByVal Boundary As Bounds)
        pFileName = FileName
        pBoundary = Boundary
        ' New Bitmap throws if the file is missing or is not an image, so construction fails in
        ' that case.
        bmp = New Bitmap(FileName)
    End Sub
    Public Property Visible() As Boolean Implements DrawableObject.Visible
        Get
            Return pVisible
        End Get
        Set(ByVal Value As Boolean)
            pVisible = Value
        End Set
    End Property
    Public Property DrawMode() As GraphicsV3.DrawModeClass Implements GraphicsV3.DrawableObject.DrawMode
        Get
            Return pDrawMode
        End Get
        Set(ByVal Value As GraphicsV3.DrawModeClass)
            pDrawMode = Value
        End Set
    End Property
    Public Property Layer() As GraphicsV3.Layer Implements GraphicsV3.DrawableObject.Layer
        Get
            Return pLayer
        End Get
        Set(ByVal Value As GraphicsV3.Layer)
            pLayer = Value
        End Set
    End Property
    Public Function DrawRange() As Bounds Implements DrawableObject.DrawRange
        Return pBoundary
    End Function
    ReadOnly Property FileName() As String
        Get
            Return pFileName
        End Get
    End Property
    Public Sub Draw(ByVal T As Template, ByVal G As Graphics) Implements DrawableObject.Draw
        Dim u1, u2 As Single
        Dim v1, v2 As Single
        Dim ur As RectangleF
        Dim dr As RectangleF
        ' u1 and u2 give the visible left and right edges as a fraction across the boundary, times
        ' the bitmap width. With a bitmap 200 wide, a boundary of X 0..100 and a view of 25..75:
        ' u1 = 50 and u2 = 150.
        u1 = bmp.Width * (T.Scale.XLeft - pBoundary.XLeft) / (pBoundary.XRight - pBoundary.XLeft)
        ' These early exits fire only when the view lies wholly beyond one edge of the image; a
        ' partial overlap yields a source rectangle reaching past the bitmap.
        If u1 > bmp.Width Then Exit Sub
        u2 = bmp.Width * (T.Scale.XRight - pBoundary.XLeft) / (pBoundary.XRight - pBoundary.XLeft)
        If u2 < 0 Then Exit Sub
        ' Pixel rows grow downward while Y grows upward, so v is measured down from YHigh. With a
        ' height of 100, a boundary of Y 0..50 and a view of 10..40: v1 = 80 (view bottom) and v2
        ' = 20 (view top).
        v1 = bmp.Height * (pBoundary.YHigh - T.Scale.YLow) / (pBoundary.YHigh - pBoundary.YLow)
        If v1 < 0 Then Exit Sub
        v2 = bmp.Height * (pBoundary.YHigh - T.Scale.YHigh) / (pBoundary.YHigh - pBoundary.YLow)
        If v2 > bmp.Height Then Exit Sub
        ' The whole plot area is the destination, so the source rectangle (u1, v2, u2-u1, v1-v2),
        ' which is (50, 20, 100, 60) in the examples, is stretched to fill it.
        dr = New RectangleF(T.Margin.XLeft, T.Margin.YHigh, T.SizePixels.Width, T.SizePixels.Height)
        ur = New RectangleF(u1, v2, u2 - u1, v1 - v2)
        G.DrawImage(bmp, dr, ur, GraphicsUnit.Pixel)
    End Sub


End Class
