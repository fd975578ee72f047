Imports System.IO
Imports System.Xml.Serialization
Imports GALVENIA.Spectrum
Imports SoundScape
Imports Xunit

''' <summary>
''' A sender of a constant value in every sample, to feed the program's audio stages; NaN sends
''' no buffer.
''' </summary>
Friend Class ConstantSender
    Implements IAudioSender
    ''' <summary>
    ''' The value is placed in every sample of every channel on each call to SendAudio.
    ''' </summary>
    Private ReadOnly _value As Single
    Public Sub New(ByVal Value As Single)
        _value = Value
    End Sub
    ''' <summary>
    ''' 16 matches the 16 samples per channel that SendAudio builds.
    ''' </summary>
    Public ReadOnly Property BufferSize As Long = 16 Implements IAudioSender.BufferSize
    Public ReadOnly Property Rate As Integer = 44100 Implements IAudioSender.Rate
    ''' <summary>
    ''' Channels is writable so a test can make the sender mono.
    ''' </summary>
    Public Property Channels As Short = 2 Implements IAudioSender.Channels
    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        If Single.IsNaN(_value) Then Receiver.AcceptAudio(Nothing, Me) : Exit Sub
        ' One array of samples per channel, indexed first by channel.
        Dim b(Channels - 1)() As Single
        For c As Integer = 0 To Channels - 1
            b(c) = Enumerable.Repeat(_value, 16).ToArray()
        Next
        Receiver.AcceptAudio(b, Me)
    End Sub
End Class

''' <summary>
''' Keeps only the last buffer it was given, so a test can check what a stage sent; AddSender does
''' nothing.
''' </summary>
Friend Class BufferCatcher
    Implements IAudioReceiver
    Public Buffer As Single()()
    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
    End Sub
    Public Sub AcceptAudio(ByVal buffer As Single()(), ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        Me.Buffer = buffer
    End Sub
End Class

''' <summary>
''' Checks settings and project persistence, the room acoustics, the audio stages and the prime
''' sets.
''' </summary>
Public Class ModelTests
    <Fact>
    Public Sub SettingsSurviveARestartWithTheNewestRecentFileFirst()
        Settings.Read(False)
        Dim level As Single = Settings.LevelCal
        Settings.AddRecentFile("a.ssp")
        Settings.AddRecentFile("b.ssp")
        ' Adding "a.ssp" again moves it back to the front with no second entry, so the list reads
        ' a, b and then something else.
        Settings.AddRecentFile("a.ssp")
        Settings.LevelCal = 61
        ' Reading again shows that the recent files and the level were stored, not just held in
        ' memory.
        Settings.Read(False)
        Assert.Equal("a.ssp", Settings.RecentFile(0))
        Assert.Equal("b.ssp", Settings.RecentFile(1))
        Assert.NotEqual("a.ssp", Settings.RecentFile(2))
        Assert.Equal(61.0F, Settings.LevelCal)
        ' The calibration level is put back so other tests find the value they expect.
        Settings.LevelCal = level
    End Sub

    <Fact>
    Public Sub ProjectSavesAndOpensAgainWithItsPathsAndSurfaces()
        Dim proj As New Project
        proj.SoundSources.Add(New SoundSource With {.DisplayName = "one"})
        proj.SoundSources.Add(New SoundSource With {.DisplayName = "two"})
        ' The second source refers to the second path by its handle, 2.
        proj.SoundSources(1).SoundPathHandles.Add(2)
        Dim tl As New PartitionType With {.DisplayName = "wall", .TLSpec = FilterTests.TLSpectrum()}
        proj.SoundPaths.Add(New SoundPath With {.PathType = PathType.Partition, .PartitionType = tl})
        proj.SoundPaths.Add(New SoundPath With {.PathType = PathType.Distance, .Distance = 4})
        proj.Room.Properties.Length = 7
        proj.RoomSurfaces.Add(New RoomSurface("floor", 70, New WallFinish With {.AbsSpectrum = Absorption(0.2F)}))
        proj.RoomSurfaces.RoomVolume = 210

        Dim copy As Project = XmlCopy(proj)

        Assert.Equal(2, copy.SoundSources.Count)
        Assert.Equal(2, copy.SoundSources(1).SoundPathHandles(0))
        Assert.Equal(2, copy.SoundPaths.Count)
        ' The first path keeps handle 1 through the round trip, so handles saved in sources still
        ' match their paths.
        Assert.Equal(1, copy.SoundPaths(0).Handle)
        Assert.Equal(tl.TLSpec(1000).Level, copy.SoundPaths(0).PartitionType.TLSpec(1000).Level)
        Assert.Equal(4.0F, copy.SoundPaths(1).Distance)
        Assert.Equal(7.0F, copy.Room.Properties.Length)
        ' RT depends on both the surfaces and the room volume, so equal values at 500 Hz show both
        ' came back.
        Assert.Equal(proj.RoomSurfaces.RT()(500).Level, copy.RoomSurfaces.RT()(500).Level)
    End Sub

    ''' <summary>The object as XmlSerializer writes it to a file and reads it back.</summary>
    Friend Shared Function XmlCopy(Of T)(ByVal obj As T) As T
        ' The round trip is done in a MemoryStream, with no file on disk.
        Dim serializer As New XmlSerializer(GetType(T))
        Dim stream As New MemoryStream
        serializer.Serialize(stream, obj)
        ' The stream is rewound after writing, or Deserialize would start reading at its end.
        stream.Position = 0
        Return CType(serializer.Deserialize(stream), T)
    End Function

    Friend Shared Function Absorption(ByVal coefficient As Single) As CPBSpectrum
        ' Octaves from 63 Hz to 8 kHz are 8 bands, matching the 8 coefficients set next.
        Dim spec As New CPBSpectrum(SpecBandwidth.Octave, 63, 8000)
        spec.SetLevels(Enumerable.Repeat(coefficient, 8).ToArray(), 63)
        Return spec
    End Function

    <Fact>
    Public Sub RoomSurfacesGiveSabinesReverberationTime()
        Dim rs As New RoomSurfaces With {.RoomVolume = 200}
        rs.Add(New RoomSurface("walls", 60, New WallFinish With {.AbsSpectrum = Absorption(0.5F)}))
        ' Sabine: 100 m² at 0.5 give 50 m² of absorption, so RT = 0.161 × 200 / 50 = 0.644 s in
        ' every band.
        rs.Add(New RoomSurface("ceiling", 40, New WallFinish With {.AbsSpectrum = Absorption(0.5F)}))
        Dim rt As CPBSpectrum = rs.RT()
        ' RT has 6 bands, two fewer than the absorption spectra; its outer bands, 125 Hz and 4
        ' kHz, are both checked.
        Assert.Equal(6, rt.NBands)
        Assert.Equal(0.161 * 200 / 50, rt(125).Level, 3)
        Assert.Equal(0.161 * 200 / 50, rt(4000).Level, 3)
    End Sub

    <Fact>
    Public Sub MixerSumsItsSendersAndTreatsAMissingBufferAsSilence()
        Dim mix As New Mixer
        ' The mixer reports a rate of 0 until it has a sender.
        Assert.Equal(0, mix.Rate)
        mix.AddSender(New ConstantSender(0.25F))
        mix.AddSender(New ConstantSender(0.5F))
        mix.AddSender(New ConstantSender(Single.NaN))
        Dim catcher As New BufferCatcher
        mix.SendAudio(catcher)
        Assert.Equal(2, catcher.Buffer.Length)
        ' 0.25 + 0.5 = 0.75 in every sample; the NaN sender sends no buffer and adds nothing.
        Assert.Equal(0.75F, catcher.Buffer(1)(15))
    End Sub

    <Fact>
    Public Sub StagesWaitingForTheirQueueSendNothingThatThePlayerAndMeterTake()
        Dim player As New AudioPlayer_NAudio
        player.AddSender(New ConstantSender(0.1F))
        ' A player given no buffer and no sender must not throw.
        player.AcceptAudio(Nothing, Nothing)
        Dim catcher As New BufferCatcher
        Dim split As New Splitter({catcher})
        Dim peaks As New List(Of Single)
        ' The indexer sets the callback that receives the peak of each buffer sent to catcher.
        split(catcher) = Sub(peak) peaks.Add(peak)
        split.AddSender(New ConstantSender(Single.NaN))
        split.SendAudio(catcher)
        Assert.Null(catcher.Buffer)
        ' With no buffer from its sender, the splitter sends nothing on but still reports a single
        ' peak of 0.
        Assert.Equal({0.0F}, peaks)
    End Sub

    <Fact>
    Public Sub StereoReverberatorSendsTwoChannelsFromAMonoSender()
        Dim rev As New StereoReverberator(New ReverberatorProps, 44100)
        rev.AddSender(New ConstantSender(0.1F) With {.Channels = 1})
        ' A mono sender still gives the reverberator two output channels.
        Assert.Equal(2S, rev.Channels)
    End Sub

    <Fact>
    Public Sub ReverbFilterLosesPerPassWhatTheReverberationTimeGives()
        Dim rt As New GALVENIA.Spectrum.CPBSpectrum(SpecBandwidth.Octave, 125, 4000)
        ' An RT of 1 s in each of the six octaves from 125 Hz to 4 kHz.
        rt.SetLevels(New Single() {1, 1, 1, 1, 1, 1}, 125)
        ' 4410 samples at 44100 are 0.1 s, a tenth of the 60 dB fall: 6 dB.
        Dim filt As New ReverbFilter3(rt, 4410, 44100, 2)
        Assert.InRange(FilterTests.LossAt(filt, 1000), 5.8, 6.2)
    End Sub

    ''' <summary>Buffers a file sends before it reports it has stopped.</summary>
    Private Shared Function BuffersUntilStopped(ByVal wav As WAVSource) As Integer
        ' Counts buffers until the file reports it has stopped, capped at 20 so a file that never
        ' stops cannot loop forever.
        Dim stopped As Boolean = False
        Dim sent As Integer = 0
        Dim catcher As New BufferCatcher
        wav.StoppedDelegate = Sub() stopped = True
        wav.BufferDoneDel = Sub(peak) sent += 1
        While Not stopped And sent < 20
            wav.SendAudio(catcher)
        End While
        Return sent
    End Function

    <Fact>
    Public Sub FileShorterThanTheQueuePlaysAndAFileRestartedPlaysToItsEndAgain()
        Settings.Read(False)
        Dim wav As WAVSource = Nothing
        ' 4096-sample buffers: the first file fills one and a half, the second three and a half.
        Assert.Empty(MessagesDuring(Sub() wav = New WAVSource(SineFile(1000, 0.5, 6144 / 44100), False)))
        Assert.True(wav.Initialised)
        ' The half-filled last buffer counts as a buffer sent, giving 2.
        Assert.Equal(2, BuffersUntilStopped(wav))
        wav = New WAVSource(SineFile(1000, 0.5, 14336 / 44100), False)
        ' 14336 samples are 3.5 buffers, so 4 are sent.
        Assert.Equal(4, BuffersUntilStopped(wav))
        wav.ReStart()
        ' After ReStart the whole file plays again, so the count is 4 again.
        Assert.Equal(4, BuffersUntilStopped(wav))
        ' A 22050 Hz file gives one message and leaves the source uninitialised.
        Assert.Single(MessagesDuring(Sub() wav = New WAVSource(SineFile(1000, 0.5, 1, 22050), False)))
        Assert.False(wav.Initialised)
    End Sub

    <Fact>
    Public Sub ClonedSourceKeepsItsOwnPaths()
        Dim src As SoundSource = MixTests.SourceOf(SineFile(1000, 0.5, 1), SourceLocation.PointInRoom, 60)
        src.SoundPathHandles.Add(1)
        Dim copy As SoundSource = src.Clone
        copy.SoundPathHandles.Add(2)
        ' The clone's handle list is separate, so adding to it leaves the original with one
        ' handle.
        Assert.Equal(1, src.SoundPathHandles.Count)
    End Sub

    <Fact>
    Public Sub PrimesAverageCloseToTheTargetOrAreNothingForATinyRoom()
        ' Asks for sets of 25 primes whose averages are close to 480.
        Dim sets()() As Integer = Primes.AveragingClosestTo(480, 25)
        Assert.Equal(2, sets.Length)
        For Each s As Integer() In sets
            Assert.Equal(25, s.Distinct().Count())
            ' Each set holds 25 distinct primes averaging within 10 % of 480, 432 to 528.
            Assert.InRange(s.Average(), 432, 528)
        Next
        ' The two sets share no prime.
        Assert.Empty(sets(0).Intersect(sets(1)))
        Assert.NotNull(Primes.AveragingClosestTo(459.6, 25))
        ' A target of 5 is too small for any set, so the result is Nothing.
        Assert.Null(Primes.AveragingClosestTo(5, 25))
    End Sub
End Class
