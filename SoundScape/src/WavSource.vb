' Streams a PCM WAV file as blocks of Single samples, one array per channel, scaled to about ±1
' and multiplied by a gain. The constructor accepts only 8, 16 or 24-bit files whose rate and
' channel count match Settings, leaves Initialised False otherwise, and preloads Settings.MaxQ
' blocks. Each SendAudio hands the oldest block to the receiver, reports its peak and reads one
' more, so the queue stays full until the file ends. At the end of the file it either reopens the
' file and keeps reading (looping) or stops reading; once the queue then drains, FinishedPlaying
' is set and the Stopped delegate runs.
Imports WaveStreamVB
Imports GALVENIA.Audio.FilterGeneral

Public Class WAVSource
    Implements IAudioSender

    Private _fileName As String
    Private _reader As WaveStreamReader
    Private _bitsPerSample As Short
    Private _bitsAllowed() As Short = {8, 16, 24}
    Private _bufferSize As Int64
    Private _rate As Integer
    Private _channels As Short
    Private _looping As Boolean = False
    ''' <summary>
    ''' Set when a non-looping read comes up short or a reopen fails; no further blocks are read
    ''' after it.
    ''' </summary>
    Private _eof As Boolean = False
    Private _finishedPlaying As Boolean = False
    ''' <summary>
    ''' Applied while converting bytes, so a change affects only blocks read afterwards.
    ''' </summary>
    Private _gainMult As Single = 1
    Private _bufferQ As New Queue
    Private _stopped As Stopped
    Private _bufferDoneDel As AudioPlayer_NAudio.BufferDone

    Public Delegate Sub Stopped()

    ''' <summary>
    ''' Buffer size, channels and rate are taken from Settings and the file is checked against them;
    ''' each failed check shows a message and leaves _reader Nothing.
    ''' </summary>
    Public Sub New(ByVal FullFileName As String, ByVal Looping As Boolean)
        Dim allowed As Boolean
        Dim k As Integer
        Dim i As Integer

        _fileName = FullFileName
        _looping = Looping

        _bufferSize = Settings.StdBufferSize
        _channels = Settings.StdChannels
        _rate = Settings.StdRate

        Try
            _reader = New WaveStreamReader(_fileName)
            _bitsPerSample = _reader.BitsPerSample

            allowed = False
            For k = 0 To _bitsAllowed.Length - 1
                If _bitsPerSample = _bitsAllowed(k) Then
                    allowed = True
                End If
            Next
            If Not allowed Then
                MessageBox.ShowBox("WAV file is " & Str(_bitsPerSample) & " bits, which is not an allowed value", MessageBoxButtons.OK)
                _reader.Dispose()
                _reader = Nothing
                Exit Sub
            End If

            If _reader.SamplingFrequency <> Settings.StdRate Then
                MessageBox.ShowBox("WAV file frequency is not" & Str(Settings.StdRate) & " samples per second", MessageBoxButtons.OK)
                _reader.Dispose()
                _reader = Nothing
                Exit Sub
            End If

            If _reader.Channels <> Settings.StdChannels Then
                Select Case Settings.StdChannels
                    Case 1
                        MessageBox.ShowBox("WAV file is not mono", MessageBoxButtons.OK)
                    Case 2
                        MessageBox.ShowBox("WAV file is not stereo", MessageBoxButtons.OK)
                    Case Else
                        MessageBox.ShowBox("WAV file number of channels is not" & _
                            Str(Settings.StdChannels), MessageBoxButtons.OK)
                End Select
                _reader.Dispose()
                _reader = Nothing
                Exit Sub
            End If

            ' Preloading MaxQ blocks lets the first pulls be answered at once.
            For i = 0 To Settings.MaxQ - 1
                QueueNextBuffer()
            Next

        Catch ex As Exception
            ' file not read properly
            MessageBox.ShowBox(ex.Message, MessageBoxButtons.OK)
            If _reader IsNot Nothing Then
                _reader.Dispose()
                _reader = Nothing
            End If
        End Try

    End Sub

    Public WriteOnly Property StoppedDelegate() As Stopped
        Set(ByVal Value As Stopped)
            _stopped = Value
        End Set
    End Property

    Public WriteOnly Property BufferDoneDel() As AudioPlayer_NAudio.BufferDone
        Set(ByVal Value As AudioPlayer_NAudio.BufferDone)
            _bufferDoneDel = Value
        End Set
    End Property

    Public ReadOnly Property FullFileName() As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property FinishedPlaying() As Boolean
        Get
            Return _finishedPlaying
        End Get
    End Property

    Public ReadOnly Property Initialised() As Boolean
        Get
            Return _reader IsNot Nothing
        End Get
    End Property

    Public Property GaindB() As Single
        Get
            Return 20 * Math.Log10(_gainMult)
        End Get
        Set(ByVal Value As Single)
            _gainMult = 10 ^ (Value / 20)
        End Set
    End Property

    Public ReadOnly Property BufferSize() As System.Int64 Implements IAudioSender.BufferSize
        Get
            Return _bufferSize
        End Get
    End Property

    Public ReadOnly Property Channels() As Short Implements IAudioSender.Channels
        Get
            Return _channels
        End Get
    End Property

    Public ReadOnly Property Rate() As Integer Implements IAudioSender.Rate
        Get
            Return _rate
        End Get
    End Property

    ''' <summary>
    ''' Reopens the file and clears queued audio, then queues two blocks; FinishedPlaying is reset
    ''' only if reopening succeeds.
    ''' </summary>
    Public Sub ReStart()

        _reader.Dispose()
        _bufferQ.Clear()

        Try
            _reader = New WaveStreamReader(_fileName)
            _eof = False
            QueueNextBuffer()
            QueueNextBuffer()

            _finishedPlaying = False

        Catch ex As Exception
            MessageBox.ShowBox(ex.ToString, MessageBoxButtons.OK)
            _reader.Dispose()
            _eof = True
        End Try

    End Sub

    ''' <summary>
    ''' An empty queue after end of file ends playback: the receiver is not called and _stopped is
    ''' invoked unchecked, so StoppedDelegate must be set, as must BufferDoneDel before any block is
    ''' delivered.
    ''' </summary>
    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        Dim buffer As Single()()

        If _bufferQ.Count = 0 Then
            If _eof Then
                _finishedPlaying = True
                _stopped()
            Else
                Receiver.AcceptAudio(Nothing, Me)
            End If
        Else
            buffer = CType(_bufferQ.Dequeue, Single()())
            Receiver.AcceptAudio(buffer, Me)
            _bufferDoneDel(BuffPeak(buffer))

            If Not _eof Then
                QueueNextBuffer()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Largest absolute sample over all channels; only dequeued blocks are passed in, and
    ''' QueueNextBuffer never queues Nothing.
    ''' </summary>
    Private Function BuffPeak(ByVal buffer As Single()()) As Single
        Dim chan As Integer
        Dim s As Integer
        Dim z As Single

        BuffPeak = 0

        For chan = 0 To buffer.Length - 1
            For s = 0 To buffer(chan).Length - 1
                z = Math.Abs(buffer(chan)(s))
                If z > BuffPeak Then BuffPeak = z
            Next
        Next

    End Function

    Private Sub QueueNextBuffer()
        Dim buff As Single()()
        Dim bytes() As Byte
        Dim NumBytes As Long
        Dim BytesRead As Integer
        Dim bytecount As Long
        Dim bytesPerSample As Short
        Dim BytesLeft As Long
        Dim newb() As Byte
        Dim newBytes As Long
        Dim s As Integer
        Dim chan As Integer

        ' Nothing is read once the end of a file that does not loop has been reached.
        If _eof Then Exit Sub

        ' Bytes per block = samples × bytes per sample × channels; 1024 samples of 16-bit stereo
        ' need 1024 × 2 × 2 = 4096 bytes.
        NumBytes = _bufferSize * (_bitsPerSample / 8) * _reader.Channels
        ReDim bytes(NumBytes - 1)

        ' read file
        ReDim buff(_reader.Channels - 1)
        For chan = 0 To _reader.Channels - 1
            Dim b(_bufferSize - 1) As Single
            buff(chan) = b
        Next
        BytesRead = _reader.Read(bytes, NumBytes)
        ' A short read marks the end of the file; when looping, the reopened file is read until
        ' the block is full, otherwise the unread tail of bytes stays zero, so the last block ends
        ' in silence.
        If BytesRead < NumBytes Then
            ' eof
            _reader.Dispose()
            If _looping Then
                ' read it again
                Try
                    _reader = New WaveStreamReader(_fileName)
                Catch ex As Exception
                    MessageBox.ShowBox(ex.Message, MessageBoxButtons.OK)
                    _reader.Dispose()
                    _eof = True
                End Try
                BytesLeft = NumBytes - BytesRead
                While BytesLeft > 0 And Not _eof
                    ReDim newb(BytesLeft - 1)
                    newBytes = _reader.Read(newb, BytesLeft)
                    For s = 0 To newBytes - 1
                        bytes(BytesRead + s) = newb(s)
                    Next
                    BytesRead += newBytes
                    BytesLeft = NumBytes - BytesRead
                End While
            Else
                ' eof
                _eof = True
            End If
        End If

        ' Samples are interleaved, so the channel loop sits inside the sample loop and bytecount
        ' advances one sample width per channel.
        bytecount = 0
        bytesPerSample = _bitsPerSample / 8
        For s = 0 To _bufferSize - 1
            For chan = 0 To _reader.Channels - 1
                Select Case _bitsPerSample
                    Case Is = 8
                        ' 8-bit data is unsigned: byte 255 gives 128/128 = 1.0 and byte 0 gives
                        ' -127/128, about -0.992, before gain.
                        buff(chan)(s) = _gainMult * (bytes(bytecount) - 127) / 128
                    Case Is = 16
                        ' 16-bit signed: -32768 maps to -1.0 and 32767 to just under 1.0.
                        buff(chan)(s) = _gainMult * BitConverter.ToInt16(bytes, bytecount) / 32768
                    Case Is = 24
                        ' 24-bit: low byte plus 256 times the signed upper 16 bits, over 2^23;
                        ' bytes 00 00 80 give 0 + 256 × -32768 = -8388608, i.e. -1.0.
                        buff(chan)(s) = _gainMult * (bytes(bytecount) + 256 * BitConverter.ToInt16(bytes, bytecount + 1)) / 8388608
                End Select
                bytecount += bytesPerSample
            Next
        Next

        _bufferQ.Enqueue(buff)

    End Sub

End Class
