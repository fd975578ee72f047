Imports SoundScape
Imports Xunit

''' <summary>
''' Plays sources through paths on the shared Audio.Player and measures the level of what comes out.
''' </summary>
Public Class MixTests
    ''' <summary>
    ''' Builds a source from a WAV file, giving its SourceFile the spectra the file checker measured
    ''' and setting its level to spl.
    ''' </summary>
    Public Shared Function SourceOf(ByVal file As String, ByVal location As SourceLocation, ByVal spl As Single) As SoundSource
        Settings.Read(False)
        Dim checker As New FileChecker
        ' The Leq, LMax and Lmin spectra copied below come from this check, so it has to run and
        ' pass first.
        Assert.True(checker.Check(file, 44100, 2))
        ' FileName and Folder are split out of the full path so the SourceFile can find the WAV
        ' file again.
        Dim sf As New SourceFile With {.FileName = IO.Path.GetFileName(file), .Folder = IO.Path.GetDirectoryName(file), .DisplayName = "tone", .SoundClass = SoundClass.Background}
        sf.Leq = checker.LeqSpec : sf.LMax = checker.LmaxSpec : sf.Lmin = checker.LminSpec
        Return New SoundSource With {.SourceFile = sf, .Location = location, .SPLA = spl}
    End Function

    ''' <summary>
    ''' A new project with the source connected through the path, as the program joins them.
    ''' </summary>
    Public Shared Function Connected(ByVal src As SoundSource, ByVal path As SoundPath) As Project
        Dim proj As New Project
        proj.Room.Properties.Accuracy = 1
        proj.SoundSources.Add(src)
        proj.SoundPaths.Add(path)
        proj.NewSourceConnection(path, src)
        ' Audio.Player is shared by every test, so after this call it plays this project,
        ' replacing any earlier mix.
        proj.ConnectPlayer()
        Return proj
    End Function

    ''' <summary>Pulls seconds of sound from the player and returns the level of its second half in dB.</summary>
    Public Shared Function PlayedLevel(ByVal seconds As Double) As Double
        Dim buffer As Single() = Played(seconds)
        ' buffer.Length \ 2 is the index where the second half starts: for 2 s that is 88200 of
        ' 176400 values.
        Return LevelDb(buffer, buffer.Length \ 2)
    End Function

    ''' <summary>Pulls seconds of sound from the player, as the interleaved stereo samples.</summary>
    Public Shared Function Played(ByVal seconds As Double) As Single()
        ' The buffer holds seconds × 44100 stereo frames of two values each, so 2 s gives 176400
        ' elements.
        Dim buffer(CInt(seconds * 44100) * 2 - 1) As Single
        Audio.Player.Play()
        ' As the device does, a buffer of 0.1 s at a time.
        Dim chunk(8819) As Single
        For offset As Integer = 0 To buffer.Length - 1 Step chunk.Length
            Audio.Player.Read(chunk, 0, chunk.Length)
            ' Math.Min trims the last copy when the buffer is not a whole number of chunks; 2 s is
            ' exactly 20 chunks.
            Array.Copy(chunk, 0, buffer, offset, Math.Min(chunk.Length, buffer.Length - offset))
        Next
        ' The player is stopped after each measurement, so the next call to Played starts from
        ' Play again.
        Audio.Player.Stop()
        Return buffer
    End Function

    <Fact>
    Public Sub MixFollowsTheSourceLevel()
        Dim src As SoundSource = SourceOf(SineFile(1000, 0.5, 2), SourceLocation.PointInRoom, 60)
        Connected(src, New SoundPath With {.PathType = PathType.Distance, .Distance = 2})
        Dim quiet As Double = PlayedLevel(2)
        src.SPLA = 70
        ' The level is measured again after SPLA changes, while the same project keeps playing.
        Dim loud As Double = PlayedLevel(4)
        Assert.InRange(quiet, -90, -10)
        ' A 10 dB rise in the source level must raise the played level by 9 to 11 dB.
        Assert.InRange(loud - quiet, 9, 11)
    End Sub

    <Fact>
    Public Sub PartitionPathLowersTheMixByItsLoss()
        Dim file As String = SineFile(1000, 0.5, 2)
        ' Third octaves from 100 Hz to 5 kHz are 18 bands, matching the 18 levels set next.
        Dim tl As New GALVENIA.Spectrum.CPBSpectrum(GALVENIA.Spectrum.SpecBandwidth.ThirdOct, 100, 5000)
        ' A 30 dB loss in every band should bring the mix down by about 30 dB.
        tl.SetLevels(Enumerable.Repeat(30.0F, 18).ToArray(), 100)
        Connected(SourceOf(file, SourceLocation.DiffuseInRoom, 70), New SoundPath With {.PathType = PathType.DiffuseInRoom})
        Dim open As Double = PlayedLevel(2)
        Dim path As New SoundPath With {.PathType = PathType.Partition, .PartitionType = New PartitionType With {.TLSpec = tl}}
        ' The same 70 dB file from the adjacent room through the partition must play 27 to 33 dB
        ' quieter than in the room.
        Connected(SourceOf(file, SourceLocation.AdjacentRoom, 70), path)
        Dim through As Double = PlayedLevel(2)
        Assert.InRange(open - through, 27, 33)
        Assert.StartsWith("LAeq ", path.LevelText())
        ' The text after "LAeq " is read as a number and must be near 70 − 30 = 40.
        Assert.InRange(Val(path.LevelText().Substring(5)), 37, 43)
    End Sub

    <Fact>
    Public Sub MutedSourceLeavesTheMix()
        Dim src As SoundSource = SourceOf(SineFile(1000, 0.5, 2), SourceLocation.DiffuseInRoom, 70)
        Connected(src, New SoundPath With {.PathType = PathType.DiffuseInRoom})
        Dim heard As Double = PlayedLevel(2)
        src.Muted = True
        ' Muting must lower the played level by more than 40 dB.
        Assert.True(heard - PlayedLevel(4) > 40)
    End Sub

    <Fact>
    Public Sub RemovedConnectionLeavesTheMixSilentWhilePlaying()
        Dim src As SoundSource = SourceOf(SineFile(1000, 0.5, 2), SourceLocation.DiffuseInRoom, 70)
        Dim path As New SoundPath With {.PathType = PathType.DiffuseInRoom}
        Connected(src, path)
        ' The player is already playing when the path is removed, so the removal happens during
        ' playback.
        Audio.Player.Play()
        src.RemovePath(path)
        Assert.True(Audio.Player.Playing)
        Assert.Equal(0, path.NSources())
        ' Output below −100 dB means the removed path leaves nothing in the mix.
        Assert.True(PlayedLevel(4) < -100)
    End Sub

    <Fact>
    Public Sub SourceRefusesAPathThatDoesNotSuitItsLocation()
        ' A point source in the room cannot take a partition path, so NewSourceConnection adds no
        ' handle; a distance path is accepted.
        Dim src As New SoundSource With {.Location = SourceLocation.PointInRoom}
        Dim proj As New Project
        Dim path As New SoundPath With {.PathType = PathType.Partition}
        proj.SoundPaths.Add(path)
        proj.NewSourceConnection(path, src)
        Assert.Equal(0, src.SoundPathHandles.Count)
        Assert.True(src.CanConnectPath(New SoundPath With {.PathType = PathType.Distance}))
    End Sub
