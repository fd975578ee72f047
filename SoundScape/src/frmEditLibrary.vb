Public Class frmEditLibrary
    ' Implements the form used to view/edit a library

    Private _lib As Library ' The library object being displayed/edited
    ''' <summary>
    ''' An empty string means no section is remembered, and RefreshLists then skips restoring a
    ''' selection.
    ''' </summary>
    Private _currentGroupName As String = "" ' The library group currently being displayed

    ''' <summary>
    ''' InitializeComponent must run before SetUp and RefreshLists because both use the controls.
    ''' _lib must be set before SetUp reads its LibraryName.
    ''' </summary>
    Sub New(ByVal Library As SoundScape.Library)
        MyBase.New()
        InitializeComponent()
        _lib = Library   ' The library being edited
        SetUp()  ' Initialize everything
        RefreshLists()  ' Display the contents of the library
    End Sub

#Region " Methods deriving from SetUp.vb "
    Private Sub SetUp()
        ' Initializes everything in the dialog box

        ' We don't want this to show up in the task bar
        Me.ShowInTaskbar = False

        ' Set the caption
        Me.Text = "Editing " & _lib.LibraryName & " library"

    End Sub
#End Region

#Region " Methods deriving from Display.vb "

    ''' <summary>
    ''' Only the sections list is filled here. Setting SelectedIndex raises
    ''' lstSections_SelectedIndexChanged, which rebuilds the items list.
    ''' </summary>
    Private Sub RefreshLists()
        ' Fills the lists with the current groups
        ' and items in the groups

        Dim Group As LibraryGroup
        Dim i As Integer

        lstSections.Items.Clear()

        ' Fill the sections list
        For Each Group In _lib.Groups
            lstSections.Items.Add(Group.Name)
        Next

        ' If there is a "current" selected section, then highligh it,
        ' if it still exists
        If _currentGroupName <> "" Then
            ' There is no early exit, so if two sections share a name, the last match stays
            ' selected.
            For i = 0 To lstSections.Items.Count - 1
                If lstSections.Items(i) = _currentGroupName Then
                    lstSections.SelectedIndex = i
                End If
            Next
        End If

        ' If we have sections, and none is selected, then show the first one
        If lstSections.SelectedIndex = -1 And lstSections.Items.Count > 0 Then
            ' This covers a remembered section that no longer exists, such as one just removed.
            lstSections.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' This also runs on programmatic selection changes made by RefreshLists.
    ''' </summary>
    Private Sub lstSections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSections.SelectedIndexChanged
        ' Updates when a new section is selected

        Dim Group As LibraryGroup
        Dim Item As LibraryItem

        ' Clearing the sections list leaves none selected; the remembered name is kept for
        ' RefreshLists to select again.
        If lstSections.SelectedIndex = -1 Then lstItems.Items.Clear() : Exit Sub
        _currentGroupName = CType(lstSections.SelectedItem, String)
        lblItems.Text = "Items in '" & _currentGroupName & "'"

        lstItems.Items.Clear()

        ' Find the group
        Group = _lib(Me._currentGroupName)

        ' Fill the items list
        For Each Item In Group.Items
            lstItems.Items.Add(Item.DisplayName)
        Next

        ' If we have items, then show the first one
        If lstItems.Items.Count > 0 Then
            ' Selecting the first item gives View Item a target without an extra click.
            lstItems.SelectedIndex = 0
        End If


    End Sub
#End Region

#Region " Methods deriving from AddSection.vb "
    Private Sub cmdAddSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSection.Click
        ' Adds a group

        Dim sName As String
        Dim frmAdd As New frmNewLibrarySection

        frmAdd.ShowDialog()  ' Show form


        ' The text is read after the dialog has closed but before it is disposed.
        sName = frmAdd.txtSectionName.Text

        ' If adding proceeded as normal, then add the group
        If frmAdd.DialogResult = DialogResult.OK And sName <> "" Then
            _lib.AddGroup(sName)
            ' Remembering the new name before refreshing makes the new section the selected one.
            Me._currentGroupName = sName
            RefreshLists()
        End If

        ' Clean up
        frmAdd.Dispose()
    End Sub

#End Region

#Region " Methods deriving from RemoveSection.vb "

    Private Sub cmdRemoveSection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveSection.Click
        ' Removes a library section

        _lib.RemoveGroup(CType(lstSections.SelectedItem, String))

        ' The removed name can no longer match, so RefreshLists falls back to the first section.
        RefreshLists()
    End Sub
#End Region

#Region " Methods deriving from AddItem.vb "

    Private Sub cmdAddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddItem.Click
        ' Adds an item, for a  library group

        ' An item can only be added to a selected section
        If lstSections.SelectedIndex = -1 Then
            MessageBox.ShowBox("No library section has been selected", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' The library's ItemType decides which dialog opens and which item class is created.
        Select Case _lib.ItemType

            ' Audio file
            Case LibraryItemType.SourceFile
                Dim frmAdd As New frmAddSourceFile
                frmAdd.ShowDialog()

                If frmAdd.DialogResult = DialogResult.OK Then
                    Dim NewItem As New SourceFile
                    Dim poAudioFile As System.IO.FileInfo

                    NewItem.DisplayName = frmAdd.txtDisplayName.Text
                    poAudioFile = New System.IO.FileInfo(frmAdd.txtAudioFile.Text)
                    If Not poAudioFile.Exists Then
                        MessageBox.ShowBox("File " & frmAdd.txtAudioFile.Text & " does not exist", _
                         MessageBoxButtons.OK)
                        ' Returning here means no item is added for a missing file.
                        frmAdd.Dispose()
                        Exit Sub
                    End If

                    ' If it's the "Audio Files" folder, then don't display the path
                    If poAudioFile.DirectoryName & "\" = Settings.DefaultAudioFilesFolder() Then
                        NewItem.Folder = ""
                    Else
                        NewItem.Folder = poAudioFile.DirectoryName & "\"
                    End If
                    NewItem.FileName = poAudioFile.Name


                    ' IIf returns Object, so the result needs CType.
                    NewItem.SoundClass = CType(IIf(frmAdd.radBackground.Checked, _
                     SoundClass.Background, SoundClass.Foreground), SoundClass)
                    NewItem.Leq = frmAdd.Leq
                    NewItem.LMax = frmAdd.Lmax
                    NewItem.Lmin = frmAdd.Lmin

                    ' The section is known to be selected, because the empty case returned
                    ' earlier.
                    _lib.AddItem(CType(lstSections.SelectedItem, String), NewItem)

                    RefreshLists()
                End If

                ' Clean up
                frmAdd.Dispose()

                ' Partition
            Case LibraryItemType.Partition
                Dim frmAdd As New frmAddPartition
                frmAdd.ShowDialog()
                If frmAdd.DialogResult = DialogResult.OK Then
                    Dim NewItem As New PartitionType
                    NewItem.DisplayName = frmAdd.txtName.Text
                    NewItem.TLSpec = frmAdd.SpecControl.Spectrum
                    _lib.AddItem(CType(lstSections.SelectedItem, String), NewItem)
                    RefreshLists()
                End If
                frmAdd.Dispose()

            Case LibraryItemType.WallFinish
                Dim frmAdd As New frmAddPartition
                ' The partition dialog is reused for wall finishes. SetAsWallFinish must be called
                ' before ShowDialog, and the spectrum is stored in AbsSpectrum instead of TLSpec.
                frmAdd.SetAsWallFinish()
                frmAdd.ShowDialog()
                If frmAdd.DialogResult = DialogResult.OK Then
                    Dim NewItem As New WallFinish
                    NewItem.DisplayName = frmAdd.txtName.Text
                    NewItem.AbsSpectrum = frmAdd.SpecControl.Spectrum
                    _lib.AddItem(CType(lstSections.SelectedItem, String), NewItem)
                    RefreshLists()
                End If
                frmAdd.Dispose()
        End Select

    End Sub

#End Region

#Region " View item code (modifying AddItem.vb to hook into this for View purposes) "

    Private Sub cmdViewItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdViewItem.Click
        ' Views an item, for a  library group
        ' Changed name from AddItem.vb; code is modified version of that code.

        If lstSections.SelectedIndex = -1 Or lstItems.SelectedIndex = -1 Then Exit Sub

        Select Case _lib.ItemType

            ' Audio file
            Case LibraryItemType.SourceFile
                Dim frmAdd As New frmAddSourceFile
                frmAdd.Text = "View Audio File"
                ' The item is looked up by section name and by its list text, which is its
                ' DisplayName.
                frmAdd.DisplaySourceFile(CType(_lib.Item(CType(lstSections.SelectedItem, String), CType(lstItems.SelectedItem, String)), SourceFile))
                frmAdd.ShowDialog()
                frmAdd.Dispose()

                ' Partition
            Case LibraryItemType.Partition
                Dim frmItem As New frmAddPartition
                frmItem.Text = "View Partition Type"

                frmItem.DisplayPartitionType(CType(_lib.Item(CType(lstSections.SelectedItem, String), CType(lstItems.SelectedItem, String)), PartitionType))

                frmItem.ShowDialog()
                frmItem.Dispose()

            Case LibraryItemType.WallFinish
                Dim frmItem As New frmAddPartition
                frmItem.SetAsWallFinish()
                frmItem.Text = "View Wall Finish"

                frmItem.DisplayWallFinish(CType(_lib.Item(CType(lstSections.SelectedItem, String), CType(lstItems.SelectedItem, String)), WallFinish))

                frmItem.ShowDialog()
                frmItem.Dispose()

        End Select

    End Sub
#End Region


#Region " Methods deriving from RemoveItem.vb "

    ''' <summary>
    ''' The item is identified by section name and DisplayName, as in View Item.
    ''' </summary>
    Private Sub cmdRemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveItem.Click
        'Removes an item from the library
        _lib.RemoveItem(CType(lstSections.SelectedItem, String), CType(lstItems.SelectedItem, String))
        RefreshLists()
    End Sub

