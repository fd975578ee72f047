Imports System.IO
Imports SoundScape
Imports Xunit

Public Class ProgramTests
    <Fact>
    Public Sub ProgramStartsWithItsVersionInTheTitle()
        ' The program is looked for next to the test assembly and started under mono.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SoundScape.exe")
        Using program As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
            Try
                Dim found As Boolean = False
                ' Polls up to 120 × 0.5 s = 60 s, stopping early if the window appears or the
                ' program exits.
                For i As Integer = 1 To 120
                    Using search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --name ""^SoundScape Version 1\.0\.0$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                        search.WaitForExit()
                        ' xdotool exits with 0 only when a window title matches the anchored
                        ' pattern.
                        found = search.ExitCode = 0
                    End Using
                    If found Or program.HasExited Then Exit For
                    Threading.Thread.Sleep(500)
                Next
                Assert.True(found, "no window titled SoundScape Version 1.0.0")
                Assert.False(program.HasExited)
            Finally
                ' The program is killed if still running, so no window is left behind.
                If Not program.HasExited Then program.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectFillsThePanelWithTheSixProjectControlsAndPlaysNothing()
        ' The player holds an earlier project's mix.
        MixTests.Connected(MixTests.SourceOf(SineFile(1000, 0.5, 2), SourceLocation.DiffuseInRoom, 70), New SoundPath With {.PathType = PathType.DiffuseInRoom})
        Using frm As New frmSoundScape
            frm.Show()
            frm.mnuFileNewProject.PerformClick()
            ' DoEvents lets the events queued by the menu click run before the form is checked.
            Application.DoEvents()
            Assert.EndsWith(": New Project", frm.Text)
            Assert.Equal(6, frm.panProject.Controls.Count)
            ' The fifth of the six panel controls must be the room control.
            Assert.IsType(Of RoomCtrl)(frm.panProject.Controls(4))
            frm.cmdPlay.PerformClick()
            ' Play with the new, empty project must leave the shared player stopped, even though
            ' it held the previous mix.
            Assert.False(Audio.Player.Playing)
        End Using
    End Sub
End Class
