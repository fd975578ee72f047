' Draws points, lines and text onto a Graphics through a Template, and pairs each draw routine
' with a DrawRange function that gives the Bounds of the same data in user units. Outer and Inner
' merge such Bounds, with Nothing meaning no extent. Each draw routine takes a DrawModeClass that
' picks highlight or selected colours and turns clipping to T.Scale on or off. The line routines
' clip each segment with ClipLine before converting it with TranPoint, then draw their markers
' through the point routines. ImageFns uses GDI BitBlt to copy a control's client area into a
' Bitmap, which is then saved as a BMP or put on the clipboard.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class GraphicsFns

    ''' <summary>
    ''' Widens to the smallest Bounds that holds both inputs, so X ranges 0..5 and 3..8 give 0..8.
    ''' When one input is Nothing, the other is returned as the same object rather than a copy, so
    ''' editing the result edits that argument.
    ''' </summary>
    Public Shared Function Outer(ByVal B1 As Bounds, ByVal B2 As Bounds) As Bounds
        ' Combine two bounds to get a containing bounds

        Dim N As New Bounds

        If (B1 Is Nothing) And (B2 Is Nothing) Then
            Outer = Nothing
        ElseIf (B1 Is Nothing) Then
            Outer = B2
        ElseIf (B2 Is Nothing) Then
            Outer = B1
        Else
            N.XLeft = IIf(B1.XLeft < B2.XLeft, B1.XLeft, B2.XLeft)
            N.XRight = IIf(B1.XRight > B2.XRight, B1.XRight, B2.XRight)
            N.YLow = IIf(B1.YLow < B2.YLow, B1.YLow, B2.YLow)
            N.YHigh = IIf(B1.YHigh > B2.YHigh, B1.YHigh, B2.YHigh)
            Outer = N
        End If

    End Function

    ''' <summary>
    ''' Narrows to the overlap by taking the larger left and low edges and the smaller right and
    ''' high edges, so 0..5 and 3..8 give 3..5. Inputs that don't overlap are not checked: 0..2 and
    ''' 4..6 give XLeft 4 and XRight 2. Nothing is handled as in Outer.
    ''' </summary>
    Public Shared Function Inner(ByVal B1 As Bounds, ByVal B2 As Bounds) As Bounds
        ' Combine two bounds to get a contained bounds

        Dim N As New Bounds

        If (B1 Is Nothing) And (B2 Is Nothing) Then
            Inner = Nothing
        ElseIf (B1 Is Nothing) Then
            Inner = B2
        ElseIf (B2 Is Nothing) Then
            Inner = B1
        Else
            N.XLeft = IIf(B1.XLeft < B2.XLeft, B2.XLeft, B1.XLeft)
            N.XRight = IIf(B1.XRight > B2.XRight, B2.XRight, B1.XRight)
            N.YLow = IIf(B1.YLow < B2.YLow, B2.YLow, B1.YLow)
            N.YHigh = IIf(B1.YHigh > B2.YHigh, B2.YHigh, B1.YHigh)
            Inner = N
        End If

    End Function

    Public Shared Function TransparentColor(ByVal Color As Color, ByVal Transparency As Single) As Color
        ' convert Transparency to alpha channel value and combine with a color

        Dim t As Double
        Dim Alpha As Integer

        t = Transparency
        If t < 0 Then t = 0
        If t > 1 Then t = 1
        ' Transparency 0 means opaque and 1 means fully clear. For example, 0.5 gives Int(128) =
        ' 128, and 0 gives 256, which the next line lowers to 255, the largest alpha FromArgb
        ' accepts.
        Alpha = Int((1 - t) * 256)
        If Alpha = 256 Then Alpha = 255
        Return Color.FromArgb(Alpha, Color.R, Color.G, Color.B)

    End Function


