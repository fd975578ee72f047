''' <summary>
''' Fans one upstream audio stream out to several downstream receivers, each with its own gain, mute
''' flag and buffer queue held in Receivers and ReceiverAndQueue. AddSender primes the chain by
''' pulling Settings.MaxQ buffers from the sender. Each arriving buffer is copied into every
''' receiver's queue, and a queue starts releasing audio once it first reaches MaxQ entries. A
''' receiver pulls through SendAudio and gets its next buffer scaled by its gain; a new upstream
''' buffer is requested only when no queue is still full, so the slowest receiver sets the pace. An
''' optional callback reports the peak level of buffers delivered to one chosen receiver.
''' </summary>
Public Class Splitter
    Implements IAudioReceiver, IAudioSender

    ''' <summary>
    ''' Per-receiver queues and gains; it also carries the buffer size and channel count used to
    ''' copy incoming buffers.
    ''' </summary>
    Private _receivers As Receivers
    Private _sender As IAudioSender
    ''' <summary>
    ''' Callback for the peak of each buffer delivered to _levelSource; both fields are set together
    ''' through BufferDoneDel.
    ''' </summary>
    Private _bufferDoneDel As AudioPlayer_NAudio.BufferDone
    Private _levelSource As IAudioReceiver

    ''' <summary>
    ''' Registers every receiver at 0 dB (unity gain); a null or empty list throws, and a receiver
    ''' given twice is kept once.
    ''' </summary>
    Public Sub New(ByVal ReceiverList() As IAudioReceiver)
        Dim i As Integer

        If ReceiverList Is Nothing Then
            Throw New Exception("Invalid receiver list")
        End If
        If ReceiverList.Length = 0 Then
            Throw New Exception("Invalid receiver list")
        End If

        _receivers = New Receivers

        For i = 0 To ReceiverList.Length - 1
            _receivers.Add(ReceiverList(i), 0)
        Next

    End Sub

    ''' <summary>
    ''' Pairs ReceiverList(i) with GainsdB(i); the two arrays must be the same length or the
    ''' constructor throws.
    ''' </summary>
    Public Sub New(ByVal ReceiverList() As IAudioReceiver, ByVal GainsdB() As Single)
        Dim i As Integer

        If ReceiverList Is Nothing Then
            Throw New Exception("Invalid receiver list")
        End If
        If ReceiverList.Length = 0 Then
            Throw New Exception("Invalid receiver list")
        End If
        If Not ReceiverList.Length = GainsdB.Length Then
            Throw New Exception("Invalid receiver or gains list")
        End If

        _receivers = New Receivers

        For i = 0 To ReceiverList.Length - 1
            _receivers.Add(ReceiverList(i), GainsdB(i))
        Next

    End Sub

    ''' <summary>
    ''' Default indexed write-only property: the index argument picks which receiver's deliveries
    ''' trigger the callback, so only one receiver is metered at a time, and assigning again
    ''' replaces both receiver and callback.
    ''' </summary>
    Default Public WriteOnly Property BufferDoneDel(ByVal LevelSource As IAudioReceiver) As AudioPlayer_NAudio.BufferDone
        Set(ByVal Value As AudioPlayer_NAudio.BufferDone)
            _levelSource = LevelSource
            _bufferDoneDel = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds at 0 dB; an already registered receiver is ignored, and adding a new one empties every
    ''' queue, discarding audio already buffered.
    ''' </summary>
    Public Sub AddReciver(ByVal Receiver As IAudioReceiver)

        _receivers.Add(Receiver, 0)

    End Sub

    ''' <summary>
    ''' Matching is by object reference, and the receiver's queued audio is dropped with it.
    ''' </summary>
    Public Sub RemoveReceiver(ByVal Receiver As IAudioReceiver)

        _receivers.Remove(Receiver)

    End Sub

    Public Sub RemoveAllReceivers()

        _receivers.RemoveAll()

    End Sub

    Public Function ReceiverCount() As Integer

        Return _receivers.Count

    End Function

    ''' <summary>
    ''' Out-of-range indexes read as not muted and writes to them are ignored; indexes follow the
    ''' order receivers were added, shifted down by removals.
    ''' </summary>
    Public Property MuteReceiver(ByVal ReceiverIndex As Integer) As Boolean
        Get
            If ReceiverIndex < 0 Or ReceiverIndex >= _receivers.Count Then
                Return False
            End If

            Return _receivers.Item(ReceiverIndex).Mute
        End Get
        Set(ByVal Value As Boolean)
            If ReceiverIndex < 0 Or ReceiverIndex >= _receivers.Count Then
                Exit Property
            End If

            _receivers.Item(ReceiverIndex).Mute = Value
        End Set
    End Property

    ''' <summary>
    ''' Out-of-range indexes read as 0 dB and writes to them are ignored; the value is stored as a
    ''' linear factor and converted back on read.
    ''' </summary>
    Public Property ReceiverGaindB(ByVal ReceiverIndex As Integer) As Single
        Get
            If ReceiverIndex < 0 Or ReceiverIndex >= _receivers.Count Then
                Return 0
            End If

            Return _receivers.Item(ReceiverIndex).GaindB

        End Get
        Set(ByVal Value As Single)
            If ReceiverIndex < 0 Or ReceiverIndex >= _receivers.Count Then
                Exit Property
            End If

            _receivers.Item(ReceiverIndex).GaindB = Value
        End Set
    End Property
    ''' <summary>
    ''' Forwarded from the sender; before AddSender has run, the getter falls through and returns 0,
    ''' and the same holds for Channels and Rate.
    ''' </summary>
    Public ReadOnly Property BufferSize() As Int64 Implements IAudioSender.BufferSize
        Get
            If _sender IsNot Nothing Then
                Return _sender.BufferSize
            End If
        End Get
    End Property

    Public ReadOnly Property Channels() As Short Implements IAudioSender.Channels
        Get
            If _sender IsNot Nothing Then
                Return _sender.Channels
            End If
        End Get
    End Property

    Public ReadOnly Property Rate() As Integer Implements IAudioSender.Rate
        Get
            If _sender IsNot Nothing Then
                Return _sender.Rate
            End If
        End Get
    End Property
    ''' <summary>
    ''' Buffer size and channel count must reach the receivers before priming, because every
    ''' incoming buffer is copied to exactly that shape.
    ''' </summary>
    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
        Dim i As Integer

        _sender = Sender
        _receivers.BufferSize = _sender.BufferSize
        _receivers.Channels = _sender.Channels

        ' Each pull asks the sender to call AcceptAudio once; if MaxQ non-null buffers arrive,
        ' every queue reaches MaxQ and is released.
        For i = 0 To Settings.MaxQ - 1
            Sender.SendAudio(Me)
        Next
    End Sub

    Public Sub AcceptAudio(ByVal buffer As Single()(), ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        ' Null buffers are dropped rather than queued as silence, so they neither fill queues nor
        ' count toward release.
        If buffer Is Nothing Then Exit Sub

        _receivers.Enqueue(buffer)

    End Sub

    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        Dim NewBuffer As Single()()

        ' Nothing comes back while this receiver's queue is unreleased or empty, or if the
        ' receiver is not registered; the receiver is still called with it.
        NewBuffer = _receivers.Dequeue(Receiver)

        Receiver.AcceptAudio(NewBuffer, Me)

        If _bufferDoneDel IsNot Nothing Then
            If Receiver Is _levelSource Then
                _bufferDoneDel(BuffPeak(NewBuffer))
            End If
        End If

        ' NeedReplace is true only when no queue is at MaxQ. With MaxQ = 3 and receivers A and B
        ' both at 3, A pulls and leaves A = 2, B = 3, so nothing is fetched; B then pulls, both
        ' sit at 2, and one upstream buffer is fetched and queued to both, returning each to 3.
        If _receivers.NeedReplace Then
            _sender.SendAudio(Me)
        End If

    End Sub

    ''' <summary>
    ''' Largest absolute sample over all channels, 0 for a null buffer; samples 0.2, -0.7 and 0.5
    ''' give 0.7.
    ''' </summary>
    Private Function BuffPeak(ByVal buffer As Single()()) As Single
        Dim chan As Integer
        Dim s As Integer
        Dim z As Single

        BuffPeak = 0
        If buffer Is Nothing Then Exit Function

        For chan = 0 To buffer.Length - 1
            For s = 0 To buffer(chan).Length - 1
                z = Math.Abs(buffer(chan)(s))
                If z > BuffPeak Then BuffPeak = z
            Next
        Next

    End Function

    ''' <summary>
    ''' Queues are emptied, but their released state is kept, so buffers arriving afterwards are
    ''' passed on without waiting for MaxQ again.
    ''' </summary>
    Public Sub ClearBuffers()

        _receivers.ClearAll()

    End Sub

End Class

''' <summary>
''' Ordered list of ReceiverAndQueue entries, matched by receiver object identity, that copies each
''' incoming buffer into every entry's queue.
''' </summary>
Public Class Receivers
    Inherits CollectionBase

    Private _bufferSize As Int64
    Private _channels As Short
    ''' <summary>
    ''' Queue depth at which an entry is released and at which NeedReplace holds back upstream
    ''' pulls.
    ''' </summary>
    Private _maxQ As Integer = Settings.MaxQ


    ''' <summary>
    ''' Stored for entries added later and pushed to all current entries; CloneBuffer copies exactly
    ''' this many samples per channel.
    ''' </summary>
    Public WriteOnly Property BufferSize() As Int64
        Set(ByVal Value As Int64)
            Dim ReceiverQ As ReceiverAndQueue

            _bufferSize = Value
            For Each ReceiverQ In List
                ReceiverQ.BufferSize = _bufferSize
            Next

        End Set
    End Property

    Public WriteOnly Property Channels() As Short
        Set(ByVal Value As Short)
            Dim ReceiverQ As ReceiverAndQueue

            _channels = Value
            For Each ReceiverQ In List
                ReceiverQ.Channels = _channels
            Next

        End Set
    End Property

    ''' <summary>
    ''' A new entry takes the current buffer size and channel count, then every queue is cleared so
    ''' all entries restart in step.
    ''' </summary>
    Public Sub Add(ByVal Receiver As IAudioReceiver, ByVal GaindB As Single)
        Dim i As Integer
        Dim rcvrQ As ReceiverAndQueue

        For i = 0 To Count - 1
            If Item(i).ReceiverIs(Receiver) Then Exit Sub
        Next

        rcvrQ = New ReceiverAndQueue(Receiver, GaindB)
        rcvrQ.BufferSize = _bufferSize
        rcvrQ.Channels = _channels


        List.Add(rcvrQ)
        ClearAll()

    End Sub

    Public Function Item(ByVal Index As Integer) As ReceiverAndQueue
        Return CType(List.Item(Index), ReceiverAndQueue)
    End Function

    Public Sub Remove(ByVal Receiver As IAudioReceiver)
        Dim i As Integer

        ' Walks backwards so RemoveAt does not shift entries not yet checked; every matching entry
        ' is removed.
        For i = List.Count - 1 To 0 Step -1
            If Item(i).ReceiverIs(Receiver) Then
                List.RemoveAt(i)
            End If
        Next

    End Sub

    Public Sub RemoveAll()
        Dim i As Integer

        For i = List.Count - 1 To 0 Step -1
            List.RemoveAt(i)
        Next

    End Sub

    ''' <summary>
    ''' Each entry gets its own copy because ReceiverAndQueue.Dequeue scales the buffer in place, so
    ''' a shared array would take several gains.
    ''' </summary>
    Public Sub Enqueue(ByVal buffer As Single()())
        Dim aReceiver As ReceiverAndQueue

        For Each aReceiver In List
            aReceiver.Enqueue(CloneBuffer(buffer))
            ' Release happens when a queue reaches exactly MaxQ; an entry already released stays
            ' released.
            If aReceiver.Count = _maxQ Then
                aReceiver.Release()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a _channels by _bufferSize copy; null or empty input yields silence, and input longer
    ''' than _bufferSize is cut to it.
    ''' </summary>
    Private Function CloneBuffer(ByVal buffer As Single()()) As Single()()
        Dim chan As Integer
        Dim Newbuff As Single()()
        Dim newb() As Single
        Dim s As Integer

        ReDim Newbuff(_channels - 1)

        For chan = 0 To _channels - 1
            ReDim newb(_bufferSize - 1)

            If buffer Is Nothing OrElse buffer.Length = 0 Then
                For s = 0 To _bufferSize - 1
                    newb(s) = 0
                Next
            Else
                For s = 0 To _bufferSize - 1
                    newb(s) = buffer(chan)(s)
                Next
            End If

            Newbuff(chan) = newb
        Next

        Return Newbuff

    End Function

    ''' <summary>
    ''' Returns the matching entry's next buffer, or Nothing when the list is empty or the receiver
    ''' is not registered.
    ''' </summary>
    Public Function Dequeue(ByVal Receiver As IAudioReceiver) As Single()()
        Dim aReceiver As ReceiverAndQueue

        If List.Count = 0 Then Return Nothing

        For Each aReceiver In List
            If aReceiver.ReceiverIs(Receiver) Then
                Return aReceiver.Dequeue()
            End If
        Next

        Return Nothing

    End Function

    Public Sub ClearAll()
        Dim rcvrQ As ReceiverAndQueue

        For Each rcvrQ In List
            rcvrQ.Clear()
        Next

    End Sub

    ''' <summary>
    ''' False while any queue is still at MaxQ; with no entries at all it is True.
    ''' </summary>
    Public ReadOnly Property NeedReplace() As Boolean
        Get
            Dim rcvrQ As ReceiverAndQueue

            For Each rcvrQ In List
                If rcvrQ.Count = _maxQ Then Return False
            Next

            Return True
        End Get
    End Property

