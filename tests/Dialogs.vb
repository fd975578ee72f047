Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that the program's code opens while a test runs it.
''' </summary>
Public Module Dialogs
    ''' <summary>
    ''' Runs action; each message box it shows is recorded and closed with answer, and each other
    ''' dialog is handed to handle, which must close it.
    ''' </summary>
    Public Function MessagesDuring(ByVal action As Action, Optional ByVal answer As DialogResult = DialogResult.OK, Optional ByVal handle As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If known.Contains(f) Or Not f.Visible Then Continue For
                    If f.GetType().Name = "MessageBoxForm" Then
                        texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                        f.DialogResult = answer
                    ElseIf handle IsNot Nothing Then
                        known.Add(f)
                        handle(f)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
        Return texts
    End Function
End Module
