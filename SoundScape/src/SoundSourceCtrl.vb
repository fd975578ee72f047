' Windows Forms control showing one SoundSource: its name, level text, an optional peak meter and
' an icon reflecting its mute state. Clicking the icon opens a context menu for Mute, Play Alone,
' Edit and Remove. Each action updates the source and reports back to the owning form through the
' delegates it was given. Dragging the icon past its edge starts a link drag carrying this
' control.
Imports GALVENIA.Audio

Public Class SoundSourceCtrl

#Region " ** Private variables **"
    Private _source As SoundSource
    Private _sourceIndex As Integer
    Private _deleted As Boolean = False
    Public Delegate Sub SourceDeleted(ByVal sender As SoundSourceCtrl)
    Private _sourceDeletedDelegate As SourceDeleted
    Public Delegate Sub LocationChangedDel(ByVal sender As SoundSourceCtrl)
    Private _locationChangedDelegate As LocationChangedDel
    Public Delegate Sub SourceChangedDel(ByVal sender As SoundSourceCtrl)
    Private _sourceChangedDelegate As SourceChangedDel
    Public Delegate Sub PlayAloneDel(ByVal sender As SoundSourceCtrl, ByVal Start As Boolean)
    Private _playAloneDelegate As PlayAloneDel
    ''' <summary>
    ''' Items are added in a fixed order (0 Mute, 1 Play Alone, 2 Edit, 3 Remove), and other methods
    ''' address them by these indexes.
    ''' </summary>
    Private _mnu As New ContextMenu
    Private _penRect As New Pen(System.Drawing.Color.Black, 2)
    Private _mouseDown As Boolean = False
#End Region

