' Models sound sources for playback: each SoundSource wraps one recorded file and plays it through
' a WAVSource. The WAVSource's gain is derived from the requested A-weighted level. The audio is
' fanned out through a Splitter to the inputs of the SoundPaths whose handles the source stores.
' Handles are kept so a source can be stored and later reconnected by ConnectPaths, which must run
' before muting or path removal have any audio effect. SoundSources holds the project's sources,
' assigns their handles and combines their spectra into one LAeq or LAmax spectrum. SourceFile
' describes a library recording with its measured spectra, and SourceFileLibrary checks files
' before adding them.
Option Strict Off
Option Explicit On
Imports GALVENIA.Audio
Imports GALVENIA.Spectrum

<Serializable()> Public Class SoundSource

#Region " ** Private properties **"

    Private _sourceFile As SourceFile
    ''' <summary>
    ''' -1 means no handle has been given yet; SoundSources.Add replaces it with the next free
    ''' number.
    ''' </summary>
    Private _handle As Integer = -1
    Private _wav As WAVSource
    Private _split As Splitter
    ''' <summary>
    ''' Handles of the sound paths this source feeds; they outlive DisconnectPaths, and ConnectPaths
    ''' resolves them to live SoundPath objects.
    ''' </summary>
    Private _soundPathHandles As New PathHandles
    ''' <summary>
    ''' Live path objects matched by ConnectPaths, used to notify and unhook them; DisconnectPaths
    ''' empties it while the handles stay.
    ''' </summary>
    Private _connectedPaths As New SoundPaths
    Private _initialised As Boolean = False
    ''' <summary>
    ''' Difference in dB between the requested level and the file's recorded level, set by SetGain
    ''' and added to the file spectra for display.
    ''' </summary>
    Private _specCorrection As Single
    Private _displayName As String = "New Sound Source"
    Private _location As SourceLocation = SourceLocation.PointInRoom
    ''' <summary>
    ''' Requested A-weighted level in dB; the value -999 tells SetGain to adopt the recording's own
    ''' level instead.
    ''' </summary>
    Private _splA As Single = 50
    Private _muted As Boolean = False
    ''' <summary>
    ''' _muted is the user mute and _mutedTemp the play-alone mute; each setter refuses to change
    ''' while the other flag is set, so the properties never make both true.
    ''' </summary>
    Private _mutedTemp As Boolean = False

#End Region

#Region " ** Delegate stuff **"

    ''' <summary>
    ''' CallStop is handed to every new WAVSource, so the owner hears about a stop through this
    ''' delegate without holding the WAVSource.
    ''' </summary>
    Private _stop As [Stop]
    <Xml.Serialization.XmlIgnore()> Public WriteOnly Property StopDelegate() As [Stop]
        Set(ByVal Value As [Stop])
            _stop = Value
        End Set
    End Property
    Private Sub CallStop()
        If _stop IsNot Nothing Then _stop()
    End Sub

#End Region

#Region " ** Events/Methods **"

    ''' <summary>
    ''' Per-buffer levels from the WAVSource arrive through CallBufferDone; SoundSourceCtrl sets
    ''' this to drive its level meter.
    ''' </summary>
    Private _bufferDoneDel As AudioPlayer_NAudio.BufferDone
    <Xml.Serialization.XmlIgnore()> Public WriteOnly Property BufferDoneDel() As AudioPlayer_NAudio.BufferDone
        Set(ByVal Value As AudioPlayer_NAudio.BufferDone)
            _bufferDoneDel = Value
        End Set
    End Property
    Private Sub CallBufferDone(ByVal Level As Single)
        If _bufferDoneDel IsNot Nothing Then _bufferDoneDel(Level)
    End Sub

#End Region

