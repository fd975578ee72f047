' Lets the user draw a line, polyline or area with the mouse on a PictureBox, storing the shape in
' a named layer of a Drawing. DrawLine, DrawPolyLine or DrawArea must be called first: each adds
' an empty clsDrawLine to the layer and arms the LineNotStarted state. Left clicks then place
' points, mouse moves drag the last point and redraw, and right clicks open context menus. A
' finish item raises DrawFinished with the points and the item's caption; "Cancelled" removes the
' shape and raises DrawCancelled. The state is held in pAction, pLineType and pCurrentLine, which
' Reset clears, and the shape is fetched again through its layer/index reference on every event.
Option Explicit On 

Imports Microsoft.VisualBasic

Public Class Drawer
    ' Admin
    Public Event DrawFinished(ByVal Points() As System.Drawing.PointF, ByVal FinishMenuItem As String)
    Public Event DrawCancelled()
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach to this PictureBox's mouse events.
    ''' </summary>
    Private WithEvents pPic As System.Windows.Forms.PictureBox
    Private pDwg As Drawing
    Private pTem As Template
    Private pLayerNo As Integer
    Private pEnabled As Boolean = False
    Private pColor As System.Drawing.Color = System.Drawing.Color.Red

    Public Enum LineType
        None
        Line
        PolyLine
        Area
    End Enum
    Public Enum Action
        None
        LineNotStarted
        DrawingLine
    End Enum

    ''' <summary>
    ''' A growable list of points drawn as a line through GraphicsFns.DrawLine. Because it
    ''' implements DrawableObjectLine, a Layer can hold and draw it like any other object.
    ''' </summary>
    Public Class clsDrawLine

        Implements DrawableObjectLine

        Private pLayer As Layer ' <- Over-ridden
        Private pVisible As Boolean = True ' <- Over-ridden
        Private pDrawMode As New DrawModeClass ' <- Over-ridden
        Private pInfo As New DrawInfoLine ' <- Over-ridden
        Dim DrwLineRef As Drawing.ObjectReference
        Private pPts() As System.Drawing.PointF
        Private pFinishMenuItem As String = ""

        Public Sub New()
            ' Red is only a default; NewDrawLine overwrites it with the Drawer's LineColor.
            pInfo.LineColor = System.Drawing.Color.Red
        End Sub
        Public Sub Draw(ByVal T As Template, ByVal G As System.Drawing.Graphics) Implements DrawableObject.Draw
            GraphicsFns.DrawLine(T, G, pInfo, pPts, pDrawMode)
        End Sub
        Public Function DrawRange() As Bounds Implements DrawableObject.DrawRange
            Dim B As Bounds
            B = GraphicsFns.DrawRangeLine(pPts)
            Return B
        End Function
        Public Property DrawMode() As DrawModeClass Implements DrawableObject.DrawMode
            ' Returns the Draw Mode for the object. This determines
            ' whether the object is drawn line/solid/hollow
            Get
                Return pDrawMode
            End Get
            Set(ByVal Value As DrawModeClass)
                pDrawMode = Value
            End Set
        End Property
        ''' <summary>
        ''' Counts points from the array's upper bound, so three points (upper bound 2) give 3. At
        ''' least one point must already have been added.
        ''' </summary>
        Public ReadOnly Property NPts()
            Get
                Return pPts.GetUpperBound(0) + 1
            End Get
        End Property
        ''' <summary>
        ''' Appends by growing the array one slot with ReDim Preserve. When no array exists yet, the
        ''' first point goes to index 0.
        ''' </summary>
        Public Sub NewPoint(ByVal NextPt As System.Drawing.PointF)
            Dim n As Integer
            If Pts Is Nothing Then
                n = 0
            Else
                n = pPts.GetUpperBound(0) + 1
            End If
            ReDim Preserve pPts(n)
            pPts(n) = NextPt
        End Sub
        ''' <summary>
        ''' Overwrites the last point instead of appending. MouseMove uses this so the newest point
        ''' follows the cursor.
        ''' </summary>
        Public Sub LastPoint(ByVal LastPt As System.Drawing.PointF)
            pPts(pPts.GetUpperBound(0)) = LastPt
        End Sub
        Public ReadOnly Property Pts() As System.Drawing.PointF()
            Get
                Return pPts
            End Get
        End Property
        ''' <summary>
        ''' Returns a 2 x N array with X values in row 0 and Y values in row 1. For example, points
        ''' (1,2) and (3,4) give row 0 = {1,3} and row 1 = {2,4}.
        ''' </summary>
        Public ReadOnly Property PtsAsArray() As Single(,)
            Get
                Dim i As Integer
                Dim XY(1, NPts - 1) As Single
                For i = 0 To NPts - 1
                    XY(0, i) = pPts(i).X
                    XY(1, i) = pPts(i).Y
                Next i
                Return XY
            End Get
        End Property
        Public Property Layer() As Layer Implements DrawableObject.Layer
            Get
                Return pLayer
            End Get
            Set(ByVal Value As Layer)
                pLayer = Value
            End Set
        End Property
        Public Property Visible() As Boolean Implements DrawableObject.Visible
            Get
                Return pVisible
            End Get
            Set(ByVal Value As Boolean)
                pVisible = Value
            End Set
        End Property
        Public Property Info() As DrawInfoLine Implements DrawableObjectLine.Info
            Get
                Return pInfo
            End Get
            Set(ByVal Value As DrawInfoLine)
                pInfo = Value
            End Set
        End Property
        Public Property FinishMenuItem() As String
            Get
                Return pFinishMenuItem
            End Get
            Set(ByVal Value As String)
                pFinishMenuItem = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Addresses the shape being drawn by layer and index within the layer, and is Nothing when no
    ''' draw is in progress.
    ''' </summary>
    Private pCurrentLine As Drawing.ObjectReference
    Private pLineType As LineType = Drawer.LineType.None
    Private pAction As Action = Action.None
    ''' <summary>
    ''' mnuArea holds the finish items followed by "Cancelled" as its last item; mnuLine holds only
    ''' "Cancelled".
    ''' </summary>
    Private mnuArea As New ContextMenu
    Private mnuLine As New ContextMenu
    ''' <summary>
    ''' One handler is shared by every finish item; Finished tells the items apart by the sender's
    ''' text.
    ''' </summary>
    Private OnFinishClick As New System.EventHandler(AddressOf Finished)
    Private OnCancelClick As New System.EventHandler(AddressOf Cancelled)

    ' Admin *************************************************************************************
    Public Sub New(ByRef Pic As System.Windows.Forms.PictureBox, _
                   ByRef Dwg As Drawing, _
                   ByVal DrawingLayer As String)
        Dim FinishMenuItems(0) As String
        FinishMenuItems(0) = "Finish"
        MakeNew(Pic, Dwg, DrawingLayer, FinishMenuItems)
    End Sub
    Public Sub New(ByVal Pic As System.Windows.Forms.PictureBox, _
                   ByVal Dwg As Drawing, _
                   ByVal DrawingLayer As String, _
                   ByVal FinishMenuItems() As String)
        MakeNew(Pic, Dwg, DrawingLayer, FinishMenuItems)
    End Sub
    Private Sub MakeNew(ByVal Pic As System.Windows.Forms.PictureBox, _
                        ByVal Dwg As Drawing, _
                        ByVal DrawingLayer As String, _
                        ByVal FinishMenuItems() As String)
        Dim MI As MenuItem
        Dim i As Integer
        pPic = Pic
        pDwg = Dwg
        ' If the name is missing, LayerNumber shows a message and returns 0, so drawing then goes
        ' to layer 0.
        pLayerNo = pDwg.LayerNumber(DrawingLayer)
        pTem = pDwg.Template
        If FinishMenuItems Is Nothing Then
            ReDim FinishMenuItems(0)
            FinishMenuItems(0) = "Finish"
        End If
        ' The finish items are added before "Cancelled" so that, in MouseDown, looping to Count -
        ' 2 toggles exactly the finish items and never the last one.
        For i = 0 To FinishMenuItems.GetUpperBound(0)
            MI = New MenuItem(FinishMenuItems(i), OnFinishClick)
            mnuArea.MenuItems.Add(MI)
        Next i
        mnuArea.MenuItems.Add(New MenuItem("Cancelled", OnCancelClick))
        mnuLine.MenuItems.Add(New MenuItem("Cancelled", OnCancelClick))
    End Sub
    Public Property Enabled() As Boolean
        Get
            Return pEnabled
        End Get
        Set(ByVal Value As Boolean)
            pEnabled = Value
        End Set
    End Property
    Public Property LineColor() As System.Drawing.Color
        Get
            Return pColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            pColor = Value
        End Set
    End Property
    ' End Admin *********************************************************************************

    ' DRAW MODE *********************************************************************************
    Public Sub DrawLine()
        ' The shape is added to the layer immediately, before any click, and remains there until
        ' Cancelled removes it.
        NewDrawLine()
        pLineType = Drawer.LineType.Line
        pAction = Drawer.Action.LineNotStarted
    End Sub
    Public Sub DrawPolyLine()
        NewDrawLine()
        pLineType = Drawer.LineType.PolyLine
        pAction = Drawer.Action.LineNotStarted
    End Sub
    Public Sub DrawArea()
        NewDrawLine()
        pLineType = Drawer.LineType.Area
        pAction = Drawer.Action.LineNotStarted
    End Sub
    Private Sub NewDrawLine()

        Dim DrwLine As New clsDrawLine
        DrwLine.Info.LineColor = pColor
        pDwg(pLayerNo).Add(DrwLine)

        ' Layer.Add appends to the end, so the new shape's index is Count - 1.
        Dim i As Integer = pDwg(pLayerNo).Count - 1
        pCurrentLine = New Drawing.ObjectReference(pLayerNo, i)

        ' This only drops the local reference; the layer still holds the shape.
        DrwLine = Nothing

    End Sub
    ' END DRAW MODE *****************************************************************************

    ' MOUSE *************************************************************************************
    Private Sub Pic_MouseDown _
        (ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPic.MouseDown

        Dim DrwLine As clsDrawLine
        If pAction = Action.LineNotStarted Then
            If e.Button = MouseButtons.Left Then
                DrwLine = pDwg.DrwObject(pCurrentLine)
                pAction = Action.DrawingLine
                ' The first left click adds two identical points: a fixed anchor and a tracked end
                ' point that MouseMove then drags.
                DrwLine.NewPoint(New System.Drawing.PointF(pTem.XToUser(e.X), pTem.YToUser(e.Y)))
                DrwLine.NewPoint(New System.Drawing.PointF(pTem.XToUser(e.X), pTem.YToUser(e.Y)))
            ElseIf e.Button = MouseButtons.Right Then
                If pLineType = Drawer.LineType.Line Then
                    mnuLine.Show(pPic, New Point(e.X, e.Y))
                ElseIf (pLineType = Drawer.LineType.Area Or pLineType = Drawer.LineType.PolyLine) Then
                    ' start polyline/area
                    Dim i As Integer
                    ' Before any point is placed, the finish items are hidden so that only
                    ' "Cancelled" is offered.
                    For i = 0 To mnuArea.MenuItems.Count - 2
                        mnuArea.MenuItems(i).Visible = False
                    Next i
                    mnuArea.Show(pPic, New Point(e.X, e.Y))
                End If
            End If
        ElseIf pAction = Action.DrawingLine Then
            If e.Button = MouseButtons.Left Then
                DrwLine = pDwg.DrwObject(pCurrentLine)
                ' For a plain line, the second left click finishes with exactly two points. For
                ' example, press at A, move to B, then click: Pts = {A, B}.
                If pLineType = Drawer.LineType.Line Then
                    RaiseEvent DrawFinished(DrwLine.Pts, "Finish")
                    Reset()
                ElseIf (pLineType = Drawer.LineType.Area Or pLineType = Drawer.LineType.PolyLine) Then
                    ' The appended point becomes the new tracked end, so the previously tracked
                    ' point stays fixed where the user clicked. After the start there are 2
                    ' points; this click makes 3, and the third follows the mouse.
                    DrwLine.NewPoint(New System.Drawing.PointF(pTem.XToUser(e.X), pTem.YToUser(e.Y)))
                End If
            ElseIf e.Button = MouseButtons.Right Then
                If pLineType = Drawer.LineType.Line Then
                    mnuLine.Show(pPic, New Point(e.X, e.Y))
                ElseIf (pLineType = Drawer.LineType.Area Or pLineType = Drawer.LineType.PolyLine) Then
                    Dim i As Integer
                    For i = 0 To mnuArea.MenuItems.Count - 2
                        mnuArea.MenuItems(i).Visible = True
                    Next i
                    mnuArea.Show(pPic, New Point(e.X, e.Y))
                End If
            End If

        Else
            Exit Sub
        End If

    End Sub
    Private Sub Pic_MouseMove _
        (ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPic.MouseMove

        Dim DrwLine As clsDrawLine

        If pAction = Action.DrawingLine Then

            ' Moves the tracked point to the cursor, redraws the whole Drawing onto a temporary
            ' Graphics, then invalidates the box so it repaints.
            DrwLine = pDwg.DrwObject(pCurrentLine)
            DrwLine.LastPoint(New System.Drawing.PointF(pTem.XToUser(e.X), pTem.YToUser(e.Y)))
            Dim G As Graphics = pPic.CreateGraphics
            pDwg.Draw(G)
            G.Dispose()
            pPic.Invalidate()

        End If

    End Sub
    ' END MOUSE *********************************************************************************

    ' MENU **************************************************************************************
    Private Sub Finished _
        (ByVal sender As Object, _
        ByVal e As System.EventArgs)
        Dim DrwLine As clsDrawLine
        DrwLine = pDwg.DrwObject(pCurrentLine)
        ' The tracked last point is replaced by the first point, which closes the ring: {A, B, C,
        ' cursor} becomes {A, B, C, A}. A polyline keeps its tracked point where the mouse last
        ' moved.
        If pLineType = Drawer.LineType.Area Then
            'In this case (and this case only), add a line straight back to the first point
            DrwLine.LastPoint(DrwLine.Pts(0))
        End If
        ' sender is the clicked MenuItem, accessed late-bound, and its caption is stored on the
        ' shape as well as being passed in the event.
        DrwLine.FinishMenuItem = sender.text
        RaiseEvent DrawFinished(DrwLine.Pts, sender.Text)
        ' The finished shape stays in its layer; only the Drawer's drawing state is cleared.
        Reset()
    End Sub
    Private Sub Cancelled _
        (ByVal sender As Object, _
        ByVal e As System.EventArgs)
        ' The cancelled shape is taken out of its layer. Reset runs before the event, so a
        ' DrawCancelled handler may start a new draw.
        If pCurrentLine IsNot Nothing Then pDwg(pCurrentLine.LayerNo).Remove(pCurrentLine.DrwObjectNo)
        Reset()
        RaiseEvent DrawCancelled()
    End Sub
    ''' <summary>
    ''' Returns the Drawer to idle, so mouse events are ignored until another Draw... call.
    ''' </summary>
    Private Sub Reset()
        pAction = Action.None
        pLineType = Drawer.LineType.None
        pCurrentLine = Nothing
    End Sub
    ' END MENU **********************************************************************************
End Class
