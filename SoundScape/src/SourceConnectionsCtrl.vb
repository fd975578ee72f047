' Draws the lines that join each sound source, held in a background and a foreground
' SoundSourcesCtrl, to every sound path it references in a SoundPathsCtrl. Each line runs from
' this control's left edge at the source's height to its right edge at the path's height.
' SetControls must run first: it stores the three controls, subscribes to their change notices and
' builds the connection tables. Structural changes rebuild the tables with SetControlConnections
' and redraw, while plain moves only redraw. Each drawn line is kept as a LinePoints polyline, so
' a click near it can select the connection and offer to remove it.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Collections

Public Class SourceConnectionsCtrl

    ''' <summary>
    ''' Index 0 and 1 are the two source panels passed to SetControls, and every loop over the sides
    ''' runs from 0 to 1.
    ''' </summary>
    Private _SS(1) As SoundSourcesCtrl
    Private _SP As SoundPathsCtrl
    Private _newConnection As NewConnection
    ''' <summary>
    ''' Indexed by side, source control position and the source's path-handle position; each value
    ''' is the index of the matching path control in _SP.PathControls.
    ''' </summary>
    Private _SSConns()()() As Integer
    ''' <summary>
    ''' Same shape as _SSConns, holding the drawn polyline of each connection for hit testing.
    ''' </summary>
    Private _SSLines()()() As LinePoints
    ''' <summary>
    ''' Number of connections ending on each path control, used to spread line ends over that
    ''' control's height.
    ''' </summary>
    Private _SPNConns() As Integer
    Private _pen1 As New Pen(Color.Black, 2)
    Private _pen2 As New Pen(Color.Black, 4)
    ''' <summary>
    ''' Compared with a squared distance, so a click selects a line within 3 pixels.
    ''' </summary>
    Private _selDist As Single = 9
    Private _selSS As SoundSourceCtrl
    Private _selPathHandle As Integer
    Private _mnu As New ContextMenu

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        SetDragDrop.SetCursor(Me)
    End Sub

    Public Delegate Sub NewConnection(ByVal Path As SoundPath, ByVal Source As SoundSource)
    Public WriteOnly Property NewConnectionDelegate() As NewConnection
        Set(ByVal Value As NewConnection)
            _newConnection = Value
        End Set
    End Property

    ''' <summary>
    ''' Must run before the control paints, because Draw reads the tables that SetControlConnections
    ''' builds here.
    ''' </summary>
    Public Sub SetControls(ByVal SC1 As SoundSourcesCtrl, ByVal SC2 As SoundSourcesCtrl, ByVal PC As SoundPathsCtrl)
        _SS(0) = SC1
        _SS(1) = SC2
        _SP = PC
        _mnu.MenuItems.Add(New MenuItem("Remove Connection", AddressOf RemoveConnection))
        For n As Integer = 0 To 1
            _SS(n).SourcesChangedDel = AddressOf SourcesChanged
            _SS(n).SourceLocsChangedDel = AddressOf SourceLocsChanged
            _SS(n).PlayAloneDel = AddressOf PlayAlone
        Next
        _SP.PathsChangedDel = AddressOf PathsChanged
        _SP.PathLocsChangedDel = AddressOf PathLocsChanged
        _SP.NewConnectionDel = AddressOf NewConnectionFromPaths
        SetControlConnections()
    End Sub

    Private Sub SourcesChanged(ByVal SSCtrl As SoundSourcesCtrl)
        SetControlConnections()
        Draw()
        _SP.ResetLevels()
    End Sub

    Private Sub NewConnectionFromPaths(ByVal Path As SoundPath, ByVal Source As SoundSource)
        _newConnection(Path, Source)
        SetControlConnections()
        Draw()
        _SP.ResetLevels()
    End Sub

    Private Sub SourceLocsChanged(ByVal SSCtrl As SoundSourcesCtrl)
        Draw()
    End Sub

    Private Sub PathsChanged(ByVal SSCtrl As SoundPathsCtrl)
        SetControlConnections()
        Draw()
        _SP.ResetLevels()
    End Sub

    Private Sub PathLocsChanged(ByVal SSCtrl As SoundPathsCtrl)
        Draw()
    End Sub

    ''' <summary>
    ''' Calls DoPlayAlone(Start) on every source control in both panels except the one that asked,
    ''' then resets the path levels.
    ''' </summary>
    Private Sub PlayAlone(ByVal sender As SoundSourceCtrl, ByVal Start As Boolean)
        Dim SSC As SoundSourceCtrl
        For n1 As Integer = 0 To 1
            For n2 As Integer = 0 To _SS(n1).SourceControls.Count - 1
                SSC = CType(_SS(n1).SourceControls(n2), SoundSourceCtrl)
                If SSC IsNot sender Then SSC.DoPlayAlone(Start)
            Next
        Next
        _SP.ResetLevels()
    End Sub

    ''' <summary>
    ''' Rebuilds every table from scratch. Path handles are first gathered in PathControls order.
    ''' Each handle a source references is then matched against them, storing the path index and
    ''' counting it in _SPNConns. A handle with no matching path control leaves its entry at 0.
    ''' </summary>
    Private Sub SetControlConnections()

        ReDim _SSConns(1)
        ReDim _SSLines(1)
        For n As Integer = 0 To 1
            ReDim _SSConns(n)(_SS(n).SourceControls.Count - 1)
            ReDim _SSLines(n)(_SS(n).SourceControls.Count - 1)
        Next
        ReDim _SPNConns(_SP.PathControls.Count - 1)
        Dim SPC As SoundPathCtrl
        Dim PathHandleNums(_SP.PathControls.Count - 1) As Integer
        For n1 As Integer = 0 To _SP.PathControls.Count - 1
            SPC = CType(_SP.PathControls(n1), SoundPathCtrl)
            PathHandleNums(n1) = SPC.Path.Handle
        Next

        Dim SSC As SoundSourceCtrl
        Dim SP As PathHandles
        For n1 As Integer = 0 To 1
            For n2 As Integer = 0 To _SS(n1).SourceControls.Count - 1
                SSC = CType(_SS(n1).SourceControls(n2), SoundSourceCtrl)
                SP = SSC.Source.SoundPathHandles
                ReDim _SSConns(n1)(n2)(SP.Count - 1)
                ReDim _SSLines(n1)(n2)(SP.Count - 1)
                For n3 As Integer = 0 To SP.Count - 1
                    _SSLines(n1)(n2)(n3) = New LinePoints
                    For n4 As Integer = 0 To PathHandleNums.Length - 1
                        If SP(n3) = PathHandleNums(n4) Then
                            _SSConns(n1)(n2)(n3) = n4
                            _SPNConns(n4) += 1
                        End If
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Clears the surface and redraws every connection. The k-th of a source's n connections starts
    ''' at top + h(k+0.5)/n of its control, so a 60-pixel control with 3 paths gives 10, 30 and 50.
    ''' The path end uses a running count per path instead, so two lines into a 40-pixel path
    ''' control land at 10 and 30.
    ''' </summary>
    Private Sub Draw()

        CreateGraphics.Clear(BackColor)
        Dim PathCon() As Integer
        Dim SPC As SoundPathCtrl
        Dim SSC As SoundSourceCtrl
        Dim NConns(_SPNConns.Length - 1) As Integer
        Dim Y1, SSY1, SSY2, PY, SSY1A As Single
        ' Vertical extent of the path panel, from the path control's top plus the panel offset;
        ' lines ending outside it get clipped.
        Dim PYMin As Single = _SP.Top + _SP.panPaths.Top
        Dim PYMax As Single = PYMin + _SP.panPaths.Height
        For n1 As Integer = 0 To 1
            ' Same extent for this side's source panel, used to clip the source end.
            SSY1 = _SS(n1).Top + _SS(n1).panSources.Top
            SSY2 = SSY1 + _SS(n1).panSources.Height
            Dim CON()() As Integer = _SSConns(n1)
            For n2 As Integer = 0 To CON.Length - 1
                PathCon = CON(n2)
                SSC = CType(_SS(n1).SourceControls(n2), SoundSourceCtrl)
                SSY1A = _SS(n1).Top + _SS(n1).panSources.Top
                For n3 As Integer = 0 To PathCon.Length - 1
                    Y1 = CSng(SSC.Top + SSC.Height * (CSng(n3) + 0.5) / CSng(PathCon.Length))
                    Y1 += SSY1A
                    SPC = CType(_SP.PathControls(PathCon(n3)), SoundPathCtrl)
                    NConns(PathCon(n3)) += 1
                    PY = CSng(SPC.Top + SPC.Height * (CSng(NConns(PathCon(n3))) - 0.5) / CSng(_SPNConns(PathCon(n3))))
                    PY += _SP.Top + _SP.panPaths.Top
                    DrawLine(Y1, PY, SSY1, SSY2, PYMin, PYMax, _SSLines(n1)(n2)(n3))
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds one connection's polyline into ThisLinePts and draws it: a level run over the first
    ''' sixth of the width, a slanted run over the next four sixths and a level run over the last
    ''' sixth. When an end falls outside its range, the slanted run is cut where it crosses the
    ''' range edge. With a width of 600, y1 = 50, y2 = -50 and y2min = 0, the cut falls at x = 100 +
    ''' 400 × 50/100 = 300. With both ends outside, the list stays empty, so nothing is drawn or
    ''' hit-testable.
    ''' </summary>
    Private Sub DrawLine(ByVal y1 As Single, ByVal y2 As Single, ByVal y1min As Single, ByVal y1max As Single, ByVal y2min As Single, ByVal y2max As Single, ByRef ThisLinePts As LinePoints)

        Dim X1, X2Max As Single
        Dim X2A, X1A As Single

        X1 = CSng(Me.Width / 6)
        X2Max = X1 * 4
        ThisLinePts.Clear()
        If y1 >= y1min And y1 <= y1max Then
            ThisLinePts.Add(New PointF(0, y1))
            ThisLinePts.Add(New PointF(X1, y1))
            If y2 >= y2min And y2 <= y2max Then
                ThisLinePts.Add(New PointF(X1 + X2Max, y2))
                ThisLinePts.Add(New PointF(CSng(Me.Width), y2))
            ElseIf y2 < y2min Then
                X2A = X2Max * (y1 - y2min) / (y1 - y2)
                ThisLinePts.Add(New PointF(X1 + X2A, CSng(y2min)))
            Else
                X2A = X2Max * (y2max - y1) / (y2 - y1)
                ThisLinePts.Add(New PointF(X1 + X2A, CSng(y2max)))
            End If
        Else
            If y2 < y2min Or y2 > y2max Then Exit Sub
            If y1 >= y1min And y1 <= y1max Then
                ThisLinePts.Add(New PointF(X1, y1))
                ThisLinePts.Add(New PointF(X1 + X2Max, y2))
                ThisLinePts.Add(New PointF(CSng(Me.Width), y2))
            ElseIf y1 < y1min Then
                X1A = X1 + X2Max * (y1min - y1) / (y2 - y1)
                ThisLinePts.Add(New PointF(X1A, CSng(y1min)))
                ThisLinePts.Add(New PointF(X1 + X2Max, y2))
                ThisLinePts.Add(New PointF(CSng(Me.Width), y2))
            Else
                X1A = X1 + X2Max * (y1 - y1max) / (y1 - y2)
                ThisLinePts.Add(New PointF(X1A, CSng(y1max)))
                ThisLinePts.Add(New PointF(X1 + X2Max, y2))
                ThisLinePts.Add(New PointF(CSng(Me.Width), y2))
            End If
        End If

        DrawConnectionLine(_pen1, ThisLinePts)

    End Sub

    ''' <summary>
    ''' Draws each consecutive pair of points; fewer than two points draws nothing.
    ''' </summary>
    Private Sub DrawConnectionLine(ByVal Pen As Pen, ByVal Points As LinePoints)
        Dim G As Graphics = CreateGraphics
        For n As Integer = 0 To Points.Count - 2
            G.DrawLine(Pen, Points.Point(n), Points.Point(n + 1))
        Next

    End Sub

    Private Sub SourceConnectionsCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Draw()
    End Sub

    ''' <summary>
    ''' Scans every stored segment in side, source and path order and takes the first one within
    ''' reach. The path handle is read at the same position n2 the tables used. The line is redrawn
    ''' with the thicker pen until the next Draw, and the remove menu opens at the click.
    ''' </summary>
    Private Sub SourceConnectionsCtrl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim MX As Single = CSng(e.X)
        Dim MY As Single = CSng(e.Y)
        Dim DSq As Single
        For n As Integer = 0 To 1
            Dim CL()() As LinePoints = _SSLines(n)
            For n1 As Integer = 0 To CL.Length - 1
                Dim LL() As LinePoints = CL(n1)
                For n2 As Integer = 0 To LL.Length - 1
                    For n3 As Integer = 0 To LL(n2).Count - 2
                        DSq = Dist(MX, MY, LL(n2)(n3), LL(n2)(n3 + 1))
                        If DSq <= _selDist Then
                            _selSS = CType(_SS(n).panSources.Controls(n1), SoundSourceCtrl)
                            _selPathHandle = _selSS.Source.SoundPathHandles(n2)
                            DrawConnectionLine(_pen2, LL(n2))
                            _mnu.Show(Me, New Point(CInt(MX), CInt(MY)))
                            Exit Sub
                        End If
                    Next
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns the squared distance from the point to segment P1-P2. A negative dot product means
    ''' P1 is nearest, and one above the squared length means P2 is nearest. Otherwise the squared
    ''' cross product divided by the squared length gives the squared perpendicular distance.
    ''' </summary>
    Private Function Dist(ByVal x As Single, ByVal y As Single, ByVal P1 As PointF, ByVal P2 As PointF) As Single
        Dim P0YP1Y, P0XP1X As Single
        Dim x1x2Sq, y1y2Sq As Single
        Dim Dot As Single

        P0XP1X = x - P1.X
        P0YP1Y = y - P1.Y
        x1x2Sq = P2.X - P1.X
        y1y2Sq = P2.Y - P1.Y
        Dot = P0XP1X * x1x2Sq + P0YP1Y * y1y2Sq
        If Dot < 0 Then Return P0XP1X * P0XP1X + P0YP1Y * P0YP1Y
        Dim LenSq As Single = x1x2Sq * x1x2Sq + y1y2Sq * y1y2Sq
        If Dot > LenSq Then Return (x - P2.X) * (x - P2.X) + (y - P2.Y) * (y - P2.Y)
        Dim Cross As Single = -P0XP1X * y1y2Sq + P0YP1Y * x1x2Sq
        Return Cross * Cross / LenSq
    End Function

    ''' <summary>
    ''' Looks up the selected handle among the paths, with the last match winning, and returns
    ''' quietly if it is not found. Otherwise it removes that path from the selected source,
    ''' rebuilds the tables, redraws and marks the paths Dirty.
    ''' </summary>
    Private Sub RemoveConnection(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SP As SoundPath = Nothing
        For n As Integer = 0 To _SP.Paths.Count - 1
            If _SP.Paths(n).Handle = _selPathHandle Then SP = _SP.Paths(n)
        Next
        If SP Is Nothing Then Return
        _selSS.Source.RemovePath(SP)
        SetControlConnections()
        Draw()
        _SP.ResetLevels()
        _SP.Paths.Dirty = True
    End Sub

End Class

Public Class LinePoints
    'class to store the points that define the line connecting a path and its source
    Dim _points As New ArrayList

    Public Sub Clear()
        _points.Clear()
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _points.Count
        End Get
    End Property

    Public Sub Add(ByVal Pt As PointF)
        _points.Add(Pt)
    End Sub

    ''' <summary>
    ''' An out-of-range index or an empty slot yields a PointF at 0,0 instead of an error.
    ''' </summary>
    Default Public ReadOnly Property Point(ByVal Index As Integer) As PointF
        Get
            Dim NoPoint As New PointF
            If Index < 0 Or Index >= _points.Count Then Return NoPoint
            Dim Pt As Object = _points.Item(Index)
            If Pt Is Nothing Then Return NoPoint
            Return CType(Pt, PointF)
        End Get
    End Property

