Imports GALVENIA.Spectrum

''' <summary>
''' One way for sound to reach the room: through a partition, from a point at a distance, or
''' diffuse in the room. The connected sources' splitters feed Inputs; the path applies its loss
''' (the partition's transmission loss, 20 log10 of the distance in metres, or none) and Outputs
''' hands the result to the room's reverberator, and to its direct mixer when IncludeDirect.
''' </summary>
<Serializable()> Public Class SoundPath

    Private _handle As Integer = -1
    Private _displayName As String = ""
    Private _pathType As PathType = PathType.Distance
    Private _partitionType As PartitionType
    Private _distance As Single = 1
    Private _length As Single = 3
    Private _height As Single = 2.5
    Private _includeDirect As Boolean = True
    Private _sources As New SoundSources
    Private _inputs As New Mixer
    Private _outputs As Splitter
    Private _room As Room
    Private _bufferDoneDel As AudioPlayer_NAudio.BufferDone

    Public Property Handle() As Integer
        Get
            Return _handle
        End Get
        Set(ByVal Value As Integer)
            _handle = Value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal Value As String)
            _displayName = Value
        End Set
    End Property

    Public Property PathType() As PathType
        Get
            Return _pathType
        End Get
        Set(ByVal Value As PathType)
            _pathType = Value
        End Set
    End Property

    Public Property PartitionType() As PartitionType
        Get
            Return _partitionType
        End Get
        Set(ByVal Value As PartitionType)
            _partitionType = Value
        End Set
    End Property

    Public Property Distance() As Single
        Get
            Return _distance
        End Get
        Set(ByVal Value As Single)
            _distance = Value
        End Set
    End Property

    Public Property Length() As Single
        Get
            Return _length
        End Get
        Set(ByVal Value As Single)
            _length = Value
        End Set
    End Property

    Public Property Height() As Single
        Get
            Return _height
        End Get
        Set(ByVal Value As Single)
            _height = Value
        End Set
    End Property

    Public Property IncludeDirect() As Boolean
        Get
            Return _includeDirect
        End Get
        Set(ByVal Value As Boolean)
            _includeDirect = Value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property Inputs() As IAudioReceiver
        Get
            Return _inputs
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property Outputs() As Splitter
        Get
            Return _outputs
        End Get
    End Property

    ''' <summary>
    ''' Called with the peak of each buffer the room's reverberator takes from this path.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public WriteOnly Property BufferDoneDel() As AudioPlayer_NAudio.BufferDone
        Set(ByVal Value As AudioPlayer_NAudio.BufferDone)
            _bufferDoneDel = Value
            If _outputs IsNot Nothing Then _outputs(_room.Reverberator) = Value
        End Set
    End Property

    Public Sub AddSource(ByVal Source As SoundSource)
        _sources.Add(Source)
        _inputs.AddSender(Source.Outputs)
    End Sub

    Public Sub RemoveSource(ByVal Source As SoundSource)
        _sources.Remove(Source)
        _inputs.RemoveSender(Source.Outputs)
    End Sub

    Public Function NSources() As Integer
        Return _sources.Count
    End Function

    ''' <summary>
    ''' Builds the chain from Inputs through the loss to Outputs and joins the room. A path with no
    ''' source has nothing to play and stays out of the room.
    ''' </summary>
    Public Sub ConnectRoom(ByVal Room As Room)
        If _sources.Count = 0 Then Exit Sub
        _room = Room
        If _includeDirect Then
            _outputs = New Splitter(New IAudioReceiver() {Room.Reverberator, Room.Direct})
        Else
            _outputs = New Splitter(New IAudioReceiver() {Room.Reverberator})
        End If
        _outputs(Room.Reverberator) = _bufferDoneDel
        Dim loss As IAudioReceiver
        If _pathType = PathType.Partition Then
            loss = New TLFilter(_partitionType.TLSpec)
        Else
            loss = New Amplifier(-DistanceLoss())
        End If
        loss.AddSender(_inputs)
        _outputs.AddSender(CType(loss, IAudioSender))
        Room.AddPath(Me)
    End Sub

    Public Sub DisconnectRoom()
        If _room Is Nothing Then Exit Sub
        _room.RemovePath(Me)
        _room = Nothing
    End Sub

    Private Function DistanceLoss() As Single
        If _pathType = PathType.Distance Then Return CSng(20 * Math.Log10(_distance))
        Return 0
    End Function

    ''' <summary>
    ''' The loss of a partition path's filter in each band and the spectrum of its gain, for the
    ''' spectrum view; Nothing for other paths.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property Spectra() As TLFilter.SpectrumSet
        Get
            If _pathType <> PathType.Partition Or _partitionType Is Nothing Then Return Nothing
            Return New TLFilter(_partitionType.TLSpec).Spectra
        End Get
    End Property

    ''' <summary>
    ''' The connected sources' spectrum less this path's loss; Nothing with no active source.
    ''' </summary>
    Public Function SpectrumOut(ByVal MustBeLeq As Boolean) As CPBSpectrum
        Dim spec As CPBSpectrum = _sources.SpecOut(MustBeLeq)
        If spec Is Nothing Then Return Nothing
        Dim result As CPBSpectrum = SpecMath.AdddB(spec, -DistanceLoss())
        If _pathType = PathType.Partition Then
            ' The filter's gain in dB, 400 points from 0 Hz to half the rate, read at each band.
            Dim gain() As Single = Spectra.Gain
            Dim levels() As SpecValue = result.Levels
            Dim freqs() As Single = result.Frequencies
            For i As Integer = 0 To freqs.Length - 1
                If levels(i).Status = SpecStatus.Status_OK Then
                    Dim k As Integer = Math.Min(gain.Length - 1, CInt(freqs(i) / (StdRate / 2) * (gain.Length - 1)))
                    result.SetLevel(levels(i).Level + gain(k), freqs(i))
                End If
            Next
        End If
        result.Description = spec.Description
        Return result
    End Function

    Public Function LevelText() As String
        Dim spec As CPBSpectrum = SpectrumOut(False)
        If spec Is Nothing Then Return ""
        Return spec.Description & " " & Format(spec.Awt.Level, "#.0") & " dBA"
    End Function

    ''' <summary>
    ''' A copy of the saved values, for editing; sources and the audio chain are not copied.
    ''' </summary>
    Public Function Clone() As SoundPath
        Dim P As New SoundPath
        P.SetFrom(Me)
        P.Handle = _handle
        Return P
    End Function

    ''' <summary>
    ''' Takes the saved values of another path. A path joined to the room is rebuilt with them.
    ''' </summary>
    Public Sub SetFrom(ByVal Path As SoundPath)
        _displayName = Path.DisplayName
        _pathType = Path.PathType
        _partitionType = Path.PartitionType
        _distance = Path.Distance
        _length = Path.Length
        _height = Path.Height
        _includeDirect = Path.IncludeDirect
        If _room IsNot Nothing Then
            Dim Room As Room = _room
            DisconnectRoom()
            ConnectRoom(Room)
        End If
    End Sub

