Option Strict Off
Option Explicit On
Public Class frmAddEditSource

    Private _source As SoundSource
    Private _sourceType As SoundClass

    Public Sub New(ByVal Source As SoundSource, ByVal SourceType As SoundClass, ByVal Connected As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _sourceType = SourceType
        _source = Source
        SetUp(Connected)
    End Sub

    Private Sub SetUp(ByVal Connected As Boolean)

        Me.ShowInTaskbar = False

        ' A source without a file is treated as new, and that choice decides the title the Source
        ' property later tests.
        If Not _source.SourceFile Is Nothing Then
            Me.Text = "Edit Sound Source"
        Else
            Me.Text = "Add New Sound Source"
        End If

        SetControlsFromSource()

        'if the camp is connected and the user opened this form via the Add or Edit buttons
        'then the Location radio buttons should not be available,
        'because the user shouldn't be able to change the sound source location simply by
        'using those buttons - it has to be done via Create or Move calls
        If Connected = True Then
            ' In-room sources lock the whole location group, while adjacent or external sources
            ' may only switch between those two.
            Select Case _source.Location
                Case Is = SourceLocation.PointInRoom, SourceLocation.DiffuseInRoom
                    gpLocation.Enabled = False
                Case Is = SourceLocation.AdjacentRoom, SourceLocation.External
                    radPointInRoom.Enabled = False
                    radDiffuseInRoom.Enabled = False
            End Select
        End If

    End Sub

    Private Sub radPointInRoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPointInRoom.CheckedChanged
        _source.Location = SourceLocation.PointInRoom
        SetSPLText()
    End Sub

    Private Sub radDiffuseInRoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDiffuseInRoom.CheckedChanged
        _source.Location = SourceLocation.DiffuseInRoom
        SetSPLText()
    End Sub

    Private Sub radAdjacentRoom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAdjacentRoom.CheckedChanged
        _source.Location = SourceLocation.AdjacentRoom
        SetSPLText()
    End Sub

    Private Sub radExternal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExternal.CheckedChanged
        _source.Location = SourceLocation.External
        SetSPLText()
    End Sub

    Private Sub SetControlsFromSource()

        txtDisplayName.Text = _source.DisplayName

        'the library selector
        Dim [lib] As New SourceFileLibrary
        ' Only library groups for this source type are offered, with the current file preselected.
        LibrarySelector.SetUp([lib].GroupsByType(_sourceType), _source.SourceFile)

        'the location radio buttons
        Select Case _source.Location
            Case Is = SourceLocation.PointInRoom
                ' Setting Checked raises CheckedChanged, which writes Location back and updates
                ' the label.
                radPointInRoom.Checked = True
            Case Is = SourceLocation.DiffuseInRoom
                radDiffuseInRoom.Checked = True
            Case Is = SourceLocation.AdjacentRoom
                radAdjacentRoom.Checked = True
            Case Is = SourceLocation.External
                radExternal.Checked = True
        End Select
        SetSPLText()

        'SPL
        txtSPL.Text = Format(_source.SPLA, "#.0")
    End Sub

    Private Sub SetSPLText()

        Select Case _source.Location
            Case Is = SourceLocation.PointInRoom
                lblSPLText.Text = "SPL at 1m from source = "
            Case Is = SourceLocation.DiffuseInRoom
                lblSPLText.Text = "SPL throughout room = "
            Case Is = SourceLocation.AdjacentRoom
                lblSPLText.Text = "SPL in other room = "
            Case Is = SourceLocation.External
                lblSPLText.Text = "SPL outside room = "
        End Select
    End Sub

    Private Sub txtDisplayName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDisplayName.TextChanged
        _source.DisplayName = txtDisplayName.Text
    End Sub

    Private Sub txtSPL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSPL.TextChanged
        ' Non-numeric text leaves SPLA at its last numeric value; OK then refuses to close.
        If IsNumeric(txtSPL.Text) Then
            _source.SPLA = CSng(txtSPL.Text)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If Not IsNumeric(txtSPL.Text) Then
            MessageBox.ShowBox("Invalid SPL specified", MessageBoxButtons.OK)
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' The form is hidden, not disposed, so the caller can still read Source.
        Me.Hide()
    End Sub

    Public ReadOnly Property Source() As SoundSource
        Get
            ' Each read of Source copies the selector's current item into the source, so read it
            ' only after the dialog closes with OK.
            _source.SourceFile = LibrarySelector.SelectedItem

            'if the user hasn't entered a display name then use the library file display name as a default
            If _source.DisplayName = "New Sound Source" And Me.Text = "Add New Sound Source" Then
                _source.DisplayName = _source.SourceFile.DisplayName
            End If

            Return _source
        End Get
    End Property

End Class
