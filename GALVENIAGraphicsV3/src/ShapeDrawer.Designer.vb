Partial Class ShapeDrawer
	
	'UserControl , наследуемый от класса UserControl, переопределяет метод
	'Dispose, чтобы проверить наличие компонентов.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	'Требуется для конструктора форм Windows
	Private components As System.ComponentModel.IContainer
	
	'Примечание: для конструктора форм Windows необходима следующая процедура
	'Она может быть модифицирована с помощью конструктора форм Windows.  
	'Не изменяйте ее в редакторе исходного кода.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		'
		'ShapeDrawer
		'
		Me.Name = "ShapeDrawer"
		Me.Size = New System.Drawing.Size(32, 24)

	End Sub
	
End Class
