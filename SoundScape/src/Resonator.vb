' Works as a two-pole resonant filter between an upstream IAudioSender and a downstream receiver.
' AddSender copies the sender's format, fills in default parameters, calibrates the output gain
' and prefills a queue by pulling MaxQ buffers. Calibration shares the audio path: SetGain raises
' _settingGain and pulls a buffer, and AcceptAudio diverts that one buffer to SetGainReturn
' instead of queuing it. Filtering happens at send time, so parameter changes also reach buffers
' already queued.
Imports System.Math

Public Class Resonator
    Implements IAudioSender, IAudioReceiver
    Private _sender As IAudioSender
    Private _bufferQ As Queue = New Queue
    Private _released As Boolean = False
    Private _bufferSize As Long
    Private _channels As Short
    Private _rate As Integer
    ''' <summary>
    ''' -1 here and in _R means the value is not set yet; AddSender then substitutes Rate/4 and 0.5.
    ''' </summary>
    Private _fc As Double = -1
    Private _R As Double = -1
    Public Property CriticalFrequency() As Double
        Get
            Return _fc
        End Get
        Set(ByVal Value As Double)
            ' The check needs the sender's rate, so before a sender is attached any value is
            ' accepted; afterwards it must lie in [0, Rate/2).
            If Not _sender Is Nothing AndAlso (Value < 0 Or Value >= _rate / 2) Then MessageBox.ShowBox("Invalid frequency specified", MessageBoxButtons.OK) : Exit Property
            _fc = Value
            SetGain()
        End Set
    End Property
    Public Property Resonance() As Double
        Get
            Return _R
        End Get
        Set(ByVal Value As Double)
            ' R strictly inside (0,1) keeps the poles inside the unit circle, so the recursion
            ' stays bounded.
            If Value <= 0 Or Value >= 1 Then MessageBox.ShowBox("Resonance must be netween 0 and 1", MessageBoxButtons.OK) : Exit Property
            _R = Value
            SetGain()
        End Set
    End Property
    Private _sigLeveldB As Double = 0
    Public Property SignalLeveldB() As Single
        Get
            Return _sigLeveldB
        End Get
        Set(ByVal Value As Single)
            _sigLeveldB = Value
            If _sender Is Nothing Then Exit Property
            SetGain()
        End Set
    End Property
    Private _gainMult As Double = 1
    Private _settingGain As Boolean = False
    Private Sub SetGain()
        If _sender Is Nothing Then Exit Sub
        ' If the sender answers with Nothing, AcceptAudio exits before clearing this flag, so the
        ' next real buffer becomes the calibration buffer.
        _settingGain = True
        _sender.SendAudio(Me)
    End Sub
    Private _analyser As GALVENIA.Spectrum.FFTAnalyser  '** Used to set the gain
    Private Sub SetGainReturn(ByVal buffer As Single()())
        ' The gain is reset first so the measurement sees the unscaled filter output.
        _gainMult = 1
        Dim OutBuffers As Double()() = DoResonatorD(buffer)
        Dim CPBS(_channels - 1) As GALVENIA.Spectrum.CPBSpectrum
        Dim AvM As Single = 0
        For I As Integer = 0 To _channels - 1
            CPBS(I) = _analyser.Spectrum(OutBuffers(I))
            ' Each channel's Awt level in dB becomes a linear amplitude, and these are averaged.
            ' Example: target 0 dB with every channel at 6 dB gives AvM ≈ 1.995 and _gainMult ≈
            ' 0.50.
            AvM += 10 ^ (CPBS(I).Awt.Level / 20)
        Next
        AvM /= _channels
        _gainMult = 10 ^ (_sigLeveldB / 20) / AvM
    End Sub
    ''' <summary>
    ''' Computes y[n] = x[n] - x[n-2] + A1*y[n-1] + A2*y[n-2] per channel, then scales by A0; the
    ''' poles sit at radius R and angle f. With the defaults fc = Rate/4 and R = 0.5: f = π/2, A1 ≈
    ''' 0, A2 = -0.25, A0 = 0.375*_gainMult.
    ''' </summary>
    Private Function DoResonator(ByVal BufferIn As Single()()) As Single()()
        Dim A1, A2, A0, f As Double
        f = 2 * Pi * _fc / _rate
        A1 = 2 * _R * Cos(f)
        A2 = -_R * _R
        A0 = _gainMult * (1 - _R * _R) / 2

        Dim BufferOut(_channels - 1)() As Single
        Dim ArrayIn() As Single
        Dim LengthIn As Long
        For C As Integer = 0 To _channels - 1
            ArrayIn = BufferIn(C)
            LengthIn = ArrayIn.Length
            ReDim BufferOut(C)(LengthIn - 1)
            ' These two lines are the recursion with earlier samples taken as zero, so no state
            ' carries between buffers and each channel needs at least two samples.
            BufferOut(C)(0) = ArrayIn(0)
            BufferOut(C)(1) = CType(ArrayIn(1) + A1 * BufferOut(C)(0), Single)
            For I As Integer = 2 To LengthIn - 1
                BufferOut(C)(I) = CType(ArrayIn(I) - ArrayIn(I - 2) + A1 * BufferOut(C)(I - 1) + A2 * BufferOut(C)(I - 2), Single)
            Next
            For I As Integer = 0 To LengthIn - 1
                BufferOut(C)(I) = CType(BufferOut(C)(I) * A0, Single)
            Next
        Next
        Return BufferOut
    End Function

    Private Function DoResonatorD(ByVal BufferIn As Single()()) As Double()()
        Return ToDouble(DoResonator(BufferIn))
    End Function

    Private Function ToDouble(ByVal BufferIn As Single()()) As Double()()
        Dim BufferOut(_channels - 1)() As Double
        Dim ArrayIn() As Single
        Dim ArrayOut() As Double
        For C As Integer = 0 To _channels - 1
            ArrayIn = BufferIn(C)
            ReDim ArrayOut(ArrayIn.Length - 1)
            For I As Integer = 0 To ArrayIn.Length - 1
                ArrayOut(I) = ArrayIn(I)
            Next
            BufferOut(C) = ArrayOut
        Next
        Return BufferOut
    End Function