#Region " ** Public properties **"
    ''' <summary>
    ''' Both delegates are invoked later without a Nothing check, so they must be supplied.
    ''' </summary>
    Public Sub New(ByRef Source As SoundSource, ByVal SourceDeletedDelegate As SourceDeleted, ByVal SourceChangedDelegate As SourceChangedDel)
        MyBase.New()
        InitializeComponent()
        _source = Source
        _sourceDeletedDelegate = SourceDeletedDelegate
        _sourceChangedDelegate = SourceChangedDelegate
        SetUp()
    End Sub

    Private Sub SetUp()
        ToolTip.SetToolTip(Pic, "Click to edit" & vbCrLf & "Drag/Drop to connect sound path")
        SetDragDrop.SetCursor(Me)
        lblDisplayName.Text = _source.DisplayName
        lblLevel.Text = _source.LevelText
        lblLevel.BackColor = ColScheme.dBBack
        ' Resize reads the same setting to decide whether to leave room for the meter.
        lvlMeter.Visible = Settings.ShowPeakMeters

        'Set a delegate to show the level as it plays
        _source.BufferDoneDel = AddressOf ShowLevel

        'Set up context menu
        _mnu.MenuItems.Add(New MenuItem("Mute", AddressOf Mute))
        _mnu.MenuItems.Add(New MenuItem("Play Alone", AddressOf CallPlayAlone))
        _mnu.MenuItems.Add(New MenuItem("Edit", AddressOf Edit))
        _mnu.MenuItems.Add(New MenuItem("Remove", AddressOf Remove))
        Pic.Cursor = SetDragDrop.ActiveButtonCursor
    End Sub

    ''' <summary>
    ''' ImageList index 1 shows a user mute, 2 a play-alone mute and 0 neither; Mute and DoPlayAlone
    ''' set the same images directly.
    ''' </summary>
    Public Sub SetImage()
        If _source.Muted Then
            Pic.Image = ImageList.Images(1)
        ElseIf _source.MutedTemp Then
            Pic.Image = ImageList.Images(2)
        Else
            Pic.Image = ImageList.Images(0)
        End If

    End Sub
    Public WriteOnly Property LocationChangedDelegate() As LocationChangedDel
        Set(ByVal Value As LocationChangedDel)
            _locationChangedDelegate = Value
        End Set
    End Property
    Public WriteOnly Property PlayAloneDelegate() As PlayAloneDel
        Set(ByVal Value As PlayAloneDel)
            _playAloneDelegate = Value
        End Set
    End Property
#End Region

#Region " ** Private methods **"
    Private Sub SoundSourceCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Draw a rectangle round the control
        e.Graphics.DrawRectangle(_penRect, Me.DisplayRectangle)
    End Sub

    Private Sub SoundSourceCtrl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Lays out right to left: the level label sits left of the picture, the meter 2 pixels
        ' left of that when shown, and the name fills the rest.
        lblLevel.Left = Pic.Left - lblLevel.Width
        If Settings.ShowPeakMeters Then
            lvlMeter.Left = lblLevel.Left - lvlMeter.Width - 2
            lblDisplayName.Width = lvlMeter.Left - lblDisplayName.Left
        Else
            lblDisplayName.Width = lblLevel.Left - lblDisplayName.Left
        End If
    End Sub

    Private Sub Pic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic.Click
        'Hide the mute etc menus if the source is not connected
        Dim connected As Boolean = _source.SoundPathHandles.Count > 0
        _mnu.MenuItems(0).Visible = connected
        _mnu.MenuItems(1).Visible = connected
        _mnu.MenuItems(3).Visible = Not connected

        _mnu.Show(Pic, New Point(Pic.Width, 0))
    End Sub

    Private Sub ShowLevel(ByVal Level As Single)
        'Show the peak level if the BufferDone event fires
        Dim LeveldB As Single = -100
        ' Converts the linear peak to dB, e.g. 0.5 gives about −6 dB and 1 gives 0 dB; zero or
        ' negative levels show −100, avoiding the logarithm of zero.
        If Level > 0 Then LeveldB = 20 * Math.Log10(Level)
        lvlMeter.SetValue(LeveldB)
    End Sub

    Private Sub Mute(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As MenuItem = DirectCast(sender, MenuItem)
        ' The menu text doubles as the toggle state; muting also hides Play Alone so both modes
        ' cannot be on at once, and the owner is told either way.
        If item.Text = "Mute" Then
            _source.Muted = True
            item.Text = "Mute Off"
            _mnu.MenuItems(1).Visible = False 'Play alone
            Pic.Image = ImageList.Images(1)
        ElseIf item.Text = "Mute Off" Then
            _source.Muted = False
            item.Text = "Mute"
            _mnu.MenuItems(1).Visible = True 'Play alone
            Pic.Image = ImageList.Images(0)
        End If
        _sourceChangedDelegate(Me)
    End Sub
    Private Sub CallPlayAlone(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As MenuItem = DirectCast(sender, MenuItem)
        ' Only the text flips and Mute is hidden while play-alone is on; the owner is told through
        ' PlayAloneDelegate, which is called without a Nothing check and must be set first.
        If item.Text = "Play Alone" Then
            item.Text = "Play Alone Off"
            _mnu.MenuItems(0).Visible = False 'Mute menu
            _playAloneDelegate(Me, True)
        Else
            item.Text = "Play Alone"
            _mnu.MenuItems(0).Visible = True 'Mute menu
            _playAloneDelegate(Me, False)
        End If
    End Sub
    Public Sub DoPlayAlone(ByVal Start As Boolean)
        ' A user-muted source ignores play-alone; otherwise Start sets the temporary mute and
        ' hides both Mute and Play Alone until it ends.
        If _source.Muted Then Return
        _source.MutedTemp = Start
        If Start Then
            _mnu.MenuItems(0).Visible = False 'Mute menu
            _mnu.MenuItems(1).Visible = False
            Pic.Image = ImageList.Images(2)
        Else
            _mnu.MenuItems(0).Visible = True 'Mute menu
            _mnu.MenuItems(1).Visible = True
            Pic.Image = ImageList.Images(0)
        End If
    End Sub

    Private Sub Edit(ByVal sender As Object, ByVal e As EventArgs)
        ' The dialog edits a clone, so cancelling leaves the source untouched; on OK SetFrom
        ' copies the edits back, and the last argument tells the dialog whether the source is
        ' connected.
        Dim dlg As New frmAddEditSource(_source.Clone, _source.SourceFile.SoundClass, _source.SoundPathHandles.Count > 0)
        dlg.ShowDialog()
        If dlg.DialogResult = Windows.Forms.DialogResult.OK Then
            _source.SetFrom(dlg.Source)
            lblDisplayName.Text = _source.DisplayName
            lblLevel.Text = _source.LevelText
            _sourceChangedDelegate(Me)
        End If
        dlg.Dispose()
    End Sub
    Private Sub Remove(ByVal sender As Object, ByVal e As EventArgs)
        ' ShowBox returns the pressed button's text; Deleted is set before the delegate runs so
        ' the owner can read it.
        Dim Yes As String = SoundScape.MessageBox.ShowBox("Remove this sound source from the project?", System.Windows.Forms.MessageBoxButtons.YesNo)
        If Yes = "Yes" Then
            'Only do this if Yes (ie delete without further prompt)
            _deleted = True
            _sourceDeletedDelegate(Me)
        End If
    End Sub
#End Region

#Region " ** Public properties **"
    Public ReadOnly Property Source() As SoundSource
        Get
            Return _source
        End Get
    End Property
    Public ReadOnly Property Deleted() As Boolean
        Get
            Return _deleted
        End Get
    End Property
#End Region

    Private Sub SoundSourceCtrl_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' This delegate is optional and is only called when set.
        If _locationChangedDelegate IsNot Nothing Then _locationChangedDelegate(Me)
    End Sub

    Private Sub Pic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic.MouseDown
        _mouseDown = True
    End Sub

    Private Sub Pic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic.MouseUp
        _mouseDown = False
    End Sub
    Private Sub Pic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic.MouseMove
        ' A drag starts only after a press on the picture, once the pointer comes within 3 pixels
        ' of its edge; clearing _mouseDown first allows one drag per press, with the control
        ' itself as the Link data.
        If Not _mouseDown Then Return
        If e.X < 3 Or e.X > Pic.Width - 3 Or e.Y < 3 Or e.Y > Pic.Height - 3 Then
            _mouseDown = False
            Pic.DoDragDrop(Me, Windows.Forms.DragDropEffects.Link)
        End If
    End Sub

End Class
