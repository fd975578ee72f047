''' <summary>
''' Collects a name and a frequency spectrum for a library entry, in partition mode (summary Rw) or,
''' after SetAsWallFinish, wall-finish mode (absorption spectrum, summary NRC). Whenever the
''' spectrum control reports a change, SpecChanged recomputes the summary box. OK accepts only a
''' non-empty name and a spectrum holding data. The Display methods load an existing entry with its
''' name locked.
''' </summary>
Public Class frmAddPartition
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        SpecControl.SpectrumChangedDelegate = AddressOf SpecChanged
        ' This is so the dialog won't appear in the taskbar
        Me.ShowInTaskbar = False
    End Sub

    Public Sub SetAsWallFinish()

        Me.Text = "Add Wall Finish to Library"
        Me.labTLName.Text = "Absorption Co-efficient"
        Me.labSumName.Text = "NRC"
        SpecControl.DecimalPts = 2

        SpecControl.Spectrum = New GALVENIA.Spectrum.CPBSpectrum(GALVENIA.Spectrum.SpecBandwidth.Octave, 63, 8000)

        Me.Width = SpecControl.Width + 16 '( 8 left & 8 right margins)

    End Sub


    Private Sub SpecChanged(ByVal Sender As GALVENIA.Spectrum.SpecControl)
        Dim Value As GALVENIA.Spectrum.SpecValue
        ' The mode is detected from this caption text, so it must match the text SetAsWallFinish
        ' sets.
        If Me.labSumName.Text = "NRC" Then
            Value = SpecControl.Spectrum.NRC
        Else
            Value = SpecControl.Spectrum.Rw
        End If
        ' An unusable summary clears the box rather than leaving a stale number.
        If Value.Status <> GALVENIA.Spectrum.SpecStatus.Status_OK Then
            Me.txtRw.Text = ""
        ElseIf Me.labSumName.Text = "NRC" Then
            Me.txtRw.Text = Format$(Value.Level, "0.00")
        Else
            ' The "#" format rounds to a whole number, e.g. 52.4 shows as "52".
            Me.txtRw.Text = Format$(Value.Level, "#")
        End If
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If Me.txtName.Text = "" Then
            MessageBox.ShowBox("Name must be specified", MessageBoxButtons.OK)
            Exit Sub
        End If
        Dim SpectrumOK As Boolean = False
        If Not SpecControl.Spectrum Is Nothing Then
            If SpecControl.Spectrum.HasData Then SpectrumOK = True
        End If
        If Not SpectrumOK Then
            MessageBox.ShowBox("Spectrum has not been set", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Hide keeps the form alive, so the caller can still read its fields.
        Me.DialogResult = DialogResult.OK
        Me.Hide()

    End Sub


    Public Sub DisplayPartitionType(ByVal PT As PartitionType)
        Me.txtName.Text = PT.DisplayName
        Me.txtName.Enabled = False
        SpecControl.Spectrum = PT.TLSpec
        ' The Sender is ignored, so Nothing is passed to fill the summary for the loaded spectrum.
        SpecChanged(Nothing)
    End Sub

    Public Sub DisplayWallFinish(ByVal WF As WallFinish)
        Me.txtName.Text = WF.DisplayName
        Me.txtName.Enabled = False
        SpecControl.Spectrum = WF.AbsSpectrum
        SpecChanged(Nothing)
    End Sub

End Class