#End Region

    Private Sub frmEditLibrary_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Arranges controls on form

        Dim fLeftListRight As Single
        Dim sngLeft As Single, sngRight As Single ' Margins
        Dim fCenter As Single

        ' Set margins
        sngLeft = 10
        ' This relies on the button column being anchored right, so it has already moved when this
        ' runs. At the designed width of 488, cmdAddItem.Left is 384, which gives a right margin
        ' of 364.
        sngRight = cmdAddItem.Left - 20

        ' Centre the two list boxes in the area between the edges
        fCenter = (sngRight + sngLeft) / 2
        ' With a 10 to 364 span, fCenter is 187. Each list is then 172 wide, at left 10 and left
        ' 192, with a 10 px gap between them.
        fLeftListRight = fCenter - 5

        lblSection.Left = CInt(sngLeft)
        lstSections.Left = CInt(sngLeft)
        lstSections.Width = CInt(fLeftListRight - sngLeft)

        lblItems.Left = CInt(fCenter + 5)
        lstItems.Left = CInt(fCenter + 5)
        lstItems.Width = CInt(sngRight - fCenter - 5)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        ' Edits are applied to _lib as they are made, so closing has nothing to save or cancel.
        ' Setting the result ends ShowDialog, which hiding alone does not do under Mono.
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub
End Class
