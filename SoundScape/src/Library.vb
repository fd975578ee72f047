' Keeps a library of named groups of items and stores it as one XML file. The Library constructor
' finds the file from Settings, falls back to the default file, and otherwise asks the user
' through frmFindXML. Each change to groups or items rewrites the whole LibraryGroups collection
' at once. An empty _saveLocation means no file is attached, and then Save and Read do nothing.
' Groups and items are found by name, and a duplicate name is turned away with a message box.
Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Base record for library entries. Its LibraryGroup value is set by the owning LibraryGroup when
''' the item is added and each time it is read by index, so callers should not rely on setting it
''' themselves.
''' </summary>
<Serializable()> Public Class LibraryItem
    Private _displayName, _libraryGroup As String

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal Value As String)
            _displayName = Value
        End Set
    End Property

    Public Property LibraryGroup() As String
        Get
            Return _libraryGroup
        End Get
        Set(ByVal Value As String)
            _libraryGroup = Value
        End Set
    End Property
End Class

<Serializable()> Public Class LibraryGroup
    Private _name As String
    Private _items As ArrayList = New ArrayList

    Public Sub New()

    End Sub

    Public Sub New(ByVal Name As String)
        _name = Name
    End Sub

    ''' <summary>
    ''' Only DisplayName is compared, so two items with the same name are not allowed in one group.
    ''' The second one is refused with a message and is not added.
    ''' </summary>
    Public Sub Add(ByVal Item As LibraryItem)
        For Each li As LibraryItem In _items
            If li.DisplayName = Item.DisplayName Then
                MessageBox.ShowBox("Group '" & _name & "' already contains an item called '" & Item.DisplayName & ".", MessageBoxButtons.OK)
                Exit Sub
            End If
        Next
        Item.LibraryGroup = _name
        _items.Add(Item)
    End Sub

    ''' <summary>
    ''' The group name is stamped again on every read, because the Name setter does not update the
    ''' stored items. Out-of-range indexes, including -1, return Nothing instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As LibraryItem
        Get
            If Index < 0 Or Index >= _items.Count Then Return Nothing
            Dim LibItem As LibraryItem = _items(Index)
            LibItem.LibraryGroup = _name
            Return LibItem
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    ''' <summary>
    ''' These attributes list every type the untyped ArrayList may hold, so that XmlSerializer can
    ''' write and read the subclasses. A new item type must be listed here or serialization of the
    ''' library fails.
    ''' </summary>
    <XmlElement(GetType(PartitionType))> _
    <XmlElement(GetType(WallFinish))> _
    <XmlElement(GetType(SourceFile))> _
    <XmlElement(GetType(LibraryItem))> _
    Public Property Items() As ArrayList
        Get
            Return _items
        End Get
        Set(ByVal Value As ArrayList)
            _items = Value
        End Set
    End Property

End Class

<Serializable()> Public Class LibraryGroups
    Inherits CollectionBase

    Public Sub Add(ByVal Item As LibraryGroup)
        Me.List.Add(Item)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As LibraryGroup
        Get
            If Index < 0 Or Index >= Count Then Return Nothing
            Return List(Index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first group with an exact, case-sensitive name match, or Nothing when there is
    ''' none.
    ''' </summary>
    Public ReadOnly Property Group(ByVal Name As String) As LibraryGroup
        Get
            For ii = 0 To Count - 1
                If Item(ii).Name = Name Then Return Item(ii)
            Next ii
            Return Nothing
        End Get
    End Property

    Public Function ContainsGroup(ByVal Name As String) As Boolean
        For ii = 0 To Count - 1
            If Item(ii).Name = Name Then Return True
        Next ii
        Return False
    End Function

End Class

Public Class Library
    Private _libraryName As String
    Private _itemType As LibraryItemType
    Private _saveLocation As String = ""
    Private _groups As LibraryGroups = New LibraryGroups

    ''' <summary>
    ''' The file is resolved in order: the configured path, or the default when none is configured;
    ''' then the default file if the configured one is missing; then the user's choice. The Settings
    ''' entry is updated only when a fallback file actually exists and is read.
    ''' </summary>
    Sub New(ByVal LibraryName As String, ByVal ItemType As LibraryItemType)
        _libraryName = LibraryName
        _itemType = ItemType
        If Settings.LibraryFile(ItemType) = "" Then
            _saveLocation = Settings.DefaultLibraryFile(ItemType)
        Else
            _saveLocation = Settings.LibraryFile(ItemType)
        End If

        Dim libFile As FileInfo = New FileInfo(_saveLocation)
        If libFile.Exists Then
            Read()
        Else
            Dim DefaultLibrary As String = Settings.DefaultLibraryFile(ItemType)
            libFile = New FileInfo(DefaultLibrary)
            If libFile.Exists Then
                _saveLocation = DefaultLibrary
                Read()
                Settings.LibraryFile(ItemType) = _saveLocation
            Else
                ' In the dialog, Ignore writes an empty library at the path already chosen. Cancel
                ' leaves the library with no file. OK uses the picked file only if it exists, and
                ' otherwise also leaves no file.
                Dim frm As frmFindXML = New frmFindXML(LibraryName, _saveLocation)
                frm.ShowDialog()
                Select Case frm.DialogResult
                    Case DialogResult.Ignore
                        Save()
                    Case DialogResult.Cancel
                        _saveLocation = ""
                    Case DialogResult.OK
                        Dim NewFile As String = frm.NewFileLocation
                        libFile = New FileInfo(NewFile)
                        If libFile.Exists Then
                            _saveLocation = NewFile
                            Read()
                            Settings.LibraryFile(ItemType) = _saveLocation
                        Else
                            _saveLocation = ""
                        End If
                End Select
                frm.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' False when no file could be resolved or a Read failed. In that state Save and Read return
    ''' without doing anything.
    ''' </summary>
    Public ReadOnly Property Exists() As Boolean
        Get
            Return _saveLocation <> ""
        End Get
    End Property

    Public ReadOnly Property LibraryName() As String
        Get
            Return _libraryName
        End Get
    End Property

    Public ReadOnly Property ItemType() As LibraryItemType
        Get
            Return _itemType
        End Get
    End Property

    ''' <summary>
    ''' A duplicate name returns Nothing after a message and leaves the library unchanged. On
    ''' success the new empty group is saved to disk at once.
    ''' </summary>
    Public Function AddGroup(ByVal GroupName As String) As LibraryGroup
        For Each lg As LibraryGroup In _groups
            If lg.Name = GroupName Then
                MessageBox.ShowBox("A group with the name '" & GroupName & "' already exists in this library.", MessageBoxButtons.OK)
                Return Nothing
            End If
        Next
        Dim LibGroup As LibraryGroup = New LibraryGroup(GroupName)
        _groups.Add(LibGroup)
        Save()
        Return LibGroup
    End Function

    Public ReadOnly Property Groups() As LibraryGroups
        Get
            Return _groups
        End Get
    End Property

    ''' <summary>
    ''' Default property overloaded by index and by name. The name form returns the first match and
    ''' Nothing when there is none.
    ''' </summary>
    Default Public ReadOnly Property [Group](ByVal Index As Integer) As LibraryGroup
        Get
            If Index < 0 Or Index >= _groups.Count Then Return Nothing
            Return _groups(Index)
        End Get
    End Property

    Default Public ReadOnly Property [Group](ByVal Name As String) As LibraryGroup
        Get
            For Each lg As LibraryGroup In _groups
                If lg.Name = Name Then Return lg
            Next
            Return Nothing
        End Get
    End Property

    Public Sub RemoveGroup(ByVal GroupName As String)
        ' ShowBox returns the clicked button as a string, hence the "Yes" comparison. The loop
        ' runs backwards so that RemoveAt does not shift groups not yet checked, and every group
        ' with that name is removed.
        If MessageBox.ShowBox("This will permanently remove the library group '" & GroupName & "' and all its contents.  " & _
                            "Proceed?", MessageBoxButtons.YesNo) = "Yes" Then
            For ii As Integer = _groups.Count - 1 To 0 Step -1
                If _groups(ii).Name = GroupName Then
                    _groups.RemoveAt(ii)
                End If
            Next
            Save()
        End If
    End Sub

    Public Sub AddItem(ByVal GroupName As String, ByVal Item As LibraryItem)
        ' Find the group we are adding it to
        Dim Group As LibraryGroup = Nothing
        ' The loop does not exit early, so when names repeat the last matching group receives the
        ' item.
        For Each lg As LibraryGroup In _groups
            If lg.Name = GroupName Then
                Group = lg
            End If
        Next
        If Group Is Nothing Then
            If MessageBox.ShowBox("Library group '" & GroupName & "' does not exist. " & _
                            "Do you want to create a new group?", MessageBoxButtons.YesNo) = "No" Then
                Exit Sub
            End If
            ' A missing group is created only after the user agrees; answering No returns before
            ' anything is saved.
            Group = New LibraryGroup(GroupName)
            _groups.Add(Group)
        End If
        Group.Add(Item)
        ' Save runs even when Group.Add refused a duplicate, which rewrites the file with no
        ' change.
        Save()
    End Sub

    Public Sub RemoveItem(ByVal GroupName As String, ByVal ItemName As String)
        If MessageBox.ShowBox("This will permanently remove the item '" & ItemName & "'.  Proceed?", _
                                MessageBoxButtons.YesNo) = "Yes" Then
            Dim Group As LibraryGroup = Nothing
            For Each lg As LibraryGroup In _groups
                If lg.Name = GroupName Then
                    Group = lg
                End If
            Next
            If Group Is Nothing Then
                MessageBox.ShowBox("Library group '" & GroupName & "' does not exist.", MessageBoxButtons.OK)
                Exit Sub
            End If
            Dim idx As Integer = -1
            ' The last item with a matching DisplayName is the one removed. The file is only
            ' rewritten when an item was actually found.
            For ii = 0 To Group.Items.Count - 1
                If CType(Group.Items(ii), LibraryItem).DisplayName = ItemName Then
                    idx = ii
                End If
            Next
            If idx = -1 Then
                MessageBox.ShowBox("Library group does not contain item '" & ItemName & "'.", MessageBoxButtons.OK)
                Exit Sub
            End If
            Group.Items.RemoveAt(idx)
            Save()
        End If
    End Sub

    ''' <summary>
    ''' This getter shows message boxes when the group or item is missing, so reading it has visible
    ''' side effects. Like RemoveItem, it picks the last match for each name.
    ''' </summary>
    Public ReadOnly Property Item(ByVal GroupName As String, ByVal ItemName As String) As LibraryItem
        Get
            Dim Group As LibraryGroup = Nothing
            For Each lg As LibraryGroup In _groups
                If lg.Name = GroupName Then
                    Group = lg
                End If
            Next
            If Group Is Nothing Then
                MessageBox.ShowBox("Library group '" & GroupName & "' does not exist.", MessageBoxButtons.OK)
                Return Nothing
            End If
            Dim idx As Integer = -1
            For ii = 0 To Group.Items.Count - 1
                If CType(Group.Items(ii), LibraryItem).DisplayName = ItemName Then
                    idx = ii
                End If
            Next
            If idx = -1 Then
                MessageBox.ShowBox("Library group does not contain item '" & ItemName & "'.", MessageBoxButtons.OK)
                Return Nothing
            End If
            Return CType(Group.Items(idx), LibraryItem)
        End Get
    End Property

    Public Sub Save()
        ' Save the current library as an XML file
        If _saveLocation = "" Then Exit Sub

        MakeSavePath()
        ' FileMode.Create truncates any existing file, so the whole collection is written afresh
        ' on each save.
        Dim stream As FileStream = New FileStream(_saveLocation, FileMode.Create)
        Try
            ' The serializer is built for the collection type only; the item subclasses it can
            ' handle come from the attributes on LibraryGroup.Items.
            Dim m_Serializer As XmlSerializer = New XmlSerializer(GetType(LibraryGroups))
            m_Serializer.Serialize(stream, _groups)
        Finally
            ' Finally closes the file even if serialization throws, and the exception still
            ' reaches the caller.
            stream.Close()
        End Try
    End Sub

    Public Sub Read()
        If _saveLocation = "" Then Exit Sub

        Dim LibraryFileInfo As FileInfo = New FileInfo(_saveLocation)
        ' A vanished file detaches the library by clearing the location, so that later Saves do
        ' nothing.
        If Not LibraryFileInfo.Exists Then
            MessageBox.ShowBox("Current " & _libraryName & " library not found in the expected location", MessageBoxButtons.OK)
            _saveLocation = ""
            Exit Sub
        End If

        Dim stream As FileStream
        Try
            stream = New FileStream(_saveLocation, FileMode.Open)
            Dim m_Serializer As XmlSerializer = New XmlSerializer(GetType(LibraryGroups))
            ' _groups is replaced only after Deserialize returns, so a failed read leaves the
            ' earlier groups in place.
            _groups = CType(m_Serializer.Deserialize(stream), LibraryGroups)
        Catch ex As Exception
            ' On a read error the groups already in memory are kept, and the save location is
            ' cleared so that a later Save cannot overwrite the file that could not be read.
            MessageBox.ShowBox(ex.Message, MessageBoxButtons.OK)
            ' The stream is Nothing here when opening the file was what threw.
            If stream IsNot Nothing Then stream.Close()
            _saveLocation = ""
            Exit Sub
        End Try
        stream.Close()
    End Sub

    Private Sub MakeSavePath()
        ' The folder the library file goes in, so D:\Lib\a.xml gives D:\Lib.
        Dim Path As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(_saveLocation))
        ' GetFullPath resolves a relative location against the current directory first.
        ' CreateDirectory also makes any missing parent folders.
        Dim DirInfo As DirectoryInfo = New DirectoryInfo(Path)
        If Not DirInfo.Exists Then
            Directory.CreateDirectory(Path)
        End If
    End Sub
End Class
