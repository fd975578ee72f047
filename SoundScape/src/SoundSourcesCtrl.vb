' Shows the sound sources of one class, background or foreground, as a vertical stack of
' SoundSourceCtrl children in panSources, with a title label whose menu adds sources. Children are
' built from the shared collection filtered by class, while adds and removes act on the whole
' collection and mark it Dirty. Each child reports deletions, edits, moves and play-alone requests
' through delegates wired here. This control passes those on to handlers its owner sets through
' the write-only properties.
Option Strict On
Option Explicit On

Public Class SoundSourcesCtrl

    Private _sourceType As SoundClass
    ''' <summary>
    ''' Holds sources of every class; only those matching _sourceType get a child control.
    ''' </summary>
    Private _sources As SoundSources
    Private _penRect As New Pen(Color.Black, 4)
    Private _ctrlSpace As Single = 5
    Private _mnu As New ContextMenu

    Public Sub New(ByVal SourceType As SoundClass, ByRef Sources As SoundSources)
        MyBase.New()
        InitializeComponent()
        _sourceType = SourceType
        _sources = Sources
        SetUp()
    End Sub

    ''' <summary>
    ''' Runs once from the constructor after InitializeComponent, so lblName and panSources exist
    ''' before they are styled and filled.
    ''' </summary>
    Private Sub SetUp()
        SetDragDrop.SetCursor(Me)

        lblName.Left = panSources.Left
        lblName.Top = 4
        lblName.BackColor = ColScheme.MainLabels
        lblName.Cursor = SetDragDrop.ActiveButtonCursor

        Select Case _sourceType
            Case SoundClass.Background
                lblName.Text = "Background Sound Sources"
            Case SoundClass.Foreground
                lblName.Text = "Foreground Sound Sources"
        End Select

        _mnu.MenuItems.Add(New MenuItem("Add Source", AddressOf AddSource))

        ' Children go into the panel in the filtered collection's order, and SourceConnectionsCtrl
        ' later indexes connections by this panel order.
        Dim SoundLibrarySources As SoundSources = _sources.SourcesByClass(_sourceType)
        Dim SSC As SoundSourceCtrl
        For n As Integer = 0 To SoundLibrarySources.Count - 1
            SSC = New SoundSourceCtrl(SoundLibrarySources(n), AddressOf SourceDeleted, AddressOf SourceChanged)
            SSC.LocationChangedDelegate = AddressOf SourceLocChanged
            SSC.PlayAloneDelegate = AddressOf PlayAloneInvoke
            panSources.Controls.Add(SSC)
        Next
        PositionControls()

    End Sub

    Public Delegate Sub SourcesChanged(ByVal sender As SoundSourcesCtrl)
    Private _sourcesChanged As SourcesChanged
    Public WriteOnly Property SourcesChangedDel() As SourcesChanged
        Set(ByVal Value As SourcesChanged)
            _sourcesChanged = Value
        End Set
    End Property

    Public Delegate Sub SourceLocsChanged(ByVal sender As SoundSourcesCtrl)
    Private _sourceLocsChanged As SourceLocsChanged
    Public WriteOnly Property SourceLocsChangedDel() As SourceLocsChanged
        Set(ByVal Value As SourceLocsChanged)
            _sourceLocsChanged = Value
        End Set
    End Property

    Public Delegate Sub PlayAlone(ByVal sender As SoundSourceCtrl, ByVal Start As Boolean)
    Private _playAloneDelegate As PlayAlone
    Public WriteOnly Property PlayAloneDel() As PlayAlone
        Set(ByVal Value As PlayAlone)
            _playAloneDelegate = Value
        End Set
    End Property

    Private Sub SoundSourcesCtrl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        PositionControls()
    End Sub

    ''' <summary>
    ''' Stacks children in panel order. With the 5-pixel gap and children 40 pixels high, their tops
    ''' come out at 5, 50, 95 and so on, and each width leaves 20 pixels free at the panel's right.
    ''' Every child is cast to SoundSourceCtrl.
    ''' </summary>
    Private Sub PositionControls()
        Dim SSC As SoundSourceCtrl
        For n As Integer = 0 To panSources.Controls.Count - 1
            SSC = CType(panSources.Controls(n), SoundSourceCtrl)
            SSC.Left = 0
            SSC.Width = panSources.Width - 20
            SSC.Top = CInt(_ctrlSpace + n * (SSC.Height + _ctrlSpace))
            SSC.SetImage()
        Next
    End Sub

    Private Sub SoundSourcesCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.DrawRectangle(_penRect, DisplayRectangle)
    End Sub

    Private Sub lblName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.Click
        _mnu.Show(lblName, New Point(lblName.Width, lblName.Top))
    End Sub

    ''' <summary>
    ''' The source is only added on OK, and its control is built from the collection's last item.
    ''' Re-stacking, the change notice and the Dirty flag happen on cancel too.
    ''' </summary>
    Private Sub AddSource(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Source As New SoundSource
        Dim DlgSource As New frmAddEditSource(Source, _sourceType, False)
        DlgSource.ShowDialog()
        If DlgSource.DialogResult = Windows.Forms.DialogResult.OK Then
            _sources.Add(DlgSource.Source)
            Dim SSC As New SoundSourceCtrl(_sources(_sources.Count - 1), AddressOf SourceDeleted, AddressOf SourceChanged)
            SSC.LocationChangedDelegate = AddressOf SourceLocChanged
            SSC.PlayAloneDelegate = AddressOf PlayAloneInvoke
            SSC.PlayAloneDelegate = AddressOf PlayAloneInvoke
            panSources.Controls.Add(SSC)
        End If
        DlgSource.Dispose()
        PositionControls()
        If _sourcesChanged IsNot Nothing Then _sourcesChanged(Me)
        _sources.Dirty = True
    End Sub

    Private Sub SourceDeleted(ByVal sender As SoundSourceCtrl)
        _sources.RemoveHandle(sender.Source.Handle)
        ' Stops location changes made during the removal from reaching the owner; the re-stacking
        ' below still reports the moves of the remaining children.
        _ignoreLocsChanged = True
        panSources.Controls.Remove(sender)
        _ignoreLocsChanged = False
        If _sourcesChanged IsNot Nothing Then _sourcesChanged(Me)
        PositionControls()
        _sources.Dirty = True
    End Sub

    Private Sub SourceLocChanged(ByVal sender As SoundSourceCtrl)
        If _sourceLocsChanged Is Nothing Then Return
        If _ignoreLocsChanged Then Return
        _sourceLocsChanged(Me)
    End Sub

    Private Sub SourceChanged(ByVal sender As SoundSourceCtrl)
        If _sourcesChanged IsNot Nothing Then _sourcesChanged(Me)
        _sources.Dirty = True
    End Sub

    ''' <summary>
    ''' Called without a check, so PlayAloneDel must be set before any child asks to play alone.
    ''' </summary>
    Private Sub PlayAloneInvoke(ByVal sender As SoundSourceCtrl, ByVal Start As Boolean)
        _playAloneDelegate(sender, Start)
    End Sub

    Public ReadOnly Property SourceType() As SoundClass
        Get
            Return _sourceType
        End Get
    End Property

    Public ReadOnly Property SourceControls() As System.Windows.Forms.Control.ControlCollection
        Get
            Return panSources.Controls
        End Get
    End Property

    Private _ignoreLocsChanged As Boolean = False

End Class
