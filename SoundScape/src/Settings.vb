Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The program's settings. They live in Settings.xml beside the program, which ships with the
''' defaults; every value set is written to it at once. The audio format of every stage and the
''' default folders and library files are fixed here.
''' </summary>
Public Module Settings

    Public Const StdRate As Integer = 44100
    Public Const StdChannels As Short = 2
    Public Const StdBufferSize As Long = 4096
    ''' <summary>
    ''' Buffers each stage of the audio chain queues before it releases output.
    ''' </summary>
    Public Const MaxQ As Integer = 3
    Public Const NRecentFiles As Integer = 4

    ''' <summary>
    ''' What Settings.xml holds. LibraryFiles is indexed by LibraryItemType.
    ''' </summary>
    Public Class StoredSettings
        Public FSDPlay As Single
        Public FSDCal As Single
        Public LevelCal As Single
        Public ShowPeakMeters As Boolean
        Public AllowSpectrumShow As Boolean
        Public LibraryFiles() As String = {"", "", ""}
        Public RecentFiles() As String = {}
    End Class

    Private _stored As New StoredSettings
    Private ReadOnly _libraryFileNames() As String = {"AudioFiles.xml", "PartitionTypes.xml", "WallFinishes.xml"}

    Private Function ProgramFolder(ByVal SubFolder As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SubFolder) & Path.DirectorySeparatorChar
    End Function

    Private ReadOnly Property SettingsFile() As String
        Get
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Settings.xml")
        End Get
    End Property

    ''' <summary>
    ''' Reads Settings.xml. A file that cannot be read leaves the settings as they were, with a
    ''' message when ShowErrors is True.
    ''' </summary>
    Public Sub Read(ByVal ShowErrors As Boolean)
        Try
            Using stream As New FileStream(SettingsFile, FileMode.Open, FileAccess.Read)
                _stored = CType(New XmlSerializer(GetType(StoredSettings)).Deserialize(stream), StoredSettings)
            End Using
        Catch ex As Exception
            If ShowErrors Then MessageBox.ShowBox("Settings could not be read: " & ex.Message, MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub Save()
        Using stream As New FileStream(SettingsFile, FileMode.Create)
            Dim serializer As New XmlSerializer(GetType(StoredSettings))
            serializer.Serialize(stream, _stored)
        End Using
    End Sub

    ''' <summary>
    ''' Slot i of the recent projects, newest first; "" for an empty slot.
    ''' </summary>
    Public Function RecentFile(ByVal i As Integer) As String
        If i < 0 Or i >= _stored.RecentFiles.Length Then Return ""
        Return _stored.RecentFiles(i)
    End Function

    ''' <summary>
    ''' Puts FileName first, drops any older entry of it, and keeps NRecentFiles entries.
    ''' </summary>
    Public Sub AddRecentFile(ByVal FileName As String)
        Dim files As New List(Of String)(_stored.RecentFiles)
        files.Remove(FileName)
        files.Insert(0, FileName)
        If files.Count > NRecentFiles Then files.RemoveRange(NRecentFiles, files.Count - NRecentFiles)
        _stored.RecentFiles = files.ToArray()
        Save()
    End Sub

    Public ReadOnly Property DefaultProjectFolder() As String
        Get
            Return ProgramFolder("Projects")
        End Get
    End Property

    Public ReadOnly Property DefaultHelpFolder() As String
        Get
            Return ProgramFolder("Help")
        End Get
    End Property

    Public ReadOnly Property DefaultAudioFilesFolder() As String
        Get
            Return ProgramFolder("Audio")
        End Get
    End Property

    ''' <summary>
    ''' The library file that ships with the program for ItemType.
    ''' </summary>
    Public ReadOnly Property DefaultLibraryFile(ByVal ItemType As LibraryItemType) As String
        Get
            Return ProgramFolder("Libraries") & _libraryFileNames(ItemType)
        End Get
    End Property

    ''' <summary>
    ''' The library file chosen for ItemType; "" means the default one.
    ''' </summary>
    Public Property LibraryFile(ByVal ItemType As LibraryItemType) As String
        Get
            Return _stored.LibraryFiles(ItemType)
        End Get
        Set(ByVal Value As String)
            _stored.LibraryFiles(ItemType) = Value
            Save()
        End Set
    End Property

    ''' <summary>
    ''' SPL in dB that full scale plays at.
    ''' </summary>
    Public Property FSDPlay() As Single
        Get
            Return _stored.FSDPlay
        End Get
        Set(ByVal Value As Single)
            _stored.FSDPlay = Value
            Save()
        End Set
    End Property

    ''' <summary>
    ''' SPL in dB that full scale was calibrated to.
    ''' </summary>
    Public Property FSDCal() As Single
        Get
            Return _stored.FSDCal
        End Get
        Set(ByVal Value As Single)
            _stored.FSDCal = Value
            Save()
        End Set
    End Property

    ''' <summary>
    ''' SPL in dBA that the calibration noise is set to.
    ''' </summary>
    Public Property LevelCal() As Single
        Get
            Return _stored.LevelCal
        End Get
        Set(ByVal Value As Single)
            _stored.LevelCal = Value
            Save()
        End Set
    End Property

    Public ReadOnly Property ShowPeakMeters() As Boolean
        Get
            Return _stored.ShowPeakMeters
        End Get
    End Property

    Public ReadOnly Property AllowSpectrumShow() As Boolean
        Get
            Return _stored.AllowSpectrumShow
        End Get
    End Property

End Module
