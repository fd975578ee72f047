''' <summary>
''' Asks what to do when a library file is missing: OK with NewFileLocation set to a library file
''' found elsewhere, Ignore to start an empty library at the expected location, or Cancel.
''' </summary>
Public Class frmFindXML
    Inherits System.Windows.Forms.Form

    Private _newFileLocation As String = ""

    Public Sub New(ByVal LibraryName As String, ByVal Location As String)
        Text = "SoundScape"
        ClientSize = New Size(420, 120)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(New Label With {.Text = "The " & LibraryName & " library was not found at '" & Location & "'.", .Left = 10, .Top = 10, .Width = 400, .Height = 50})
        AddButton("Find File...", 10, AddressOf Find)
        AddButton("Empty Library", 150, Sub() DialogResult = DialogResult.Ignore)
        AddButton("Cancel", 290, Sub() DialogResult = DialogResult.Cancel)
    End Sub

    Private Sub AddButton(ByVal Caption As String, ByVal Left As Integer, ByVal Click As EventHandler)
        Dim b As New Button With {.Text = Caption, .Left = Left, .Top = 75, .Width = 120}
        AddHandler b.Click, Click
        Controls.Add(b)
    End Sub

    Private Sub Find(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New OpenFileDialog With {.Filter = "XML files (*.xml)|*.xml|All Files (*.*)|*.*"}
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            _newFileLocation = dlg.FileName
        End Using
        DialogResult = DialogResult.OK
    End Sub

    Public ReadOnly Property NewFileLocation() As String
        Get
            Return _newFileLocation
        End Get
    End Property
End Class