#Region "DrawInfoPoint"

    Public Shared Sub DrawPoint(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoPoint, ByVal x As Single, ByVal y As Single, ByVal DrawMode As DrawModeClass)

        ' The test is inclusive, so a point lying exactly on an edge of T.Scale is still drawn. A
        ' point outside is dropped whole.
        If DrawMode.ClipToTemplate Then
            If (x < T.Scale.XLeft) Or (x > T.Scale.XRight) Or (y < T.Scale.YLow) Or (y > T.Scale.YHigh) Then Exit Sub
        End If

        ' Markers are drawn only when no icon is set. The pen and brush are created for each call
        ' and disposed after Shape.Draw.
        If I.Icon Is Nothing Then
            Dim MyPen As New Pen(I.OutlineColor)
            Dim MyBrush As New SolidBrush(I.FillColor)
            If DrawMode.Type = DrawModeType.Highlighted Then
                MyPen.Color = I.HLColor
                MyBrush.Color = I.HLColor
            End If
            If I.Transparency > 0 Then
                MyPen.Color = Color.FromArgb(I.Transparency, MyPen.Color)
                MyBrush.Color = Color.FromArgb(I.Transparency, MyBrush.Color)
            End If
            ' The position is converted to pixels here, while Size is passed on unchanged.
            I.Shape.Draw(G, T.XToPixel(x), T.YToPixel(y), I.Size, MyPen, MyBrush)
            MyPen.Dispose()
            MyBrush.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' A single point has a zero-width extent: XLeft = XRight = x and YLow = YHigh = y.
    ''' </summary>
    Public Shared Function DrawRangePoint(ByVal x As Single, ByVal y As Single) As Bounds

        Dim B As New Bounds

        B.XLeft = x
        B.XRight = x
        B.YLow = y
        B.YHigh = y

        DrawRangePoint = B

    End Function

    Public Shared Sub DrawPointsSpaced(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoPoint, ByVal xLo As Single, ByVal xHi As Single, ByVal y() As Single, ByVal DrawMode As DrawModeClass)
        ' Draw array of points spaced equally between xLo and xHi

        Dim n As Integer
        Dim i1 As Integer = y.GetUpperBound(0)

        If i1 < 0 Then Exit Sub

        ' n runs 0..i1, so x steps from xLo to xHi in i1 equal gaps. Example: i1 = 3 over
        ' 0..10 gives 0, 3.33, 6.67, 10. A single point sits at xLo.
        For n = 0 To i1
            DrawPoint(T, G, I, xLo + (xHi - xLo) * n / Math.Max(i1, 1), y(n), DrawMode)
        Next

    End Sub

    ''' <summary>
    ''' The x extent is taken straight from xLo and xHi, even when they come in reverse order. Only
    ''' y is scanned for its minimum and maximum.
    ''' </summary>
    Public Shared Function DrawRangePointsSpaced(ByVal xLo As Single, ByVal xHi As Single, ByVal y() As Single) As Bounds

        Dim B As New Bounds

        Dim n As Integer
        Dim i1 As Integer = y.GetUpperBound(0)

        ' An empty array returns Nothing, which Outer and Inner treat as "no extent".
        If i1 < 0 Then Exit Function

        B.XLeft = xLo
        B.XRight = xHi
        B.YLow = y(0)
        B.YHigh = y(0)
        For n = 1 To i1
            If y(n) < B.YLow Then B.YLow = y(n)
            If y(n) > B.YHigh Then B.YHigh = y(n)
        Next

        DrawRangePointsSpaced = B
    End Function

    Public Shared Sub DrawPoints(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoPoint, ByVal x() As Single, ByVal y() As Single, ByVal DrawMode As DrawModeClass)
        ' Draw array of points

        Dim n As Integer
        Dim i1 As Integer = y.GetUpperBound(0)

        ' why both? because for bars, x may be shorter than y
        If x.GetUpperBound(0) < y.GetUpperBound(0) Then i1 = x.GetUpperBound(0)

        If i1 < 0 Then Exit Sub

        For n = 0 To i1
            DrawPoint(T, G, I, x(n), y(n), DrawMode)
        Next

    End Sub

    ''' <summary>
    ''' Scans only the paired prefix of x and y, as long as the shorter array, so extra entries in
    ''' the longer array never affect the range.
    ''' </summary>
    Public Shared Function DrawRangePoints(ByVal x() As Single, ByVal y() As Single) As Bounds

        Dim B As New Bounds

        Dim n As Integer
        Dim i1 As Integer = y.GetUpperBound(0)

        ' why both? because for bars, x may be shorter than y
        If x.GetUpperBound(0) < y.GetUpperBound(0) Then i1 = x.GetUpperBound(0)

        If i1 < 0 Then Exit Function

        B.XLeft = x(0)
        B.XRight = x(0)
        B.YLow = y(0)
        B.YHigh = y(0)
        For n = 1 To i1
            If x(n) < B.XLeft Then B.XLeft = x(n)
            If x(n) > B.XRight Then B.XRight = x(n)
            If y(n) < B.YLow Then B.YLow = y(n)
            If y(n) > B.YHigh Then B.YHigh = y(n)
        Next

        DrawRangePoints = B
    End Function

#End Region

#Region "DrawInfoLine"

    Public Shared Sub DrawLineSpaced(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoLine, ByVal xLo As Single, ByVal xHi As Single, ByVal y() As Single, ByVal DrawMode As DrawModeClass)
        ' Draw array of points spaced equally between xLo and xHi

        Dim n As Integer
        ' i1 holds the count of values here, not the upper bound, so the loop below draws i1 - 1
        ' segments. A single value draws no segment, only its marker.
        Dim i1 As Integer = y.GetUpperBound(0) + 1

        If i1 = 0 Then Exit Sub

        Dim p1 As PointF
        Dim p2 As PointF
        Dim Skip As Boolean

        ' This pen uses only LineColor, at the default width and dash style. Unlike the x/y
        ' DrawLine, Selected mode gets no special pen here.
        Dim ThisPen As New Pen(I.LineColor)
        If DrawMode.Type = DrawModeType.Highlighted Then ThisPen.Color = I.HLColor

        For n = 0 To (i1 - 2)
            p1 = New PointF(xLo + (xHi - xLo) * n / (i1 - 1), y(n))
            p2 = New PointF(xLo + (xHi - xLo) * (n + 1) / (i1 - 1), y(n + 1))
            ' ClipLine rewrites p1 and p2 in user units against T.Scale before TranPoint converts
            ' them, and it sets Skip when the segment lies wholly outside.
            If DrawMode.ClipToTemplate Then ClipLine(T.Scale, p1, p2, Skip)
            If Not Skip Then
                p1 = T.TranPoint(p1.X, p1.Y)
                p2 = T.TranPoint(p2.X, p2.Y)
                G.DrawLine(ThisPen, p1, p2)
            End If
        Next
        ThisPen.Dispose()

        ' Then draw the points themselves
        If I.Points.Shape.Name <> "None" Then
            ' Markers go on after all segments so they sit on top, and they use the same spacing
            ' formula, so each one lands on a vertex.
            DrawPointsSpaced(T, G, I.Points, xLo, xHi, y, DrawMode)
        End If

    End Sub

    Public Shared Function DrawRangeLineSpaced(ByVal xLo As Single, ByVal xHi As Single, ByVal y() As Single) As Bounds
        Return DrawRangePointsSpaced(xLo, xHi, y)
    End Function

    ''' <summary>
    ''' Category n is centred on x = n with half a unit on each side, so 3 categories span
    ''' -0.5..2.5. Categories past the end of y still widen the x extent but add nothing to the y
    ''' range.
    ''' </summary>
    Public Shared Function DrawRangeLineCategories(ByVal NCategories As Integer, ByVal y() As Single) As Bounds
        ' Range of a line (really a bar graph) over a sequence of categories

        Dim B As New Bounds

        Dim n As Integer
        Dim i1 As Integer = y.GetUpperBound(0)

        ' Zero categories returns Nothing, the empty extent that Outer and Inner accept.
        If NCategories = 0 Then Return Nothing

        B.XLeft = -0.5
        B.XRight = NCategories - 0.5
        B.YLow = y(0)
        B.YHigh = y(0)
        For n = 1 To (NCategories - 1)
            ' allow for non graphed categories
            If n <= i1 Then
                If y(n) < B.YLow Then B.YLow = y(n)
                If y(n) > B.YHigh Then B.YHigh = y(n)
            End If
        Next

        Return B

    End Function

    Public Shared Sub DrawLine(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoLine, ByVal x() As Single, ByVal y() As Single, ByVal DrawMode As DrawModeClass)
        ' Draw array of points

        Dim n As Integer
        ' The segment count follows y alone, and each segment reads x at the same index, so x
        ' needs at least as many entries as y here. DrawPoints, called later, uses only the
        ' shorter length.
        Dim i1 As Integer = y.GetUpperBound(0) + 1

        If i1 = 0 Then Exit Sub

        Dim p1 As PointF
        Dim p2 As PointF
        Dim Skip As Boolean

        Dim ThisPen As New Pen(I.LineColor, I.LineWidth)
        ThisPen.DashStyle = I.Line.DashStyle
        If DrawMode.Type = DrawModeType.Highlighted Then ThisPen.Color = I.HLColor
        If DrawMode.Type = DrawModeType.Selected Then
            ThisPen.Color = I.HLColor
            ' Selected mode draws in the highlight colour at double width, so a LineWidth of 1.5
            ' becomes 3.
            ThisPen.Width = I.LineWidth * 2
        End If

        For n = 0 To (i1 - 2)
            p1 = New PointF(x(n), y(n))
            p2 = New PointF(x(n + 1), y(n + 1))
            ' Skip is reset by every ClipLine call and stays False when clipping is off.
            If DrawMode.ClipToTemplate Then ClipLine(T.Scale, p1, p2, Skip)
            If Not Skip Then
                p1 = T.TranPoint(p1.X, p1.Y)
                p2 = T.TranPoint(p2.X, p2.Y)
                G.DrawLine(ThisPen, p1, p2)
            End If
        Next
        ThisPen.Dispose()

        ' Then draw the points themselves
        If I.Points.Shape.Name <> "None" Then
            DrawPoints(T, G, I.Points, x, y, DrawMode)
        End If

    End Sub

    Public Shared Function DrawRangeLine(ByVal x() As Single, ByVal y() As Single) As Bounds
        Return DrawRangePoints(x, y)
    End Function

    ''' <summary>
    ''' Returns the distance to the nearest listed vertex, not to the segments between them. It
    ''' compares squared distances and takes the square root only of the smallest. DistBest = -1
    ''' marks "none yet", so an empty y leaves -1 and Math.Sqrt returns NaN.
    ''' </summary>
    Public Shared Function DistLineFast(ByVal x() As Single, ByVal y() As Single, ByVal X1 As Double, ByVal Y1 As Double) As Double

        ' Get distance from a point to a line defined by points, pretty fast

        Dim i As Integer
        Dim iMax As Long
        Dim Dist1 As Double
        Dim DistBest As Double

        DistBest = -1
        iMax = y.GetUpperBound(0) + 1

        For i = 0 To iMax - 1
            Dist1 = (X1 - x(i)) * (X1 - x(i)) + (Y1 - y(i)) * (Y1 - y(i))
            If (DistBest = -1) Or (Dist1 < DistBest) Then DistBest = Dist1
        Next

        Return Math.Sqrt(DistBest)
    End Function


    ''' <summary>
    ''' Splits the points into parallel x and y arrays and hands them to the array form of DrawLine.
    ''' An empty Pts gives empty arrays, which draw nothing.
    ''' </summary>
    Public Shared Sub DrawLine(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoLine, ByVal Pts() As PointF, ByVal DrawMode As DrawModeClass)
        Dim iMax As Long
        iMax = Pts.GetUpperBound(0)
        Dim x(0 To iMax) As Single
        Dim y(0 To iMax) As Single
        For j As Long = 0 To iMax
            x(j) = Pts(j).X
            y(j) = Pts(j).Y
        Next
        DrawLine(T, G, I, x, y, DrawMode)
    End Sub

    ''' <summary>
    ''' Splits the points the same way for the range. An empty Pts makes DrawRangePoints return
    ''' Nothing.
    ''' </summary>
    Public Shared Function DrawRangeLine(ByVal Pts() As PointF) As Bounds
        Dim iMax As Long
        iMax = Pts.GetUpperBound(0)
        Dim x(0 To iMax) As Single
        Dim y(0 To iMax) As Single
        For i As Long = 0 To iMax
            x(i) = Pts(i).X
            y(i) = Pts(i).Y
        Next
        Return DrawRangePoints(x, y)
    End Function

#End Region

#Region "DrawInfoText"

    Public Shared Sub DrawText(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoText, ByVal x As Single, ByVal y As Single, ByVal Txt As String, ByVal DrawMode As DrawModeClass)
        Dim TempBrush As SolidBrush = I.Colour

        ' A highlight gets a brush of its own, so I.Colour keeps its colour for later draws.
        If DrawMode.Type = DrawModeType.Highlighted Then
            TempBrush = New SolidBrush(I.ColourHL)
        End If

        G.DrawString(Txt, I.Font.Font, TempBrush, T.TranPoint(x, y))
        ' Only the brush made for the highlight is disposed. The shared I.Colour brush is left to
        ' its owner.
        If TempBrush IsNot I.Colour Then TempBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Treats (x, y) as the top-left corner of the text. T.XToUser and T.YToUser turn the measured
    ''' pixel width and height into user units, so the box extends right from x and down from YHigh
    ''' = y to YLow. G is used only for measuring.
    ''' </summary>
    Public Shared Function DrawRangeText(ByVal T As Template, ByVal G As Graphics, ByVal I As DrawInfoText, ByVal x As Single, ByVal y As Single, ByVal Txt As String) As Bounds

        Dim B As New Bounds

        B.XLeft = x
        B.YHigh = y
        B.XRight = x + T.XToUser(G.MeasureString(Txt, I.Font.Font).Width)
        B.YLow = y - T.YToUser(G.MeasureString(Txt, I.Font.Font).Height)

        DrawRangeText = B

    End Function

