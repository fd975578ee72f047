''' <summary>
''' Draws a chart frame: a boundary rectangle, then tick marks or grid lines, tick labels and a
''' title for a bottom X axis and a left Y axis. Draw first calls SetTic on each axis with the
''' template's scale range, which rewrites TicSpacing and TicFirst while AutoTic is on. DrawTics,
''' DrawTxt and DrawLabel then read those fields, map data values to pixels through the Template's
''' TranPoint, XToPixel and YToPixel, and step tick values upward from TicFirst to the scale's high
''' end. DrawTxt asks the axis for FontToFit, which shrinks the text font until the widest label
''' fits its space. All per-axis settings live as public fields of Axis.
''' </summary>
Public Class GraphBase
    Implements DrawableObject
    'General Properties
    Private pDrawMode As New DrawModeClass    'Not Implimented
    ''' <summary>
    ''' Held as Object and read back through CBool, so Visible reports True until it is set.
    ''' </summary>
    Private pVisible As Object = True         'Not Implimented
    Private pLayer As Layer                   'Not Implimented

    'Specific Objects
    Public GraphBoundary As New Pen(Color.Black)
    ''' <summary>
    ''' Type is read-only after construction, so these two instances always draw at the bottom and
    ''' left edges.
    ''' </summary>
    Public XAxis As New GraphBase.Axis(AxisType.HorLow)
    Public YAxis As New GraphBase.Axis(AxisType.VertLeft)

    Public Property DrawMode() As DrawModeClass Implements DrawableObject.DrawMode
        Get
            Return pDrawMode
        End Get
        Set(ByVal Value As DrawModeClass)
            pDrawMode = Value
        End Set
    End Property

    Public Property Visible() As Boolean Implements DrawableObject.Visible
        Get
            Return CBool(pVisible)
        End Get
        Set(ByVal Value As Boolean)
            pVisible = Value
        End Set
    End Property

    Public Property Layer() As Layer Implements DrawableObject.Layer
        Get
            Return pLayer
        End Get
        Set(ByVal Value As Layer)
            pLayer = Value
        End Set
    End Property

    ''' <summary>
    ''' Picks which edge of the plot box an axis sits on; the drawing routines switch on it to
    ''' choose the baseline and the text offset.
    ''' </summary>
    Public Enum AxisType
        HorLow = 0
        VertLeft = 1
        HorHigh = 2
        VertRight = 3
    End Enum

    ''' <summary>
    ''' Type of values to appear on axis labels
    ''' </summary>
    Public Enum LabelType
        NUMERIC = 0
        CATEGORY = 1
        DATETIME = 2
    End Enum

    Public Class Axis
        Private pType As AxisType
        Public ReadOnly Property Type() As AxisType
            Get
                Return pType
            End Get
        End Property

        Sub New(ByVal Type As AxisType)
            pType = Type
        End Sub
        'Lines
        Public Tic As Boolean = True
        ''' <summary>
        ''' While True, SetTic replaces TicFirst and TicSpacing on every Draw; set it False to keep
        ''' manual values.
        ''' </summary>
        Public AutoTic As Boolean = True
        Public TicFirst As Single = 0
        Public TicSpacing As Single = 10
        Public TicOutside As Boolean = False
        ''' <summary>
        ''' Tick length in data units is this fraction of the other axis's range, doubled for
        ''' labeled ticks: Y from 0 to 50 gives X-axis ticks of 1 unit, or 2 where a label sits.
        ''' </summary>
        Public TicLenPropn As Single = 0.02     '(Tic Length) / (Boundary Length)
        Public TicPen As New Pen(Color.Black)

        Public Grid As Boolean = False
        Public GridPen As New Pen(Color.Black)

        'Text
        Public Text As Boolean = True
        ''' <summary>
        ''' When True the TextFormat getter derives a format from TicSpacing instead of returning
        ''' the stored one.
        ''' </summary>
        Public TextAutoFormat As Boolean = True
        Private pTextFormat As String = "#"
        Public Property TextFormat() As String
            Get
                If TextAutoFormat = False Then
                    Return pTextFormat
                Else
                    Dim TS As Single = Me.TicSpacing
                    ' Auto format by spacing: above 10000 or at most 0.001 gives scientific
                    ' notation, (1, 10000] gives "#" with no decimals, and between adds one zero
                    ' per power of ten below 1, so 0.05 runs 0.5 then 5 and returns "0.00". A
                    ' spacing of exactly 1 reaches the loop branch and returns "0." with no zeros
                    ' added.
                    If TS > 10000 Then
                        Return "0.0E-0"
                    ElseIf TS > 1 Then
                        Return "#"
                    ElseIf TS > 0.001 Then
                        Dim S As String = "0."
                        While TS < 1
                            TS = TS * 10
                            S += "0"
                        End While
                        Return S
                    Else
                        Return "0.0E-0"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' Assigning any format switches auto formatting off for good, until TextAutoFormat
                ' is set True again.
                TextAutoFormat = False
                pTextFormat = Value
            End Set
        End Property

        ''' <summary>
        ''' TextFirst is the 1-based tick number that gets the first label, and TextSpacing labels
        ''' every nth tick after it.
        ''' </summary>
        Public TextFirst As Integer = 1
        Public TextSpacing As Integer = 1
        Public TextPen As New Pen(Color.Black)
        Public TextBrush As New SolidBrush(Color.Black)
        Public TextFont As New FontI("Arial", 10)

        Public ReadOnly Property [Scale](ByVal T As Template) As Range
            Get
                ' A new Range is built on each read, and the walking loops below re-read it at
                ' every step.
                Dim R As New Range
                If pType = AxisType.HorLow Or pType = AxisType.HorHigh Then
                    R.Low = T.Scale.XLeft
                    R.High = T.Scale.XRight
                Else
                    R.Low = T.Scale.YLow
                    R.High = T.Scale.YHigh
                End If
                Return R
            End Get
        End Property

        ''' <summary>
        ''' The setter couples other fields: CATEGORY fixes ticks at 0, 1, 2... with AutoTic off so
        ''' SetTic cannot move them, DATETIME fixes the text format to "HH:mm:ss" but leaves ticks
        ''' automatic, and NUMERIC turns AutoTic back on while leaving TextAutoFormat as it is.
        ''' CategoryLabels is read by tick number counted from TicFirst, and ticks past its end get
        ''' empty text.
        ''' </summary>
        Private pLabelType As LabelType = LabelType.NUMERIC
        ''' <summary>
        ''' Type of values to handle and display along axis
        ''' </summary>
        Public Property LabelType() As LabelType
            Get
                Return pLabelType
            End Get
            Set(ByVal Value As LabelType)
                pLabelType = Value
                If pLabelType = GALVENIA.GraphicsV3.GraphBase.LabelType.CATEGORY Then
                    AutoTic = False
                    TicFirst = 0
                    TicSpacing = 1
                ElseIf pLabelType = GALVENIA.GraphicsV3.GraphBase.LabelType.DATETIME Then
                    TextAutoFormat = False
                    pTextFormat = "HH:mm:ss"
                Else
                    AutoTic = True
                End If
            End Set
        End Property

        ' For category lables
        Public CategoryLabels() As String = {""}

        ' For datetime lables
        Public DateTimeStart As Date = TimeValue("00:00:00")
        ''' <summary>
        ''' A tick value V is read as a count of these intervals added to DateTimeStart; DrawTxt
        ''' adds V's fraction separately as the next smaller unit.
        ''' </summary>
        Public DateTimeInterval As DateInterval = DateInterval.Hour

        Public Function SetTic(ByVal Lo As Single, ByVal Hi As Single) As Object
            ' Aims for about seven ticks and rounds the spacing to 1, 2 or 5 times a power of ten.
            ' Range 0 to 100: log10(100/7) = 1.155, magnitude 1, leftover 0.155 < log10(15/7) =
            ' 0.331, so spacing 10. Range 0 to 35: log10(5) = 0.699 > log10(30/7) = 0.632, so
            ' spacing 5. Hi must exceed Lo for the logarithm to be finite.
            If AutoTic Then
                Dim OrderOfMag As Single
                Dim OrderOfMagLeftOver As Single
                Dim C As Single = Hi - Lo
                OrderOfMag = Int(Math.Log10(C / 7))
                OrderOfMagLeftOver = CType(Math.Log10(C / 7) - OrderOfMag, Single)
                If OrderOfMagLeftOver < Math.Log10(15 / 7) Then
                    TicSpacing = CType(10 ^ (OrderOfMag), Single)
                ElseIf OrderOfMagLeftOver < Math.Log10(30 / 7) Then
                    TicSpacing = CType(2 * 10 ^ (OrderOfMag), Single)
                Else
                    TicSpacing = CType(5 * 10 ^ (OrderOfMag), Single)
                End If
                ' Int floors, so the first tick sits at or below Lo: Lo -13 with spacing 5 gives
                ' Int(-2.6) = -3 and TicFirst -15. The function returns Nothing every time; its
                ' result lives in the fields.
                TicFirst = TicSpacing * Int(Lo / TicSpacing)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Reveals font in best size to fit within given width
        ''' </summary>
        ''' <param name="T">Associated template</param>
        ''' <param name="G">Graphic context to draw on</param>
        ''' <param name="MaxWidth">Maximum allowed width to draw string</param>
        ''' <remarks>Could shrink a lot of string rendering code if moved</remarks>
        Function FontToFit(ByVal T As Template, ByVal G As System.Drawing.Graphics, ByVal MaxWidth As Single) As FontI

            ' Starts from TextFont's size and drops one point at a time, re-measuring every label
            ' each step, until the widest fits MaxWidth or the size reaches 2; a font starting at
            ' 2 or below is never shrunk. Name and style are kept.
            Dim FontSize As Single = Me.TextFont.Size
            Dim MaxSize As Single = Me.LongestText(T, G, FontSize)

            'Cycle through until it will fit
            While MaxSize > MaxWidth And FontSize > 2
                FontSize -= 1
                MaxSize = Me.LongestText(T, G, FontSize)
            End While

            'return a font object pointed at file with given size
            Return New FontI(Me.TextFont.Name, FontSize, Me.TextFont.Style)

        End Function

        ''' <summary>
        ''' Determines the size in pixels of the longest string on the current template
        ''' </summary>
        ''' <param name="T">Template to draw on</param>
        ''' <param name="G">Graphics context to draw on</param>
        ''' <param name="FSize">Font size to use to calculate width</param>
        ''' <returns>Length in pixel of the longest string</returns>
        Private Function LongestText(ByVal T As Template, ByVal G As System.Drawing.Graphics, ByVal FSize As Single) As Single

            'Used for string implimentation
            Dim MaxWidth As Single = 0
            Dim StrWidth As Single 'will travel thru heap frequently, realloc ok
            ' Measures the label at every visible tick, not just the ones DrawTxt labels, so the
            ' width found can exceed what is drawn.
            Dim drawFont As New System.Drawing.Font(Me.TextFont.Name, FSize, Me.TextFont.Style)

            Dim V As Single = Me.TicFirst 'To search from first tick
            Dim I As Integer = 0

            'Cycle thorugh in expected order until
            'on first visible tick
            While V < Me.Scale(T).Low
                I += 1
                V += Me.TicSpacing
            End While

            'Cycle thorugh, ticking one by one, and outputting until
            'we hit bottom of scale
            While V <= Me.Scale(T).High

                Select Case Me.LabelType

                    Case LabelType.NUMERIC

                        'Get width of current string
                        StrWidth = G.MeasureString(Format(V, Me.TextFormat), drawFont).Width

                    Case LabelType.CATEGORY

                        'Conditional in place as There maybe every fewer labels then tick marks
                        If I <= Me.CategoryLabels.GetUpperBound(0) Then 'within lable array size
                            StrWidth = G.MeasureString(Me.CategoryLabels(I), drawFont).Width
                        Else
                            StrWidth = 0
                        End If
                        I += 1

                    ' This measures DateAdd's result alone, without the fractional remainder
                    ' DrawTxt adds before formatting.
                    Case GraphBase.LabelType.DATETIME

                        'Calculate the value of the current tick
                        Dim X As Date = DateAdd(Me.DateTimeInterval, V, Me.DateTimeStart)

                        'Get width of current string
                        StrWidth = G.MeasureString(Format(X, Me.TextFormat), drawFont).Width


                End Select

                'Adjust max width
                If StrWidth > MaxWidth Then MaxWidth = StrWidth

                V += Me.TicSpacing 'Hit next tick
            End While
            ' A Font is built on each call, and FontToFit calls this once per size tried, so it is
            ' released here.
            drawFont.Dispose()

            Return MaxWidth

        End Function

        'Labels
        Public LabelPen As New Pen(Color.Black)
        Public LabelBrush As New SolidBrush(Color.Black)
        Public LabelFont As New FontI("Arial", 12)
        Public Label As String = ""
    End Class

    Public Sub Draw(ByVal T As Template, ByVal G As Graphics) Implements DrawableObject.Draw
        'Set Scales
        XAxis.SetTic(T.Scale.XLeft, T.Scale.XRight)
        ' Ticks must be set before the drawing calls below, since those read the TicFirst and
        ' TicSpacing these calls write.
        YAxis.SetTic(T.Scale.YLow, T.Scale.YHigh)

        '                       & Draw Graph Boundary
        'Boundary - X bottom & Y left; draw clockwise (L to R & Bottom to top)
        Dim P(4) As PointF
        ' P(4) has five points; the fifth repeats the first so DrawLines closes the rectangle.
        With T.Scale
            P(0) = T.TranPoint(.XLeft, .YLow)
            P(1) = T.TranPoint(.XRight, .YLow)
            P(2) = T.TranPoint(.XRight, .YHigh)
            P(3) = T.TranPoint(.XLeft, .YHigh)
        End With
        P(4) = P(0)
        G.DrawLines(Me.GraphBoundary, P)
        '                       B Draw Graph Boundary

        '                       & Draw Axes
        If Me.XAxis.Grid Or Me.XAxis.Tic Then DrawTics(T, G, Me.XAxis)
        ' With Grid on, DrawTics draws full-width grid lines instead of ticks, and a title is
        ' drawn only when Label is not empty.
        If Me.XAxis.Text Then DrawTxt(T, G, Me.XAxis)
        If Me.XAxis.Label <> "" Then DrawLabel(T, G, Me.XAxis)
        If Me.YAxis.Grid Or Me.YAxis.Tic Then DrawTics(T, G, Me.YAxis)
        If Me.YAxis.Text Then DrawTxt(T, G, Me.YAxis)
        If Me.YAxis.Label <> "" Then DrawLabel(T, G, Me.YAxis)
        '                       B Draw Axes
    End Sub


#Region "Draw Axes"
    '                       & Draw Graph Axes
    Private Sub DrawTics(ByVal T As Template, ByVal G As Graphics, ByVal A As Axis)
        ' W walks every visible tick while V holds the next labeled value, so labeled ticks come
        ' out twice as long. TicFirst 0, spacing 10, TextFirst 1, TextSpacing 2: 0, 20, 40 are
        ' long and 10, 30 short.
        Dim V, W As Single
        Dim P1, P2 As PointF
        W = A.TicFirst
        V = A.TicFirst + (A.TextFirst - 1) * A.TicSpacing 'First Tick value to be labeled
        While W < A.Scale(T).Low 'traverse to first visible tick
            W += A.TicSpacing
        End While
        If A.TextSpacing > 1 Then
            While V < A.Scale(T).Low 'short circuit but first avoid failing ahead
                V += A.TextSpacing * A.TicSpacing
            End While
        Else
            ' With TextSpacing 1 the long-tick match is moved off the grid: TicFirst 0, spacing 10
            ' makes V -1, which no W equals, so every tick gets the single length.
            V -= 1 'prevent this comparison every until decrimint needed after
        End If
        While W <= A.Scale(T).High 'go till last visible tick
            Select Case (A.Type)
                Case GALVENIA.GraphicsV3.GraphBase.AxisType.HorHigh, GALVENIA.GraphicsV3.GraphBase.AxisType.HorLow
                    If A.Grid Then
                        P1 = T.TranPoint(W, T.Scale.YLow)
                        P2 = T.TranPoint(W, T.Scale.YHigh)
                    Else
                        Dim Lng As Single
                        If W = V Then
                            Lng = ((T.Scale.YHigh - T.Scale.YLow) * 2 * A.TicLenPropn)
                            V += A.TextSpacing * A.TicSpacing
                        Else : Lng = ((T.Scale.YHigh - T.Scale.YLow) * A.TicLenPropn)
                        End If
                        ' A negative length makes the tick grow outward from the box rather than
                        ' into the plot.
                        If A.TicOutside Then Lng = (Lng * -1)
                        ' Bottom ticks rise from YLow and top ticks drop from YHigh, so both point
                        ' inward before TicOutside flips them.
                        If A.Type = GALVENIA.GraphicsV3.GraphBase.AxisType.HorLow Then
                            P1 = T.TranPoint(W, T.Scale.YLow) 'left of baseline
                            P2 = T.TranPoint(W, CType(T.Scale.YLow + Lng, Single))
                        Else
                            P1 = T.TranPoint(W, T.Scale.YHigh) 'right of baseline
                            P2 = T.TranPoint(W, CType(T.Scale.YHigh - Lng, Single))
                        End If
                    End If
                Case GALVENIA.GraphicsV3.GraphBase.AxisType.VertLeft, GALVENIA.GraphicsV3.GraphBase.AxisType.VertRight
                    If A.Grid Then
                        P1 = T.TranPoint(T.Scale.XLeft, W)
                        P2 = T.TranPoint(T.Scale.XRight, W)
                    Else
                        Dim Lng As Single
                        If W = V Then
                            Lng = ((T.Scale.XRight - T.Scale.XLeft) * 2 * A.TicLenPropn)
                            V += A.TextSpacing * A.TicSpacing
                        Else : Lng = ((T.Scale.XRight - T.Scale.XLeft) * A.TicLenPropn)
                        End If
                        If A.TicOutside Then Lng = (Lng * -1)
                        If A.Type = GALVENIA.GraphicsV3.GraphBase.AxisType.VertLeft Then
                            P1 = T.TranPoint(T.Scale.XLeft, W) 'below baseline
                            P2 = T.TranPoint(CType(T.Scale.XLeft + Lng, Single), W)
                        Else
                            P1 = T.TranPoint(T.Scale.XRight, W) 'above baseline
                            P2 = T.TranPoint(CType(T.Scale.XRight - Lng, Single), W)
                        End If
                    End If
            End Select
            If A.Grid Then
                ' GridPen and TicPen are chosen by the same Grid flag that picked the end points
                ' above.
                G.DrawLine(A.GridPen, P1, P2)
            Else : G.DrawLine(A.TicPen, P1, P2)
            End If
            W += A.TicSpacing
        End While
        '                       B Draw Graph Axes
    End Sub
    Private Sub DrawTxt(ByVal T As Template, ByVal G As Graphics, ByVal A As Axis)
        Dim P As PointF
        Dim Txt As String
        Dim Loc As PointF
        ' Labels start at tick number TextFirst and step TextSpacing ticks: TicFirst 0, spacing
        ' 10, TextFirst 2, TextSpacing 3 gives 10, 40, 70...
        Dim V As Single = A.TicFirst + (A.TextFirst - 1) * A.TicSpacing
        Dim m As Single

        '                           & Get Scale of Axis
        Dim WrkDateTimeVal As Date
        If A.Type = GALVENIA.GraphicsV3.GraphBase.AxisType.HorHigh Or A.Type = GALVENIA.GraphicsV3.GraphBase.AxisType.HorLow Then
            ' Width budget for FontToFit: a horizontal axis gets the pixel width of one tick
            ' spacing, widened by TextSpacing for categories; a vertical one, including VertRight,
            ' gets 80% of the left margin.
            m = T.XToPixel(T.Scale.XLeft + A.TicSpacing) - T.XToPixel(T.Scale.XLeft)
            If A.LabelType = GALVENIA.GraphicsV3.GraphBase.LabelType.CATEGORY Then m *= A.TextSpacing      ' just to give some seperation
        Else : m = CType(T.Margin.XLeft * 0.8, Single)
        End If
        Dim FitFont As FontI = A.FontToFit(T, G, m)
        '                           B Get Scale of Axis

        While V < A.Scale(T).Low
            V += A.TextSpacing * A.TicSpacing
        End While
        While V <= A.Scale(T).High


            Select Case A.LabelType

                Case GraphBase.LabelType.NUMERIC
                    Txt = Format(V, A.TextFormat)

                Case GraphBase.LabelType.CATEGORY
                    ' The label of the tick at V, counted from the first tick.
                    Dim k As Integer = CInt((V - A.TicFirst) / A.TicSpacing)
                    ' CInt rounds to the nearest integer, so small float drift in V still lands on
                    ' the right label: TicFirst 0, spacing 1, V 2.9999 gives k 3.
                    If k <= A.CategoryLabels.GetUpperBound(0) Then
                        Txt = A.CategoryLabels(k)
                    Else
                        Txt = ""
                    End If

                Case GraphBase.LabelType.DATETIME
                    WrkDateTimeVal = DateAdd(A.DateTimeInterval, V, A.DateTimeStart)
                    Select Case A.DateTimeInterval
                        Case DateInterval.Day
                            ' remainder separate into hours
                            Dim hrRemain As Integer = CType(24 * (V - Int(V)), Integer)
                            ' The fraction of V becomes whole units of the next smaller interval:
                            ' with Hour, V 2.5 adds 30 minutes; other intervals get no remainder.
                            WrkDateTimeVal = DateAdd(DateInterval.Hour, hrRemain, WrkDateTimeVal)
                        Case DateInterval.Hour
                            ' remainder separate into mins
                            Dim minRemain As Integer = CType(60 * (V - Int(V)), Integer)
                            WrkDateTimeVal = DateAdd(DateInterval.Minute, minRemain, WrkDateTimeVal)
                        Case DateInterval.Minute
                            ' remainder separate into secs
                            Dim secRemain As Integer = CType(60 * (V - Int(V)), Integer)
                            WrkDateTimeVal = DateAdd(DateInterval.Second, secRemain, WrkDateTimeVal)
                    End Select
                    Txt = Format(WrkDateTimeVal, A.TextFormat)
            End Select

            'Length (in physical model) - relevent to lines only
            Select Case A.Type
                ' Horizontal text is centered on its tick and offset by a tenth of that edge's
                ' margin; top text also moves up by its own height. Left text ends a tenth of the
                ' margin left of the axis, right text starts past it, and both are centered
                ' vertically. Each FitFont.Font read builds a new Font.
                Case GraphBase.AxisType.HorLow
                    P = T.TranPoint(V, T.Scale.YLow) 'left of baseline
                    Loc.X = P.X - G.MeasureString(Txt, FitFont.Font).Width / 2 : Loc.Y = P.Y + T.Margin.YLow / 10
                Case GraphBase.AxisType.HorHigh
                    P = T.TranPoint(V, T.Scale.YHigh) 'right of baseline
                    Loc.X = P.X - G.MeasureString(Txt, FitFont.Font).Width / 2 : Loc.Y = P.Y - T.Margin.YHigh / 10 - G.MeasureString(Txt, FitFont.Font).Height
                Case GraphBase.AxisType.VertLeft
                    P = T.TranPoint(T.Scale.XLeft, V) 'below baseline
                    Loc.X = P.X - G.MeasureString(Txt, FitFont.Font).Width - T.Margin.XLeft / 10 : Loc.Y = P.Y - G.MeasureString(Txt, FitFont.Font).Height / 2
                Case GraphBase.AxisType.VertRight
                    P = T.TranPoint(T.Scale.XRight, V) 'above baseline
                    Loc.X = P.X + T.Margin.XRight / 10 : Loc.Y = P.Y - G.MeasureString(Txt, FitFont.Font).Height / 2
            End Select
            G.DrawString(Txt, FitFont.Font, A.TextBrush, Loc)

            V += A.TextSpacing * A.TicSpacing
        End While
    End Sub
    Private Sub DrawLabel(ByVal T As Template, ByVal G As Graphics, ByVal A As Axis)
        Dim Loc As PointF
        Select Case (A.Type)
            ' Horizontal titles are centered across the plot's pixel width; the bottom one ends
            ' 90% into the bottom margin, the top one starts 10% into the top margin.
            Case GraphBase.AxisType.HorLow
                Loc.X = (T.XToPixel(T.Scale.XLeft) + T.XToPixel(T.Scale.XRight)) / 2
                Loc.X = Loc.X - G.MeasureString(A.Label, A.LabelFont.Font).Width / 2 : Loc.Y = CType(T.YToPixel(T.Scale.YLow) + (T.Margin.YLow * 0.9), Single)
                Loc.Y = Loc.Y - G.MeasureString(A.Label, A.LabelFont.Font).Height
                G.DrawString(A.Label, A.LabelFont.Font, A.LabelBrush, Loc)
            Case GraphBase.AxisType.HorHigh
                Loc.X = (T.XToPixel(T.Scale.XLeft) + T.XToPixel(T.Scale.XRight)) / 2
                Loc.X = Loc.X - G.MeasureString(A.Label, A.LabelFont.Font).Width / 2 : Loc.Y = CType(T.Margin.YHigh * 0.1, Single)
                G.DrawString(A.Label, A.LabelFont.Font, A.LabelBrush, Loc)
            Case GraphBase.AxisType.VertLeft
                ' Vertical titles are drawn rotated 270 degrees, so text runs upward from the
                ' origin; adding half the text width to the vertical center starts it low enough
                ' to end up centered.
                Loc.X = CType(T.Margin.XLeft * 0.1, Single) : Loc.Y = CType((T.YToPixel(T.Scale.YLow) + T.Margin.YHigh) / 2, Single)
                Loc.Y = Loc.Y + G.MeasureString(A.Label, A.LabelFont.Font).Width / 2
                G.TranslateTransform(Loc.X, Loc.Y)
                G.RotateTransform(270)
                G.DrawString(A.Label, A.LabelFont.Font, A.LabelBrush, 0, 0, StringFormat.GenericTypographic)
                ' ResetTransform clears the whole transform on G, including any the caller set
                ' before Draw.
                G.ResetTransform()
            Case GraphBase.AxisType.VertRight
                Loc.X = CType(T.XToPixel(T.Scale.XRight) + (T.Margin.XRight * 0.9), Single)
                ' After the rotation the text's height extends to the right, so subtracting it
                ' keeps the title inside 90% of the right margin.
                Loc.X = Loc.X - G.MeasureString(A.Label, A.LabelFont.Font).Height : Loc.Y = CType((T.YToPixel(T.Scale.YLow) + T.Margin.YHigh) / 2, Single)
                Loc.Y = Loc.Y + G.MeasureString(A.Label, A.LabelFont.Font).Width / 2
                G.TranslateTransform(Loc.X, Loc.Y)
                G.RotateTransform(270)
                G.DrawString(A.Label, A.LabelFont.Font, A.LabelBrush, 0, 0, StringFormat.GenericTypographic)
                G.ResetTransform()
        End Select
    End Sub
    '                       B Draw Graph Axes
#End Region

    Public Function DrawRange() As Bounds Implements DrawableObject.DrawRange
        ' Always Nothing, so callers get no bounds from this object.
        Return Nothing
    End Function

End Class
