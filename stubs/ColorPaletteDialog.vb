' Stand-in for the outside FancyColorDialog library, which no package registry serves. Written
' from its callers (GALVENIA.GraphicsV3.LineSelector and PointSelector); the colour choice is
' handed on to Windows Forms' ColorDialog.
Namespace FancyColorDialog
    Public Class ColorPaletteDialog
        Inherits System.Windows.Forms.Form

        Public SelColor As System.Drawing.Color
        Public NoneSelected As Boolean

        ''' <summary>
        ''' Opens at screen point X, Y. AllowNone offers a "None" choice besides the colours.
        ''' </summary>
        Public Sub New(ByVal X As Integer, ByVal Y As Integer, ByVal AllowNone As Boolean)
            Text = "Colour"
            StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Location = New System.Drawing.Point(X, Y)
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
            ClientSize = New System.Drawing.Size(240, 40)
            AddButton("Colour...", 0, AddressOf PickColour)
            If AllowNone Then AddButton("None", 80, AddressOf PickNone)
            AddButton("Cancel", 160, Sub() DialogResult = System.Windows.Forms.DialogResult.Cancel)
        End Sub

        Private Sub AddButton(ByVal caption As String, ByVal left As Integer, ByVal click As System.EventHandler)
            Dim b As New System.Windows.Forms.Button With {.Text = caption, .Left = left + 5, .Top = 8, .Width = 70}
            AddHandler b.Click, click
            Controls.Add(b)
        End Sub

        Private Sub PickColour(ByVal sender As Object, ByVal e As System.EventArgs)
            Using dlg As New System.Windows.Forms.ColorDialog With {.Color = SelColor}
                If dlg.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
                SelColor = dlg.Color
            End Using
            DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub PickNone(ByVal sender As Object, ByVal e As System.EventArgs)
            NoneSelected = True
            DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
    End Class
End Namespace
