' Holds the four parts of a sound project (sources, paths, room and room surfaces) plus a
' description, and is marked Serializable. Dirty and Clean gather and reset the change flags of
' those parts. Connections run in one direction: sources attach to paths, then paths attach to the
' room. NewSourceConnection rebuilds that whole chain whenever a source gains a path.
Option Strict On
<Serializable()> Public Class Project
    Private _Sources As New SoundSources
    Private _paths As New SoundPaths
    Private _room As New Room
    Private _roomSurfaces As New RoomSurfaces
    Private _description As String = ""
    Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property
    Property SoundSources() As SoundSources
        Get
            Return _Sources
        End Get
        Set(ByVal Value As SoundSources)
            _Sources = Value
        End Set
    End Property
    Property SoundPaths() As SoundPaths
        Get
            Return _paths
        End Get
        Set(ByVal Value As SoundPaths)
            _paths = Value
        End Set
    End Property
    Property Room() As Room
        Get
            Return _room
        End Get
        Set(ByVal Value As Room)
            _room = Value
        End Set
    End Property
    Property RoomSurfaces() As RoomSurfaces
        Get
            Return _roomSurfaces
        End Get
        Set(ByVal Value As RoomSurfaces)
            _roomSurfaces = Value
        End Set
    End Property

    Function Dirty() As Boolean
        ' Or, unlike OrElse, evaluates all four Dirty flags; the project counts as changed if any
        ' part is.
        Return _Sources.Dirty Or _paths.Dirty Or _room.Dirty Or _roomSurfaces.Dirty
    End Function

    Sub Clean()
        _Sources.Dirty = False
        _paths.Dirty = False
        _room.Dirty = False
        _roomSurfaces.Dirty = False
    End Sub

    Sub ConnectAllComponents()
        'Connect all components unconnected
        _Sources.ConnectPaths(_paths)
        _paths.ConnectRoom(_room)
    End Sub


    Sub ConnectPlayer()
        ' An already connected room is left alone, so the player is not connected to it a second
        ' time.
        If _room.IsConnected Then Exit Sub
        _room.ConnectPlayer()
    End Sub


    ''' <summary>
    ''' Every connection is rebuilt rather than just the new one, so the added handle is picked up
    ''' by the same ConnectPaths and ConnectRoom pass that ConnectAllComponents uses.
    ''' </summary>
    Public Sub NewSourceConnection(ByVal Path As SoundPath, ByVal Source As SoundSource)
        ' A rejected connection returns before playback or any existing connection is touched.
        If Not Source.CanConnectPath(Path) Then Exit Sub
        'If audio running, stop audio
        Dim playing As Boolean = Audio.Player.Playing
        ' Playback is stopped before the teardown and restarted at the end only if it was running
        ' when the method began.
        If playing Then Audio.Player.Stop()
        'All paths to room disconnected
        _paths.DisconnectRoom()
        'All sources to paths disconnected
        _Sources.DisconnectPaths()
        'Make new connection
        Source.SoundPathHandles.Add(Path.Handle)
        'Connect all paths
        _Sources.ConnectPaths(_paths)
        'Connect all path to room
        _paths.ConnectRoom(_room)
        'If was playing, restart
        If playing Then Audio.Player.Play()
    End Sub

End Class
