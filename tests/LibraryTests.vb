Imports System.IO
Imports GALVENIA.Spectrum
Imports SoundScape
Imports Xunit

''' <summary>
''' Checks that the three item libraries keep what is added to their XML files, that the file
''' checker measures a WAV file and refuses the wrong sample rate, and what a library does when its
''' file is missing or cannot be read.
''' </summary>
Public Class LibraryTests
    <Fact>
    Public Sub ItemsAddedToEachLibraryAreInItsFileAfterARestart()
        Settings.Read(False)
        ' Each library starts as a copy of the shipped empty one, so the shipped files stay empty.
        For Each type As LibraryItemType In {LibraryItemType.SourceFile, LibraryItemType.Partition, LibraryItemType.WallFinish}
            ' Each copy gets a GUID name in the temp folder, so repeated runs never share or
            ' overwrite a library file.
            Dim copy As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
            File.Copy(Settings.DefaultLibraryFile(type), copy)
            ' Once this path is set, every library of this type built later in the test reads and
            ' writes the copy instead of the shipped file.
            Settings.LibraryFile(type) = copy
        Next
        ' The Finally block resets the paths even when an assertion fails, so later tests do not
        ' find these temporary copies.
        Try
            AddAndReadBack()
        Finally
            For Each type As LibraryItemType In {LibraryItemType.SourceFile, LibraryItemType.Partition, LibraryItemType.WallFinish}
                Settings.LibraryFile(type) = ""
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Adds one item to each library under a new group, then reads each item back through a new
    ''' library instance. A new instance loads its items from the file, so finding the item shows it
    ''' was written, as after a restart.
    ''' </summary>
    Private Sub AddAndReadBack()
        ' A GUID group name cannot clash with any group already in the copied library.
        Dim group As String = Guid.NewGuid().ToString()
        Dim parts As New PartitionTypeLibrary
        parts.AddGroup(group)
        parts.AddItem(group, New PartitionType With {.DisplayName = "brick", .TLSpec = FilterTests.TLSpectrum()})
        Dim walls As New WallFinishLibrary
        walls.AddGroup(group)
        walls.AddItem(group, New WallFinish With {.DisplayName = "plaster", .AbsSpectrum = ModelTests.Absorption(0.1F)})
        Dim sources As New SourceFileLibrary
        sources.AddGroup(group)
        ' The one-second 1 kHz stereo tone at 44100 is registered as "tone" in the Foreground
        ' class, so its class can be checked after reading back.
        sources.AddSourceFile(group, SineFile(1000, 0.5, 1), "tone", SoundClass.Foreground)

        ' Each library here is constructed anew rather than reusing parts, walls or sources, so
        ' the item can only come from the file.
        Dim pt As PartitionType = CType(New PartitionTypeLibrary().Item(group, "brick"), PartitionType)
        ' The check reads the 1000 Hz band of both spectra.
        Assert.Equal(FilterTests.TLSpectrum()(1000).Level, pt.TLSpec(1000).Level)
        Dim wf As WallFinish = CType(New WallFinishLibrary().Item(group, "plaster"), WallFinish)
        ' Absorption(0.1F) gives every octave band 0.1, so the 500 Hz band read back must also be
        ' 0.1.
        Assert.Equal(0.1F, wf.AbsSpectrum(500).Level)
        Dim sf As SourceFile = CType(New SourceFileLibrary().Item(group, "tone"), SourceFile)
        Assert.Equal(SoundClass.Foreground, sf.SoundClass)
        ' The library must record a path to the WAV file that still exists on disk.
        Assert.True(File.Exists(sf.FullFileName))
    End Sub

    <Fact>
    Public Sub FileCheckerMeasuresASineAndRefusesAnotherRate()
        Dim checker As New FileChecker
        ' A two-second stereo file at 44100 matches the rate and channel count asked for, so Check
        ' accepts it and fills in the measured levels.
        Assert.True(checker.Check(SineFile(1000, 0.5, 2), 44100, 2))
        ' A sine of amplitude 0.5 has a mean square of 1/8, -9.0 dB, and A-weighting is 0 dB at 1 kHz.
        Assert.InRange(checker.LeqA, -9.5, -8.5)
        ' A file written at 22050 is refused when 44100 is asked for, even though its channel
        ' count matches.
        Assert.False(New FileChecker().Check(SineFile(1000, 0.5, 1, 22050), 44100, 2))
    End Sub

    <Fact>
    Public Sub MissingLibraryIsWrittenEmptyOnIgnoreAndLeftUnsavedOnCancel()
        Settings.Read(False)
        Dim defaultFile As String = Settings.DefaultLibraryFile(LibraryItemType.WallFinish)
        ' The GUID-named folder is never created, so both the folder and the file are absent.
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "walls.xml")
        ' With the shipped wall-finish file also moved aside, no wall-finish library file exists
        ' anywhere for this test.
        File.Move(defaultFile, defaultFile & ".moved")
        Try
            Settings.LibraryFile(LibraryItemType.WallFinish) = missing
            Dim ignored As WallFinishLibrary = Nothing
            ' The handler answers the dialog with Ignore, after which the library must exist and
            ' its file must have been written, folder included.
            MessagesDuring(Sub() ignored = New WallFinishLibrary, handle:=Sub(f) f.DialogResult = DialogResult.Ignore)
            Assert.True(ignored.Exists)
            Assert.True(File.Exists(missing))

            ' A second path that is never created gives a fresh missing library for the Cancel
            ' case.
            Settings.LibraryFile(LibraryItemType.WallFinish) = missing & ".none"
            Dim cancelled As WallFinishLibrary = Nothing
            ' Cancel must leave the library marked as not existing, and nothing is written for it.
            MessagesDuring(Sub() cancelled = New WallFinishLibrary, handle:=Sub(f) f.DialogResult = DialogResult.Cancel)
            Assert.False(cancelled.Exists)

            ' A library that cannot be read is left as it is when a group is added.
            File.WriteAllText(missing, "<not a library")
            ' The path now points at the file written with text that is not a valid library.
            Settings.LibraryFile(LibraryItemType.WallFinish) = missing
            Dim unread As WallFinishLibrary = Nothing
            ' Loading the unreadable file must raise exactly one message.
            Assert.Single(MessagesDuring(Sub() unread = New WallFinishLibrary))
            unread.AddGroup("Walls")
            ' The file's text must be unchanged after AddGroup, so the unread library never
            ' overwrote it.
            Assert.Equal("<not a library", File.ReadAllText(missing))
        Finally
            ' The shipped file is moved back in Finally, so a failed assertion does not leave
            ' later tests without it.
            File.Move(defaultFile & ".moved", defaultFile)
            Settings.LibraryFile(LibraryItemType.WallFinish) = ""
        End Try
    End Sub
