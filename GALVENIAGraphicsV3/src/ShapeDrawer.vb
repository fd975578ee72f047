''' <summary>
''' Paints one point shape centred in the control and reports clicks and double-clicks through
''' delegates that the caller supplies. Focus changes switch to a darker background, so the focused
''' drawer shows as the current choice.
''' </summary>
Public Class ShapeDrawer
	Inherits UserControl
	
	Dim pShape As PointShape
	Dim pOutline As New Pen(System.Drawing.Color.Black)
	Dim pFill As Brush
	
	Public Sub New(ByVal Shape As PointShape)
		MyBase.New()

		'Этот вызов является обязательным для конструктора форм Windows.
		InitializeComponent()
		pShape = Shape
		'Добавьте инициализирующий код после вызова InitializeComponent
	End Sub
	
	Property Shape() As PointShape
		Get
			Shape = pShape
		End Get
		Set(ByVal Value As PointShape)
			pShape = Value
			Invalidate()
		End Set
	End Property
	
	WriteOnly Property Outline() As Pen
		Set(ByVal Value As Pen)
			pOutline = Value
			Invalidate()
		End Set
	End Property
	
	WriteOnly Property Fill() As Brush
		Set(ByVal Value As Brush)
			pFill = Value
			Invalidate()
		End Set
	End Property
	
	Property ShapeName() As String
		Get
			ShapeName = pShape.Name
		End Get
		Set(ByVal Value As String)
			' Builds a new PointShape from the name rather than looking one up, and the change
			' shows on the next paint.
			pShape = New PointShape(Value)
			Invalidate()
		End Set
	End Property
	
	Private Sub ShapeDrawer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
		' The shape is drawn centred at 90% of the smaller side. For example, a 50 by 40 control
		' draws it with size 36 at (25, 20).
		Dim MinSize As Single
		MinSize = Width
		If Height < MinSize Then MinSize = Height
		MinSize = MinSize * 0.9
		Dim X As Single = Width / 2
		Dim Y As Single = Height / 2
		' _selected follows focus and is set by the GotFocus and LostFocus handlers below.
		If _selected Then
			Me.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlDark)
		Else
			Me.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
		End If
		' pFill stays Nothing unless Fill is set, and it is passed on as it is.
		pShape.Draw(e.Graphics, X, Y, MinSize, pOutline, pFill)
	End Sub
	
	Private Sub ShapeDrawer_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
		Invalidate()
	End Sub
	
	Private _selected As Boolean = False
	Private Sub ShapeDrawer_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
		_selected = True
		Invalidate()
	End Sub
	
	Private Sub ShapeDrawer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
		_selected = False
		Invalidate()
	End Sub
	
	Private _Clicked As delClicked
	
	''' <summary>
	''' Both delegates must be assigned before the control is clicked, because the click handlers
	''' call them without checking for Nothing.
	''' </summary>
	WriteOnly Property Clicked() As delClicked
		Set(ByVal Value As delClicked)
			_Clicked = Value
		End Set
	End Property
	
	Private _DblClicked As delDblClicked
	WriteOnly Property DblClicked() As delDblClicked
		Set(ByVal Value As delDblClicked)
			_DblClicked = Value
		End Set
	End Property
	
	Private Sub ShapeDrawer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
		_Clicked(Shape)
	End Sub
	
	Private Sub ShapeDrawer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
		_DblClicked(Shape)
	End Sub
	
	Delegate Sub delClicked(ByVal Shape As PointShape)
	Delegate Sub delDblClicked(ByVal Shape As PointShape)
End Class
