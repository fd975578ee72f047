' Plays audio from an upstream sender through an NAudio WaveOut device, using a float ring buffer
' to bridge pushed buffers into NAudio's Read callback. AddSender takes the format from the
' sender, opens the device with this object as provider, sizes the ring and requests the first
' buffer. AcceptAudio interleaves incoming buffers into the ring and records each buffer's peak.
' Read drains the ring into the device and reports a level through the optional BufferDone
' delegate. Both methods ask the sender for more when the unread samples drop below one output
' buffer.
Imports NAudio
Imports NAudio.CoreAudioApi
Imports NAudio.Wave

Public Class AudioPlayer_NAudio
    Inherits WaveProvider32
    Implements IAudioReceiver

    Public Delegate Sub BufferDone(ByVal PeakVal As Single)
    Private _bufferDoneDel As BufferDone

    Private _bufferSizeIn As Long
    Private _bufferSizeOut As Long

    Private _ringBuffer() As Single
    Private _sender As IAudioSender

    Private WithEvents _player As WaveOut
    Private _device As Integer = -1
    Private _bufferCount As Integer = 2
    Private _ringBuffCount As Long
    Private _ringBuffR As Long = 0
    Private _ringBuffW As Long = 0
    Private _inRead As Boolean = False

    Private _bufferMax As LevelQ

    Public Sub New()
        Me.New(3, 16, -1)
        _bufferMax = New LevelQ(_bufferCount)
    End Sub

    Public WriteOnly Property BufferDoneDel() As BufferDone
        Set(ByVal value As BufferDone)
            _bufferDoneDel = value
        End Set
    End Property

    Public Sub New(ByVal BufferCount As Integer, ByVal BitsPerSample As Short, ByVal Device As Integer)
        MyBase.New()
        _bufferCount = BufferCount
        _device = Device
        _bufferMax = New LevelQ(_bufferCount)
    End Sub

    Private Function OutBuffLen() As Integer
        Dim MSlength As Integer = _player.DesiredLatency
        Dim BuffSize As Integer
        Dim BufferCount As Integer = _player.NumberOfBuffers
        ' Splits the device latency across its buffers, rounding up in whole milliseconds, then
        ' converts to bytes; for example, 301 ms over 3 buffers gives Int(303/3) = 101 ms each.
        BuffSize = WaveFormat.ConvertLatencyToByteSize(CInt(Int((MSlength + BufferCount - 1) / BufferCount)))
        ' Divides by 4 because each 32-bit float sample is four bytes, so the result counts
        ' samples across all channels.
        OutBuffLen = CInt(BuffSize / 4)
    End Function

    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
        _sender = Sender
        _bufferSizeIn = Sender.BufferSize
        ' This must precede Init below, which opens the device using this provider's WaveFormat.
        SetWaveFormat(_sender.Rate, CInt(_sender.Channels))

        _player = New WaveOut()
        _player.DeviceNumber = _device
        _player.Init(Me)
        _bufferSizeOut = OutBuffLen()

        'set up a ring buffer that is big enough so that it won't be over written during the time it takes to output 1 buffer full
        _ringBuffCount = Math.Max(_bufferSizeIn, _bufferSizeOut) * WaveFormat.Channels * 3
        ' For example, 1024 input and 2205 output samples in stereo give Max(1024, 2205) * 2 * 3 =
        ' 13230 slots.
        ReDim _ringBuffer(CInt(_ringBuffCount))
        Sender.SendAudio(Me)

    End Sub

    Public Overrides Function Read(ByVal buffer() As Single, ByVal offset As Integer, ByVal count As Integer) As Integer
        'read from the ring buffer to buffer(), return the number of samples read.

        Dim i As Integer

        ' Guards against re-entry while SendAudio runs; a nested call returns count without
        ' writing to buffer.
        If _inRead Then Return count
        _inRead = True

        'read data from ring buffer
        For i = 0 To count - 1
            buffer(i) = _ringBuffer(CInt(_ringBuffR))
            _ringBuffR += 1
            If _ringBuffR >= _ringBuffCount Then _ringBuffR = 0
        Next
        'await next buffer from source if ring buffer getting too empty
        If RingBuffUnread() < _bufferSizeOut Then _sender.SendAudio(Me)

        If _bufferDoneDel IsNot Nothing Then _bufferDoneDel(_bufferMax.Read)

        _inRead = False
        Return count
    End Function

    Public Sub AcceptAudio(ByVal buffer()() As Single, ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        'save buffer to the ring buffer 
        Dim i, j As Integer
        Dim Val, ValMax As Single

        ' A sender with no buffer ready sends Nothing; the next Read asks again.
        If buffer Is Nothing Then Exit Sub
        ValMax = 0
        ' Interleaves channels frame by frame, so sample i of every channel is written before
        ' sample i + 1.
        For i = 0 To CInt(_bufferSizeIn - 1)
            For j = 0 To WaveFormat.Channels - 1
                Val = Math.Abs(buffer(j)(i))
                If Val > ValMax Then ValMax = Val
                _ringBuffer(CInt(_ringBuffW)) = buffer(j)(i)
                _ringBuffW += 1
                If _ringBuffW >= _ringBuffCount Then _ringBuffW = 0
            Next
        Next
        _bufferMax.Add(ValMax)
        ' Asks for another buffer while fewer than one output buffer of samples remains unread.
        If RingBuffUnread() < _bufferSizeOut Then _sender.SendAudio(Me)
    End Sub

    Private Function RingBuffUnread() As Long
        ' Equal pointers count as a full ring rather than an empty one; for example, R = 10, W = 4
        ' and a count of 100 give 94 unread samples.
        If _ringBuffW > _ringBuffR Then
            Return _ringBuffW - _ringBuffR
        Else
            Return _ringBuffW + _ringBuffCount - _ringBuffR
        End If
    End Function

    Public Sub Play()
        If _sender Is Nothing Then Exit Sub
        ' Resetting both pointers discards any queued samples before the first request.
        _ringBuffR = 0
        _ringBuffW = 0
        _sender.SendAudio(Me)
        _player.Play()
    End Sub

    Public Sub [Stop]()
        _player.Stop()
        _bufferMax.Clear()
        If _bufferDoneDel IsNot Nothing Then _bufferDoneDel(0)
    End Sub

    Public ReadOnly Property Playing() As Boolean
        Get
            If _player Is Nothing Then Return False
            Return _player.PlaybackState = PlaybackState.Playing
        End Get
    End Property

    ''' <summary>
    ''' _player is left as Nothing, so Playing returns False afterwards.
    ''' </summary>
    Public Sub Dispose()
        _player.Stop()
        _player.Dispose()
        _player = Nothing
    End Sub

End Class