#Region " ** Public properties **"

    Public Property SourceFile() As SourceFile
        Get
            Return _sourceFile
        End Get
        Set(ByVal value As SourceFile)
            ' Nothing is ignored, leaving the current file and player in place.
            If value Is Nothing Then Return
            _sourceFile = value
            ' A new WAVSource is created for every assigned file, so both callbacks must be wired
            ' to it again.
            _wav = New WAVSource(_sourceFile.FullFileName, True)
            _wav.StoppedDelegate = AddressOf CallStop
            _wav.BufferDoneDel = AddressOf CallBufferDone
            ' Gain is only applied when the player opened; if the source is already connected, the
            ' new player is handed to the existing splitter.
            If _wav.Initialised Then
                _initialised = True
                SetGain()
                If _split IsNot Nothing Then _split.AddSender(_wav)
            Else
                _initialised = False
            End If
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal value As String)
            _displayName = value
        End Set
    End Property
    Public Property Handle() As Integer
        Get
            Return _handle
        End Get
        Set(ByVal Value As Integer)
            _handle = Value
        End Set
    End Property
    Public Property Location() As SourceLocation
        Get
            Return _location
        End Get
        Set(ByVal value As SourceLocation)
            _location = value
            ' Location changes the 6 dB external correction, so gain is recomputed; SetGain
            ' returns early until a file is assigned.
            SetGain()
        End Set
    End Property

    Public Property SPLA() As Single
        Get
            Return _splA
        End Get
        Set(ByVal value As Single)
            _splA = value
            SetGain()
        End Set
    End Property

    Public Property SoundPathHandles() As PathHandles
        Get
            Return _soundPathHandles
        End Get
        Set(ByVal Value As PathHandles)
            _soundPathHandles = Value
        End Set
    End Property

    Public ReadOnly Property Initialised() As Boolean
        Get
            Return _initialised
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property Outputs() As Splitter
        Get
            Return _split
        End Get
    End Property
    <Xml.Serialization.XmlIgnore()> Public Property Muted() As Boolean
        Get
            Return _muted
        End Get
        Set(ByVal Value As Boolean)
            ' Ignored while play-alone holds a temporary mute; with no splitter yet only the flag
            ' is stored, and ConnectPaths applies it later.
            If _mutedTemp Then Return
            _muted = Value
            If _split Is Nothing Then Return
            For i As Integer = 0 To _split.ReceiverCount - 1
                _split.MuteReceiver(i) = _muted
            Next
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property MutedTemp() As Boolean
        Get
            Return _mutedTemp
        End Get
        Set(ByVal Value As Boolean)
            ' Mirror of Muted: ignored while the source is user-muted.
            If _muted Then Return
            _mutedTemp = Value
            If _split Is Nothing Then Return
            For i As Integer = 0 To _split.ReceiverCount - 1
                _split.MuteReceiver(i) = _mutedTemp
            Next
        End Set
    End Property

    Public Function LevelText() As String
        ' Background sources are labelled LAeq and others LAmax, e.g. a background source at 52.3
        ' gives "LAeq 52.3"; a SourceFile must be assigned.
        Return IIf(_sourceFile.SoundClass = SoundClass.Background, "LAeq ", "LAmax ") & Format(_splA, "#.0")
    End Function

    Public Sub ConnectPaths(ByVal Paths As SoundPaths)
        'Get the pointers to the sound path inputs and connect this source
        If _soundPathHandles.Count = 0 Then Return
        Dim collInputs(_soundPathHandles.Count - 1) As IAudioReceiver
        For i As Integer = 0 To _soundPathHandles.Count - 1
            For j As Integer = 0 To Paths.Count - 1
                If Paths(j).Handle = _soundPathHandles(i) Then

                    'Add to notify list
                    _connectedPaths.Add(Paths(j))

                    'Add to receiver list
                    collInputs(i) = Paths(j).Inputs
                End If
            Next j
            If collInputs(i) Is Nothing Then
                MessageBox.ShowBox("Unable to find sound path handle" & Str(_soundPathHandles(i)), System.Windows.Forms.MessageBoxButtons.OK)
                Return
            End If
        Next i

        'Create a splitter
        _split = New Splitter(collInputs)
        'Add the input to the splitter
        _split.AddSender(_wav)

        ' Assigning the stored flags again pushes them onto the new splitter's receivers; because
        ' each setter ignores the call while the other flag is set, only a true flag gets applied,
        ' and two false flags unmute all receivers.
        Muted = _muted
        MutedTemp = _mutedTemp

        'Notify paths
        For i As Integer = 0 To _connectedPaths.Count - 1
            ' Paths are told about this source only after its splitter exists.
            _connectedPaths(i).AddSource(Me)
        Next
    End Sub
    ''' <summary>
    ''' Location decides which path type fits. Adjacent-room and external sources need partition
    ''' paths, point sources need distance paths and diffuse sources need diffuse paths. A path
    ''' whose handle is already stored is refused.
    ''' </summary>
    Public Function CanConnectPath(ByVal Path As SoundPath) As Boolean
        'Is correct path type?
        Select Case _location
            Case SourceLocation.AdjacentRoom, SourceLocation.External
                If Path.PathType <> PathType.Partition Then Return False
            Case SourceLocation.PointInRoom
                If Path.PathType <> PathType.Distance Then Return False
            Case SourceLocation.DiffuseInRoom
                If Path.PathType <> PathType.DiffuseInRoom Then Return False
        End Select

        'Already connected?
        For i As Integer = 0 To _soundPathHandles.Count - 1
            If _soundPathHandles(i) = Path.Handle Then Return False
        Next

        'OK to connect
        Return True
    End Function

    Public Sub DisconnectPaths()
        If _split Is Nothing Then Return

        Dim dst As SoundPath
        ' Walks backwards because entries are removed as it goes; only live links are undone, the
        ' handles stay so ConnectPaths can rebuild them, and the splitter object is kept.
        For i As Integer = _connectedPaths.Count - 1 To 0 Step -1
            dst = _connectedPaths(i)
            _split.RemoveReceiver(dst.Inputs)
            dst.RemoveSource(Me)
            _connectedPaths.Remove(dst)
        Next i

    End Sub

    Public Sub RemovePath(ByVal Path As SoundPath)
        If _split Is Nothing Then Return

        ' Playback is stopped around the change and restarted only if it was running before.
        Dim Started As Boolean = Audio.Player.Playing
        If Started Then Audio.Player.Stop()

        'Remove the path from this and this from the path
        _split.RemoveReceiver(Path.Inputs)
        Path.RemoveSource(Me)
        ' Unlike DisconnectPaths, the handle is dropped too, so this path will not be reconnected
        ' later.
        _soundPathHandles.Remove(Path.Handle)
        _connectedPaths.Remove(Path)

        If Started Then Audio.Player.Play()
    End Sub

    Public Sub SetGain()
        If _sourceFile Is Nothing Then Return
        'Add 6dB if sound is external
        Dim ExtCorr As Single = IIf(_location = SourceLocation.External, 6, 0)

        'Correction for level setting fader
        Dim LevelFaderCorr As Single = 2 * Settings.FSDCal - Settings.FSDPlay

        Dim FileSPL As Single
        ' Background files are matched on their A-weighted Leq and foreground files on their
        ' A-weighted LMax; any other class leaves FileSPL at 0.
        Select Case _sourceFile.SoundClass
            Case SoundClass.Background : FileSPL = _sourceFile.Leq.Awt.Level
            Case SoundClass.Foreground : FileSPL = _sourceFile.LMax.Awt.Level
        End Select

        ' With -999, playback keeps the recording's own level plus only the external 6 dB, and
        ' SPLA is filled in as recorded level plus fader term. Otherwise gain = SPLA − FileSPL −
        ' fader term + external correction, e.g. SPLA 70, FileSPL 60, fader 90, external: 70 − 60
        ' − 90 + 6 = −74 dB.
        If _splA = -999 Then
            'Class initialising; use recorded level
            _wav.GaindB = ExtCorr
            _splA = FileSPL + LevelFaderCorr
        Else
            _wav.GaindB = _splA - FileSPL - LevelFaderCorr + ExtCorr
        End If

        'Save spectrum correction for displaying Leq spectrum
        _specCorrection = _splA - FileSPL
    End Sub

    Public ReadOnly Property SpectrumOut() As CPBSpectrum
        Get
            ' Or evaluates both tests; Nothing is returned until both a file and a player exist.
            If _sourceFile Is Nothing Or _wav Is Nothing Then Return Nothing
            Return SpecMath.AdddB(_sourceFile.Leq, _specCorrection)
        End Get
    End Property

    Public ReadOnly Property SpectrumOutLmax() As CPBSpectrum
        Get
            If _sourceFile Is Nothing Or _wav Is Nothing Then Return Nothing
            Return SpecMath.AdddB(_sourceFile.LMax, _specCorrection)
        End Get
    End Property

    Public Delegate Sub [Stop]()

#End Region

    Public Function Clone() As SoundSource
        Dim src As New SoundSource
        ' SourceFile is set first so the Location and SPLA setters that follow find a file and
        ' compute gain; the copy opens its own WAVSource, while handle, splitter, connected paths,
        ' delegates and mute flags are not copied.
        src.SourceFile = _sourceFile.Clone
        src.Location = _location
        src.DisplayName = _displayName
        src.SPLA = _splA

        'We only have a few things we can put in, most of the settings are 
        'set later when add the source to the porject
        src.SoundPathHandles = _soundPathHandles.Clone
        Return src
    End Function

    Public Sub SetFrom(ByVal Source As SoundSource)

        ' Processes pending window messages before the file may be reopened.
        Application.DoEvents()

        'Set our parameters to another source's
        If _sourceFile Is Nothing Then
            Me.SourceFile = Source.SourceFile.Clone()
        Else
            ' The file, and with it the WAVSource, is only replaced when the full path differs, so
            ' edits to level or location keep the current player.
            If _sourceFile.FullFileName <> Source.SourceFile.FullFileName Then
                Me.SourceFile = Source.SourceFile.Clone()
            End If
        End If
        ' Fields are set directly rather than through the properties so SetGain runs once after
        ' both are updated; path handles, links and mute state are left unchanged.
        _location = Source.Location
        _splA = Source.SPLA
        SetGain()

        _displayName = Source.DisplayName
    End Sub

End Class

''' <summary>
''' Integer list of sound path handles backed by an ArrayList, which XML serialisation reads and
''' writes through the Handles property.
''' </summary>
<Serializable()> Public Class PathHandles
#Region " ** Private variables **"
    Private _handles As New ArrayList
#End Region

#Region " ** Properties, events, methods **"
    Public ReadOnly Property Count() As Integer
        Get
            Return _handles.Count
        End Get
    End Property

    Public Sub Add(ByVal Handle As Integer)
        _handles.Add(Handle)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Integer
        Get
            ' Out-of-range indexes return 0 rather than throwing.
            If Index < 0 Or Index >= Me.Count Then Return 0
            Return CInt(_handles(Index))
        End Get
    End Property
    Public Sub Remove(ByVal Handle As Integer)
        ' Removes every occurrence of Handle, walking backwards so RemoveAt does not shift entries
        ' not yet visited.
        For i As Integer = _handles.Count - 1 To 0 Step -1
            If Item(i) = Handle Then _handles.RemoveAt(i)
        Next
    End Sub

    Public Function Clone() As PathHandles
        Dim clonedPaths As New PathHandles
        ' The list itself is copied, so adding or removing handles on the clone leaves this one
        ' unchanged.
        clonedPaths.Handles = CType(_handles.Clone, ArrayList)

        Return clonedPaths
    End Function

    ''' <summary>
    ''' The XmlElement type lets the serializer write the untyped ArrayList as a sequence of
    ''' integers.
    ''' </summary>
    <Xml.Serialization.XmlElement(type:=GetType(Integer))> Public Property [Handles]() As ArrayList
        Get
            Return _handles
        End Get
        Set(ByVal Value As ArrayList)
            _handles = Value
        End Set
    End Property
#End Region
End Class

''' <summary>
''' The project's sources; Sources exposes the list for XML serialisation.
''' </summary>
<Serializable()> Public Class SoundSources

