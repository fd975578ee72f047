''' <summary>
''' Applies a fixed gain to audio passing from one upstream sender to one downstream receiver,
''' acting as both receiver and sender. AddSender primes the queue by requesting Settings.MaxQ
''' buffers, and AcceptAudio queues each one and marks the amplifier released once the queue first
''' holds MaxQ. SendAudio then scales the oldest buffer in place and passes it on, or passes Nothing
''' before release or when the queue is empty.
''' </summary>
Public Class Amplifier
    Implements IAudioReceiver, IAudioSender

    Private _sender As IAudioSender
    Private _bufferQ As New Queue
    Private _released As Boolean = False
    Private _gainMult As Single
    Private _bufferSize As Long
    Private _channels As Short

    Public Sub New(ByVal GaindB As Single)
        ' Converts decibels to a linear amplitude factor: 6 dB gives 10^(6/20) ≈ 1.995, and -20 dB
        ' gives 0.1.
        _gainMult = CSng(10 ^ (GaindB / 20))
    End Sub

    Public ReadOnly Property BufferSize() As Long Implements IAudioSender.BufferSize
        Get
            ' Before AddSender has been called, the property returns the default 0.
            If _sender IsNot Nothing Then BufferSize = _bufferSize
        End Get
    End Property

    Public ReadOnly Property Channels() As Short Implements IAudioSender.Channels
        Get
            If _sender IsNot Nothing Then Channels = _channels
        End Get
    End Property

    Public ReadOnly Property Rate() As Integer Implements IAudioSender.Rate
        Get
            If _sender IsNot Nothing Then Rate = _sender.Rate
        End Get
    End Property

    Public ReadOnly Property GaindB() As Single
        Get
            GaindB = CSng(20 * Math.Log10(_gainMult))
        End Get
    End Property


    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
        _sender = Sender
        _bufferSize = _sender.BufferSize
        _channels = _sender.Channels
        _bufferQ.Clear()
        For i As Integer = 0 To Settings.MaxQ - 1
            _sender.SendAudio(Me)
        Next
    End Sub

    Public Sub AcceptAudio(ByVal buffer()() As Single, ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        If buffer Is Nothing Then Exit Sub
        _bufferQ.Enqueue(buffer)
        ' Release happens once and is not reset here, so ClearBuffers does not restart priming.
        If Not _released AndAlso _bufferQ.Count = Settings.MaxQ Then _released = True
    End Sub

    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        Dim buffer()() As Single
        Dim i, j As Integer
        If _bufferQ.Count = 0 Or Not _released Then
            Receiver.AcceptAudio(Nothing, Me)
        Else
            buffer = CType(_bufferQ.Dequeue, Single()())
            For i = 0 To _channels - 1
                For j = 0 To CInt(_bufferSize - 1)
                    buffer(i)(j) = buffer(i)(j) * _gainMult
                Next
            Next
            Receiver.AcceptAudio(buffer, Me)
        End If
        ' This runs on both branches, so upstream is asked for one buffer per downstream request.
        _sender.SendAudio(Me)
    End Sub

    Public Sub ClearBuffers()
        _bufferQ.Clear()
    End Sub

End Class
