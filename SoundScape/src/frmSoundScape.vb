' Main window of an audio room-simulation tool that owns the current project and routes every
' file, playback and library action through it. A project moves from a file dialog through XML
' deserialization into _curProj, is wired to the audio player, and is shown by DrawProject as six
' panel controls that SizeProjectControls lays out by position. The project's Dirty flag decides
' whether closing, opening or starting a new project first offers a save, and only a completed
' save clears it. The three component libraries are built at load and rebuilt after settings
' change; the CSV imports add groups and items to two of them.
Imports System.IO
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports GALVENIA

Public Class frmSoundScape

    ''' <summary>
    ''' A single-threaded apartment is required by Windows Forms for common dialogs, drag and drop
    ''' and the clipboard, all of which this form uses.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(My.Forms.frmSoundScape)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form-level objects"

    Private _settingsFile As String
    Private _sourceFileLib As SourceFileLibrary
    Private _partitionTypeLib As PartitionTypeLibrary
    Private _wallFinishLib As WallFinishLibrary

    Private _curProj As Project
    Private _curProjFile As String
    Private _header As String
    Private _helpFile As String = "SoundScape_Help.pdf"

    ''' <summary>
    ''' Range handed to the level meter, on the same decibel scale that ShowMeter computes.
    ''' </summary>
    Private _levelMeterLo As Single = -40
    Private _levelMeterHi As Single = 5

#End Region

#Region "Form events"

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'SoundScape Version x.x.xxx
        Dim sVer As String = Application.ProductVersion
        Dim w() As String = sVer.Split("."c)
        _header = "SoundScape Version " & w(0) & "." & w(1) & "." & w(2)
        Me.Text = _header
        ToolTip.SetToolTip(cmdPlay, "Play")
        ToolTip.SetToolTip(cmdPause, "Pause")

        ' Settings are read before the libraries and the recent-file menu are built, because
        ' SetRecentFilesMenu reads its entries from Settings.
        Settings.Read(True)

        lvlMeter.SetUp(_levelMeterHi, _levelMeterLo, _levelMeterHi - 5)
        ' The player reports the peak of each buffer to ShowMeter, which drives the meter during
        ' playback.
        Audio.Player.BufferDoneDel = New AudioPlayer_NAudio.BufferDone(AddressOf Me.ShowMeter)

        _sourceFileLib = New SourceFileLibrary
        _partitionTypeLib = New PartitionTypeLibrary
        _wallFinishLib = New WallFinishLibrary
        SetRecentFilesMenu()

        SetDragDrop.SetCursor(Me)

    End Sub
#End Region

