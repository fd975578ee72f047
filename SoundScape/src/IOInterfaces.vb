''' <summary>
''' Pull-based audio contract: a receiver registers its sender through AddSender and pulls audio
''' with SendAudio, which hands per-channel Single buffers back through AcceptAudio.
''' </summary>
Public Interface IAudioSender

    Sub SendAudio(ByVal Receiver As IAudioReceiver)


    ReadOnly Property BufferSize() As Int64
    ReadOnly Property Rate() As Integer
    ReadOnly Property Channels() As Short

End Interface


Public Interface IAudioReceiver

    Sub AddSender(ByVal Sender As IAudioSender)
    Sub AcceptAudio(ByVal buffer As Single()(), ByVal Sender As IAudioSender)

End Interface
