' Stand-in for the outside MessageBoxExLib library, which no package registry serves. Written
' from its caller (SoundScape.MessageBox); the box is handed on to Windows Forms' MessageBox.
Namespace Utils.MessageBoxExLib
    Public Class MessageBoxExManager
        Public Shared Function CreateMessageBox(ByVal Name As String) As MessageBoxEx
            Return New MessageBoxEx
        End Function
    End Class

    Public Class MessageBoxEx
        Private _buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK

        Public Property Caption As String
        Public Property Text As String
        ''' <summary>
        ''' Windows Forms' box makes no sound of its own, so there is nothing to turn off.
        ''' </summary>
        Public Property PlayAlsertSound As Boolean

        Public Sub AddButtons(ByVal Buttons As System.Windows.Forms.MessageBoxButtons)
            _buttons = Buttons
        End Sub

        ''' <summary>
        ''' Shows the box and returns the clicked button's text: "OK", "Yes", "No" or "Cancel".
        ''' </summary>
        Public Function Show() As String
            Return System.Windows.Forms.MessageBox.Show(Text, Caption, _buttons).ToString()
        End Function
    End Class
End Namespace
