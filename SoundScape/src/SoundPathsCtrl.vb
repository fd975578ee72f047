' A panel that lists one SoundPathCtrl for each path in a SoundPaths collection, stacked
' vertically, with a name label whose menu adds new paths. Each child's deletion, move, connection
' and room-level delegates are wired to handlers here, which update the collection, redo the
' layout, set its Dirty flag and pass the event on to the owner. The owner's delegates are set
' through write-only properties after construction; most are null-checked, but ResetRoomLevelDel,
' and NewConnectionDel whenever PathsChangedDel is set, are invoked unchecked.
Imports System.Drawing

Public Class SoundPathsCtrl
    Private _paths As SoundPaths
    Private _penRect As New System.Drawing.Pen(Color.Black, 4.0F)
    ''' <summary>
    ''' Gap in pixels above the first row and between consecutive rows.
    ''' </summary>
    Private _ctrlSpace As Single = 5.0F
    Private _mnu As New ContextMenu
    Public Delegate Sub PathsChanged(ByVal sender As SoundPathsCtrl)
    Private _pathsChanged As PathsChanged
    Public Delegate Sub NewConnection(ByVal Path As SoundPath, ByVal Source As SoundSource)
    Private _newConnection As NewConnection
    Public Delegate Sub PathLocsChanged(ByVal sender As SoundPathsCtrl)
    Private _pathLocsChanged As PathLocsChanged
    Public Delegate Sub PathsChanged2(ByVal sender As SoundPathsCtrl)
    Private _pathsChanged2 As PathsChanged2
    Public Delegate Sub ResetRoomLevel(ByVal sender As SoundPathsCtrl)
    Private _resetRoomLevel As ResetRoomLevel


    Public Sub New(ByRef Paths As SoundPaths)

        ' This call is required by the Windows Form Designer
        InitializeComponent()

        _paths = Paths
        SetUp()
    End Sub

    Private Sub SetUp()
        SetDragDrop.SetCursor(Me)
        lblName.Left = panPaths.Left
        lblName.Top = 4
        lblName.BackColor = ColScheme.MainLabels
        lblName.Cursor = SetDragDrop.ActiveButtonCursor
        _mnu.MenuItems.Add(New MenuItem("Add Sound Path", AddressOf AddPath))
        ' One child per existing path, in collection order, wired the same way AddPath wires a new
        ' one.
        For i As Integer = 0 To _paths.Count - 1
            Dim PathCtrl As New SoundPathCtrl(_paths(i), AddressOf PathDeleted)
            PathCtrl.LocationChangedDelegate = AddressOf PathLocChanged
            PathCtrl.NewConnectionDelegate = AddressOf NewConnectionFromPath
            PathCtrl.ResetRoomLevelDelegate = AddressOf ResetRoomLevelHandler
            panPaths.Controls.Add(PathCtrl)
        Next i
        PositionControls()
    End Sub

    Public WriteOnly Property PathsChangedDel() As PathsChanged
        Set(ByVal Value As PathsChanged)
            _pathsChanged = Value
        End Set
    End Property

    Public WriteOnly Property NewConnectionDel() As NewConnection
        Set(ByVal Value As NewConnection)
            _newConnection = Value
        End Set
    End Property

    Public WriteOnly Property PathLocsChangedDel() As PathLocsChanged
        Set(ByVal Value As PathLocsChanged)
            _pathLocsChanged = Value
        End Set
    End Property

    Public WriteOnly Property PathsChangedDel2() As PathsChanged2
        Set(ByVal Value As PathsChanged2)
            _pathsChanged2 = Value
        End Set
    End Property

    Public WriteOnly Property ResetRoomLevelDel() As ResetRoomLevel
        Set(ByVal Value As ResetRoomLevel)
            _resetRoomLevel = Value
        End Set
    End Property


    Private Sub SoundPathsCtrl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        PositionControls()
    End Sub

    Private Sub PositionControls()
        ' Row i is placed at top = space + i * (height + space); with 30-pixel rows that gives 5,
        ' 40, 75. Each child's icon is refreshed here as well.
        For i As Integer = 0 To panPaths.Controls.Count - 1
            ' Every control in the panel is expected to be a SoundPathCtrl.
            Dim Ctrl As SoundPathCtrl = panPaths.Controls(i)
            Ctrl.Left = 0
            Ctrl.Width = panPaths.Width - 20
            Ctrl.Top = CInt(_ctrlSpace + i * (Ctrl.Height + _ctrlSpace))
            Ctrl.SetImage()
        Next i

    End Sub

    ''' <summary>
    ''' Refreshes every row's level text, then notifies the owner once.
    ''' </summary>
    Public Sub ResetLevels()
        For i As Integer = 0 To panPaths.Controls.Count - 1
            Dim pathCtrl As SoundPathCtrl = panPaths.Controls(i)
            pathCtrl.ResetLevel()
        Next i
        If _resetRoomLevel IsNot Nothing Then _resetRoomLevel.Invoke(Me)
    End Sub


    Private Sub SoundPathsCtrl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        e.Graphics.DrawRectangle(_penRect, Me.DisplayRectangle)
    End Sub

    Private Sub lblName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.Click
        _mnu.Show(lblName, New Point(lblName.Width, lblName.Top))
    End Sub

    Private Sub AddPath(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pth As New SoundPath
        ' A blank path is offered in add mode; on OK the dialog's path is appended and its control
        ' built from the last item.
        Dim frm As New frmAddEditPath(pth, False, False)
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            _paths.Add(frm.Path)
            Dim PathCtrl As New SoundPathCtrl(_paths(_paths.Count - 1), AddressOf PathDeleted)
            PathCtrl.LocationChangedDelegate = AddressOf PathLocChanged
            PathCtrl.NewConnectionDelegate = AddressOf NewConnectionFromPath
            PathCtrl.ResetRoomLevelDelegate = AddressOf ResetRoomLevelHandler
            panPaths.Controls.Add(PathCtrl)
        End If
        frm.Dispose()
        ' Layout, notifications and the Dirty flag run whether or not the dialog was accepted.
        PositionControls()
        If _pathsChanged IsNot Nothing Then _pathsChanged.Invoke(Me)
        If _pathsChanged2 IsNot Nothing Then _pathsChanged2.Invoke(Me)
        _paths.Dirty = True
    End Sub

    Private Sub PathDeleted(ByVal sender As SoundPathCtrl)
        ' The path is removed from the collection by its handle before its control leaves the
        ' panel; the relayout then closes the gap.
        _paths.RemoveHandle(sender.Path.Handle)
        panPaths.Controls.Remove(sender)
        If _pathsChanged IsNot Nothing Then _pathsChanged.Invoke(Me)
        If _pathsChanged2 IsNot Nothing Then _pathsChanged2.Invoke(Me)
        _paths.Dirty = True
        PositionControls()
    End Sub

    Private Sub PathLocChanged(ByVal sender As SoundPathCtrl)
        If _pathLocsChanged IsNot Nothing Then _pathLocsChanged.Invoke(Me)
        If _pathsChanged2 IsNot Nothing Then _pathsChanged2.Invoke(Me)
    End Sub

    Public ReadOnly Property PathControls() As Control.ControlCollection
        Get
            Return panPaths.Controls
        End Get
    End Property

    Public ReadOnly Property Paths() As SoundPaths
        Get
            Return _paths
        End Get
    End Property

    Private Sub NewConnectionFromPath(ByVal sender As SoundPathCtrl, ByVal Source As SoundSource)
        ' The connection is forwarded only when the paths-changed delegate is set.
        If _pathsChanged IsNot Nothing Then
            _newConnection.Invoke(sender.Path, Source)
            _pathsChanged.Invoke(Me)
        End If
        _paths.Dirty = True
    End Sub

    Private Sub ResetRoomLevelHandler(ByVal sender As SoundPathCtrl)
        ' Forwards a child's confirmed edit so the owner can recompute the room level.
        _resetRoomLevel.Invoke(Me)
        _paths.Dirty = True
    End Sub

End Class
