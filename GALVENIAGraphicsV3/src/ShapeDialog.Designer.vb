Partial Class ShapeDialog
	
	'Форма переопределяет метод dispose для очистки списка компонентов.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	'Требуется для конструктора форм Windows.
	Private components As System.ComponentModel.IContainer
	
	'Примечание: Следующая процедура является обязательной для конструктора форм Windows.
	'Для ее изменения используйте конструктор форм Windows.
	'Не изменяйте ее в редакторе исходного кода.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(336, 64)
		Me.ControlBox = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "ShapeDialog"

	End Sub
	
End Class
