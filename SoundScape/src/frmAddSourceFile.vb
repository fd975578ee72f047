' A dialog for choosing an audio file. It checks the file against the standard sample rate and
' channel count, then shows its Leq, Lmax or Lmin spectrum with the matching A-weighted level.
' Browsing runs the checker and copies its three spectra and three levels into fields.
' DisplaySourceFile fills the same fields from an existing SourceFile and locks the name and
' class. ShowSpec only reads those fields, so they must be set before the radio buttons show
' anything.
Option Strict Off
Option Explicit On
Imports GALVENIA.Spectrum

Partial Public Class frmAddSourceFile
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checker's spectra and levels are read only after its Check call returns true.
    ''' </summary>
    Private _checker As New FileChecker

    Private _sourceFile As SourceFile
    Private _displayMode As Boolean = False

    Private _leq As CPBSpectrum
    Private _lmax As CPBSpectrum
    Private _lmin As CPBSpectrum

    ''' <summary>
    ''' Keeping the A-weighted levels beside the spectra lets ShowSpec switch between views without
    ''' recomputing anything.
    ''' </summary>
    Private _leqA As Single
    Private _lmaxA As Single
    Private _lminA As Single

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        SpecControl.Locked = True

        Me.ShowInTaskbar = False

    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim fd As New OpenFileDialog
        fd.DefaultExt = "wav"
        fd.Filter = "WAV Files (*.wav)|*.wav|All Files (*.*)|*.*"
        fd.Title = "Select Audio File"

        Dim fold As String = Settings.DefaultAudioFilesFolder()

        If IO.Directory.Exists(fold) Then
            fd.InitialDirectory = fold
        Else
            fd.InitialDirectory = "c:\"
        End If

        ' The dialog result is not inspected. On cancel FileName stays empty, so the check below
        ' is skipped.
        fd.ShowDialog()

        txtAudioFile.Text = fd.FileName
        fd.Dispose()

        If txtAudioFile.Text <> "" Then
            Dim ok As Boolean = _checker.Check(txtAudioFile.Text, Settings.StdRate, Settings.StdChannels)

            If Not ok Then
                MessageBox.ShowBox(_checker.ErrorMsg, MessageBoxButtons.OK)
                ' Clearing the path makes cmdOK_Click refuse the dialog until a valid file is
                ' chosen.
                txtAudioFile.Text = ""
                Exit Sub
            End If

            _leq = _checker.LeqSpec
            _lmax = _checker.LmaxSpec
            _lmin = _checker.LminSpec

            _leqA = _checker.LeqA
            _lmaxA = _checker.LmaxA
            _lminA = _checker.LminA

            ShowSpec()
        End If

    End Sub

    Private Sub ShowSpec()
        ' _leq stays Nothing until a file passes the check or DisplaySourceFile runs, so radio
        ' changes before then do nothing.
        If _leq Is Nothing Then Exit Sub

        If radLeq.Checked Then
            SpecControl.Spectrum = _leq
            ' "#.0" keeps one decimal, so 65.43 becomes "65.4". The # also drops a leading zero,
            ' so 0.5 becomes ".5".
            txtdBA.Text = Format(_leqA, "#.0")
        ElseIf radLmax.Checked Then
            SpecControl.Spectrum = _lmax
            txtdBA.Text = Format(_lmaxA, "#.0")
        ElseIf radLmin.Checked Then
            SpecControl.Spectrum = _lmin
            txtdBA.Text = Format(_lminA, "#.0")
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If txtAudioFile.Text = "" Then
            MessageBox.ShowBox("No file has been selected", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Both a display name and one of the two sound classes are required.
        If txtDisplayName.Text = "" Or (Not radBackground.Checked And Not radForeground.Checked) Then
            MessageBox.ShowBox("A display name and sound type must both be specified", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' With DialogResult set the form is only hidden, so the caller can still read Leq, Lmax
        ' and Lmin afterwards.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub radLeq_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLeq.CheckedChanged
        ShowSpec()
    End Sub

    Private Sub radLmax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLmax.CheckedChanged
        ShowSpec()
    End Sub

    Private Sub radLmin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLmin.CheckedChanged
        ShowSpec()
    End Sub

    ''' <summary>
    ''' Returns the spectrum from the last accepted file or displayed SourceFile, or Nothing if
    ''' neither has happened.
    ''' </summary>
    ReadOnly Property Leq() As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _leq
        End Get
    End Property

    ReadOnly Property Lmax() As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _lmax
        End Get
    End Property

    ReadOnly Property Lmin() As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _lmin
        End Get
    End Property

    Public Sub DisplaySourceFile(ByVal SF As SourceFile)
        _displayMode = True
        _sourceFile = SF

        txtAudioFile.Text = SF.FullFileName
        txtDisplayName.Text = SF.DisplayName
        txtDisplayName.Enabled = False

        ' A SoundClass outside these two cases leaves both radio buttons as they were.
        Select Case SF.SoundClass
            Case SoundClass.Background
                radBackground.Checked = True
                radForeground.Checked = False
            Case SoundClass.Foreground
                radBackground.Checked = False
                radForeground.Checked = True
        End Select
        radBackground.Enabled = False
        radForeground.Enabled = False

        _leq = _sourceFile.Leq
        _lmax = _sourceFile.LMax
        _lmin = _sourceFile.Lmin

        ' Here the levels come from each spectrum's Awt.Level rather than from the checker.
        _leqA = _sourceFile.Leq.Awt.Level
        _lmaxA = _sourceFile.LMax.Awt.Level
        _lminA = _sourceFile.Lmin.Awt.Level

        ShowSpec()
    End Sub

End Class