End Class

''' <summary>
''' Checks the add-path and add-source dialogs: their defaults and the numbers they refuse.
''' </summary>
Public Class PathFormTests
    <Fact>
    Public Sub NewPathIsAddedFromTheDialogWithAnEmptyPartitionLibrary()
        Settings.Read(False)
        Using frm As New frmAddEditPath(New SoundPath, False, False)
            Dim path As SoundPath = frm.Path
            Assert.Equal(PathType.Distance, path.PathType)
            Assert.Null(path.PartitionType)
            ' A new path defaults to a distance path of 1.0 m with no partition type.
            Assert.Equal("Source at 1.0 m", path.DisplayName)
        End Using
    End Sub

    <Fact>
    Public Sub PathAndSourceDialogsRefuseInvalidNumbers()
        Settings.Read(False)
        Using frm As New frmAddEditPath(New SoundPath, False, False)
            frm.Show()
            frm.txtDistance.Text = "0"
            ' A distance of 0 is refused with one message and the dialog is not closed with OK.
            Assert.Equal({"Invalid Distance specified"}, MessagesDuring(Sub() frm.cmdOK.PerformClick()))
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
        End Using
        ' A diffuse path hides its distance, so that is not checked.
        Using frm As New frmAddEditPath(New SoundPath With {.PathType = PathType.DiffuseInRoom}, False, False)
            frm.Show()
            frm.txtDistance.Text = "0"
            ' The diffuse path closes with OK and shows no message.
            Assert.Empty(MessagesDuring(Sub() frm.cmdOK.PerformClick()))
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        Using frm As New frmAddEditSource(New SoundSource, SoundClass.Background, False)
            frm.Show()
            ' Text that is not a number is refused as the SPL.
            frm.txtSPL.Text = "loud"
            Assert.Equal({"Invalid SPL specified"}, MessagesDuring(Sub() frm.cmdOK.PerformClick()))
            Assert.NotEqual(DialogResult.OK, frm.DialogResult)
        End Using
    End Sub
End Class
