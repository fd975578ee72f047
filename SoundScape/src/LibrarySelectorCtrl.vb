''' <summary>
''' Groups are listed on the left and the items of the selected group on the right. SelectionChanged
''' fires whenever the item selection changes.
''' </summary>
Public Class LibrarySelectorCtrl
    Private _groups As LibraryGroups
    Private _currentGroupName As String = ""

    Public Event SelectionChanged()

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub SetUp(ByVal Library As Library, ByVal CurrentItem As LibraryItem)
        _groups = Library.Groups
        SetUp2(CurrentItem)
    End Sub

    Public Sub SetUp(ByVal Groups As LibraryGroups, ByVal CurrentItem As LibraryItem)
        _groups = Groups
        SetUp2(CurrentItem)
    End Sub

    Private Sub SetUp2(ByVal CurrentItem As LibraryItem)
        lstSections.Items.Clear()
        For Each lg As LibraryGroup In _groups
            lstSections.Items.Add(lg.Name)
        Next
        If lstSections.Items.Count > 0 Then
            ' Setting SelectedIndex fires lstSections_SelectedIndexChanged, which fills lstItems.
            ' That must happen before SetCurrentItem picks an item index.
            lstSections.SelectedIndex = 0
            If Not CurrentItem Is Nothing Then SetCurrentItem(CurrentItem)
        End If
    End Sub

    Private Sub SetCurrentItem(ByVal Item As LibraryItem)
        For idx1 As Integer = 0 To _groups.Count - 1
            Dim LibGroup As LibraryGroup = _groups.Item(idx1)
            If LibGroup.Name = Item.LibraryGroup Then
                lstSections.SelectedIndex = idx1
                For idx2 As Integer = 0 To LibGroup.Items.Count - 1
                    If LibGroup.Item(idx2).DisplayName = Item.DisplayName Then
                        ' The index matches because lstItems is filled from LibGroup.Items in the
                        ' same order.
                        lstItems.SelectedIndex = idx2
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub lstSections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSections.SelectedIndexChanged
        _currentGroupName = lstSections.SelectedItem
        lblItems.Text = "Items in '" & _currentGroupName & "'"

        ' Load the listboxes
        lstItems.Items.Clear()
        ' Found by name, so with duplicate group names the first group's items are shown.
        Dim lg As LibraryGroup = _groups.Group(_currentGroupName)
        For Each item As LibraryItem In lg.Items
            lstItems.Items.Add(item.DisplayName)
        Next
        If lstItems.Items.Count > 0 Then lstItems.SelectedIndex = 0
    End Sub

    Private Sub lstItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstItems.SelectedIndexChanged
        RaiseEvent SelectionChanged()
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub frmSelectLibrary_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim margin As Single = 10
        Dim xList1Right, xItemsLeft As Single

        ' Size and position the items in the form
        Dim xList2Right As Single = Me.Width - 20
        ' With a width of 384, xList2Right is 364, xList1Right is 182 and xItemsLeft is 192,
        ' giving two lists of 172 pixels with a 10 pixel gap between them.
        xList1Right = (xList2Right + margin) / 2 - 5
        xItemsLeft = xList1Right + 10

        lblSection.Left = margin
        lstSections.Left = margin
        lstSections.Width = xList1Right - margin
        lblItems.Left = xItemsLeft
        lstItems.Left = xItemsLeft
        lstItems.Width = xList2Right - xItemsLeft

    End Sub

    Public ReadOnly Property SelectedItem() As LibraryItem
        Get
            ' With no item selected the index is -1, and the group indexer returns Nothing; an
            ' empty library has no group and gives Nothing too.
            Return _groups.Group(_currentGroupName)?(lstItems.SelectedIndex)
        End Get
    End Property

End Class
