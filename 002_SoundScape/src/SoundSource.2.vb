Option Strict Off
Option Explicit On
''' <summary>
''' SourceFile is a library entry for one audio file. It holds where the file is, its sound class,
''' and its Leq, Lmax and Lmin spectra.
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
            ' An empty folder means the default audio folder. That setting is put in front of the
            ' name as it is, with no separator added.
            If _folder = "" Then
                Return Settings.DefaultAudioFilesFolder & _fileName
            End If
            Dim f As String = _folder
            ' Adds a trailing backslash only if one is missing. For example, "C:\Audio" with
            ' "rain.wav" gives "C:\Audio\rain.wav".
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
    ''' Strings and the sound class are assigned directly. Each spectrum goes through its own Clone,
    ''' so a spectrum set to Nothing makes this throw.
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

    ''' <summary>
    ''' A missing file shows a message and adds nothing. A file that fails the rate and channel
    ''' check is dropped with no message here.
    ''' </summary>
    Public Sub AddSourceFile(ByVal GroupName As String, ByVal FullFileName As String, ByVal DisplayName As String, ByVal SoundClass As SoundClass)
        Dim FInfo As New System.IO.FileInfo(FullFileName)
        If Not FInfo.Exists Then
            MessageBox.ShowBox("File " & FullFileName & " does not exist", MessageBoxButtons.OK)
            Return
        End If
        Dim FC As New FileChecker
        Dim ok As Boolean = FC.Check(FullFileName, Settings.StdRate, Settings.StdChannels)
        If Not ok Then Return

        Dim S As New SourceFile
        ' A file sitting directly in the default folder is stored with an empty folder, so its
        ' full name follows that setting.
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
    ''' Builds new groups that keep each group's name but hold only items of the given class. Groups
    ''' left with no items are left out. Every item must be a SourceFile, or the cast throws.
    ''' </summary>
    Public Function GroupsByType(ByVal SourceType As SoundClass) As LibraryGroups

        Dim GroupsCopy As New LibraryGroups
        For n1 As Integer = 0 To Groups.Count - 1
            Dim LG1 As LibraryGroup = Groups(n1)
            Dim LG As New LibraryGroup
            LG.Name = LG1.Name
            For n2 As Integer = 0 To LG1.Items.Count - 1
                If CType(LG1.Items(n2), SourceFile).SoundClass = SourceType Then
                    LG.Add(LG1(n2))
                End If
            Next
            If LG.Items.Count > 0 Then GroupsCopy.Add(LG)
        Next
        Return GroupsCopy

    End Function

End Class
