Imports SoundScape
Imports Xunit

Public Class CalibrationTests
    <Fact>
    Public Sub CalibrationNoisePlaysAtTheLevelTheSettingsGive()
        Settings.Read(False)
        Using frm As New frmCalibrate
            frm.Show()
            frm.cmdNext1.PerformClick()
            Assert.True(frm.cmdCalOn.Visible)
            frm.cmdCalOn.PerformClick()
            Assert.True(Audio.Player.Playing)
            Dim level As Double = MixTests.PlayedLevel(2)
            Assert.InRange(level, Settings.LevelCal - Settings.FSDCal - 3, Settings.LevelCal - Settings.FSDCal + 3)
            Audio.Player.Play()
            frm.cmdCalOn.PerformClick()
            Assert.False(Audio.Player.Playing)
        End Using
    End Sub
End Class
