' Lets the user pick one item from a library, with the library's groups in one list box and the
' chosen group's items in another. Setting lstSections.SelectedIndex raises its
' SelectedIndexChanged handler, which records _currentGroupName and refills lstItems in library
' order. SetUp and SetCurrentItem use that handler to fill the item list. SelectItem maps the
' chosen row back to the item through the stored group name and the item index.
Imports System.Windows.Forms

Public Class frmSelectFromLibrary

    Private _lib As Library
    ''' <summary>
    ''' Key into _lib for SelectItem; kept in step with the chosen group by
    ''' lstSections_SelectedIndexChanged.
    ''' </summary>
    Private _currentGroupName As String = ""

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal Library As Library, ByVal CurrentItem As LibraryItem)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        _lib = Library
        SetUp(CurrentItem)
    End Sub

#End Region


    Private Sub SetUp(ByVal CurrentItem As LibraryItem)
        ShowInTaskbar = False
        Me.Text = "Selecting From " & _lib.LibraryName & " library"
        Dim groupname As LibraryGroup
        lstSections.Items.Clear()
        For Each groupname In _lib.Groups
            lstSections.Items.Add(groupname.Name)
        Next
        If lstSections.Items.Count > 0 Then
            ' The list was just cleared, so this changes the index and fills lstItems before
            ' SetCurrentItem searches it.
            lstSections.SelectedIndex = 0
            If Not CurrentItem Is Nothing Then
                SetCurrentItem(CurrentItem)
            End If
        End If
    End Sub

    Private Sub SetCurrentItem(ByVal Item As LibraryItem)
        Dim groupnum As Integer
        Dim itemnum As Integer
        Dim mygroup As LibraryGroup

        For groupnum = 0 To _lib.Groups.Count - 1
            mygroup = _lib.Groups(groupnum)
            If mygroup.Name = Item.LibraryGroup Then
                'found library group
                lstSections.SelectedIndex = groupnum
                ' The group selection above has already refilled lstItems in the same order, so
                ' itemnum is also the list index. With no Exit For, the last duplicate display
                ' name wins, and with no match the first item stays selected.
                For itemnum = 0 To mygroup.Items.Count - 1
                    If mygroup(itemnum).DisplayName = Item.DisplayName Then
                        'so select that item
                        lstItems.SelectedIndex = itemnum
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub lstSections_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSections.SelectedIndexChanged
        _currentGroupName = lstSections.SelectedItem
        lblItems.Text = "Items in '" & _currentGroupName & "'"
        lstItems.Items.Clear()
        Dim mygroup As LibraryGroup = _lib(_currentGroupName)
        Dim item As LibraryItem
        For Each item In mygroup.Items
            lstItems.Items.Add(item.DisplayName)
        Next
        If lstItems.Items.Count > 0 Then
            ' A default item gives SelectItem a valid index; an empty group leaves SelectedIndex
            ' at -1.
            lstItems.SelectedIndex = 0
        End If
    End Sub

    Private Sub frmSelectLibrary_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Position controls based on width (bodge resize!)

        Dim xsectionleft As Single = 10
        Dim xList1Right As Single
        Dim xList2Right As Single = cmdSelect.Left - 20
        ' Splits the space left of cmdSelect into two equal lists with a 10-pixel gap, e.g.
        ' cmdSelect.Left 400 gives 380, then 190, with items starting at 200 and both widths 180.
        xList1Right = (xList2Right + xsectionleft) / 2 - 5
        Dim xItemsLeft As Single = xList1Right + 10

        lblSection.Left = xsectionleft
        lstSections.Left = xsectionleft
        lstSections.Width = xList1Right - xsectionleft

        lblItems.Left = xItemsLeft
        lstItems.Left = xItemsLeft
        lstItems.Width = xList2Right - xItemsLeft

    End Sub

    Public ReadOnly Property SelectItem() As LibraryItem
        Get
            SelectItem = _lib(_currentGroupName)(lstItems.SelectedIndex)
        End Get
    End Property

End Class
