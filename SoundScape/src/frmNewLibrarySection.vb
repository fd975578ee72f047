''' <summary>
''' Asks for the name of a new library section.
''' </summary>
Public Class frmNewLibrarySection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend, so code in the same assembly can read the entered name once ShowDialog returns.
    ''' </summary>
    Friend WithEvents txtSectionName As New TextBox With {.Left = 10, .Top = 30, .Width = 260}

    Public Sub New()
        Text = "New Library Section"
        ClientSize = New Size(280, 100)
        FormBorderStyle = FormBorderStyle.FixedDialog
        ShowInTaskbar = False
        Controls.Add(New Label With {.Text = "Section name:", .Left = 10, .Top = 10, .Width = 260})
        Controls.Add(txtSectionName)
        ' Each button's DialogResult closes the form with that result, so no click handlers are
        ' needed.
        Dim cmdOK As New Button With {.Text = "OK", .Left = 110, .Top = 65, .DialogResult = DialogResult.OK}
        Dim cmdCancel As New Button With {.Text = "Cancel", .Left = 195, .Top = 65, .DialogResult = DialogResult.Cancel}
        Controls.AddRange({cmdOK, cmdCancel})
        ' With these two settings, Enter acts as OK and Esc acts as Cancel.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub
End Class
