''' <summary>
''' Shows the program's name and version; the caller sets the title.
''' </summary>
Public Class frmHelpAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ClientSize = New Size(300, 110)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        ' The name and version are read from the assembly's attributes at run time, not fixed
        ' here.
        Controls.Add(New Label With {.Text = Application.ProductName & vbNewLine & "Version " & Application.ProductVersion, .Left = 10, .Top = 10, .Width = 280, .Height = 50})
        ' Clicking a button with a DialogResult closes the form with that result, so no handler is
        ' needed.
        Dim cmdOK As New Button With {.Text = "OK", .Left = 110, .Top = 70, .DialogResult = DialogResult.OK}
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
    End Sub
End Class
