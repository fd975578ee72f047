' Applies a filter derived from TL data to a multi-channel stream, sitting between an upstream
' sender and one downstream receiver. The filter is built either from paired frequency and value
' arrays or from a CPBSpectrum, and a separate copy serves each channel. Incoming buffers are
' filtered as they arrive and queued; output is withheld, with Nothing passed instead, until the
' queue first holds Settings.MaxQ buffers. Each downstream pull then delivers one queued buffer
' and pulls one new buffer from upstream, so the queue length stays constant.
Imports GALVENIA.Spectrum
Imports GALVENIA.Audio.FilterGeneral

Public Class TLFilter
    Implements IAudioReceiver, IAudioSender

    Public Class SpectrumSet
        Public TLFreq() As Single
        Public LVals() As Single
        Public Gain() As Single
        Public Rw As Single = -999
    End Class


    Dim _sender As IAudioSender
    Dim _bufferQ As New Queue
    Dim _released As Boolean = False
    ''' <summary>
    ''' Either _tlFreq with _tlValue or _tlSpec is set, depending on the constructor; MakeFilters
    ''' and Spectra check _tlFreq first.
    ''' </summary>
    Dim _tlFreq() As Single
    Dim _tlValue() As Single
    Dim _tlSpec As CPBSpectrum
    Dim _fil() As Filter
    ''' <summary>
    ''' Used for Channels and Rate while no sender is attached.
    ''' </summary>
    Dim _defChannels As Integer = Settings.StdChannels
    Dim _defRate As Integer = Settings.StdRate

    ''' <summary>
    ''' Runs before any sender exists, so filters are built for the default channel count and rate.
    ''' </summary>
    Public Sub New(ByVal TLFreq() As Single, ByVal TLValue() As Single)

        _tlFreq = TLFreq
        _tlValue = TLValue

        MakeFilters()

    End Sub

    Public Sub New(ByVal TLSpec As CPBSpectrum)

        _tlSpec = TLSpec

        MakeFilters()

    End Sub

    Public ReadOnly Property BufferSize() As Int64 Implements IAudioSender.BufferSize
        Get
            If _sender IsNot Nothing Then Return _sender.BufferSize
        End Get
    End Property

    Public ReadOnly Property Channels() As Short Implements IAudioSender.Channels
        Get
            If _sender Is Nothing Then Return _defChannels
            Return _sender.Channels
        End Get
    End Property

    Public ReadOnly Property Rate() As Integer Implements IAudioSender.Rate
        Get
            If _sender Is Nothing Then Return _defRate
            Return _sender.Rate
        End Get
    End Property

    ''' <summary>
    ''' Channel 0's filter is designed once and cloned for the others, giving each channel its own
    ''' instance; with neither kind of TL data the array is sized but its entries stay Nothing.
    ''' </summary>
    Private Sub MakeFilters()
        Dim nChan As Integer
        Dim chan As Integer

        nChan = Channels
        If nChan = 0 Then Exit Sub
        ReDim _fil(nChan - 1)

        ' set up filters
        If _tlFreq IsNot Nothing Then
            _fil(0) = New IIRFilterFromTL(_tlFreq, _tlValue, Rate, 6)
        ElseIf _tlSpec IsNot Nothing Then
            _fil(0) = New PZFilterFromTL(_tlSpec, Rate, 2)
        Else
            Exit Sub
        End If

        For chan = 1 To nChan - 1
            _fil(chan) = _fil(0).Clone
        Next

    End Sub

    Public Sub AddSender(ByVal Sender As IAudioSender) Implements IAudioReceiver.AddSender
        Dim i As Integer

        ' Filters are rebuilt only when the new sender's channel count or rate differs from the
        ' current values, which before the first sender are the defaults.
        If Not Sender.Channels = Channels Or Not Sender.Rate = Rate Then
            _sender = Sender

            ' set up filters
            MakeFilters()
        Else
            _sender = Sender
        End If

        ' Old filtered audio is discarded, then MaxQ pulls refill the queue, each answered by the
        ' sender through AcceptAudio.
        _bufferQ.Clear()
        For i = 0 To Settings.MaxQ - 1
            _sender.SendAudio(Me)
        Next

    End Sub

    Public Sub AcceptAudio(ByVal buffer As System.Single()(), ByVal Sender As IAudioSender) Implements IAudioReceiver.AcceptAudio
        Dim chan As Integer
        Dim filtData As Single()()

        ' A null input is filtered as a zero buffer of Channels by BufferSize samples, so a
        ' filtered buffer is still queued.
        If buffer Is Nothing Then
            ReDim buffer(Channels - 1)
            For chan = 0 To Channels - 1
                Dim b(BufferSize - 1) As Single
                buffer(chan) = b
            Next
        End If

        ReDim filtData(Channels - 1)
        For chan = 0 To Channels - 1
            filtData(chan) = _fil(chan).DoFilter(buffer(chan))
        Next
        _bufferQ.Enqueue(filtData)

        ' Latches once the queue reaches MaxQ; neither ClearBuffers nor AddSender resets it.
        If Not _released Then
            If _bufferQ.Count = Settings.MaxQ Then
                _released = True
            End If
        End If

    End Sub

    Public Sub SendAudio(ByVal Receiver As IAudioReceiver) Implements IAudioSender.SendAudio
        Dim filtData As Single()()

        ' Whatever is delivered, the upstream sender is then asked for one more buffer.
        If _bufferQ.Count = 0 Or Not _released Then
            Receiver.AcceptAudio(Nothing, Me)
        Else
            filtData = CType(_bufferQ.Dequeue, Single()())
            Receiver.AcceptAudio(filtData, Me)
        End If

        _sender.SendAudio(Me)

    End Sub

    Public Sub ClearBuffers()

        _bufferQ.Clear()

    End Sub

    ''' <summary>
    ''' Input frequencies and values plus channel 0's filter power gain, converted from Double to
    ''' Single.
    ''' </summary>
    Public ReadOnly Property Spectra() As SpectrumSet
        Get
            Dim s As New SpectrumSet
            Dim gain() As Double
            Dim i As Integer

            ' load frequencies and levels
            If _tlFreq IsNot Nothing Then
                s.TLFreq = _tlFreq
                s.LVals = _tlValue
            Else
                s.TLFreq = _tlSpec.Frequencies
                ReDim s.LVals(s.TLFreq.Length - 1)
                For i = 0 To s.TLFreq.Length - 1
                    ' Levels are negated. -999 marks a band whose status is not Status_OK, the same
                    ' marker Rw keeps when no CPBSpectrum is given.
                    If _tlSpec.Levels(i).Status = SpecStatus.Status_OK Then
                        s.LVals(i) = -_tlSpec.Levels(i).Level
                    Else
                        s.LVals(i) = -999
                    End If
                Next
                s.Rw = _tlSpec.Rw.Level
            End If

            If _fil.Length = 0 Then Return s

            ' load filter responses
            gain = _fil(0).PowerGain
            ReDim s.Gain(gain.Length - 1)
            For i = 0 To gain.Length - 1
                s.Gain(i) = gain(i)
            Next

            Return s
        End Get
    End Property

End Class