#Region " IAudioSender methods & properties "
    Public ReadOnly Property BufferSize() As Long Implements SoundScape.IAudioSender.BufferSize
        Get
            ' Exit Property in a getter returns the type's default, so these report 0 until a
            ' sender is attached.
            If _sender Is Nothing Then Exit Property
            Return _bufferSize
        End Get
    End Property
    Public ReadOnly Property Channels() As Short Implements SoundScape.IAudioSender.Channels
        Get
            If _sender Is Nothing Then Exit Property
            Return _channels
        End Get
    End Property
    Public ReadOnly Property Rate() As Integer Implements SoundScape.IAudioSender.Rate
        Get
            If _sender Is Nothing Then Exit Property
            Return _rate
        End Get
    End Property
#End Region
#Region " IAudioReceiver methods & properties "
    Public Sub AddSender(ByVal Sender As SoundScape.IAudioSender) _
    Implements SoundScape.IAudioReceiver.AddSender
        _sender = Sender
        _bufferSize = _sender.BufferSize
        _channels = _sender.Channels
        _rate = _sender.Rate
        If _fc = -1 Then _fc = _rate / 4
        If _R = -1 Then _R = 0.5
        ' The analyser is built from the current FrequencyLo and FrequencyHi, which must therefore
        ' be set before AddSender; SetGain below needs it.
        _analyser = New GALVENIA.Spectrum.FFTAnalyser(_rate, _freqLo, _freqHi)
        SetGain()
        _bufferQ.Clear()
        For I As Integer = 0 To MaxQ - 1
            _sender.SendAudio(Me)
        Next
    End Sub
    Public Sub AcceptAudio(Buffer As Single()(), ByVal Sender As SoundScape.IAudioSender) _
    Implements SoundScape.IAudioReceiver.AcceptAudio
        If Buffer Is Nothing Then Exit Sub
        If _settingGain Then
            _settingGain = False
            SetGainReturn(Buffer)
            Exit Sub
        End If
        _bufferQ.Enqueue(Buffer)
        If Not _released Then
            ' Once the queue first reaches MaxQ this latch stays set, even across a later
            ' AddSender.
            If _bufferQ.Count = MaxQ Then _released = True
        End If
    End Sub
    Sub SendAudio(ByVal Receiver As IAudioReceiver) _
    Implements IAudioSender.SendAudio
        Dim BufferOut()() As Single
        ' After replying, one buffer is always pulled from upstream; its answer arrives through
        ' AcceptAudio and tops up the queue.
        If _bufferQ.Count = 0 Or Not _released Then
            Receiver.AcceptAudio(Nothing, Me)
        Else
            Dim BufferIn()() As Single = CType(_bufferQ.Dequeue, Single()())
            BufferOut = DoResonator(BufferIn)
            Receiver.AcceptAudio(BufferOut, Me)
        End If
        _sender.SendAudio(Me)
    End Sub
#End Region
    Private _freqLo As Single = 100
    Public WriteOnly Property FrequencyLo() As Single
        Set(ByVal Value As Single)
            _freqLo = Value
        End Set
    End Property
    Private _freqHi As Single = 10000
    Public WriteOnly Property FrequencyHi() As Single
        Set(ByVal Value As Single)
            _freqHi = Value
        End Set
    End Property

End Class
