Imports SoundScape
Imports Xunit

''' <summary>
''' Starts the calibration window, checks that the noise it plays has the expected level and a 1 kHz
''' peak, then checks that a second click on the same button stops playback.
''' </summary>
Public Class CalibrationTests
    <Fact>
    Public Sub CalibrationNoisePlaysAtTheLevelTheSettingsGiveAround1kHz()
        ' Loads the settings whose LevelCal and FSDCal set the expected noise level below.
        Settings.Read(False)
        Using frm As New frmCalibrate
            frm.Show()
            frm.cmdNext1.PerformClick()
            Assert.True(frm.cmdCalOn.Visible)
            frm.cmdCalOn.PerformClick()
            Assert.True(Audio.Player.Playing)
            Dim noise As Single() = MixTests.Played(2)
            Dim level As Double = LevelDb(noise, noise.Length \ 2)
            ' The noise level must fall within 3 dB of LevelCal − FSDCal. For example, a LevelCal
            ' of 94 with an FSDCal of 100 gives a band of -9 to -3.
            Assert.InRange(level, Settings.LevelCal - Settings.FSDCal - 3, Settings.LevelCal - Settings.FSDCal + 3)
            Dim left(16383) As Double
            For i As Integer = 0 To left.Length - 1
                ' The samples are two-channel and interleaved. Reading every even index from
                ' noise.Length − 32768 up to noise.Length − 2 gives the left channel of the last
                ' 16384 frames.
                left(i) = noise(noise.Length - 2 * left.Length + 2 * i)
            Next
            Dim spec As GALVENIA.Spectrum.CPBSpectrum = New GALVENIA.Spectrum.FFTAnalyser(44100, 100, 5000).Spectrum(left)
            ' The loudest band of the analysed left channel must be the 1 kHz one.
            Assert.Equal(1000.0F, spec.Frequencies.OrderByDescending(Function(f) spec(f).Level).First())
            ' Playback is started again before the second click, so the check that follows shows
            ' the click stopping it.
            Audio.Player.Play()
            frm.cmdCalOn.PerformClick()
            Assert.False(Audio.Player.Playing)
        End Using
    End Sub
End Class

