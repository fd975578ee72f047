''' <summary>
''' Shows text in a captioned box with the given buttons and no alert sound, and returns the clicked
''' button as a string.
''' </summary>
Public Class MessageBox
    Public Shared Function ShowBox(ByVal Text As String, ByVal Buttons As MessageBoxButtons) As String
        Dim Mb As Utils.MessageBoxExLib.MessageBoxEx = Utils.MessageBoxExLib.MessageBoxExManager.CreateMessageBox(Nothing)
        Mb.Caption = "SoundScape"
        Mb.Text = Text
        Mb.AddButtons(Buttons)
        Mb.PlayAlsertSound = False
        Return Mb.Show()
    End Function
End Class
