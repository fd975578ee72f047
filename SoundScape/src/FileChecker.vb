' Checks that a WAV file has an allowed bit depth and the expected sample rate and channel count,
' and if it does, reads it block by block to measure its sound levels. Check validates the header
' through the WaveStreamReader and, on success, calls ReadLevels. ReadLevels turns each block of
' interleaved samples into per-channel values of magnitude up to about 1. Each block feeds three
' accumulators: plain mean-square energy, energy after per-channel A_Filter objects, and an FFT
' spectrum averaged over channels. The level and spectrum properties report the results after
' Check has returned True.
Imports GALVENIA.Audio.FilterGeneral

Public Class FileChecker

    Private _reader As WaveStreamVB.WaveStreamReader

    Private _bitsPerSample As Short
    ''' <summary>
    ''' Bit depths that Check accepts; the decoder in ReadLevels has a case for each of these three.
    ''' </summary>
    Private _bitsAllowed() As Short = {8, 16, 24}
    ''' <summary>
    ''' Samples per channel in one block, which is also the length of each FFT input and the time
    ''' step used by the accumulators.
    ''' </summary>
    Private _bufferSize As Long = 8192

    Private _rate As Integer
    Private _channels As Short

    ''' <summary>
    ''' Time constant in seconds for the running exponential level.
    ''' </summary>
    Private _timeConst As Single = 0.125

    Private _aWt() As Filter
    Private _analyser As GALVENIA.Spectrum.FFTAnalyser
    Private _linAcc, _aAcc As LevelAccumulator
    Private _sAcc As SpecAccumulator

    Private _freqLo As Single = 100
    Private _freqHi As Single = 10000

    Private _error As String

    ''' <summary>
    ''' Keeps a plain energy sum for Leq and an exponentially smoothed energy whose extremes give
    ''' Lmax and Lmin.
    ''' </summary>
    Private Class LevelAccumulator

        Private _total As Single = 0
        Private _rectified As Single = 0
        Private _max, _min As Single
        Private _nValues As Integer = 0

        Private _tMult1, _tMult2, _tMult3 As Single

        ''' <summary>
        ''' With 8192 samples at 44100 Hz, tmult is about 0.1858 s, so tMult2 is about 1.486, tMult1
        ''' is exp(-1.486), about 0.226, and tMult3 is about 0.521.
        ''' </summary>
        Public Sub New(ByVal Rate As Single, ByVal BufferSize As Long, ByVal TimeConst As Single)

            Dim tmult As Single

            tmult = BufferSize / Rate

            _tMult1 = Math.Exp(-tmult / TimeConst)
            _tMult2 = tmult / TimeConst
            _tMult3 = (1 - _tMult1) / _tMult2

        End Sub

        Public Sub Accumulate(ByVal Energy As Single)

            _total += Energy

            ' The first value seeds the smoothed level and both extremes, so no earlier state is
            ' needed.
            If _nValues = 0 Then
                _rectified = Energy * _tMult3
                _max = _rectified
                _min = _rectified
            Else
                ' tMult2 * tMult3 equals 1 - tMult1, so this is an exponential average: the old
                ' level keeps weight tMult1 and the new block energy gets the rest.
                _rectified = _rectified * _tMult1 + Energy * _tMult2 * _tMult3
                If _rectified > _max Then _max = _rectified
                If _rectified < _min Then _min = _rectified
            End If

            _nValues += 1

        End Sub

        ''' <summary>
        ''' _max and _min are left as they are, but the next Accumulate overwrites them because
        ''' _nValues is back to zero.
        ''' </summary>
        Public Sub Reset()

            _total = 0
            _rectified = 0
            _nValues = 0

        End Sub

        ''' <summary>
        ''' Gives the mean block energy in dB relative to a full-scale value of 1; -999 marks an
        ''' empty or all-silent run, where the log cannot be taken.
        ''' </summary>
        Public ReadOnly Property Leq() As Single
            Get
                If _nValues = 0 Or _total <= 0 Then
                    Return -999
                Else
                    Return 10 * Math.Log10(_total / _nValues)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Gives the highest smoothed level in dB, or -999 when it is not positive.
        ''' </summary>
        Public ReadOnly Property Lmax() As Single
            Get
                If _max <= 0 Then
                    Return -999
                Else
                    Return 10 * Math.Log10(_max)
                End If
            End Get
        End Property

        Public ReadOnly Property Lmin() As Single
            Get
                If _min <= 0 Then
                    Return -999
                Else
                    Return 10 * Math.Log10(_min)
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Does for whole spectra what LevelAccumulator does for single energies, combining spectra
    ''' through SpecMath.
    ''' </summary>
    Private Class SpecAccumulator

        Private _total As New GALVENIA.Spectrum.CPBSpectrum
        Private _rectified As New GALVENIA.Spectrum.CPBSpectrum
        Private _max As New GALVENIA.Spectrum.CPBSpectrum
        Private _min As New GALVENIA.Spectrum.CPBSpectrum
        Private _nValues As Integer = 0

        Private _tMult1, _tMult2, _tMult3 As Single

        Public Sub New(ByVal Rate As Single, ByVal BufferSize As Long, ByVal TimeConst As Single)

            Dim tmult As Single

            tmult = BufferSize / Rate

            _tMult1 = Math.Exp(-tmult / TimeConst)
            _tMult2 = tmult / TimeConst
            _tMult3 = (1 - _tMult1) / _tMult2

        End Sub

        Public Sub Accumulate(ByVal Spec As GALVENIA.Spectrum.CPBSpectrum)

            If _nValues = 0 Then
                _total = Spec.Clone
                _rectified = GALVENIA.Spectrum.SpecMath.Scale(Spec.Clone, _tMult3)
                _max = _rectified.Clone
                _min = _rectified.Clone
            Else
                _total = GALVENIA.Spectrum.SpecMath.LogAdd(_total, Spec)
                _rectified = GALVENIA.Spectrum.SpecMath.LogAdd(GALVENIA.Spectrum.SpecMath.Scale(_rectified, _tMult1),
                                                           GALVENIA.Spectrum.SpecMath.Scale(Spec, _tMult2 * _tMult3))
                ' Extremes are picked by the A-weighted overall level of the smoothed spectrum,
                ' and a copy of the whole spectrum is stored.
                Dim a As Single = _rectified.Awt.Level

                If a > _max.Awt.Level Then _max = _rectified.Clone
                If a < _min.Awt.Level Then _min = _rectified.Clone
            End If

            _nValues += 1
        End Sub

        Public Sub Reset()

            _total = New GALVENIA.Spectrum.CPBSpectrum
            _rectified = New GALVENIA.Spectrum.CPBSpectrum
            _nValues = 0

        End Sub

        ''' <summary>
        ''' Divides the accumulated total by the block count; with no data the empty total is
        ''' returned unscaled.
        ''' </summary>
        Public ReadOnly Property Leq() As GALVENIA.Spectrum.CPBSpectrum
            Get
                If _nValues = 0 Or Not _total.HasData Then
                    Return _total
                Else
                    Return GALVENIA.Spectrum.SpecMath.Scale(_total, 1.0F / _nValues)
                End If
            End Get
        End Property

        Public ReadOnly Property Lmax() As GALVENIA.Spectrum.CPBSpectrum
            Get
                Return _max
            End Get
        End Property

        Public ReadOnly Property Lmin() As GALVENIA.Spectrum.CPBSpectrum
            Get
                Return _min
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Returns False and sets ErrorMsg at the first mismatch or exception; on success it also runs
    ''' the full analysis before returning True.
    ''' </summary>
    Public Function Check(ByVal FileName As String, ByVal Rate As Integer, ByVal Channels As Short) As Boolean

        Try
            _reader = New WaveStreamVB.WaveStreamReader(FileName)

            _bitsPerSample = _reader.BitsPerSample

            Dim allowed As Boolean = False
            For n As Integer = 0 To _bitsAllowed.Length - 1
                If _bitsPerSample = _bitsAllowed(n) Then allowed = True
            Next n

            If Not allowed Then
                _error = "WAV file is " & Str(_bitsPerSample) & " bits, which is not an allowed value"
                _reader.Dispose()
                Return False
            End If

            ' The rate must match exactly.
            If _reader.SamplingFrequency <> Rate Then
                _error = "WAV file frequency is not" & Str(Rate) & " samples per second"
                _reader.Dispose()
                Return False
            End If

            If _reader.Channels <> Channels Then
                Select Case Channels
                    Case 1 : _error = "WAV file is not mono"
                    Case 2 : _error = "WAV file is not stereo"
                    Case Else : _error = "WAV file number of channels is not" & Str(Channels)
                End Select
                _reader.Dispose()
                Return False
            End If

        Catch ex As Exception
            _error = ex.Message
            If Not _reader Is Nothing Then _reader.Dispose()
            Return False
        End Try

        ' These are stored only after every check passes, because ReadLevels sizes its buffers
        ' from them.
        _rate = Rate
        _channels = Channels

        ReadLevels()

        Return True

    End Function


    Private Sub ReadLevels()

        ' One filter per channel, created once and reused for every block.
        Dim aFilters() As Filter = New A_Filter(_channels - 1) {}
        Dim n As Integer

        For n = 0 To _channels - 1 : aFilters(n) = New A_Filter : Next n

        _linAcc = New LevelAccumulator(_rate, _bufferSize, _timeConst)
        _aAcc = New LevelAccumulator(_rate, _bufferSize, _timeConst)
        _sAcc = New SpecAccumulator(_rate, _bufferSize, _timeConst)

        _analyser = New GALVENIA.Spectrum.FFTAnalyser(_rate, _freqLo, _freqHi)

        ' For 16-bit stereo this is 8192 * 2 * 2 = 32768 bytes per block.
        Dim bufferLen As Long = _bufferSize * (_bitsPerSample / 8) * _channels

        Dim samples() As Byte = New Byte(bufferLen - 1) {}

        Dim bytesRead, samplesRead As Long
        Dim values()() As Double = New Double(_channels - 1)() {}

        For n = 0 To _channels - 1 : values(n) = New Double(_bufferSize - 1) {} : Next n


        ' Only whole blocks are counted, so a tail shorter than bufferLen is not read.
        Dim buffers As Long = Int(_reader.Length / bufferLen)

        Dim p As New ProgressForm
        p.Heading = "Analysing file ..."
        p.MinValue = 0
        p.MaxValue = buffers - 1
        p.Value = 0
        p.Show()

        Dim i, j, k As Integer

        For i = 0 To buffers - 1

            bytesRead = _reader.Read(samples, bufferLen)
            ' Converts bytes back to frames; a full 16-bit stereo block gives 32768 / 4 = 8192.
            samplesRead = bytesRead / ((_bitsPerSample / 8) * _channels)

            If bytesRead > 0 Then

                Dim sample As Long = 0
                Dim byteLen As Short = _bitsPerSample / 8

                ' Bytes are interleaved by frame, channel after channel, so one running offset
                ' walks through them in order.
                For j = 0 To _bufferSize - 1

                    For k = 0 To _channels - 1
                        Select Case _bitsPerSample
                            Case 8
                                ' 8-bit data is unsigned: byte 255 gives 1 and byte 0 gives
                                ' -127/128.
                                values(k)(j) = (samples(sample) - 127) / 128
                            Case 16
                                values(k)(j) = BitConverter.ToInt16(samples, sample) / 32768
                            Case 24
                                ' Little-endian 24-bit: the low byte is unsigned and the upper two
                                ' bytes form a signed Int16, so 0x00 0x00 0x80 gives -8388608 /
                                ' 8388608 = -1.
                                values(k)(j) = (samples(sample) + 256 * BitConverter.ToInt16(samples, sample + 1)) / 8388608
                        End Select
                        sample += byteLen

                    Next k


                Next j


                Dim s(_channels - 1) As GALVENIA.Spectrum.CPBSpectrum

                For k = 0 To _channels - 1

                    s(k) = _analyser.Spectrum(values(k))

                Next k

                ' Per-channel spectra are merged into one by SpecMath.LogAverage before they are
                ' accumulated.
                _sAcc.Accumulate(GALVENIA.Spectrum.SpecMath.LogAverage(s))
                _linAcc.Accumulate(Energy(values, samplesRead))

                Dim aValues(_channels - 1)() As Double

                For k = 0 To _channels - 1
                    aValues(k) = aFilters(k).DoFilter(values(k))
                Next k

                _aAcc.Accumulate(Energy(aValues, samplesRead))

            End If

            p.Value = i
            p.Refresh()
        Next i

        p.Close()
        p.Dispose()

        _reader.Dispose()

    End Sub

    ''' <summary>
    ''' Mean square over SamplesRead frames and all channels; with values in about -1 to 1 the
    ''' result is at most about 1.
    ''' </summary>
    Private Function Energy(ByVal buffer()() As Double, ByVal SamplesRead As Long) As Single

        Dim sum As Single = 0

        For j As Integer = 0 To SamplesRead - 1
            For k As Integer = 0 To _channels - 1
                sum += buffer(k)(j) * buffer(k)(j)
            Next k
        Next j

        Return sum / (SamplesRead * _channels)

    End Function

    ''' <summary>
    ''' Returns Nothing until ReadLevels has created the spectrum accumulator.
    ''' </summary>
    Public ReadOnly Property LeqSpec() As GALVENIA.Spectrum.CPBSpectrum
        Get
            If _sAcc Is Nothing Then Return Nothing
            Return _sAcc.Leq
        End Get
    End Property

    Public ReadOnly Property LmaxSpec() As GALVENIA.Spectrum.CPBSpectrum
        Get
            If _sAcc Is Nothing Then Return Nothing
            Return _sAcc.Lmax
        End Get
    End Property

    Public ReadOnly Property LminSpec() As GALVENIA.Spectrum.CPBSpectrum
        Get
            If _sAcc Is Nothing Then Return Nothing
            Return _sAcc.Lmin
        End Get
    End Property


    ''' <summary>
    ''' Unlike the spectrum properties these do not test for Nothing, so they need a successful
    ''' Check first.
    ''' </summary>
    Public ReadOnly Property LeqL() As Single
        Get
            Return _linAcc.Leq
        End Get
    End Property

    Public ReadOnly Property LmaxL() As Single
        Get
            Return _linAcc.Lmax
        End Get
    End Property

    Public ReadOnly Property LminL() As Single
        Get
            Return _linAcc.Lmin
        End Get
    End Property

    Public ReadOnly Property LeqA() As Single
        Get
            Return _aAcc.Leq
        End Get
    End Property

    Public ReadOnly Property LmaxA() As Single
        Get
            Return _aAcc.Lmax
        End Get
    End Property

    Public ReadOnly Property LminA() As Single
        Get
            Return _aAcc.Lmin
        End Get
    End Property

    ''' <summary>
    ''' Holds the reason for the latest failed Check.
    ''' </summary>
    Public ReadOnly Property ErrorMsg() As String
        Get
            Return _error
        End Get
    End Property


End Class
