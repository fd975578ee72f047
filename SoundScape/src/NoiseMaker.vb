' Produces multichannel filtered Gaussian noise as an audio source that receivers pull from. The
' constructor fills a queue with MaxQ buffers. Each SendAudio hands the oldest buffer to the
' receiver and then generates one replacement, so the queue keeps its starting length. Every
' buffer holds one separately generated and filtered noise array per channel.
Imports System.Math
Imports GALVENIA.Audio.FilterGeneral

Public Class NoiseMaker
    Implements IAudioSender
    Private _bufferQ As Queue = New Queue
    Private _bufferSize As Long = StdBufferSize
    Private _channels As Short = StdChannels
    Private _rate As Integer = StdRate
    ''' <summary>
    ''' Field initializers run in declaration order, so _rate already holds StdRate when the filter
    ''' is built here.
    ''' </summary>
    Private _fil As New LP_Or_HP_Filter(True, 3 * _rate / 8, _rate, 0, 4)
    Sub New()
        For I As Integer = 0 To MaxQ - 1
            QueueNextBuffer()
        Next
    End Sub

#Region " IAudioSender methods and properties "
    Public ReadOnly Property BufferSize() As Long Implements SoundScape.IAudioSender.BufferSize
        Get
            Return _bufferSize
        End Get
    End Property
    Public ReadOnly Property Channels() As Short Implements SoundScape.IAudioSender.Channels
        Get
            Return _channels
        End Get
    End Property
    Public ReadOnly Property Rate() As Integer Implements SoundScape.IAudioSender.Rate
        Get
            Return _rate
        End Get
    End Property

    Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        ' A Nothing buffer tells the receiver that no audio is available.
        If _bufferQ.Count = 0 Then Receiver.AcceptAudio(Nothing, Me) : Exit Sub
        Dim Buffer As Single()() = CType(_bufferQ.Dequeue, Single()())
        Receiver.AcceptAudio(Buffer, Me)
        QueueNextBuffer()
    End Sub
    Private Sub QueueNextBuffer()
        Dim NB(_channels - 1)() As Single
        For I As Integer = 0 To _channels - 1
            Dim B() As Single = WhiteNoise(_bufferSize)
            NB(I) = _fil.DoFilter(B)
        Next
        _bufferQ.Enqueue(NB)
    End Sub
    Private Function WhiteNoise(ByVal Length As Long) As Single()
        Dim B2() As Single = New Single(Length - 1) {}
        Dim radius, theta As Double
        Dim x1, x2 As Double
        Dim pair As Boolean = True
        ' This is the polar method. A point in [-1,1)² is redrawn until its squared radius s lies
        ' in (0,1). Each accepted point gives two normal samples: x2*radius is written now and
        ' theta*radius is kept in x1 for the next index. With an odd Length the last cached value
        ' is dropped, and each call starts the pairing afresh.
        For I As Long = 0 To Length - 1
            If pair Then
                x1 = 2.0
                Do While x1 >= 1.0 Or x1 = 0
                    theta = 2 * Rnd() - 1
                    x2 = 2 * Rnd() - 1
                    x1 = theta * theta + x2 * x2
                Loop
                ' Example: s = 0.25 gives radius = Sqrt(-2*Log(0.25)/0.25) ≈ Sqrt(11.09) ≈ 3.33.
                radius = Sqrt(-2 * Log(x1) / x1)
                x1 = theta * radius
                B2(I) = CType(x2 * radius, Single)
                pair = False
            Else
                B2(I) = CType(x1, Single)
                pair = True
            End If
        Next
        Return B2
    End Function
#End Region

End Class