#Region "Menu Events"

    ''' <summary>
    ''' Rebuilds the recent-projects submenu from Settings. Empty slots are skipped, and each item's
    ''' text is the full path that RecentFile_click opens.
    ''' </summary>
    Private Sub SetRecentFilesMenu()
        mnuFileRecentProj.MenuItems.Clear()
        Dim Filename As String
        For i As Integer = 0 To Settings.NRecentFiles - 1
            Filename = Settings.RecentFile(i)
            If Not (Filename = "") Then
                mnuFileRecentProj.MenuItems.Add(New MenuItem(Filename, AddressOf RecentFile_click))
            End If
        Next

    End Sub

    Private Sub SetHeading()
        If _curProjFile = "" Then
            Me.Text = _header & ": New Project"
        Else
            Me.Text = _header & ": " & _curProjFile
        End If
    End Sub

    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click

        Me.Close()

    End Sub

    Private Sub frmSoundScape_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Playback stops before the save prompt. If the user cancels, the window stays open but
        ' playback stays stopped.
        If Audio.Player.Playing Then Audio.Player.Stop()
        If Not SaveIfDirty() Then e.Cancel = True

    End Sub

    ''' <summary>
    ''' Returns False when the user picks Cancel, or picks Yes and the project is not saved. "No"
    ''' discards the changes and returns True.
    ''' </summary>
    Private Function SaveIfDirty() As Boolean

        If (Not (_curProj Is Nothing)) AndAlso _curProj.Dirty Then
            Dim Ans As String = MessageBox.ShowBox("Save changes to current project before closing?", MessageBoxButtons.YesNoCancel)
            If Ans = "Cancel" Then Return False
            If Ans = "Yes" Then
                SaveProject(False)
                ' SaveProject clears Dirty only after a completed write. If it is still set, the
                ' file dialog was cancelled or the write failed, so the caller must not discard
                ' the project.
                If _curProj.Dirty Then Return False
            End If
        End If
        Return True

    End Function

    Private Sub cmdPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlay.Click

        If _curProj Is Nothing Then Exit Sub
        If Audio.Player.Playing Then Exit Sub
        ' The project is reconnected to the player on every play. A press while already playing is
        ' ignored, and a room with nothing connected plays nothing.
        _curProj.ConnectPlayer()
        If Not _curProj.Room.IsConnected Then Exit Sub
        Audio.Player.Play()

    End Sub

    Private Sub cmdPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPause.Click

        If Not (Audio.Player.Playing) Then Exit Sub
        Audio.Player.Stop()

    End Sub

    Private Sub ShowMeter(ByVal BufferMax As Single)

        ' A buffer peak of 1.0 reads 0 dB and 0.5 reads about -6 dB. Silence or a non-positive
        ' peak would make the log undefined, so it is shown as -100, below the meter's range.
        Dim x As Single = -100.0
        If BufferMax > 0 Then
            x = 20 * Math.Log10(BufferMax)
        End If
        lvlMeter.SetValue(x)

    End Sub

    Private Sub cmdCalibrate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalibrate.Click

        Dim frmCalibrate As New frmCalibrate
        If Audio.Player.Playing Then Audio.Player.Stop()
        frmCalibrate.ShowDialog()
        frmCalibrate.Dispose()
        ' The room is reconnected to the player after calibration. Playback is not restarted.
        If Not _curProj Is Nothing AndAlso Not _curProj.Room Is Nothing Then _curProj.Room.ConnectPlayer()

    End Sub

    Private Sub SaveProject(ByVal Rename As Boolean)

        If _curProj Is Nothing Then Exit Sub

        ' Save As, or a project that has never been saved, asks for a path. A cancelled dialog
        ' returns "" and leaves both the project and its file unchanged.
        If Rename Or (_curProjFile = "") Then

            Dim filename As String = GetProjectFileName(True)
            If filename = "" Then Exit Sub
            ' The new path is kept even if the write below fails, so a later plain Save goes to
            ' the same file.
            _curProjFile = filename
            Settings.AddRecentFile(_curProjFile)
            SetRecentFilesMenu()

        End If

        MakeSavePath()

        ' FileMode.Create truncates an existing file, so a failed serialization can leave it
        ' partly written.
        Dim FileStream As New FileStream(_curProjFile, FileMode.Create)
        Try
            Dim Serializer As XmlSerializer = New XmlSerializer(GetType(Project))
            Serializer.Serialize(FileStream, _curProj)
        Catch ex As Exception
            ' The project stays marked as changed, so it is offered for saving again.
            MessageBox.ShowBox(ex.ToString, MessageBoxButtons.OK)
            FileStream.Close()
            Exit Sub
        End Try

        FileStream.Close()

        ' Update MRU list
        Settings.AddRecentFile(_curProjFile)
        SetRecentFilesMenu()

        ' The project is marked clean only after the write and the recent-file update succeed.
        _curProj.Clean()
        SetHeading()

    End Sub

    Private Sub OpenProject(ByVal FileName As String)

        Dim FileInfo As New System.IO.FileInfo(FileName)
        If Not FileInfo.Exists Then
            MessageBox.ShowBox("File " & FileName & " does not exist.", MessageBoxButtons.OK)
            Exit Sub
        End If

        Dim NewProj As Project
        Dim FileStream As New FileStream(FileName, FileMode.Open)
        Try
            Dim Serializer As XmlSerializer = New XmlSerializer(GetType(Project))
            ' Any failure while reading, such as malformed XML or a type mismatch, leaves the
            ' current project and its file name untouched.
            NewProj = CType(Serializer.Deserialize(FileStream), Project)
        Catch ex As Exception
            FileStream.Close()
            MessageBox.ShowBox(ex.ToString, MessageBoxButtons.OK)
            Exit Sub
        End Try
        FileStream.Close()
        _curProj = NewProj
        _curProjFile = FileName
        ' The project's components are reconnected after deserialization and before the player
        ' link and the controls are built.
        _curProj.ConnectAllComponents()
        Settings.AddRecentFile(_curProjFile)
        SetRecentFilesMenu()
        SetHeading()
        mnuFileSaveProj.Enabled = True
        mnuFileSaveProjAs.Enabled = True
        _curProj.ConnectPlayer()
        DrawProject()
        ' The project is marked clean after connecting and drawing, so nothing those steps change
        ' is reported as unsaved.
        _curProj.Clean()

    End Sub

    ''' <summary>
    ''' Returns "" when the dialog is cancelled, since FileName is then empty. The result of
    ''' ShowDialog is not checked otherwise.
    ''' </summary>
    Private Function GetProjectFileName(ByVal Saving As Boolean) As String

        Dim dlgGetFile As FileDialog
        If Saving Then
            dlgGetFile = New SaveFileDialog
        Else
            dlgGetFile = New OpenFileDialog
        End If

        Dim DefaultDir As String = Settings.DefaultProjectFolder
        If Directory.Exists(DefaultDir) Then
            dlgGetFile.InitialDirectory = DefaultDir
        Else
            dlgGetFile.InitialDirectory = Directory.GetCurrentDirectory()
        End If

        dlgGetFile.DefaultExt = "ssp"
        dlgGetFile.Filter = "SoundScape Projects (*.ssp)|*.ssp|All Files (*.*)|*.*"
        dlgGetFile.ShowDialog()
        Dim FileName As String = dlgGetFile.FileName
        dlgGetFile.Dispose()
        Return FileName

    End Function

    ''' <summary>
    ''' Creates the folder the project file goes in. "C:\Proj\a.ssp" gives "C:\Proj".
    ''' </summary>
    Private Sub MakeSavePath()

        Dim dirpath As String = Path.GetDirectoryName(Path.GetFullPath(_curProjFile))
        Dim di As New IO.DirectoryInfo(dirpath)
        If Not di.Exists Then System.IO.Directory.CreateDirectory(dirpath)

    End Sub

#Region "Project edit events"

    Private Sub panProject_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panProject.Resize
        'Right-size controls on the panel
        SizeProjectControls()
    End Sub

    Private Sub SizeProjectControls()
        'The controls are in order: 
        '   0   Raw Sources
        '   1   Partitions
        '   2   Walls
        '   3   Room Inputs
        '   4   Room Display
        '   5   Room Outputs
        If panProject.Controls.Count = 0 Then Exit Sub
        ' Control 4 keeps its own width, and the other five share what remains after 20 pixels of
        ' margin on each side. For a 1000-pixel panel with a 300-pixel display, W is 660. Controls
        ' 0 and 1 are then 220 wide at left 20, control 3 is 110 wide at left 240, control 5 is
        ' 110 wide at left 570, and control 4 sits at left 680.
        Dim WDisplay As Single = panProject.Controls(4).Width
        Dim W As Single = (panProject.Width - WDisplay - 40)
        With panProject.Controls(0)   'Raw sources
            .Left = 20
            .Top = 1
            .Width = W / 3
            ' For a panel 400 high, controls 0 and 1 are each 184 high, with control 1 starting at
            ' 205, which leaves an 11-pixel gap between them. Single values are rounded when
            ' assigned to these Integer properties.
            .Height = (panProject.Height - 31) / 2
        End With
        With panProject.Controls(1)   'Partitions
            .Left = 20
            .Top = (panProject.Height + 11) / 2
            .Width = W / 3
            .Height = (panProject.Height - 31) / 2
        End With
        With panProject.Controls(2)   'Walls
            .Left = 20 + W / 2
            .Top = 1
            .Width = W / 3
            .Height = panProject.Height - 11
        End With
        With panProject.Controls(3)   'Room Inputs
            .Left = 20 + W / 3
            .Top = 0
            .Width = W / 6
            .Height = panProject.Height
        End With
        With panProject.Controls(4)   'Room Display
            .Left = 20 + W
            .Top = (panProject.Height - panProject.Controls(4).Height) / 2
        End With
        With panProject.Controls(5)  'Room Outputs
            .Left = 20 + 5 * W / 6
            .Top = 0
            .Width = W / 6
            .Height = panProject.Height
        End With
        Dim i As Integer
        ' Refresh repaints each control at its new size.
        For i = 0 To panProject.Controls.Count - 1
            panProject.Controls(i).Refresh()
        Next
    End Sub

    ''' <summary>
    ''' Fills panProject with the six project controls in the order SizeProjectControls expects,
    ''' joins them to the project and to each other, and sizes them.
    ''' </summary>
    Private Sub DrawProject()
        panProject.Controls.Clear()
        ' Both source controls share the project's one SoundSources list, each filtered by its
        ' sound class. The connections control is given both of them plus the paths control, and
        ' its new links are created through the project.
        Dim background As New SoundSourcesCtrl(SoundClass.Background, _curProj.SoundSources)
        Dim foreground As New SoundSourcesCtrl(SoundClass.Foreground, _curProj.SoundSources)
        Dim paths As New SoundPathsCtrl(_curProj.SoundPaths)
        Dim connections As New SourceConnectionsCtrl
        connections.SetControls(background, foreground, paths)
        connections.NewConnectionDelegate = AddressOf _curProj.NewSourceConnection
        Dim room As New RoomCtrl(_curProj.Room, _curProj.RoomSurfaces)
        ' The files hold no control for the room outputs, so a plain panel keeps their place.
        Dim roomOutputs As New Panel
        ' The room control refreshes the outputs panel when the room changes, and the paths
        ' control can reset the room's level. These lambdas capture the local controls, so they
        ' belong to this drawing only.
        room.RoomChangedDelegate = Sub(sender) roomOutputs.Refresh()
        paths.ResetRoomLevelDel = Sub(sender) room.ResetLevel()
        panProject.Controls.AddRange(New Control() {background, foreground, paths, connections, room, roomOutputs})
        SizeProjectControls()
    End Sub

    Private Sub mnuFileNewProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNewProject.Click

        'If project already exists, ask about saving
        If Not (_curProj Is Nothing) AndAlso _curProj.Dirty Then
            ' Unlike SaveIfDirty, this offers no Cancel, and the old project is replaced even if
            ' the save was abandoned or failed.
            Dim Ans As MsgBoxResult = MsgBox("Save changes to current project before closing?", MsgBoxStyle.YesNo)
            If Ans = MsgBoxResult.Yes Then SaveProject(False)
        End If

        _curProj = New Project
        _curProjFile = ""
        SetHeading()
        _curProj.ConnectPlayer()
        DrawProject()
        _curProj.Clean()
        mnuFileSaveProj.Enabled = True
        mnuFileSaveProjAs.Enabled = True

    End Sub

    Private Sub mnuFileOpenProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenProj.Click

        ' The file is chosen before the save prompt, so cancelling the dialog leaves the current
        ' project untouched.
        Dim FileName As String = GetProjectFileName(False)
        If FileName = "" Then Exit Sub
        If Not SaveIfDirty() Then Exit Sub  'Save current project if it has unsaved changes
        OpenProject(FileName)

    End Sub

    Private Sub RecentFile_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The menu item's text is the full path, as set by SetRecentFilesMenu.
        Dim FileName As String = CType(sender, MenuItem).Text
        If Not SaveIfDirty() Then Exit Sub
        OpenProject(FileName)

    End Sub

    Private Sub mnuFileSaveProj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveProj.Click

        SaveProject(False)

    End Sub

    Private Sub mnuFileSaveProjAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveProjAs.Click

        SaveProject(True)

    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

#End Region

#Region "Library edit events"
    Private Sub mnuToolsEditAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEditAudio.Click

        ' The library editors work on the form's shared library objects, so edits are seen by
        ' later CSV imports on the same object.
        Dim frmEd As New frmEditLibrary(_sourceFileLib)
        frmEd.ShowDialog()
        frmEd.Dispose()

    End Sub

    Private Sub mnuToolsEditPartition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEditPartition.Click

        Dim frmEd As New frmEditLibrary(_partitionTypeLib)
        frmEd.ShowDialog()
        frmEd.Dispose()

    End Sub

    Private Sub mnuToolsEditWall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEditWall.Click

        Dim frmEd As New frmEditLibrary(_wallFinishLib)
        frmEd.ShowDialog()
        frmEd.Dispose()

    End Sub

#End Region

    Private Sub mnuToolsEditPartitionCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEditPartitionCSV.Click
        'this code will import a csv file into the library

        Dim Groups As New ArrayList, Names As New ArrayList, Spectra As New ArrayList

        ' GetSpectra fills three parallel lists, so entry i of each describes one row. On a read
        ' error Groups is emptied, and the loop below then adds nothing.
        GetSpectra(Groups, Names, Spectra)

        Dim i As Integer
        For i = 0 To Groups.Count - 1
            ' A group is created on first use, so rows sharing a group name land in one group.
            If Not _partitionTypeLib.Groups.ContainsGroup(Groups(i)) Then _partitionTypeLib.AddGroup(Groups(i))
            Dim NewPt As New PartitionType
            NewPt.DisplayName = Names(i)
            NewPt.TLSpec = CType(Spectra(i), GALVENIA.Spectrum.CPBSpectrum)
            _partitionTypeLib.AddItem(Groups(i), NewPt)
        Next

    End Sub

    Private Sub mnuToolsEditWallCSV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEditWallCSV.Click
        'this code will import a csv file into the library

        Dim Groups As New ArrayList, Names As New ArrayList, Spectra As New ArrayList

        ' GetWallSpectra replaces the caller's three lists through ByRef, so the lists created
        ' here are dropped.
        GetWallSpectra(Groups, Names, Spectra)

        Dim i As Integer
        For i = 0 To Groups.Count - 1
            If Not _wallFinishLib.Groups.ContainsGroup(Groups(i)) Then _wallFinishLib.AddGroup(Groups(i))
            Dim NewWall As New WallFinish
            NewWall.DisplayName = Names(i)
            NewWall.AbsSpectrum = CType(Spectra(i), GALVENIA.Spectrum.CPBSpectrum)
            _wallFinishLib.AddItem(Groups(i), NewWall)
        Next

    End Sub

    Private Sub GetSpectra(ByRef Gps As ArrayList, ByRef Names As ArrayList, ByRef Spectra As ArrayList)
        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.Title = "Select CSV File:"
        OpenFileDialog1.Filter = "CSV Files (*.CSV)|*.CSV|All Files (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = "c:\"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.ShowDialog()
        Dim FName As String = OpenFileDialog1.FileName
        OpenFileDialog1.Dispose()

        If FName = "" Then Exit Sub

        ' Legacy Visual Basic file I/O: FreeFile gives an unused file number, and LineInput reads
        ' one line per loop.
        Dim CSV As Integer = FreeFile()
        Try
            FileOpen(CSV, FName, OpenMode.Input)

            While Not EOF(CSV)
                Dim sLine As String = LineInput(CSV)
                Dim w() As String = Split(sLine, ",", -1, CompareMethod.Binary)
                ' Shorter rows, such as blank or short header lines, are skipped. The group comes
                ' from field 7, the name from field 1, and the band levels from field 14 onward in
                ' band order.
                If w.Length > 32 Then
                    Gps.Add(StripQuotes(w(7)))
                    Names.Add(StripQuotes(w(1)))
                    Dim Spec As New GALVENIA.Spectrum.CPBSpectrum(GALVENIA.Spectrum.SpecBandwidth.ThirdOct, 100, 5000)
                    Dim f() As Single = Spec.Frequencies
                    Dim i As Integer
                    For i = 0 To f.Length - 1
                        Dim Lev As Single = Val(w(i + 14))
                        ' Val returns 0 for text it cannot parse, so empty or non-numeric cells
                        ' leave that band unset, as do zero or negative levels.
                        If Lev > 0 Then Spec.SetLevel(Lev, f(i))
                    Next
                    Spectra.Add(Spec)
                End If
            End While
        Catch ex As Exception
            FileClose(CSV)
            MsgBox(ex.ToString)
            Gps = New ArrayList
            Exit Sub
        End Try
        FileClose(CSV)

    End Sub

    Private Sub GetWallSpectra(ByRef Gps As ArrayList, ByRef Names As ArrayList, ByRef Spectra As ArrayList)
        Gps = New ArrayList
        Names = New ArrayList
        Spectra = New ArrayList
        Dim OpenFileDialog1 As New OpenFileDialog
        OpenFileDialog1.Title = "Select CSV File:"
        OpenFileDialog1.Filter = "CSV Files (*.CSV)|*.CSV|All Files (*.*)|*.*"
        OpenFileDialog1.InitialDirectory = "c:\"
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.ShowDialog()
        Dim FName As String = OpenFileDialog1.FileName
        OpenFileDialog1.Dispose()

        If FName = "" Then Exit Sub

        Dim CSV As Integer = FreeFile()
        Try
            FileOpen(CSV, FName, OpenMode.Input)

            While Not EOF(CSV)
                Dim sLine As String = LineInput(CSV)
                Dim w() As String = Split(sLine, ",", -1, CompareMethod.Binary)
                ' Rows need at least ten fields. The group is field 0, the name field 1, and the
                ' octave-band levels start at field 2. Eight bands from 63 to 8000 would use
                ' fields 2 to 9.
                If w.Length > 9 Then
                    Gps.Add(StripQuotes(w(0)))
                    Names.Add(StripQuotes(w(1)))
                    Dim Spec As New GALVENIA.Spectrum.CPBSpectrum(GALVENIA.Spectrum.SpecBandwidth.Octave, 63, 8000)
                    Dim f() As Single = Spec.Frequencies
                    Dim i As Integer
                    For i = 0 To f.Length - 1
                        Dim Lev As Single = Val(w(i + 2))
                        If Lev > 0 Then Spec.SetLevel(Lev, f(i))
                    Next
                    Spectra.Add(Spec)
                End If
            End While
        Catch ex As Exception
            FileClose(CSV)
            MsgBox(ex.ToString)
            Gps = New ArrayList
            Exit Sub
        End Try
        FileClose(CSV)

    End Sub

    ''' <summary>
    ''' Removes one leading and one trailing double quote, so "Brick" becomes Brick. A lone quote
    ''' character becomes empty, and inner quotes are kept.
    ''' </summary>
    Private Function StripQuotes(ByVal z As String) As String
        If Mid(z, 1, 1) = """" Then z = Mid(z, 2, Len(z) - 1)
        If Strings.Right(z, 1) = """" Then z = Mid(z, 1, Len(z) - 1)
        Return z
    End Function


    Private Sub mnuToolsEditSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEditSettings.Click

        Dim ed As New frmEditSettings
        ed.ShowDialog()
        ' Only an OK result rebuilds the three libraries and reapplies each sound source's gain.
        ' Any other result leaves everything as it was.
        If ed.DialogResult = DialogResult.OK Then
            _sourceFileLib = New SourceFileLibrary
            _partitionTypeLib = New PartitionTypeLibrary
            _wallFinishLib = New WallFinishLibrary
            If Not _curProj Is Nothing Then
                Dim i As Integer
                For i = 0 To _curProj.SoundSources.Count - 1
                    _curProj.SoundSources(i).SetGain()
                Next
            End If
        End If

    End Sub

    Private Sub mnuHelpOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpOpen.Click

        ' The folder setting is joined to the file name as it stands, so it must end with a path
        ' separator. The file is opened with its associated viewer; on Unix, xdg-open finds it.
        Dim s As String = Settings.DefaultHelpFolder & _helpFile
        If Not IO.File.Exists(s) Then
            MessageBox.ShowBox("File '" & s & "' was not found", MessageBoxButtons.OK)
            Exit Sub
        End If
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            System.Diagnostics.Process.Start("xdg-open", """" & s & """")
        Else
            System.Diagnostics.Process.Start(s)
        End If

    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim FRM As New frmHelpAbout
        ' The About box uses the same version title as the main window.
        FRM.Text = _header
        FRM.ShowDialog()
    End Sub

#End Region


End Class
