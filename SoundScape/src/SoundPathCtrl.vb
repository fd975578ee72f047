' A row control for one SoundPath that shows its display name, its level text, a type icon and an
' optional peak meter fed by audio buffer callbacks. Clicking the picture opens a menu to edit,
' remove or show the spectrum. Editing works on a clone and copies the result back only on OK,
' stopping and restarting playback around the change. A SoundSourceCtrl can be dropped on the
' picture when its source can connect to this path. Drops, moves, removals and level resets go to
' the owner through delegates; edit and drop invoke theirs unchecked, so those must be set before
' use.
Imports System.Drawing
Imports System.Math

Public Class SoundPathCtrl

    Private _path As SoundPath
    Private _sourceIndex As Integer
    ''' <summary>
    ''' Set only after the user confirms removal, so the owner can tell a removed control apart
    ''' through Deleted.
    ''' </summary>
    Private _deleted As Boolean = False
    Public Delegate Sub PathDeletedDel(ByVal sender As SoundPathCtrl)
    Private _pathDeletedDelegate As PathDeletedDel
    Private _mnu As New ContextMenu
    Private _penRect As New Pen(Color.Black, 2.0F)
    Public Delegate Sub LocationChangedDel(ByVal sender As SoundPathCtrl)
    Private _locationChangedDelegate As LocationChangedDel
    Public Delegate Sub NewConnectionDel(ByVal sender As SoundPathCtrl, ByVal Source As SoundSource)
    Private _newConnectionDelegate As NewConnectionDel
    Public Delegate Sub ResetRoomLevel(ByVal sender As SoundPathCtrl)
    Private _resetRoomLevelDelegate As ResetRoomLevel


    ''' <summary>
    ''' The SoundPath object itself is kept, so changes applied through SetFrom are seen by whoever
    ''' else holds it.
    ''' </summary>
    Public Sub New(ByRef Path As SoundPath, ByVal PathDeletedDelegate As PathDeletedDel)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        _path = Path
        _pathDeletedDelegate = PathDeletedDelegate
        SetUp()
    End Sub

    Sub SetUp()
        ToolTip.SetToolTip(Pic, "Click to edit")
        SetDragDrop.SetCursor(Me)
        lblDisplayName.Text = _path.DisplayName
        lblLevel.Text = _path.LevelText
        lblLevel.BackColor = ColScheme.dBBack
        ' Each finished audio buffer reports its level to ShowLevel, which drives the peak meter.
        _path.BufferDoneDel = New AudioPlayer_NAudio.BufferDone(AddressOf ShowLevel)
        _mnu.MenuItems.Add(New MenuItem("Edit", AddressOf Edit))
        _mnu.MenuItems.Add(New MenuItem("Remove", AddressOf Remove))
        _mnu.MenuItems.Add(New MenuItem("Show Spectrum", AddressOf ShowSpectrum))

        With _path
            ' Menu item 2 is the spectrum entry; Edit repeats this check because an edit can
            ' change the path type.
            If .PathType = PathType.Partition And Settings.AllowSpectrumShow Then
                _mnu.MenuItems(2).Visible = True
            Else
                _mnu.MenuItems(2).Visible = False
            End If
        End With

        lvlMeter.Visible = Settings.ShowPeakMeters
        Pic.AllowDrop = True
        Pic.Cursor = SetDragDrop.ActiveButtonCursor
    End Sub

    ''' <summary>
    ''' Path types other than these three leave the current image unchanged; the owning list calls
    ''' this on every relayout.
    ''' </summary>
    Public Sub SetImage()
        Select Case _path.PathType
            Case PathType.Partition
                Pic.Image = ImageList.Images(0)
            Case PathType.Distance
                Pic.Image = ImageList.Images(1)
            Case PathType.DiffuseInRoom
                Pic.Image = ImageList.Images(2)
        End Select
    End Sub

    Public WriteOnly Property NewConnectionDelegate() As NewConnectionDel
        Set(ByVal Value As NewConnectionDel)
            _newConnectionDelegate = Value
        End Set
    End Property

    Public WriteOnly Property LocationChangedDelegate() As LocationChangedDel
        Set(ByVal Value As LocationChangedDel)
            _locationChangedDelegate = Value
        End Set
    End Property

    Public WriteOnly Property ResetRoomLevelDelegate() As ResetRoomLevel
        Set(ByVal Value As ResetRoomLevel)
            _resetRoomLevelDelegate = Value
        End Set
    End Property

    Private Sub SoundSourceCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.DrawRectangle(_penRect, Me.DisplayRectangle)
    End Sub

    Private Sub SoundPathCtrl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' With meters on, the meter sits 3 pixels left of the level label and the name stretches
        ' up to the meter; otherwise the name stretches up to the level label.
        If Settings.ShowPeakMeters Then
            lvlMeter.Left = lblLevel.Left - lvlMeter.Width - 3
            lblDisplayName.Width = lvlMeter.Left - lblDisplayName.Left
        Else
            lblDisplayName.Width = lblLevel.Left - lblDisplayName.Left
        End If
    End Sub

    Private Sub Pic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic.Click
        ' Remove is offered only while no sources are connected to the path.
        _mnu.MenuItems(1).Visible = _path.NSources = 0
        _mnu.Show(Pic, New Point(0, 0))
    End Sub

    Private Sub Edit(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The dialog gets a clone so that Cancel leaves the path untouched; the last argument
        ' tells it whether sources are connected.
        Dim frm As New frmAddEditPath(_path.Clone, True, _path.NSources > 0)
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            ' Playback is paused while the path settings are replaced and resumed only if it was
            ' running before.
            Dim playing As Boolean = Audio.Player.Playing
            If playing Then Audio.Player.Stop()
            _path.SetFrom(frm.Path)
            lblDisplayName.Text = _path.DisplayName
            lblLevel.Text = _path.LevelText
            If Settings.AllowSpectrumShow And _path.PathType = PathType.Partition Then
                _mnu.MenuItems(2).Visible = True
            Else
                _mnu.MenuItems(2).Visible = False
            End If
            ' Lets the owner recompute the room level after the path changed; the delegate must
            ' already be set.
            _resetRoomLevelDelegate.Invoke(Me)
            If playing Then Audio.Player.Play()
        End If
    End Sub

    Private Sub Remove(ByVal sender As Object, ByVal e As System.EventArgs)
        ' ShowBox returns the caption of the chosen button, hence the string comparison.
        If MessageBox.ShowBox("Remove this sound path from the project?", MessageBoxButtons.YesNo) = "Yes" Then
            _deleted = True
            _pathDeletedDelegate.Invoke(Me)
        End If
    End Sub


    Private Sub ShowSpectrum(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As New frmShowSpectrum
        frm.ShowInTaskbar = False
        frm.SetSpectra(_path.Spectra)
        frm.ShowDialog()
    End Sub

    Public Sub ResetLevel()
        lblLevel.Text = _path.LevelText
    End Sub

    Public ReadOnly Property Path() As SoundPath
        Get
            Return _path
        End Get
    End Property

    Public ReadOnly Property Deleted() As Boolean
        Get
            Return _deleted
        End Get
    End Property

    Private Sub SoundPathCtrl_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LocationChanged
        If _locationChangedDelegate IsNot Nothing Then _locationChangedDelegate.Invoke(Me)
    End Sub

    Private Sub Pic_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Pic.DragEnter
        ' The Link effect is set only when the dragged item is a source control whose source
        ' accepts this path; otherwise the effect stays at its default and the drop is refused.
        ' The target flag set here is cleared again by DragLeave and DragDrop.
        If e.Data.GetDataPresent(GetType(SoundScape.SoundSourceCtrl)) Then
            Dim srcCtrl As SoundSourceCtrl = e.Data.GetData(GetType(SoundScape.SoundSourceCtrl))
            If srcCtrl.Source.CanConnectPath(_path) Then
                e.Effect = DragDropEffects.Link
                SetDragDrop.CurrentControlIsTarget = True
            End If
        End If
    End Sub

    Private Sub Pic_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic.DragLeave
        SetDragDrop.CurrentControlIsTarget = False
    End Sub

    Private Sub Pic_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Pic.DragDrop
        SetDragDrop.CurrentControlIsTarget = False
        Dim srcCtrl As SoundSourceCtrl = e.Data.GetData(GetType(SoundScape.SoundSourceCtrl))
        ' Checked again on drop before the owner is asked to make the connection.
        If srcCtrl.Source.CanConnectPath(_path) Then
            _newConnectionDelegate.Invoke(Me, srcCtrl.Source)
        End If
    End Sub

    ''' <summary>
    ''' Converts a linear amplitude to decibels: 1.0 gives 0 dB, 0.5 gives about -6.02 dB. Zero or
    ''' negative levels, where the logarithm is undefined, fall back to the -100 dB floor.
    ''' </summary>
    Private Sub ShowLevel(ByVal Level As Single)
        Dim dB As Single = -100
        If Level > 0.0F Then dB = CType(20.0 * Math.Log10(Level), Single)
        lvlMeter.SetValue(dB)
    End Sub


End Class
