' Hosts a line-style editor: up-downs, a points sub-editor and two colour buttons each write
' straight into the held DrawInfoLine, then invalidate Pic so its Paint handler redraws a preview
' at the picture's centre. The Points editor shares the line's Points object and reports edits
' back through the PointChanged delegate set on load. Replacing InfoLine rebinds Points and pushes
' width and transparency into the up-downs. The ShowIcon and ShowHighlight setters toggle parts of
' the layout and call SetSize, which stacks Panel1 under Points and fits the height.
Option Strict On
Partial Public Class LineSelector
    Private _infoLine As New DrawInfoLine
    Private _sd As ShapeDialog
    Private _showIcon As Boolean = True
    Private _showHL As Boolean = True

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub LineSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Points.ShowPicture = False
        Points.Changed = AddressOf PointChanged
        Points.InfoPoint = _infoLine.Points
        ' Width is saved first because raising Minimum can clamp the up-down's Value (for example
        ' 0 to 1), firing ValueChanged and overwriting LineWidth; it is restored before the Value
        ' is set.
        Dim width As Integer = _infoLine.LineWidth
        With updnWidth
            .Minimum = 1
            .Maximum = 10
            _infoLine.LineWidth = width
            .Value = _infoLine.LineWidth
        End With

        ' Transparency is saved and restored in the same way, then shown as a percentage, so 0.25
        ' appears as 25.
        Dim transparency As Single = _infoLine.Transparency
        With updnTransparency
            .Increment = 5
            _infoLine.Transparency = transparency
            .Value = CDec(_infoLine.Transparency * 100)
        End With
    End Sub
    Public WriteOnly Property ShowIcon() As Object
        Set(ByVal Value As Object)
            ' Value must convert to Boolean, or the cast throws.
            Points.ShowIcon = CType(Value, Boolean)
            _showIcon = CBool(Value)
            SetSize()
        End Set
    End Property
    Public WriteOnly Property ShowHighlight() As Object
        Set(ByVal Value As Object)
            _showHL = CBool(Value)
            Points.ShowHighlight = _showHL
            cmdHLColour.Visible = _showHL
            chkHL.Visible = _showHL
            SetSize()
        End Set
    End Property
    Public Property InfoLine() As GALVENIA.GraphicsV3.DrawInfoLine
        Get
            Return _infoLine
        End Get
        Set(ByVal Value As GALVENIA.GraphicsV3.DrawInfoLine)
            _infoLine = Value
            Points.InfoPoint = _infoLine.Points
            ' A width outside the up-down's 1 to 10 range makes this assignment throw.
            updnWidth.Value = _infoLine.LineWidth
            updnTransparency.Value = CDec(_infoLine.Transparency * 100)
            Pic.Invalidate()
        End Set
    End Property
    Private Sub SetSize()
        ' The compact height is used only when both the icon and the highlight are hidden.
        If Not _showIcon And Not _showHL Then
            Points.SetHeight(True)
        Else
            Points.SetHeight(False)
        End If
        Panel1.Top = Points.Top + Points.Height + 5
        Me.Height = Panel1.Top + Panel1.Height + 5
    End Sub
    ''' <summary>
    ''' Points calls this delegate after an edit, so the stored points and the preview stay in step.
    ''' </summary>
    Private Sub PointChanged(ByVal Info As GALVENIA.GraphicsV3.DrawInfoPoint)
        _infoLine.Points = Info
        Pic.Invalidate()
    End Sub
    Private Sub cmdColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdColour.Click
        Dim p As Point = BottomLeft(cmdColour)
        Dim dlg As New FancyColorDialog.ColorPaletteDialog(p.X, p.Y, False)
        dlg.ShowDialog()
        ' Cancel leaves the colour unchanged, and the dialog is disposed on both paths.
        If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then dlg.Dispose() : Return
        _infoLine.LineColor = dlg.SelColor
        dlg.Dispose()
        Pic.Invalidate()
    End Sub

    Private Sub cmdHLColour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHLColour.Click
        Dim p As Point = BottomLeft(cmdHLColour)
        Dim dlg As New FancyColorDialog.ColorPaletteDialog(p.X, p.Y, False)
        dlg.ShowDialog()
        If dlg.DialogResult = Windows.Forms.DialogResult.Cancel Then dlg.Dispose() : Return
        _infoLine.HLColor = dlg.SelColor
        dlg.Dispose()
        Pic.Invalidate()
    End Sub

    Private Function BottomLeft(ByVal Con As Control) As Point
        ' The point is in screen coordinates, so the palette opens just under the button.
        Return Con.PointToScreen(New Point(0, Con.Height))
    End Function

    Private Sub updnWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updnWidth.ValueChanged
        _infoLine.LineWidth = CInt(updnWidth.Value)
        Pic.Invalidate()
    End Sub
    Private Sub updnTransparency_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles updnTransparency.ValueChanged
        _infoLine.Transparency = CSng(updnTransparency.Value / 100)
        Pic.Invalidate()
    End Sub

    Private Sub chkHL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHL.CheckedChanged
        Pic.Invalidate()
    End Sub

    Private Sub Pic_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pic.Paint
        ' chkHL still decides the highlight even while it is hidden.
        If chkHL.Checked Then
            _infoLine.Draw(e.Graphics, CSng(Pic.Width / 2), CSng(Pic.Height / 2), True)
        Else
            _infoLine.Draw(e.Graphics, CSng(Pic.Width / 2), CSng(Pic.Height / 2), False)
        End If
    End Sub
End Class
