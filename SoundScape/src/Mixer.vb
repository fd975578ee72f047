''' <summary>
''' Sums several senders into one stream. Each send pulls one buffer from every sender and passes
''' on their sum; a sender with no buffer to give counts as silence. The format is that of the
''' first sender, and all 0 before there is one; once the last has been removed the mix is
''' silence in its format.
''' </summary>
Public Class Mixer
    Implements IAudioReceiver, IAudioSender

    Private _senders As New List(Of IAudioSender)
    Private _lastSender As IAudioSender
    Private _sum As Single()()

    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
        _senders.Add(Sender)
    End Sub

    Public Sub RemoveSender(ByVal Sender As IAudioSender)
        If _senders.Remove(Sender) And _senders.Count = 0 Then _lastSender = Sender
    End Sub

    Private Function FormatSender() As IAudioSender
        If _senders.Count > 0 Then Return _senders(0)
        Return _lastSender
    End Function

    Public ReadOnly Property SendersCount() As Integer
        Get
            Return _senders.Count
        End Get
    End Property

    Public ReadOnly Property BufferSize() As Long Implements IAudioSender.BufferSize
        Get
            If FormatSender() IsNot Nothing Then Return FormatSender().BufferSize
        End Get
    End Property

    Public ReadOnly Property Channels() As Short Implements IAudioSender.Channels
        Get
            If FormatSender() IsNot Nothing Then Return FormatSender().Channels
        End Get
    End Property

    Public ReadOnly Property Rate() As Integer Implements IAudioSender.Rate
        Get
            If FormatSender() IsNot Nothing Then Return FormatSender().Rate
        End Get
    End Property

    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        Dim sum(Channels - 1)() As Single
        For chan As Integer = 0 To sum.Length - 1
            sum(chan) = New Single(CInt(BufferSize) - 1) {}
        Next
        _sum = sum
        For Each Sender As IAudioSender In _senders.ToArray()
            Sender.SendAudio(Me)
        Next
        Receiver.AcceptAudio(sum, Me)
    End Sub

    Public Sub AcceptAudio(ByVal buffer As Single()(), ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        If buffer Is Nothing Or _sum Is Nothing Then Exit Sub
        For chan As Integer = 0 To Math.Min(buffer.Length, _sum.Length) - 1
            For s As Integer = 0 To Math.Min(buffer(chan).Length, _sum(chan).Length) - 1
                _sum(chan)(s) += buffer(chan)(s)
            Next
        Next
    End Sub

    ''' <summary>
    ''' The mixer holds no buffer between sends, so there is nothing to clear.
    ''' </summary>
    Public Sub ClearBuffers()
    End Sub

End Class