End Class

''' <summary>
''' Drives the settings dialog through its controls and OK button, as a user would.
''' </summary>
Public Class SettingsFormTests
    <Fact>
    Public Sub SettingsDialogRefusesACloseCalibrationLevelAndSavesAGoodOne()
        Settings.Read(False)
        Using frm As New frmEditSettings
            ' The form is shown so that clicking OK goes through the same validation as an
            ' interactive click.
            frm.Show()
            frm.txtFSD.Text = "94"
            ' With a peak of 94 dB a calibration level of 90 is only 4 dB below, so the 10 dB rule
            ' refuses it.
            frm.txtLevelCal.Text = "90"
            Dim texts As List(Of String) = MessagesDuring(Sub() frm.cmdOK.PerformClick())
            Assert.Equal({"Calibration level must be at least 10 dB below peak level"}, texts)
            ' The stored level stays at 70, the value put back at the end of the test, so nothing
            ' was saved.
            Assert.Equal(70.0F, Settings.LevelCal)
            ' Where the decimal sign is a comma, the level keeps its fraction.
            Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            ' German formatting uses a comma as its decimal sign, so "60,5" is read as 60.5 only
            ' if the dialog parses with the current culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                frm.txtLevelCal.Text = "60,5"
                ' 94 − 60.5 = 33.5 dB, at least 10 dB, so this click is accepted.
                frm.cmdOK.PerformClick()
            Finally
                ' The culture is restored in Finally, so other tests on this thread keep their
                ' number format.
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            Assert.Equal(DialogResult.OK, frm.DialogResult)
        End Using
        ' Reading the settings again shows that the accepted value was stored, not just held in
        ' memory.
        Settings.Read(False)
        Assert.Equal(60.5F, Settings.LevelCal)
        ' 70 is put back because the first assertion of this test expects it on later runs.
        Settings.LevelCal = 70
    End Sub
End Class

''' <summary>
''' Opens the help PDF and the About box from the main form's Help menu.
''' </summary>
Public Class HelpMenuTests
    <Fact>
    Public Sub HelpOpenHandsTheFileToTheViewerOrReportsItMissingAndAboutShowsTheVersion()
        ' A recording xdg-open comes first on the path.
        Dim bin As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        IO.Directory.CreateDirectory(bin)
        Dim opened As String = IO.Path.Combine(bin, "opened")
        ' printf '%s' writes the first argument with no trailing newline, so the recorded text can
        ' be compared exactly with the help path.
        IO.File.WriteAllText(IO.Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & opened & """" & vbLf)
        ' The script must be executable, or the search of PATH will not run it.
        Process.Start("chmod", "+x """ & IO.Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        ' The folder and file name are joined with no separator, so DefaultHelpFolder must already
        ' end with one for this file to exist.
        Dim help As String = Settings.DefaultHelpFolder & "SoundScape_Help.pdf"
        Using frm As New frmSoundScape
            frm.Show()
            Assert.Empty(MessagesDuring(Sub() frm.mnuHelpOpen.PerformClick()))
            ' The viewer runs in its own process, so the test polls for its output for up to 50 ×
            ' 100 ms = 5 s.
            For i As Integer = 1 To 50
                If IO.File.Exists(opened) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(help, IO.File.ReadAllText(opened))
            ' With the PDF moved aside, the next click must report the missing file; Finally moves
            ' it back.
            IO.File.Move(help, help & ".away")
            Dim texts As List(Of String)
            Try
                texts = MessagesDuring(Sub() frm.mnuHelpOpen.PerformClick())
            Finally
                IO.File.Move(help & ".away", help)
            End Try
            Assert.Equal({"File '" & help & "' was not found"}, texts)
            Dim title As String = ""
            ' The handler records the About box's title, then closes the box with OK.
            MessagesDuring(Sub() frm.mnuHelpAbout.PerformClick(), handle:=Sub(f)
                                                                          title = f.Text
                                                                          f.DialogResult = DialogResult.OK
                                                                      End Sub)
            Assert.StartsWith("SoundScape Version ", title)
        End Using
    End Sub
End Class
