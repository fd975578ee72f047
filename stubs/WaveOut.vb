' Stand-in for NAudio's WaveOut, the Windows sound device (winmm.dll), which is not to be had
' here. It pulls from its provider in real time on the UI thread, as the device would, and
' plays nothing; when the environment variable WAVEOUT_FILE names a file, what it pulls is
' written there as a WAV file. Written from its caller (SoundScape.AudioPlayer_NAudio).
Imports NAudio.Wave

Namespace NAudio.Wave
    Public Class WaveOut
        Implements IDisposable

        Private Shared _file As WaveFileWriter
        Private WithEvents _timer As New System.Windows.Forms.Timer
        Private _clock As New Stopwatch
        Private _framesPlayed As Long
        Private _provider As IWaveProvider
        Private _state As PlaybackState = PlaybackState.Stopped

        Public Property DeviceNumber As Integer = -1
        Public Property DesiredLatency As Integer = 300
        Public Property NumberOfBuffers As Integer = 2

        Public ReadOnly Property PlaybackState As PlaybackState
            Get
                Return _state
            End Get
        End Property

        Public Sub Init(ByVal Provider As IWaveProvider)
            _provider = Provider
        End Sub

        Public Sub Play()
            _framesPlayed = 0
            _clock.Restart()
            _timer.Interval = Math.Max(1, DesiredLatency \ NumberOfBuffers)
            _timer.Start()
            _state = PlaybackState.Playing
        End Sub

        Public Sub [Stop]()
            _timer.Stop()
            _clock.Stop()
            _state = PlaybackState.Stopped
        End Sub

        ''' <summary>
        ''' Takes from the provider the frames that a device would have played by now.
        ''' </summary>
        Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
            If _state <> PlaybackState.Playing Then Exit Sub
            Dim format As WaveFormat = _provider.WaveFormat
            Dim frames As Long = CLng(_clock.Elapsed.TotalSeconds * format.SampleRate) - _framesPlayed
            If frames <= 0 Then Exit Sub
            _framesPlayed += frames
            ' The device takes one of its buffers at a time.
            Dim bufferFrames As Long = format.ConvertLatencyToByteSize(DesiredLatency \ NumberOfBuffers) \ format.BlockAlign
            Do While frames > 0
                Dim bytes(CInt(Math.Min(frames, bufferFrames) * format.BlockAlign) - 1) As Byte
                Write(bytes, _provider.Read(bytes, 0, bytes.Length), format)
                frames -= bytes.Length \ format.BlockAlign
            Loop
        End Sub

        Private Shared Sub Write(ByVal bytes As Byte(), ByVal count As Integer, ByVal format As WaveFormat)
            Dim fileName As String = Environment.GetEnvironmentVariable("WAVEOUT_FILE")
            If String.IsNullOrEmpty(fileName) Then Exit Sub
            If _file Is Nothing Then _file = New WaveFileWriter(fileName, format)
            _file.Write(bytes, 0, count)
            _file.Flush()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
            _timer.Dispose()
        End Sub
    End Class
End Namespace
