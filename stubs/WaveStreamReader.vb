' Stand-in for the outside WaveStreamVB library, which no package registry serves. Written from
' its callers (SoundScape.WAVSource and FileChecker); the reading is handed on to NAudio's
' WaveFileReader.
Imports NAudio.Wave

Namespace WaveStreamVB
    Public Class WaveStreamReader
        Implements IDisposable

        Private _reader As WaveFileReader

        ''' <summary>
        ''' Throws when the file cannot be read as a WAV file.
        ''' </summary>
        Public Sub New(ByVal FileName As String)
            _reader = New WaveFileReader(FileName)
        End Sub

        Public ReadOnly Property BitsPerSample As Integer
            Get
                Return _reader.WaveFormat.BitsPerSample
            End Get
        End Property

        Public ReadOnly Property SamplingFrequency As Integer
            Get
                Return _reader.WaveFormat.SampleRate
            End Get
        End Property

        Public ReadOnly Property Channels As Integer
            Get
                Return _reader.WaveFormat.Channels
            End Get
        End Property

        ''' <summary>
        ''' Bytes of sound data in the file.
        ''' </summary>
        Public ReadOnly Property Length As Long
            Get
                Return _reader.Length
            End Get
        End Property

        ''' <summary>
        ''' Reads the next Count bytes into Bytes; fewer only at the end of the file.
        ''' </summary>
        Public Function Read(ByVal Bytes As Byte(), ByVal Count As Integer) As Integer
            Dim total As Integer = 0
            Do While total < Count
                Dim n As Integer = _reader.Read(Bytes, total, Count - total)
                If n = 0 Then Exit Do
                total += n
            Loop
            Return total
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _reader.Dispose()
        End Sub
    End Class
End Namespace
