''' <summary>
''' A dialog that edits a SoundPath through its controls. The constructor loads the path's fields
''' into the controls, and each change handler then writes straight back into the held path, so
''' edits reach it before OK is pressed. Clicking a type radio button sets the path type, re-runs
''' SetVisibility and regenerates the display name, which replaces any typed name. cmdOK checks only
''' the fields shown for the current type, then sets DialogResult and hides the form. The Path
''' property copies the library selection into PartitionType when it is read, so callers should read
''' it after the dialog returns.
''' </summary>
Public Class frmAddEditPath

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The path being edited. Every handler reads or writes it, and Path returns it.
    ''' </summary>
    Private _path As SoundPath

    Public Sub New(ByVal Path As SoundPath, ByVal Editing As Boolean, ByVal Connected As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _path = Path
        ' SetUp must come after InitializeComponent and after _path is assigned, because
        ' SetControlsFromPath reads both the controls and the path.
        SetUp(Editing, Connected)
    End Sub

    Private Sub SetUp(ByVal Editing As Boolean, ByVal Connected As Boolean)
        ShowInTaskbar = False

        If Editing Then Text = "Edit Sound Path" Else Text = "Add New Sound Path"

        SetControlsFromPath()

        ' When Connected is true, the type radio group is disabled so the path type cannot change,
        ' but the other fields stay editable.
        If Connected Then gpPathType.Enabled = False
    End Sub

    Private Sub SetControlsFromPath()
        ' The name is saved first because setting txtDistance fires its handler, which regenerates
        ' txtDisplayName. That change in turn writes into _path.DisplayName and would otherwise
        ' lose the stored name.
        Dim SavedName As String = _path.DisplayName

        'Set controls to reflect state of path
        'NB name is reset because control value would be lost when type changed
        Select Case _path.PathType
            Case PathType.Partition : radPartition.Checked = True
            Case PathType.Distance : radDirect.Checked = True
            Case PathType.DiffuseInRoom : radDiffuse.Checked = True
        End Select

        LibrarySelector.SetUp(New PartitionTypeLibrary(), _path.PartitionType)
        ' "#.0" keeps one decimal place: for example, 3 becomes "3.0" and 0.5 becomes ".5".
        txtDistance.Text = Format(_path.Distance, "#.0")
        txtLength.Text = Format(_path.Length, "#.0")
        txtHeight.Text = Format(_path.Height, "#.0")
        chkIncludeDirect.Checked = _path.IncludeDirect

        SetVisibility()

        ' If the path had no name, a default built from the controls is shown. Because
        ' txtDisplayName_TextChanged writes it back, the path takes that name too.
        If SavedName = "" Then
            txtDisplayName.Text = DefDisplayName()
        Else
            txtDisplayName.Text = SavedName
        End If
    End Sub

    Private Function DefDisplayName() As String
        'Returns default display name for path
        If radPartition.Checked Then
            ' The name is built from the controls, not from _path, so they must already be set.
            ' For example, the direct type with distance text "3.0" gives "Source at 3.0 m".
            Return "Partiton: " & CType(LibrarySelector.SelectedItem, PartitionType).DisplayName
        ElseIf radDirect.Checked Then
            Return "Source at " & txtDistance.Text & " m"
        Else
            Return "Diffuse source"
        End If
    End Function

    Private Sub SetVisibility()
        'Controls visibility of extra parameter info according to state of type radio buttons

        Dim VisibleMain As Boolean
        Dim VisiblePart As Boolean

        ' The switch uses _path.PathType rather than the radio buttons, which is why the click
        ' handlers set PathType before calling this.
        Select Case _path.PathType
            Case PathType.Partition
                VisibleMain = True
                VisiblePart = True
                lblDistance.Text = "Distance to Partition:"
            Case PathType.Distance
                VisibleMain = True
                VisiblePart = False
                lblDistance.Text = "Distance to Source:"
            Case PathType.DiffuseInRoom
                VisibleMain = False
                VisiblePart = False
        End Select

        lblDistance.Visible = VisibleMain
        txtDistance.Visible = VisibleMain
        lblMetres.Visible = VisibleMain

        chkIncludeDirect.Visible = VisibleMain
        gpPartitionSize.Visible = VisiblePart
        Label6.Visible = VisiblePart
        LibrarySelector.Visible = VisiblePart
    End Sub

    Private Sub txtDisplayName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles txtDisplayName.TextChanged
        _path.DisplayName = txtDisplayName.Text
    End Sub

    Private Sub radPartition_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles radPartition.Click
        'Set state of path
        _path.PathType = PathType.Partition
        SetVisibility()
        txtDisplayName.Text = DefDisplayName()
    End Sub

    Private Sub radDirect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDirect.Click
        'Set state of path
        _path.PathType = PathType.Distance
        SetVisibility()
        txtDisplayName.Text = DefDisplayName()
    End Sub

    Private Sub radDiffuse_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles radDiffuse.Click
        'Set state of path
        _path.PathType = PathType.DiffuseInRoom
        SetVisibility()
        txtDisplayName.Text = DefDisplayName()
    End Sub

    Private Sub txtDistance_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles txtDistance.TextChanged
        ' Non-numeric text leaves Distance at its last valid value. The name is still rebuilt from
        ' the raw text, so "abc" gives "Source at abc m".
        If IsNumeric(txtDistance.Text) Then _path.Distance = CSng(txtDistance.Text)
        txtDisplayName.Text = DefDisplayName()
    End Sub

    Private Sub chkIncludeDirect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles chkIncludeDirect.CheckedChanged
        _path.IncludeDirect = chkIncludeDirect.Checked
    End Sub

    Private Sub txtHeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles txtHeight.TextChanged
        If IsNumeric(txtHeight.Text) Then _path.Height = CSng(txtHeight.Text)
    End Sub
    Private Sub txtLength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
     Handles txtLength.TextChanged
        If IsNumeric(txtLength.Text) Then _path.Length = CSng(txtLength.Text)
    End Sub

    Private Sub LibrarySelector_SelectionChanged() Handles LibrarySelector.SelectionChanged
        txtDisplayName.Text = DefDisplayName()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Check validity of the user input that the path type shows
        If _path.PathType <> PathType.DiffuseInRoom AndAlso Not CheckNumber(txtDistance, "Distance") Then Return
        If _path.PathType = PathType.Partition AndAlso Not CheckNumber(txtHeight, "Height") Then Return
        If _path.PathType = PathType.Partition AndAlso Not CheckNumber(txtLength, "Length") Then Return

        DialogResult = Windows.Forms.DialogResult.OK
        ' Setting DialogResult and hiding the form leaves the form object in place, so the caller
        ' can still read Path.
        Hide()
    End Sub

    Private Function CheckNumber(ByVal TBox As TextBox, ByVal Name As String) As Boolean
        Dim Msg As String

        ' Non-numeric, zero and negative values all fail with the same message: "0" and "-2" are
        ' rejected, while "0.1" passes.
        If Not IsNumeric(TBox.Text) Then
            Msg = "Invalid " & Name & " specified"
            MessageBox.ShowBox(Msg, MessageBoxButtons.OK)
            Return False
        ElseIf CSng(TBox.Text) <= 0 Then
            Msg = "Invalid " & Name & " specified"
            MessageBox.ShowBox(Msg, MessageBoxButtons.OK)
            Return False
        End If

        Return True
    End Function

    Public ReadOnly Property Path() As SoundPath
        Get
            ' Each read of Path writes the selected partition type into the path, whatever the
            ' path type is.
            _path.PartitionType = CType(LibrarySelector.SelectedItem, PartitionType)
            Return _path
        End Get
    End Property


End Class