#Region " ** Private properties **"

    Private _sources As New ArrayList
    Private _dirty As Boolean

#End Region

#Region " ** Public properties **"

    Public ReadOnly Property Count() As Integer
        Get
            Return _sources.Count
        End Get
    End Property
    Public Sub Add(ByVal Source As SoundSource)
        ' Only unassigned sources (-1) get a new handle; existing handles are kept as they are.
        If Source.Handle = -1 Then Source.Handle = NextHandle()
        _sources.Add(Source)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As SoundSource
        Get
            ' Out-of-range indexes return Nothing.
            If Index < 0 Or Index >= Me.Count Then Return Nothing
            Return CType(_sources(Index), SoundSource)
        End Get
    End Property
    Public Sub Remove(ByVal Source As SoundSource)
        For i As Integer = Me.Count - 1 To 0 Step -1
            If Item(i) Is Source Then _sources.RemoveAt(i)
        Next
    End Sub
    Public Sub RemoveHandle(ByVal Handle As Integer)
        For i As Integer = Me.Count - 1 To 0 Step -1
            ' Removes every source carrying that handle.
            If Item(i).Handle = Handle Then _sources.RemoveAt(i)
        Next
    End Sub
    Public Function ActiveSources() As SoundSources
        'Get a list of sources that are active
        Dim ssOut As New SoundSources
        Dim Src As SoundSource
        For i As Integer = 0 To Me.Count - 1
            Src = Item(i)
            ' Active means neither user-muted nor held by a play-alone mute; the result shares the
            ' same SoundSource objects.
            If Not (Src.Muted Or Src.MutedTemp) Then ssOut.Add(Src)
        Next i
        Return ssOut
    End Function
    Public ReadOnly Property SpecOut(ByVal MustBeLeq As Boolean) As CPBSpectrum
        Get
            'Joins all the spectra together

            'Make a list of the sources
            Dim coll As SoundSources = ActiveSources()
            ' Nothing when there are no sources or all of them are muted.
            If coll.Count = 0 Then Return Nothing

            ' A lone active foreground source is reported as its LAmax spectrum unless MustBeLeq
            ' is set; any other mix combines the Leq spectra with SpecMath.LogAdd and is labelled
            ' LAeq.
            Dim CPB() As CPBSpectrum
            'Check to see if there is a single foreground source which we can output as an LMax
            If coll.Count = 1 And coll(0).SourceFile.SoundClass = SoundClass.Foreground And Not MustBeLeq Then
                'Add the spectra together
                Dim specLMax As CPBSpectrum = SpecWithExternalCorr(coll(0), True)
                specLMax.Description = "LAmax"
                Return specLMax
            Else
                'Make a list of individual Leq spectra
                ReDim CPB(coll.Count - 1)
                For i As Integer = 0 To coll.Count - 1
                    CPB(i) = SpecWithExternalCorr(coll(i), False)
                Next i

                Dim specLeq As CPBSpectrum = SpecMath.LogAdd(CPB)
                specLeq.Description = "LAeq"
                Return specLeq
            End If

        End Get
    End Property
    Private Function SpecWithExternalCorr(ByVal SS As SoundSource, ByVal Max As Boolean) As CPBSpectrum
        Dim Spec As CPBSpectrum
        If Max Then
            Spec = SS.SpectrumOutLmax
        Else
            Spec = SS.SpectrumOut
        End If
        ' Adds the same 6 dB that SetGain applies to playback of external sources, because
        ' SpectrumOut and SpectrumOutLmax leave it out.
        If SS.Location = SourceLocation.External Then
            Return SpecMath.AdddB(Spec, 6)
        Else
            Return Spec
        End If
    End Function
    Public Sub ConnectPaths(ByVal Paths As SoundPaths)
        For i As Integer = 0 To Me.Count - 1
            ' Each source resolves its own handles; one with an unknown handle reports it and
            ' stays unconnected while the loop continues with the rest.
            Item(i).ConnectPaths(Paths)
        Next i
    End Sub
    Public Sub DisconnectPaths()
        For i As Integer = 0 To Me.Count - 1
            Item(i).DisconnectPaths()
        Next i
    End Sub
    Public Function SourcesByClass(ByVal SC As SoundClass) As SoundSources
        'Get a list of sources by class
        Dim ssOut As New SoundSources
        Dim Src As SoundSource
        For i As Integer = 0 To Me.Count - 1
            Src = Item(i)
            ' Every source must have a SourceFile here.
            If Src.SourceFile.SoundClass = SC Then ssOut.Add(Src)
        Next i
        Return ssOut
    End Function

    ''' <summary>
    ''' Replaces all sources of class SC with those in Sources, appended at the end; they keep their
    ''' current handles because _sources.Add bypasses Add and NextHandle.
    ''' </summary>
    Public Sub SetSourcesByClass(ByVal Sources As SoundSources, ByVal SC As SoundClass)
        'Clear any sources having the stated class
        For i As Integer = Me.Count - 1 To 0 Step -1
            If Item(i).SourceFile.SoundClass = SC Then _sources.RemoveAt(i)
        Next
        For i As Integer = 0 To Sources.Count - 1
            _sources.Add(Sources(i))
        Next
    End Sub

    Private Function NextHandle() As Integer
        ' E.g. handles 1, 4 and 2 give 5, and an empty list gives 1; freed numbers below the
        ' maximum are not reused.
        If _sources.Count = 0 Then Return 1

        'Get the next available handle
        Dim MaxHandle As Integer = 0
        Dim hdl As Integer
        For i As Integer = 0 To _sources.Count - 1
            hdl = Item(i).Handle
            If hdl > MaxHandle Then MaxHandle = hdl
        Next i
        Return MaxHandle + 1
    End Function

    <Xml.Serialization.XmlIgnore()> Public Property Dirty() As Boolean
        Get
            Return _dirty
        End Get
        Set(ByVal Value As Boolean)
            _dirty = Value
        End Set
    End Property

    ''' <summary>
    ''' The XmlElement type lets the serializer write the untyped ArrayList as a sequence of
    ''' SoundSource elements.
    ''' </summary>
    <Xml.Serialization.XmlElement(type:=GetType(SoundSource))> Public Property Sources() As ArrayList
        Get
            Return _sources
        End Get
        Set(ByVal Value As ArrayList)
            _sources = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Library entry for one audio file: its location, its class, and the Leq, LMax and Lmin spectra
