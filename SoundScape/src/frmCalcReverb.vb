''' <summary>
''' Edits a room's list of surfaces and its volume, and shows the reverberation time spectrum that
''' the RoomSurfaces object computes from them. The constructor stores the RoomSurfaces and calls
''' SetUp, which builds a read-only four-column table bound to the grid and then fills it through
''' ShowData. The add, change and remove buttons each edit _rs directly and then call ShowData,
''' which rebuilds every row and the spectrum. Volume edits refresh only the spectrum. Grid rows map
''' back to _rs by table row index, because ShowData adds the rows in _rs order.
''' </summary>
Public Class frmCalcReverb
    Inherits System.Windows.Forms.Form
    Private _dt As New DataTable
    Private _ts As New DataGridTableStyle
    ''' <summary>
    ''' All edits are written to this object; the table is only a view rebuilt from it.
    ''' </summary>
    Private _rs As RoomSurfaces


#Region " Windows Form Designer generated code "

    Public Sub New(ByVal RoomSurfaces As RoomSurfaces)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        _rs = RoomSurfaces
        ' SetUp needs _rs assigned first, since it reads RoomVolume and ShowData reads the items.
        Me.SetUp()
    End Sub

#End Region

    Public Sub SetUp()
        Dim sHeader() As String
        Dim j As Integer

        Me.ShowInTaskbar = False

        ' Set up spec control
        specRT.Spectrum = New GALVENIA.Spectrum.CPBSpectrum(GALVENIA.Spectrum.SpecBandwidth.Octave, 125, 4000)
        specRT.Enabled = False

        'Set up data display grids
        ReDim sHeader(3)
        sHeader(0) = "Surface Name"
        sHeader(1) = "Material"
        sHeader(2) = "Area, m2"
        sHeader(3) = "NRC"
        _dt.TableName = "Calcs"
        _dt.Columns.Add(New System.Data.DataColumn(sHeader(0), GetType(System.String)))
        _dt.Columns.Add(New System.Data.DataColumn(sHeader(1), GetType(System.String)))
        _dt.Columns.Add(New System.Data.DataColumn(sHeader(2), GetType(System.Single)))
        _dt.Columns.Add(New System.Data.DataColumn(sHeader(3), GetType(System.Single)))
        ' Rows come only from ShowData, so the grid must not offer a blank new row.
        _dt.DefaultView.AllowNew = False
        grdCalc.DataSource = _dt
        ' This must equal the table's TableName for the grid to apply the style.
        _ts.MappingName = "Calcs"
        For j = 0 To 3
            _ts.GridColumnStyles.Add(New DataGridTextBoxColumn)
            _ts.GridColumnStyles(j).HeaderText = sHeader(j)
            ' The header texts double as the table's column names, so each style maps by its
            ' header.
            _ts.GridColumnStyles(j).MappingName = sHeader(j)
            _ts.GridColumnStyles(j).ReadOnly = True
        Next
        grdCalc.TableStyles.Add(_ts)

        Me.SetColWidths()

        ' Display defaults
        Me.SetVolume(_rs.RoomVolume)
        Me.ShowData()
    End Sub

    Private Sub SetColWidths()
        ' Skips sizing while the styles are not there yet, since a resize can come before SetUp
        ' builds them.
        If _ts.GridColumnStyles.Count < 3 Then Exit Sub
        ' The two text columns share what is left after the two 60-wide numeric columns and a 60
        ' margin; a 580-wide grid gives (580-180)/2 = 200 each.
        _ts.GridColumnStyles(0).Width = (grdCalc.Width - 180) / 2
        _ts.GridColumnStyles(1).Width = (grdCalc.Width - 180) / 2
        _ts.GridColumnStyles(2).Width = 60
        _ts.GridColumnStyles(3).Width = 60
    End Sub

    Private Sub grdCalc_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdCalc.Resize
        Me.SetColWidths()
    End Sub

    Private Sub frmCalcReverb_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        grdCalc.Left = 20
        ' Keeps a 20 margin on each side; the grid's own Resize then resets the column widths.
        grdCalc.Width = Me.Width - 40
    End Sub

    Private Sub ShowData()
        Dim i As Integer
        Dim row As DataRow

        'Populate data grids Calcs
        _dt.Rows.Clear()
        For i = 0 To _rs.Count - 1
            row = _dt.NewRow
            row(0) = _rs.Item(i).Name
            row(1) = _rs.Item(i).Finish.DisplayName
            ' The trimmed text is converted back to Single by the table's column type.
            row(2) = Trim(Str(_rs.Item(i).Area))
            ' The NRC is rounded to two decimals before it is stored.
            row(3) = Format(_rs.Item(i).Finish.AbsSpectrum.NRC.Level, "0.00")
            _dt.Rows.Add(row)
        Next i
        ' Binding again makes Mono's grid take the new rows; without it the grid keeps none and
        ' fails when it gets the focus.
        grdCalc.DataSource = Nothing
        grdCalc.DataSource = _dt
        grdCalc.Update()

        specRT.Spectrum = _rs.RT()
    End Sub

    Public Sub SetVolume(ByVal RoomVolume As Single)
        _rs.RoomVolume = RoomVolume
        txtRoomVolume.Text = CStr(RoomVolume)
    End Sub

    Private Sub cmdAddSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddSurface.Click
        Dim frmNew As New frmNewRoomSurface(Nothing)

        ' Places the dialog just below the add button.
        frmNew.Top = Me.Top + cmdAddSurface.Top + 30
        frmNew.Left = Me.Left + cmdAddSurface.Left

        frmNew.ShowDialog()
        ' On cancel _rs stays unchanged and the grid is not rebuilt.
        If frmNew.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

        _rs.Add(frmNew.RoomSurface())
        Me.ShowData()
    End Sub

    Private Sub cmdChangeSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChangeSurface.Click
        Dim frmEdit As frmNewRoomSurface
        Dim iRow As Integer
        Dim rs As RoomSurface

        ' The grid row index is taken through the table's view, which a header click may have
        ' sorted, to the table row, which ShowData added in the order of _rs.
        iRow = grdCalc.CurrentRowIndex
        If iRow < 0 Then Exit Sub
        iRow = _dt.Rows.IndexOf(_dt.DefaultView(iRow).Row)
        frmEdit = New frmNewRoomSurface(_rs.Item(iRow))

        frmEdit.Top = Me.Top + cmdAddSurface.Top + 30
        frmEdit.Left = Me.Left + cmdAddSurface.Left

        frmEdit.ShowDialog()
        If frmEdit.DialogResult <> Windows.Forms.DialogResult.OK Then Exit Sub

        rs = frmEdit.RoomSurface()
        ' The fields are copied into the existing item, so its position in _rs, and so its table
        ' row, stays the same.
        _rs.Item(iRow).Name = rs.Name
        _rs.Item(iRow).Area = rs.Area
        _rs.Item(iRow).Finish = rs.Finish
        Me.ShowData()
    End Sub

    Private Sub cmdRemoveSurface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveSurface.Click
        Dim i As Integer

        i = grdCalc.CurrentRowIndex
        If i < 0 Then Exit Sub
        ' The view row is mapped to the table row as in cmdChangeSurface_Click, so a sorted grid
        ' still removes the right surface.
        i = _dt.Rows.IndexOf(_dt.DefaultView(i).Row)
        _rs.RemoveAt(i)
        Me.ShowData()
    End Sub

    Private Sub txtRoomVolume_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRoomVolume.TextChanged
        Dim sVal As String

        sVal = txtRoomVolume.Text
        ' Partial or invalid text met while typing is ignored, so the last valid volume stays in
        ' _rs.
        If sVal = "" Then Exit Sub
        If Not IsNumeric(sVal) Then Exit Sub
        If CSng(sVal) <= 0 Then Exit Sub

        _rs.RoomVolume = CSng(sVal)
        specRT.Spectrum = _rs.RT()
    End Sub

    Public Function RoomSurfaces() As RoomSurfaces
        ' The object is marked dirty whenever it is read back, whether or not anything changed.
        _rs.Dirty = True
        Return _rs
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sVal As String

        sVal = txtRoomVolume.Text
        If sVal = "" Then
            MessageBox.ShowBox("Room volume not set", MessageBoxButtons.OK)
            Exit Sub
        End If
        If Not (IsNumeric(sVal)) Then
            MessageBox.ShowBox("Incorrect room volume", MessageBoxButtons.OK)
            Exit Sub
        End If
        If CSng(sVal) <= 0 Then
            MessageBox.ShowBox("Incorrect room volume", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Reached only with a positive numeric volume; if the form was shown with ShowDialog, this
        ' closes it.
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
