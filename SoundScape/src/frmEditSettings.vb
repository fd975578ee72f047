''' <summary>
''' Dialog for editing the playback level, the calibration level and the three library file choices
''' held in Settings. A library stored as "" appears as a "&lt;Default&gt;" placeholder.
''' LibFileText, SettingsText and FileName convert between the stored value, the text shown and the
''' real path. Browse and the default buttons change only the text boxes. The OK handler validates
''' every field before it assigns anything to Settings, where each assignment saves the file at
''' once.
''' </summary>
Public Class frmEditSettings

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        SetUp()
    End Sub

    ''' <summary>
    ''' Runs from the constructor after InitializeComponent, so the text boxes already exist. The
    ''' "#.0" format shows 94 as "94.0" and 0.5 as ".5".
    ''' </summary>
    Private Sub SetUp()
        With txtFSD
            .Text = Format(Settings.FSDPlay, "#.0")
        End With

        With txtLevelCal
            .Text = Format(Settings.LevelCal, "#.0")
        End With

        With txtAudioFiles
            .Text = LibFileText(Settings.LibraryFile(LibraryItemType.SourceFile))
        End With

        With txtPartitionTypes
            .Text = LibFileText(Settings.LibraryFile(LibraryItemType.Partition))
        End With

        With txtWallFinishes
            .Text = LibFileText(Settings.LibraryFile(LibraryItemType.WallFinish))
        End With
    End Sub


    ''' <summary>
    ''' Turns a stored "" into the "&lt;Default&gt;" placeholder. The other helpers compare against
    ''' LibFileText("") rather than a literal, so the placeholder text is defined here alone.
    ''' </summary>
    Private Function LibFileText(ByVal SettingsVal As String) As String
        If SettingsVal = "" Then
            LibFileText = "<Default>"
        Else
            LibFileText = SettingsVal
        End If
    End Function


    ''' <summary>
    ''' Inverse of LibFileText: the placeholder goes back to "", so the stored choice keeps
    ''' following the shipped default file.
    ''' </summary>
    Private Function SettingsText(ByVal DisplayText As String) As String
        If DisplayText = LibFileText("") Then
            SettingsText = ""
        Else
            SettingsText = DisplayText
        End If
    End Function


    ''' <summary>
    ''' Gives the path that OK checks for existence; the placeholder resolves to the library file
    ''' that ships in the program's Libraries folder.
    ''' </summary>
    Private Function FileName(ByVal DisplayText As String, ByVal Type As LibraryItemType) As String
        If DisplayText = LibFileText("") Then
            FileName = Settings.DefaultLibraryFile(Type)
        Else
            FileName = DisplayText
        End If

    End Function


    Private Sub cmdBrowseAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseAudio.Click
        Browse(LibraryItemType.SourceFile)
    End Sub


    Private Sub cmdBrowsePartition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowsePartition.Click
        Browse(LibraryItemType.Partition)
    End Sub


    Private Sub cmdBrowseFinishes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseFinishes.Click
        Browse(LibraryItemType.WallFinish)
    End Sub


    ''' <summary>
    ''' The dialog's result is not checked; on cancel FileName is still empty, so the text box keeps
    ''' its old value.
    ''' </summary>
    Private Sub Browse(ByVal Type As LibraryItemType)
        Dim oBrowser As OpenFileDialog
        Dim sTitle As String

        sTitle = ""
        Select Case Type
            Case LibraryItemType.SourceFile
                sTitle = "Location of Audio Source File Library ..."

            Case LibraryItemType.Partition
                sTitle = "Location of Partition Types Library ..."

            Case LibraryItemType.WallFinish
                sTitle = "Location of Wall Finishes Library ..."

        End Select

        oBrowser = New OpenFileDialog
        With oBrowser
            .Title = sTitle
            .Filter = "XML files (*.xml)|*.xml|All Files (*.*)|*.*"
            .ShowDialog()
            If .FileName = "" Then Exit Sub
        End With

        Select Case Type
            Case LibraryItemType.SourceFile
                txtAudioFiles.Text = oBrowser.FileName

            Case LibraryItemType.Partition
                txtPartitionTypes.Text = oBrowser.FileName

            Case LibraryItemType.WallFinish
                txtWallFinishes.Text = oBrowser.FileName

        End Select

    End Sub


    Private Sub cmdDefAudio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefAudio.Click
        txtAudioFiles.Text = LibFileText("")
    End Sub


    Private Sub cmdDefPartition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefPartition.Click
        txtPartitionTypes.Text = LibFileText("")
    End Sub


    Private Sub cmdDefFinishes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDefFinishes.Click
        txtWallFinishes.Text = LibFileText("")
    End Sub


    ''' <summary>
    ''' Checks run in order, and the first failure shows a message and exits. Nothing is saved then,
    ''' and DialogResult stays unset, so the form stays open for correction.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim fFSD As Single
        Dim fLevelCal As Single

        If IsNumeric(txtFSD.Text) = False Then
            MsgBox("Invalid peak level value")
            Exit Sub
        End If
        fFSD = CSng(txtFSD.Text)

        If IsNumeric(txtLevelCal.Text) = False Then
            MsgBox("Invalid calibration level value")
            Exit Sub
        End If
        fLevelCal = CSng(txtLevelCal.Text)

        ' For example, peak 94 and calibration 80 differ by 14 and pass; calibration 86 differs by
        ' 8 and is refused.
        If fFSD - fLevelCal < 10 Then
            MsgBox("Calibration level must be at least 10 dB below peak level")
            Exit Sub
        End If

        If System.IO.File.Exists(FileName(txtAudioFiles.Text, LibraryItemType.SourceFile)) = False Then
            MsgBox("File '" & txtAudioFiles.Text & "' does not exit")
            Exit Sub
        End If

        If System.IO.File.Exists(FileName(txtPartitionTypes.Text, LibraryItemType.Partition)) = False Then
            MsgBox("File '" & txtPartitionTypes.Text & "' does not exit")
            Exit Sub
        End If

        If System.IO.File.Exists(FileName(txtWallFinishes.Text, LibraryItemType.WallFinish)) = False Then
            MsgBox("File '" & txtWallFinishes.Text & "' does not exit")
            Exit Sub
        End If

        ' Each property setter writes Settings.xml immediately, so this block saves the file six
        ' times. FSDCal takes the same value as FSDPlay.
        Settings.FSDPlay = fFSD
        Settings.FSDCal = fFSD
        Settings.LevelCal = fLevelCal
        Settings.LibraryFile(LibraryItemType.SourceFile) = SettingsText(txtAudioFiles.Text)
        Settings.LibraryFile(LibraryItemType.Partition) = SettingsText(txtPartitionTypes.Text)
        Settings.LibraryFile(LibraryItemType.WallFinish) = SettingsText(txtWallFinishes.Text)

        ' Setting DialogResult closes a modal form and reports OK to the caller that showed it.
        Me.DialogResult = DialogResult.OK


    End Sub

End Class