''' measured when it was added.
''' </summary>
<Serializable()>
Public Class SourceFile
    Inherits LibraryItem

    Private _folder As String = "", _fileName As String = ""
    Private _soundClass As SoundClass
    Private _leq, _lmax, _lmin As New GALVENIA.Spectrum.CPBSpectrum

    Public Property Folder() As String
        Get
            Return _folder
        End Get
        Set(ByVal Value As String)
            _folder = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal Value As String)
            _fileName = Value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Public ReadOnly Property FullFileName() As String
        Get
            ' An empty folder means the default audio folder, prefixed as is with no separator
            ' added, so the path follows that setting; any other folder gets a trailing backslash
            ' before the file name if it lacks one.
            If _folder = "" Then
                Return Settings.DefaultAudioFilesFolder & _fileName
            End If
            Dim f As String = _folder
            If Mid(f, Len(f), 1) <> "\" Then f = f & "\"
            Return f & _fileName
        End Get
    End Property

    Public Property SoundClass() As SoundClass
        Get
            Return _soundClass
        End Get
        Set(ByVal Value As SoundClass)
            _soundClass = Value
        End Set
    End Property

    Public Property Leq() As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _leq
        End Get
        Set(ByVal Value As GALVENIA.Spectrum.CPBSpectrum)
            _leq = Value
        End Set
    End Property

    Public Property LMax() As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _lmax
        End Get
        Set(ByVal Value As GALVENIA.Spectrum.CPBSpectrum)
            _lmax = Value
        End Set
    End Property

    Public Property Lmin() As GALVENIA.Spectrum.CPBSpectrum
        Get
            Return _lmin
        End Get
        Set(ByVal Value As GALVENIA.Spectrum.CPBSpectrum)
            _lmin = Value
        End Set
    End Property

    ''' <summary>
    ''' Spectra are cloned so changes to a copy's spectra leave this item's untouched.
    ''' </summary>
    Public Function Clone() As SourceFile
        Dim S As New SourceFile

        S.Folder = _folder
        S.FileName = _fileName
        S.DisplayName = DisplayName
        S.LibraryGroup = LibraryGroup
        S.SoundClass = _soundClass
        S.Leq = _leq.Clone
        S.LMax = _lmax.Clone
        S.Lmin = _lmin.Clone

        Return S
    End Function
End Class

Public Class SourceFileLibrary
    Inherits Library

    Public Sub New()
        MyBase.New("Source Files", LibraryItemType.SourceFile)
    End Sub

    Public Sub AddSourceFile(ByVal GroupName As String, ByVal FullFileName As String, ByVal DisplayName As String, ByVal SoundClass As SoundClass)
        Dim FInfo As New System.IO.FileInfo(FullFileName)
        ' Missing files show a message, and files failing FileChecker.Check against the standard
        ' rate and channel count return without being added.
        If Not FInfo.Exists Then
            MessageBox.ShowBox("File " & FullFileName & " does not exist", MessageBoxButtons.OK)
            Return
        End If
        Dim FC As New FileChecker
        Dim ok As Boolean = FC.Check(FullFileName, Settings.StdRate, Settings.StdChannels)
        If Not ok Then Return

        Dim S As New SourceFile
        ' Files in the default folder are stored with an empty Folder so FullFileName builds their
        ' path from Settings.
        If FInfo.DirectoryName = Settings.DefaultAudioFilesFolder Then
            S.Folder = ""
        Else
            S.Folder = FInfo.DirectoryName
        End If
        S.FileName = FInfo.Name
        S.DisplayName = DisplayName
        S.SoundClass = SoundClass
        S.Leq = FC.LeqSpec
        S.LMax = FC.LmaxSpec
        S.Lmin = FC.LminSpec

        AddItem(GroupName, S)
    End Sub

    ''' <summary>
    ''' Builds new groups with the same names holding only items of SourceType, and leaves out
    ''' groups that end up empty.
    ''' </summary>
    Public Function GroupsByType(ByVal SourceType As SoundClass) As LibraryGroups

        Dim GroupsCopy As New LibraryGroups
        For n1 As Integer = 0 To Groups.Count - 1
            Dim LG1 As LibraryGroup = Groups(n1)
            Dim LG As New LibraryGroup
            LG.Name = LG1.Name
            For n2 As Integer = 0 To LG1.Items.Count - 1
                ' Every item in the library is cast to SourceFile, so any other item type throws
                ' here.
                If CType(LG1.Items(n2), SourceFile).SoundClass = SourceType Then
                    LG.Add(LG1(n2))
                End If
            Next
            If LG.Items.Count > 0 Then GroupsCopy.Add(LG)
        Next
        Return GroupsCopy

    End Function

End Class