End Class

''' <summary>
''' One downstream receiver with its pending buffers, its linear gain and mute flag, and a latch
''' that holds output back until the queue has first filled.
''' </summary>
Public Class ReceiverAndQueue
    Private _receiver As IAudioReceiver
    Private _bufferQ As Queue
    ''' <summary>
    ''' Linear amplitude factor; 1 is 0 dB.
    ''' </summary>
    Private _gain As Double = 1
    Private _mute As Boolean = False
    Private _bufferSize As Int64
    Private _channels As Short
    ''' <summary>
    ''' Set by Release and not cleared anywhere in this class, including by Clear.
    ''' </summary>
    Private _released As Boolean = False

    Public Sub New(ByVal Receiver As IAudioReceiver, ByVal GaindB As Single)

        _receiver = Receiver
        _bufferQ = New Queue
        ' dB to amplitude is 10^(dB/20), so -6 dB gives about 0.501 and +20 dB gives 10.
        _gain = 10 ^ (GaindB / 20.0)

    End Sub

    Public Function ReceiverIs(ByVal Receiver As IAudioReceiver) As Boolean

        Return _receiver Is Receiver

    End Function

    Public Sub Enqueue(ByVal buffer As Single()())

        _bufferQ.Enqueue(buffer)

    End Sub

    ''' <summary>
    ''' Gain or mute is applied here, in place, so changes also affect buffers already queued; the
    ''' loop bounds assume the _channels by _bufferSize shape that CloneBuffer builds.
    ''' </summary>
    Public Function Dequeue() As Single()()

        If Not _released Then Return Nothing

        If _bufferQ.Count = 0 Then Return Nothing

        Dim buffer As Single()() = CType(_bufferQ.Dequeue, Single()())

        Dim chan As Integer
        Dim s As Integer

        For chan = 0 To _channels - 1
            For s = 0 To _bufferSize - 1
                If _mute Then
                    buffer(chan)(s) = 0
                Else
                    buffer(chan)(s) = buffer(chan)(s) * _gain
                End If

            Next
        Next

        Return buffer
    End Function


    Public Sub Clear()
        _bufferQ.Clear()
    End Sub

    Public Function Count() As Integer

        Return _bufferQ.Count()

    End Function


    Public Property GaindB() As Single
        Get
            ' Inverse of the constructor's conversion; a gain of 0.5 reads back as about -6.02 dB.
            Return 20 * Math.Log10(_gain)
        End Get
        Set(ByVal Value As Single)
            _gain = 10 ^ (Value / 20.0)
        End Set
    End Property

    Public Property Mute() As Boolean
        Get
            Return _mute
        End Get
        Set(ByVal Value As Boolean)
            _mute = Value
        End Set
    End Property

    Public WriteOnly Property BufferSize() As Int64
        Set(ByVal Value As Int64)
            _bufferSize = Value
        End Set
    End Property

    Public WriteOnly Property Channels() As Short
        Set(ByVal Value As Short)
            _channels = Value
        End Set
    End Property

    Public Property BufferQ() As Queue
        Get
            ' The getter hands out a shallow copy, so callers can inspect the queue without
            ' dequeuing; the setter replaces the queue itself.
            Return CType(_bufferQ.Clone, Queue)
        End Get
        Set(ByVal Value As Queue)
            _bufferQ = Value
        End Set
    End Property

    Public Sub Release()
        _released = True
    End Sub

End Class