End Class

''' <summary>
''' The sound paths of a project. Handles are kept unique so that sources can refer to paths.
''' </summary>
<Serializable()> Public Class SoundPaths

    Private _paths As New ArrayList
    Private _dirty As Boolean

    Public ReadOnly Property Count() As Integer
        Get
            Return _paths.Count
        End Get
    End Property

    ''' <summary>
    ''' A path without a handle (-1) gets one above the highest in the list.
    ''' </summary>
    Public Sub Add(ByVal Path As SoundPath)
        If Path.Handle = -1 Then
            Dim MaxHandle As Integer = 0
            For i As Integer = 0 To Count - 1
                MaxHandle = Math.Max(MaxHandle, Item(i).Handle)
            Next
            Path.Handle = MaxHandle + 1
        End If
        _paths.Add(Path)
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As SoundPath
        Get
            If Index < 0 Or Index >= Count Then Return Nothing
            Return CType(_paths(Index), SoundPath)
        End Get
    End Property

    Public Sub Remove(ByVal Path As SoundPath)
        _paths.Remove(Path)
    End Sub

    Public Sub RemoveHandle(ByVal Handle As Integer)
        For i As Integer = Count - 1 To 0 Step -1
            If Item(i).Handle = Handle Then _paths.RemoveAt(i)
        Next
    End Sub

    Public Sub ConnectRoom(ByVal Room As Room)
        For i As Integer = 0 To Count - 1
            Item(i).ConnectRoom(Room)
        Next
    End Sub

    Public Sub DisconnectRoom()
        For i As Integer = 0 To Count - 1
            Item(i).DisconnectRoom()
        Next
    End Sub

    ''' <summary>
    ''' The energy sum of every path's output spectrum; Nothing when no path has an active source.
    ''' </summary>
    Public ReadOnly Property SpecOut(ByVal MustBeLeq As Boolean) As CPBSpectrum
        Get
            Dim specs As New List(Of CPBSpectrum)
            For i As Integer = 0 To Count - 1
                Dim spec As CPBSpectrum = Item(i).SpectrumOut(MustBeLeq)
                If spec IsNot Nothing Then specs.Add(spec)
            Next
            If specs.Count = 0 Then Return Nothing
            Return SpecMath.LogAdd(specs.ToArray())
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property Dirty() As Boolean
        Get
            Return _dirty
        End Get
        Set(ByVal Value As Boolean)
            _dirty = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement(type:=GetType(SoundPath))> Public Property Paths() As ArrayList
        Get
            Return _paths
        End Get
        Set(ByVal Value As ArrayList)
            _paths = Value
        End Set
    End Property

End Class
