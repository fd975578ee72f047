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

Public Class ProjectFormTests
    Private Shared Function CurrentProject(ByVal frm As frmSoundScape) As Project
        Return CType(GetType(frmSoundScape).GetField("_curProj", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), Project)
    End Function

    <Fact>
    Public Sub OpeningAMissingFileKeepsTheProjectAndCancelKeepsTheWindow()
        Dim frm As New frmSoundScape
        frm.Show()
        frm.mnuFileNewProject.PerformClick()
        Dim proj As Project = CurrentProject(frm)
        Dim open As Reflection.MethodInfo = GetType(frmSoundScape).GetMethod("OpenProject", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim texts As List(Of String) = MessagesDuring(Sub() open.Invoke(frm, {"/nowhere/gone.ssp"}))
        Assert.Equal({"File /nowhere/gone.ssp does not exist."}, texts)
        Assert.Same(proj, CurrentProject(frm))

        proj.SoundPaths.Dirty = True
        texts = MessagesDuring(Sub() frm.Close(), DialogResult.Cancel)
        Assert.Equal({"Save changes to current project before closing?"}, texts)
        Assert.True(frm.Visible)
        MessagesDuring(Sub() frm.Close(), DialogResult.No)
        Assert.False(frm.Visible)
    End Sub
End Class
