''' <summary>
''' Shows every point shape in one row of ShapeDrawer controls and records the shape the user clicks
''' as the dialog's result.
''' </summary>
Public Class ShapeDialog
	Inherits Form
	
	Dim _selectedShape As PointShape
	Dim _finished As delFinished
	Dim _loc As Point
	Dim BORDER As Integer = 5
	
	Public Sub New(ByVal X, ByVal Y)
		MyBase.New()

		'Этот вызов является обязательным для конструктора форм Windows.
		InitializeComponent()
		
		'Добавьте необходимый код при вызове InitializeComponent
		_loc = New Point(X, Y)
		SetUp()
	End Sub
	
	Private Sub SetUp()
		Dim i As Integer
		Dim sd As ShapeDrawer
		Me.ShowInTaskbar = False
		' Location is set after centering, so _loc wins; a manual start keeps it when shown.
		Me.CenterToScreen()
		Me.StartPosition = FormStartPosition.Manual
		Me.Location = _loc
		' Each drawer is placed at its index times its own width, so the row assumes all widths
		' are equal. For example, three 40-pixel drawers sit at 5, 45 and 85, and the form becomes
		' 85 + 40 + 10 = 135 wide. The sizing below needs at least one shape.
		For i = 0 To Shapes.AllPointShapes.Count - 1
			sd = New ShapeDrawer(Shapes.AllPointShapes.Shape(i))
			sd.Clicked = AddressOf Selected
			sd.DblClicked = AddressOf DblClicked
			Me.Controls.Add(sd)
			Me.Controls(i).Left = sd.Width * i + BORDER
			Me.Controls(i).Top = BORDER
		Next i
		Me.Width = Me.Controls(Me.Controls.Count - 1).Left + Me.Controls(Me.Controls.Count - 1).Width + BORDER * 2
		Me.Height = Me.Controls(0).Height + BORDER * 3
	End Sub
	
	Property Shape() As PointShape
		Get
			Shape = _selectedShape
		End Get
		Set(ByVal Value As PointShape)
			Dim i As Integer
			For i = 0 To Me.Controls.Count - 1
				' Focusing the matching drawer makes it paint highlighted. Every control is cast
				' to ShapeDrawer.
				If CType(Me.Controls.Item(i), ShapeDrawer).ShapeName = Value.Name Then Me.Controls.Item(i).Select()
			Next i
			_selectedShape = Value
		End Set
	End Property
	
	Private Sub Selected(ByVal Shape As PointShape)
		_selectedShape = Shape
		Me.DialogResult = DialogResult.OK
		' Setting DialogResult ends a modal ShowDialog, and hiding rather than disposing keeps
		' Shape readable afterwards.
		Me.Hide()
	End Sub
	
	Private Sub DblClicked(ByVal Shape As PointShape)
		_selectedShape = Shape
		Me.DialogResult = DialogResult.OK
		Me.Hide()
	End Sub
	
	WriteOnly Property Finished() As delFinished
		Set(ByVal Value As delFinished)
			_finished = Value
		End Set
	End Property
	
	Delegate Sub delFinished(ByVal Shape As PointShape)
	
End Class
