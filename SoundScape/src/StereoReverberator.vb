''' <summary>
''' Turns multichannel input into two-channel reverberant output by summing all input channels into
''' one signal and running it through two Reverberator instances built from the same
''' ReverberatorProps. The constructor derives delay sets from the room's volume, its surface area
''' and the sample rate. If no set fits, no reverberators are made and ReverberatorsMade stays
''' False. Audio moves by pulling: each SendAudio answers downstream from a queue and then asks the
''' sender for one more buffer, which arrives through AcceptAudio. Output is held back as Nothing
''' until the queue has first filled to MaxQ.
''' </summary>
Public Class StereoReverberator
    Implements IAudioReceiver, IAudioSender
    Private _nReverberators As Integer = 2
    Private _rev() As Reverberator
    Private _revProps As ReverberatorProps
    Private _reverberatorsMade As Boolean = False
    Sub New(ByVal ReverberatorProps As ReverberatorProps, ByVal Rate As Integer)
        _revProps = ReverberatorProps
        MakeReverberators(Rate)
    End Sub
    Private Sub MakeReverberators(ByVal Rate As Integer)
        ' For the default 10 x 10 x 3 room, 4*300/320 = 3.75, and at a Rate of 44100 Lam ≈
        ' 3.75*44100/343 ≈ 482.1.
        Dim Lam As Single = 4.0 * _revProps.Volume / _revProps.SurfaceArea * Rate / 343
        Dim Delays()() As Integer = Primes.AveragingClosestTo(Lam, _revProps.NFilterDelays)
        If Delays Is Nothing Then
            MessageBox.ShowBox("Specified room is too small", MessageBoxButtons.OK)
            Exit Sub
        End If
        ReDim _rev(_nReverberators - 1)
        For I As Integer = 0 To _nReverberators - 1
            _rev(I) = New Reverberator(Delays(I), _revProps.RT, Rate, _revProps.NFilterZeros)
        Next
        _reverberatorsMade = True
    End Sub
    Public ReadOnly Property ReverberatorsMade() As Boolean
        Get
            Return _reverberatorsMade
        End Get
    End Property
    Private _sender As IAudioSender
    Private _bufferQ As Queue = New Queue
    Private _released As Boolean = False
    Public Sub ClearBuffers()
        _bufferQ.Clear()
    End Sub
#Region " IAudioReceiver "
    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
        _sender = Sender
        For I As Integer = 0 To _nReverberators - 1
            ' AddSender uses _rev, so it needs ReverberatorsMade to be True.
            _rev(I).Clear()
        Next
        _bufferQ.Clear()
        For I As Integer = 0 To MaxQ - 1
            _sender.SendAudio(Me)
        Next
    End Sub

    Public ReadOnly Property BufferSize() As Long Implements IAudioSender.BufferSize
        Get
            If _sender Is Nothing Then Exit Property
            Return _sender.BufferSize
        End Get
    End Property
    Public ReadOnly Property Channels() As Short Implements IAudioSender.Channels
        Get
            If _sender Is Nothing Then Exit Property
            ' The output channel count is the number of reverberators, not the sender's channel
            ' count.
            Return _nReverberators
        End Get
    End Property
    Public ReadOnly Property Rate() As Integer Implements IAudioSender.Rate
        Get
            If _sender Is Nothing Then Exit Property
            Return _sender.Rate
        End Get
    End Property

    Sub AcceptAudio(ByVal Buffer As Single()(), ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        If Buffer Is Nothing Then Exit Sub
        Dim F() As Single
        Dim BuffOut(_nReverberators - 1)() As Single
        ' DualMono refers to the incoming channel-0 array, so the sum is written into the sender's
        ' buffer in place, and channels are added rather than averaged.
        Dim DualMono() As Single = Buffer(0)
        ' Every input channel is assumed to be as long as channel 0.
        For Chan As Integer = 1 To Buffer.Length - 1
            F = Buffer(Chan)
            For I As Integer = 0 To DualMono.Length - 1
                DualMono(I) += F(I)
            Next
        Next
        For I As Integer = 0 To _nReverberators - 1
            BuffOut(I) = _rev(I).DoBuffer(DualMono)
        Next
        _bufferQ.Enqueue(BuffOut)
        If Not _released Then
            ' Once the queue first reaches MaxQ this latch stays set; ClearBuffers and AddSender
            ' empty the queue but do not reset it.
            If _bufferQ.Count = MaxQ Then _released = True
        End If
    End Sub

    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        If _bufferQ.Count = 0 Or Not _released Then
            Receiver.AcceptAudio(Nothing, Me)
        Else
            Dim BufferOut()() As Single = CType(_bufferQ.Dequeue, Single()())
            Receiver.AcceptAudio(BufferOut, Me)
        End If
        ' One buffer is pulled from upstream after every reply, whether or not audio was sent.
        _sender.SendAudio(Me)
    End Sub
#End Region

End Class
