''' <summary>
''' A user control for editing the look of a point style held in a DrawInfoPoint. Three spinners
''' edit its size, outline width and transparency. Buttons open pop-up dialogs just below themselves
''' to pick the shape and the outline, fill and highlight colours. Every accepted edit is written
''' straight into the shared _infoPoint, the preview box is repainted, and the host's Changed
''' callback is given that same object. The ShowX properties and SetHeight let the host hide parts
''' of the control and shrink it.
''' </summary>
Public Class PointSelector

    Private _sd As ShapeDialog
    Private _infoPoint As New DrawInfoPoint
    Private _showHL As Boolean = True
    Private _showIcon As Boolean = True
    Private _showPic As Boolean = True

    Private Sub PointSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A point the host assigned before Load is kept.
        If _infoPoint Is Nothing Then _infoPoint = New DrawInfoPoint

        ' Setting Minimum above the current Value moves Value, and the ValueChanged handler would
        ' then write that value into the point. The size is saved here and restored after the
        ' range is set, so a stored size is not clamped. The same save-and-restore is done for the
        ' width and transparency below.
        Dim iTemp As Integer = _infoPoint.Size
        With updnSize
            .Minimum = 1
            .Maximum = 50
            _infoPoint.Size = iTemp
            .Value = _infoPoint.Size
        End With

        iTemp = _infoPoint.OutlineWidth
        With updnWidth
            .Minimum = 1
            .Maximum = 10
            _infoPoint.OutlineWidth = iTemp
            .Value = _infoPoint.OutlineWidth
        End With

        Dim sngTemp As Single = _infoPoint.Transparency
        With updnTransparency
            .Increment = 5
            _infoPoint.Transparency = sngTemp
            ' Transparency is kept as a fraction and shown as a percentage: 0.25 shows as 25.
            .Value = _infoPoint.Transparency * 100
        End With

    End Sub


    Public WriteOnly Property ShowHighlight() As Boolean
        Set(ByVal Value As Boolean)
            _showHL = Value
            cmdHighlightColour.Visible = _showHL
            chkHL.Visible = _showHL
        End Set
    End Property
    Public WriteOnly Property ShowIcon() As Boolean
        Set(ByVal Value As Boolean)
            _showIcon = Value
            cmdIcon.Visible = _showIcon
        End Set
    End Property
    Public WriteOnly Property ShowPicture() As Boolean
        Set(ByVal Value As Boolean)
            _showPic = Value
            pic.Visible = _showPic
            ' Hiding the picture also hides the highlight checkbox, since that checkbox only
            ' changes the preview.
            chkHL.Visible = _showPic
        End Set
    End Property
    ''' <summary>
    ''' When Small is True, the control ends 5 pixels below the fill colour button, cutting off the
    ''' controls under it. Otherwise it ends 5 pixels below the highlight button.
    ''' </summary>
    Public Sub SetHeight(ByVal Small As Boolean)
        If Not Small Then
            Me.Height = cmdHighlightColour.Top + cmdHighlightColour.Height + 5
        Else
            Me.Height = cmdFillColour.Top + cmdFillColour.Height + 5
        End If
    End Sub


    Public Property InfoPoint() As DrawInfoPoint
        Get
            Return _infoPoint
        End Get
        Set(ByVal Value As DrawInfoPoint)
            _infoPoint = Value
            updnSize.Value = _infoPoint.Size
            updnWidth.Value = _infoPoint.OutlineWidth
            updnTransparency.Value = _infoPoint.Transparency * 100
            If _showPic Then pic.Invalidate()
        End Set
    End Property


    Private Sub cmdShape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShape.Click
        Dim p As Point = BottomLeft(cmdShape)

        _sd = New ShapeDialog(p.X, p.Y)
        _sd.Shape = _infoPoint.Shape
        _sd.ShowDialog()

        ' The shape is only copied back when the dialog returns OK. Any other result leaves the
        ' point as it was.
        If _sd.DialogResult = Windows.Forms.DialogResult.OK Then
            _infoPoint.Shape = _sd.Shape
            If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
        End If
    End Sub

    Private Sub cmdOutlineColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutlineColour.Click
        Dim colDia As FancyColorDialog.ColorPaletteDialog
        Dim p As Point = BottomLeft(cmdOutlineColour)

        colDia = New FancyColorDialog.ColorPaletteDialog(p.X, p.Y, False)
        colDia.ShowDialog()

        If colDia.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub
        _infoPoint.OutlineColor = colDia.SelColor

        If _showPic Then pic.Invalidate()
        If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
    End Sub

    Private Sub cmdFillColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFillColour.Click
        Dim dlg As FancyColorDialog.ColorPaletteDialog
        Dim p As Point = BottomLeft(cmdFillColour)

        ' True is passed only here, and this is the only dialog whose NoneSelected result is read.
        ' NoneSelected clears the fill instead of setting a colour.
        dlg = New FancyColorDialog.ColorPaletteDialog(p.X, p.Y, True)
        dlg.ShowDialog()
        If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub

        If dlg.NoneSelected Then
            _infoPoint.SetNoFill()
        Else
            _infoPoint.FillColor = dlg.SelColor
        End If
        If _showPic Then pic.Invalidate()
        If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
    End Sub

    Private Sub cmdHighlightColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHighlightColour.Click
        Dim colDlg As FancyColorDialog.ColorPaletteDialog
        Dim p As Point = BottomLeft(cmdHighlightColour)

        colDlg = New FancyColorDialog.ColorPaletteDialog(p.X, p.Y, False)
        colDlg.ShowDialog()
        If colDlg.DialogResult = Windows.Forms.DialogResult.Cancel Then Exit Sub

        _infoPoint.HLColor = colDlg.SelColor

        If _showPic Then pic.Invalidate()
        If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
    End Sub

    ''' <summary>
    ''' Converts the control's lower-left corner, (0, Height) in its own coordinates, to screen
    ''' coordinates, so each dialog opens directly under its button.
    ''' </summary>
    Private Function BottomLeft(ByVal Con As Control) As Point
        Return Con.PointToScreen(New Point(0, Con.Height))
    End Function

    Private Sub updnSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updnSize.ValueChanged
        _infoPoint.Size = updnSize.Value
        If _showPic Then pic.Invalidate()
        If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
    End Sub
    Private Sub updnWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updnWidth.ValueChanged
        _infoPoint.OutlineWidth = updnWidth.Value
        If _showPic Then pic.Invalidate()
        If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
    End Sub
    Private Sub updnTransparency_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updnTransparency.ValueChanged
        ' The percentage is turned back into a fraction, so 40 becomes 0.4.
        _infoPoint.Transparency = CSng(updnTransparency.Value) / 100
        If _showPic Then pic.Invalidate()
        If _changed IsNot Nothing Then _changed.Invoke(_infoPoint)
    End Sub

    ''' <summary>
    ''' The highlight checkbox changes only the preview. It is not stored in the point, and it does
    ''' not call Changed.
    ''' </summary>
    Private Sub chkHL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHL.CheckedChanged
        If _showPic Then pic.Invalidate()
    End Sub

    Private Sub pic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        ' The point is drawn at the centre of the preview box, with or without its highlight as
        ' the checkbox says.
        If chkHL.Checked Then
            _infoPoint.Draw(e.Graphics, pic.Width / 2, pic.Height / 2, True)
        Else
            _infoPoint.Draw(e.Graphics, pic.Width / 2, pic.Height / 2, False)
        End If
    End Sub


    ''' <summary>
    ''' This is the host's only notification hook. While it is Nothing, edits still change the point
    ''' but nobody is told. Each call passes the same _infoPoint object that InfoPoint returns.
    ''' </summary>
    Private _changed As delChanged
    Public WriteOnly Property Changed() As delChanged
        Set(ByVal Value As delChanged)
            _changed = Value
        End Set
    End Property
    Public Delegate Sub delChanged(ByVal InfoPoint As DrawInfoPoint)


End Class