#End Region

    ''' <summary>
    ''' Cuts a segment to B in two passes, first against the x edges and then against the y edges,
    ''' sliding each outside end along the line by linear interpolation. P1 and P2 are changed in
    ''' place, and Skip is set only when both ends lie beyond the same edge. Example: with B
    ''' spanning 0..10 on both axes, P1 (-5, 0) and P2 (5, 10), P1 moves to (0, 5) and nothing else
    ''' is outside.
    ''' </summary>
    Private Shared Sub ClipLine(ByVal B As Bounds, ByRef P1 As PointF, ByRef P2 As PointF, ByRef Skip As Boolean)
        ' Clip a line so that it lies entirely within B

        Skip = False
        If P1.X < B.XLeft Then
            If P2.X < B.XLeft Then Skip = True : Exit Sub
            P1.Y = P1.Y + (P2.Y - P1.Y) * (B.XLeft - P1.X) / (P2.X - P1.X)
            P1.X = B.XLeft
        ElseIf P1.X > B.XRight Then
            If P2.X > B.XRight Then Skip = True : Exit Sub
            P1.Y = P1.Y + (P2.Y - P1.Y) * (B.XRight - P1.X) / (P2.X - P1.X)
            P1.X = B.XRight
        End If

        ' P1 is already inside the x range at this point, so this interpolation works from its
        ' clipped position.
        If P2.X < B.XLeft Then
            P2.Y = P2.Y + (P1.Y - P2.Y) * (B.XLeft - P2.X) / (P1.X - P2.X)
            P2.X = B.XLeft
        ElseIf P2.X > B.XRight Then
            P2.Y = P2.Y + (P1.Y - P2.Y) * (B.XRight - P2.X) / (P1.X - P2.X)
            P2.X = B.XRight
        End If

        ' The y pass starts from the points as the x pass left them.
        If P1.Y < B.YLow Then
            If P2.Y < B.YLow Then Skip = True : Exit Sub
            P1.X = P1.X + (P2.X - P1.X) * (B.YLow - P1.Y) / (P2.Y - P1.Y)
            P1.Y = B.YLow
        ElseIf P1.Y > B.YHigh Then
            If P2.Y > B.YHigh Then Skip = True : Exit Sub
            P1.X = P1.X + (P2.X - P1.X) * (B.YHigh - P1.Y) / (P2.Y - P1.Y)
            P1.Y = B.YHigh
        End If
        If Skip Then Exit Sub

        If P2.Y < B.YLow Then
            P2.X = P2.X + (P1.X - P2.X) * (B.YLow - P2.Y) / (P1.Y - P2.Y)
            P2.Y = B.YLow
        ElseIf P2.Y > B.YHigh Then
            P2.X = P2.X + (P1.X - P2.X) * (B.YHigh - P2.Y) / (P1.Y - P2.Y)
            P2.Y = B.YHigh
        End If

    End Sub


End Class

''' <summary>
''' Copies what a control shows in its client area into a Bitmap, for saving to a file or placing on
''' the clipboard.
''' </summary>
Public Class ImageFns

    Private Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As System.IntPtr, _
            ByVal nXDest As Integer, ByVal nYDest As Integer, _
            ByVal nWidth As Integer, ByVal nHeight As Integer, _
            ByVal hdcSrc As System.IntPtr, _
            ByVal nXSrc As Integer, ByVal nYSrc As Integer, _
            ByVal dwRop As Integer) As Boolean

    ''' <summary>
    ''' Raster operation passed to BitBlt to make a straight copy of the source pixels.
    ''' </summary>
    Private Const SRCCOPY As Int32 = 13369376

    Public Shared Sub SaveImage(ByVal F As Control, ByVal txtFile As String)
        Dim dest_gr As Graphics = F.CreateGraphics
        Dim pic_bm As Bitmap = GetImage(dest_gr, F.ClientSize.Width, F.ClientSize.Height)
        ' The file is always written in BMP format, whatever extension txtFile has.
        pic_bm.Save(txtFile, Imaging.ImageFormat.Bmp)
    End Sub

    Public Shared Sub CopyImage(ByVal F As Control)
        Dim dest_gr As Graphics = F.CreateGraphics
        Dim pic_bm As Bitmap = GetImage(dest_gr, F.ClientSize.Width, F.ClientSize.Height)
        Clipboard.SetDataObject(pic_bm)
    End Sub

    ''' <summary>
    ''' Creates a bitmap compatible with me_gr, then blits from me_gr's device context into the
    ''' bitmap's, starting at (0, 0), so PicWidth and PicHeight decide how much is taken. Each
    ''' GetHdc is paired with a ReleaseHdc before returning, since a Graphics cannot be drawn on
    ''' while its HDC is held.
    ''' </summary>
    Public Shared Function GetImage(ByVal me_gr As Graphics, ByVal PicWidth As Integer, ByVal PicHeight As Integer) As Bitmap
        ' Make an image of this control and return it.
        Dim pic_bm As New Bitmap(PicWidth, PicHeight, me_gr)
        Dim pic_gr As Graphics = Graphics.FromImage(pic_bm)
        Dim dest_dc As IntPtr = pic_gr.GetHdc()
        Dim src_dc As IntPtr = me_gr.GetHdc()
        BitBlt(dest_dc, 0, 0, PicWidth, PicHeight, src_dc, 0, 0, SRCCOPY)
        me_gr.ReleaseHdc(src_dc)
        pic_gr.ReleaseHdc(dest_dc)
        Return pic_bm
    End Function

End Class