''' <summary>
''' Drives the main window through opening, saving, reopening and closing projects. Private members
''' are read through reflection.
''' </summary>
Public Class ProjectFormTests
    Private Shared Function CurrentProject(ByVal frm As frmSoundScape) As Project
        ' If the field is renamed, GetField returns Nothing and this call throws.
        Return CType(GetType(frmSoundScape).GetField("_curProj", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), Project)
    End Function

    <Fact>
    Public Sub OpeningAMissingFileKeepsTheProjectAndCancelKeepsTheWindow()
        Dim frm As New frmSoundScape
        frm.Show()
        frm.mnuFileNewProject.PerformClick()
        Dim proj As Project = CurrentProject(frm)
        Dim open As Reflection.MethodInfo = GetType(frmSoundScape).GetMethod("OpenProject", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' OpenProject is private, so it is invoked through reflection with the path as its only
        ' argument. Any message box it shows is recorded and answered OK.
        Dim texts As List(Of String) = MessagesDuring(Sub() open.Invoke(frm, {"/nowhere/gone.ssp"}))
        Assert.Equal({"File /nowhere/gone.ssp does not exist."}, texts)
        ' A failed open must leave the very same Project object in place.
        Assert.Same(proj, CurrentProject(frm))

        ' Marking the project dirty makes closing ask about saving.
        proj.SoundPaths.Dirty = True
        texts = MessagesDuring(Sub() frm.Close(), DialogResult.Cancel)
        Assert.Equal({"Save changes to current project before closing?"}, texts)
        ' Cancel on the save question keeps the window open.
        Assert.True(frm.Visible)
        ' Yes with the Save As dialog cancelled saves nothing, so the window stays.
        texts = MessagesDuring(Sub() frm.Close(), DialogResult.Yes, Sub(f) f.DialogResult = DialogResult.Cancel)
        Assert.True(frm.Visible)
        ' No discards the changes. Close then hides and disposes this shown, non-modal form, which
        ' is why it has no Using.
        MessagesDuring(Sub() frm.Close(), DialogResult.No)
        Assert.False(frm.Visible)
    End Sub

    <Fact>
    Public Sub SavedProjectOpensAgainFromRecentProjects()
        Using frm As New frmSoundScape
            frm.Show()
            frm.mnuFileNewProject.PerformClick()
            Dim proj As Project = CurrentProject(frm)
            proj.SoundPaths.Add(New SoundPath With {.PathType = PathType.DiffuseInRoom, .DisplayName = "diffuse"})
            proj.Room.Properties.Height = 4
            ' The Guid folder keeps each run apart. The folder is not created here, so the
            ' File.Exists check also shows that saving creates it.
            Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString(), "saved.ssp")
            ' Giving the window a file name lets Save write straight to it. No dialog answerer
            ' runs during this click.
            GetType(frmSoundScape).GetField("_curProjFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, file)
            frm.mnuFileSaveProj.PerformClick()
            Assert.True(IO.File.Exists(file))
            Assert.EndsWith(": " & file, frm.Text)

            frm.mnuFileNewProject.PerformClick()
            Assert.Equal(file, frm.mnuFileRecentProj.MenuItems(0).Text)
            ' The path saved above must be the first recent entry, and clicking it reopens that
            ' file.
            frm.mnuFileRecentProj.MenuItems(0).PerformClick()
            Dim opened As Project = CurrentProject(frm)
            ' A new object with the saved values shows that they come from the file.
            Assert.NotSame(proj, opened)
            Assert.Equal("diffuse", opened.SoundPaths(0).DisplayName)
            Assert.Equal(4.0F, opened.Room.Properties.Height)
        End Using
    End Sub

    <Fact>
    Public Sub RoomRefusesAReverberationTimeOfZero()
        Using frm As New frmSoundScape
            frm.Show()
            frm.mnuFileNewProject.PerformClick()
            ' Expects the fifth control of the project panel to be the room control; the cast
            ' throws if the layout changes.
            Dim room As RoomCtrl = CType(frm.panProject.Controls(4), RoomCtrl)
            Dim box As GALVENIA.Spectrum.SpecValueControl = room.specRT.Controls.OfType(Of GALVENIA.Spectrum.SpecValueControl)().First(Function(c) c.Frequency = 1000)
            box.Value = New GALVENIA.Spectrum.SpecValue(0, GALVENIA.Spectrum.SpecStatus.Status_OK)
            ' ValueChanged is called by hand because setting Value alone does not report a change.
            Dim texts As List(Of String) = MessagesDuring(Sub() room.specRT.ValueChanged(box))
            Assert.Equal({"Invalid reverberation time."}, texts)
            ' The rejected zero leaves the earlier 0.5 s at 1000 Hz.
            Assert.Equal(0.5F, CurrentProject(frm).Room.Properties.RT(1000).Level)
            box.Value = New GALVENIA.Spectrum.SpecValue(0.8F, GALVENIA.Spectrum.SpecStatus.Status_OK)
            room.specRT.ValueChanged(box)
            Assert.Equal(0.8F, CurrentProject(frm).Room.Properties.RT(1000).Level)
        End Using
    End Sub
End Class

Public Class ReverbFormTests
    <Fact>
    Public Sub ReverbDialogShowsItsSurfacesAndNeedsAVolume()
        Dim rs As New RoomSurfaces With {.RoomVolume = 300}
        rs.Add(New RoomSurface("Floor", 100, New WallFinish With {.DisplayName = "Carpet", .AbsSpectrum = ModelTests.Absorption(0.4F)}))
        Using frm As New frmCalcReverb(rs)
            frm.Show()
            ' Sabine's formula gives 0.161 × 300 / (100 × 0.4) = 1.2075 s, which this range holds.
            Assert.InRange(frm.specRT.Spectrum(1000).Level, 1.2, 1.21)
            frm.txtRoomVolume.Text = ""
            Assert.Equal({"Room volume not set"}, MessagesDuring(Sub() frm.cmdOK.PerformClick()))
            ' "1,000" reads as 1000 only in a culture whose group separator is a comma. The text
            ' is taken into RoomVolume without pressing OK.
            frm.txtRoomVolume.Text = "1,000"
            Assert.Equal(1000.0F, rs.RoomVolume)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesTheSurfaceOfTheRowShownAfterASortAndASurfaceReadsItsArea()
        Dim finish As New WallFinish With {.DisplayName = "Carpet", .AbsSpectrum = ModelTests.Absorption(0.4F)}
        Dim rs As New RoomSurfaces With {.RoomVolume = 300}
        rs.Add(New RoomSurface("Floor", 100, finish))
        rs.Add(New RoomSurface("Wall", 50, finish))
        Using frm As New frmCalcReverb(rs)
            frm.Show()
            ' A click on the name column's header sorts the table's view by it.
            frm.grdCalc.DataSource.DefaultView.Sort = "[Surface Name] DESC"
            ' Sorted descending, row 0 shows "Wall", so removing it must leave "Floor". Going by
            ' the table's own row order would remove "Floor" instead.
            frm.grdCalc.CurrentRowIndex = 0
            frm.cmdRemoveSurface.PerformClick()
            Assert.Equal("Floor", rs.Item(0).Name)
        End Using
        Using frm As New frmNewRoomSurface(rs.Item(0))
            ' The area is read from the text as it is typed, with the same comma grouping as
            ' above.
            frm.txtSurfaceArea.Text = "1,000"
            Assert.Equal(1000.0F, frm.RoomSurface().Area)
        End Using
    End Sub
End Class

Public Class PartitionFormTests
    <Fact>
    Public Sub WallFinishDialogNeedsANameAndLevelsAndShowsTheNRC()
        Using frm As New frmAddPartition
            frm.SetAsWallFinish()
            frm.Show()
            ' The name is checked before the spectrum, so each message shows alone.
            Assert.Equal({"Name must be specified"}, MessagesDuring(Sub() frm.cmdOK.PerformClick()))
            frm.txtName.Text = "Tiles"
            Assert.Equal({"Spectrum has not been set"}, MessagesDuring(Sub() frm.cmdOK.PerformClick()))
            For Each box As GALVENIA.Spectrum.SpecValueControl In frm.SpecControl.Controls.OfType(Of GALVENIA.Spectrum.SpecValueControl)()
                box.Value = New GALVENIA.Spectrum.SpecValue(0.3F, GALVENIA.Spectrum.SpecStatus.Status_OK)
                frm.SpecControl.ValueChanged(box)
            Next
            ' With every absorption at 0.3, the average shown is 0.30.
            Assert.Equal("0.30", frm.txtRw.Text)
            frm.cmdOK.PerformClick()
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
    End Sub
End Class
