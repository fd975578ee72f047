' Runs a two-page calibration dialog so the user can set the computer's volume to match the SPL
' values shown on screen. The first page explains the purpose and offers a choice between
' calibrating by ear or by sound level meter. The second page gives the matching instructions and
' a toggle button. When turned on, the toggle plays a NoiseMaker through a Resonator into
' Audio.Player. The _calOn flag records whether that sound is playing, and the toggle, Back and
' closing the form all check it so playback is stopped.
Imports System.ComponentModel

Public Class frmCalibrate

    ''' <summary>
    ''' Set to True only while the calibration sound is playing, and reset by StopCal.
    ''' </summary>
    Private _calOn As Boolean = False
    Private _LN As String = vbNewLine

    Private Sub frmCalibrate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


        gpB.Top = 0

        ' Both pages have the same height and gpB sits at the top, so changing which one is
        ' visible swaps the pages in place.
        Me.Height = 350 : gpA.Height = 272 : gpB.Height = 272
        ' The hidden button is not moved with the form's bottom edge, so it is put beside Exit.
        cmdCalOn.Top = cmdExit.Top

        lblGp1.Text = "This allows you to set the volume control on your computer, or on your external speakers if you have them, " & _
        "so that the SPL you hear approximately matches the SPL values shown on the screen." & _LN & _LN & "You can find the computer's volume control under:" & _LN & "Programs - Accessories - Entertainment" & _LN & _
        "If there is more than one control, you want the one called 'Wave'"


    End Sub

    Private Sub cmdCalOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalOn.Click

        If Not _calOn Then
            cmdCalOn.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            _calOn = True
            cmdCalOn.Text = "Calibration Off"
            ' While the sound plays, the dialog can't be left through Exit until StopCal enables
            ' it again.
            cmdExit.Enabled = False
            Dim NM As NoiseMaker
            Dim res As New Resonator
            res.CriticalFrequency = 1000.0
            res.Resonance = 0.98
            ' The result is the difference of the two settings: for example, LevelCal 70 and
            ' FSDCal 100 give -30.
            res.SignalLeveldB = Settings.LevelCal - Settings.FSDCal
            NM = New NoiseMaker
            ' A new noise-to-resonator-to-player chain is built each time calibration is turned
            ' on.
            res.AddSender(NM)
            Audio.Player.AddSender(res)
            Audio.Player.Play()
            cmdCalOn.Enabled = True
            Me.Cursor = Cursors.Default
        Else
            StopCal()
        End If

    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click

        ' Setting the result ends ShowDialog, which hiding alone does not do under Mono.
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()

    End Sub

    Private Sub frmCalibrate_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stops playback if the window is closed while calibration is still on, for example from
        ' the title bar.
        If _calOn Then Audio.Player.Stop()
    End Sub

    Private Sub cmdCancel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmdNext1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext1.Click

        gpA.Visible = False : gpB.Visible = True

        If radListen.Checked Then
            ' Calibrating by ear assumes a 70 dBA reference, so for any other setting the toggle
            ' stays hidden and only the advice is shown.
            If Settings.LevelCal <> 70.0F Then
                lblGp2.Text = "To calibrate without a sound level meter, the 'SPL For Calibration' setting should be 70 dBA." & _
                      _LN & _LN & "Adjust this using menu item Tools > Edit Settings."

            Else
                cmdCalOn.Visible = True
                lblGp2.Text = _LN & _LN & _LN & _LN & _
                    "Push 'Calibration On' and adjust the SPL at your measuring position so " & _
                      "that it would be hard to understand a normal male voice at 2m." & _LN & _LN & _
                      "Then push 'Calibration Off'.  All sounds produced should now be at " & _
                      "approximately the correct level."

            End If

        Else
            cmdCalOn.Visible = True
            ' The "#" format shows the level as a whole number, so 70.4 is shown as 70.
            lblGp2.Text = _LN & _LN & _LN & _LN & _
                 "Push 'Calibration On' and adjust the SPL at your measuring position to be " & Format(Settings.LevelCal, "#") & " dBA." & _LN & _LN & _
                  "Then push 'Calibration Off'.  All sounds produced should now be at " & _
                  "approximately the correct level."

        End If

    End Sub

    Private Sub cmdBack_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click

        ' Stops the sound before returning to the first page, where the toggle can't be reached.
        If _calOn Then StopCal()
        gpB.Visible = False : gpA.Visible = True

    End Sub

    Private Sub StopCal()
        ' The button is disabled and a wait cursor shown while the player stops, so a second click
        ' can't land partway through.
        cmdCalOn.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        cmdCalOn.Text = "Calibration On"
        Audio.Player.Stop()
        cmdExit.Enabled = True
        _calOn = False
        cmdCalOn.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

End Class