End Class

''' <summary>
''' Draws a level reading as two lines of text, the caption above the value, on a filled box that
''' starts at xLeft and is vertically centred on yCentre, using the Graphics given to the
''' constructor.
''' </summary>
Public Class TxtAndBg
    Dim _g As Graphics
    Dim _brushNum As New SolidBrush(Color.Red)
    Dim _fontNum As New Font("Arial", 9, FontStyle.Bold)
    Dim _brushTxtBG As New SolidBrush(GALVENIA.GraphicsV3.GraphicsFns.TransparentColor(Color.White, 0.2F))
    Dim _levelTxt() As String = New String() {"Leq", "Lmax"}
    Dim _gap As Single = 2

    Public Sub New(ByVal G As Graphics)
        _g = G
    End Sub

    ''' <summary>
    ''' LevelType indexes _levelTxt, so only 0 for Leq and 1 for Lmax are valid. A level of 62.34
    ''' prints as 62.3dBA. The box height is both text heights plus three gaps (top, middle and
    ''' bottom), and its width follows the value text only.
    ''' </summary>
    Public Sub Draw(ByVal xLeft As Single, ByVal yCentre As Single, ByVal Level As Single, ByVal LevelType As Integer)
        Dim LStr As String = Format(Level, "#.0") & "dBA "
        Dim LTStr As String = _levelTxt(LevelType)
        Dim LStrH As Single = _g.MeasureString(LStr, _fontNum).Height
        Dim LTStrH As Single = _g.MeasureString(LTStr, _fontNum).Height
        Dim WH As Single = LStrH + LTStrH + 3 * _gap
        Dim Width As Single = _g.MeasureString(LStr, _fontNum).Width + 2 * _gap
        _g.FillRectangle(_brushTxtBG, xLeft, yCentre - WH / 2, Width, WH)
        _g.DrawString(LTStr, _fontNum, _brushNum, xLeft + _gap, yCentre - WH / 2 + _gap)
        _g.DrawString(LStr, _fontNum, _brushNum, xLeft + _gap, yCentre - WH / 2 + 2 * _gap + LTStrH)

    End Sub

End Class
