Imports System.Math

Public Class FFTAnalyser

    Public Enum SpecAveraging
        LogAv = 0    'log(average frequencies)
        LinAv = 1    'average(log frequencies)
        LogAdd = 2   'log(add frequencies)          'add using averaged power frequencies to obtain parameters per octave
        LinAdd = 3   'add(log frequencies)
    End Enum

    Private _tran As New Lomont.LomontFFT
    Private _magType As Double = 1          'to do with rms level - I don't know how to interpret this!
    Private _windowType As Double = 1       'if I used multiple window types this would be selected here.  As it is, I use one only, so data is private.  If I ever allow windowtype to change, then I must adjust windowtype
    Private _scaleFac As Double             'determined in a function.  used to scale down the power spectrum values to something meaningful
    Private _rate As Double
    Private _freqLo As Single
    Private _freqHi As Single
    Private _lastBuffer() As Double

    ''' <summary>
    ''' Rate is the sample rate in Hz and sets the bin spacing used in DoThirdOct. FreqLo and FreqHi
    ''' bound the bands of every spectrum returned.
    ''' </summary>
    Public Sub New(ByVal Rate As Double, ByVal FreqLo As Single, ByVal FreqHi As Single)
        _rate = Rate
        _freqLo = FreqLo
        _freqHi = FreqHi
    End Sub

    ''' <summary>
    ''' Returns Buffer.Length/2 power values. These are averaged with the spectrum of a block made
    ''' from the second half of the previous buffer and the first half of this one. The first call,
    ''' or a call with a new length, returns the unaveraged spectrum.
    ''' </summary>
    Public Function PowerSpectrum(ByVal Buffer() As Double) As Double()
        'determined using a weighted function which allows for averaging of current and previous spectra
        'essential to remove 'rolling' artifacts due to the weighted function causing random low frequency fluctuations
        'half overlap but don't feel like using too many cops.  will use as required only
        Dim temp() As Double = GetPowerSpec(Buffer)     'gets the current power spectrum
        If _lastBuffer Is Nothing Then
            ' Only the array reference is kept. The caller must not refill this same array before
            ' the next call, or the overlap block is built from the new data.
            _lastBuffer = Buffer
            Return temp
        End If
        If _lastBuffer.Length <> Buffer.Length Then
            _lastBuffer = Buffer
            Return temp
        End If

        ' With 1024 samples, mix holds samples 512 to 1023 of the previous buffer followed by
        ' samples 0 to 511 of this one.
        Dim mix(Buffer.Length - 1) As Double
        Dim n As Integer = CInt(Buffer.Length / 2)
        Dim i As Integer
        'first shift so now the current buffer is in the second half of mix and last buffer is in the first half
        'note, the running buffer is always shifted by n/2.  therefore if n samples are present in two sequential buffers, then sample n/2+1 to n in buffer 1 becomes sample 1 to n/2 in buffer 2!
        For i = 0 To n - 1
            mix(i) = _lastBuffer(i + n)
            mix(i + n) = Buffer(i)
        Next i
        Dim temp2() As Double = GetPowerSpec(mix)    'don't want to mess up power spec, so use an intermediate variable        
        _lastBuffer = Buffer

        For i = 0 To n - 1
            'now average the two power spectrums to get an average figure
            temp(i) = (temp(i) + temp2(i)) * 0.5
        Next i
        Return temp
    End Function

    Public Function Spectrum(ByVal Buffer() As Double) As CPBSpectrum
        'determined using a weighted function which allows for averaging of current and previous spectra
        'essential to remove 'rolling' artifacts due to the weighted function causing random low frequency fluctuations
        'half overlap but don't feel like using too many cops.  will use as required only
        Dim temp As CPBSpectrum = GetSpec(Buffer)     'gets the current power spectrum
        ' _lastBuffer is shared with PowerSpectrum, so interleaving calls to both overlaps against
        ' whichever buffer was passed last.
        If _lastBuffer Is Nothing Then
            _lastBuffer = Buffer
            Return temp
        End If
        If _lastBuffer.Length <> Buffer.Length Then
            _lastBuffer = Buffer
            Return temp
        End If

        Dim mix(Buffer.Length - 1) As Double
        Dim n As Integer = CInt(Buffer.Length / 2)
        Dim i As Integer
        'first shift so now the current buffer is in the second half of mix and last buffer is in the first half
        'note, the running buffer is always shifted by n/2.  therefore if n samples are present in two sequential buffers, then sample n/2+1 to n in buffer 1 becomes sample 1 to n/2 in buffer 2!
        For i = 0 To n - 1
            mix(i) = _lastBuffer(i + n)
            mix(i + n) = Buffer(i)
        Next i
        Dim temp2 As CPBSpectrum = GetSpec(mix)       'don't want to mess up power spec, so use an intermediate variable  

        _lastBuffer = Buffer

        'now average the two power spectrums to get an average figure
        Return SpecMath.LogAverage(temp, temp2)
    End Function

    ''' <summary>
    ''' After Reset the next call returns a single-buffer spectrum, and overlap averaging resumes
    ''' from the call after that.
    ''' </summary>
    Public Sub Reset()
        'force an average with a similar buffer the next time a spectrum is deduced
        _lastBuffer = Nothing
    End Sub

    ''' <summary>
    ''' Windows the buffer, transforms it and returns power for bins 0 to n/2-1. n must be at least
    ''' 2, since the window divides by n-1.
    ''' </summary>
    Private Function GetPowerSpec(ByVal Buffer() As Double) As Double()
        'this routine widowns and then FFT's the spectrum, determining the power spectrum
        'windowing uses the Hann function (with big dips at the end...ugly.  but must preserve the amplitude!)
        'what does the magtype refer to?
        'the FFT pads a zero to each value
        'the CPB to contain the values after the fft to third octave values
        'Create an FFT Object
        Dim n As Integer = Buffer.Length
        ' Power is scaled by 2/n² per bin, e.g. about 1.9e-6 for n = 1024. This is reset on every
        ' call.
        _scaleFac = 2 / (CDbl(n) * n)
        Dim tran As New Lomont.LomontFFT
        Dim temp(2 * n - 1) As Double
        Dim i As Integer
        Dim magsq As Double
        Dim omega As Single = CSng(2 * PI / (n - 1))
        Dim powerSpec(CInt((n / 2) - 1)) As Double

        'fill the array to be FFT'd
        'window it. standard Hann function is b0 to = 1/2(1-cos(ix)) where x=2PI/(n-1) -> for even vals 2/n to n-1.  for odd vals power is thrown away as an energy resident

        For i = 0 To 2 * n - 1 Step 2
            ' 1 - cos is twice the Hann window, making up for the Hann window halving the mean
            ' amplitude. It is zero at the first and last sample. The data is interleaved
            ' real/imaginary, so sample k goes to index 2k with a zero imaginary part.
            temp(i) = Buffer(i / 2) * (1 - Cos(CSng(i / 2) * omega))           'WINDOWED Vrms values
            temp(i + 1) = 0
        Next i

        'FFT the time domain array it to frequency domain                
        tran.TableFFT(temp, True)

        'Calculate the power spectrum

        For i = 0 To n - 1 Step 2    'only want to step to n values
            ' i steps over interleaved pairs up to n-1, so only the first n/2 bins below the
            ' Nyquist frequency are kept. For real input the upper half mirrors them.
            magsq = (temp(i) * temp(i) + temp(i + 1) * temp(i + 1)) * _scaleFac  'not dealing with square roots
            'if required, can convert to levels by 10log10(mag)
            powerSpec(CInt(i / 2)) = magsq
        Next i
        Return powerSpec
    End Function

    ''' <summary>
    ''' Spectra from Spectrum are always built with LogAdd.
    ''' </summary>
    Private Function GetSpec(ByVal Buffer() As Double) As CPBSpectrum
        'this routine widowns and then FFT's the spectrum, and then determines values for the third octave bands. 
        'the values are set up into a CPB object, which contains all stats about a spectrum 
        Return DoThirdOct(GetPowerSpec(Buffer), SpecAveraging.LogAdd)
    End Function

    ''' <summary>
    ''' Each band runs from centre / 2^(1/6) to centre * 2^(1/6). Bins wholly inside add in full,
    ''' and each edge bin adds only the part inside the band, taking bin k to span k-0.5 to k+0.5
    ''' spacings. LogAv gives 10log10 of band power per Hz and LogAdd gives 10log10 of band power.
    ''' LinAv gives the sum of per-bin dB divided by band width, and LinAdd that sum alone. -999 is
    ''' written when the total is not positive.
    ''' </summary>
    Public Function DoThirdOct(ByVal PowerSpec() As Double, ByVal AvType As SpecAveraging) As CPBSpectrum
        'from the power spectrum given, create a third octave ctp and from this decide whether the bands are valid
        'Alignment process
        'this is simply changing the power spectra

        Dim temp As New CPBSpectrum(SpecBandwidth.ThirdOct, _freqLo, _freqHi)
        'some variables
        Dim band As Integer
        Dim centres() As Single = temp.Frequencies
        Dim bin As Integer
        Dim edgeLo As Single
        ' PowerSpec holds half the sample count, so this spacing is rate / samples. For example,
        ' 44100 Hz with 1024 samples gives 512 bins of about 43.07 Hz.
        Dim binWidth As Single = CSng(_rate / (2 * PowerSpec.Length))    '2*no. of samples in the FFT
        Dim edgeHi As Single
        For band = 0 To centres.GetUpperBound(0)
            'determine limits to add the power spectrum to
            'this amount can be determined or dubious or ok, but how the method by which it is determined
            'Does the averaging by using triangular averages

            'centres(band) = middle of the band.
            'determine edges of each band
            'determine lower frequency
            edgeLo = centres(band) / 1.12246204830937
            edgeHi = centres(band) * 1.12246204830937
            ' Nearest bin to the lower edge, which is bin 21 in the example.
            bin = CInt(Int(edgeLo / binWidth + 0.5))
            'set up the edges of the bands first based on the band lo and band hi.  no safeguards added for coincidental extreme working
            'this process defines the values for the beginning and end of thirdoctave bands
            'bandlo and band hi for each are to provide the 20% limits - but this is not right!
            Dim sum As Single
            Select Case AvType
                Case SpecAveraging.LogAv, SpecAveraging.LogAdd
                    ' This is the part of the bin above the lower edge, 0.5 - (20.69 - 21) = 0.81
                    ' in the example.
                    sum = CSng(PowerSpec(bin) * (0.5 - (edgeLo / binWidth - CDbl(bin))))  'probably makes this continuous?
                    'correct interpolation formula following (x2-x) * y1 + (x-x1) * y2 - does he use a triangular method? - This appears to have been derived (probably correct) but wrong.  should be x1 which is first number
                Case SpecAveraging.LinAv, SpecAveraging.LinAdd
                    If PowerSpec(bin) <= 0 Then
                        sum = -999
                    Else
                        sum = CSng(10 * Log10(PowerSpec(bin)) * (0.5 - (edgeLo / binWidth - CDbl(bin)))) 'the average level then
                    End If
            End Select

            bin += 1
            ' Adds bins lying wholly below the upper edge, bins 22 to 25 in the example. Every
            ' band touches at least two bins. The highest band's upper edge must fall within the
            ' bins held, or PowerSpec is indexed past its end.
            Do While bin + 0.5 < edgeHi / binWidth
                'this function basically averages over 1/3 octave levels
                Select Case AvType
                    Case SpecAveraging.LogAv, SpecAveraging.LogAdd
                        sum = CSng(sum + PowerSpec(bin))
                    Case SpecAveraging.LinAv, SpecAveraging.LinAdd
                        If PowerSpec(bin) <= 0 Then
                            sum = -999
                        Else
                            sum = CSng(sum + 10 * Log10(PowerSpec(bin)))
                        End If
                End Select
                bin += 1
            Loop

            'form the frequency based on the mean spacing's i.e. arithmetic mean about the level

            Select Case AvType
                Case SpecAveraging.LogAv
                    ' This is the part of the last bin below the upper edge, 0.5 + (26.06 - 26) =
                    ' 0.56 in the example. LogAv then divides by band width in Hz to give a level
                    ' per Hz.
                    sum = CSng(sum + PowerSpec(bin) * (0.5 + (edgeHi / binWidth - CDbl(bin))))    'determine the power spectrum for the level to adjust down
                    If sum <= 0 Then
                        temp.SetLevel(-999, centres(band))
                    Else
                        temp.SetLevel(CSng(10 * Log10(sum / (edgeHi - edgeLo))), centres(band))  'set the 3rd octave level squared (each sample may be in 2 thirdoctave bands?)
                    End If
                Case SpecAveraging.LogAdd
                    sum = CSng(sum + PowerSpec(bin) * (0.5 + (edgeHi / binWidth - CDbl(bin))))    'determine the power spectrum for the level to adjust down
                    If sum <= 0 Then
                        temp.SetLevel(-999, centres(band))
                    Else
                        temp.SetLevel(CSng(10 * Log10(sum)), centres(band))  'set the 3rd octave level squared (each sample may be in 2 thirdoctave bands?)
                    End If
                Case SpecAveraging.LinAv
                    sum = CSng(sum + 10 * Log10(PowerSpec(bin)) * (0.5 + (edgeHi / binWidth - CDbl(bin))))    'determine the power spectrum for the level to adjust down
                    If sum <= 0 Then
                        temp.SetLevel(-999, centres(band))
                    Else
                        temp.SetLevel(sum / (edgeHi - edgeLo), centres(band))  'set the 3rd octave level squared (each sample may be in 2 thirdoctave bands?)
                    End If
                Case SpecAveraging.LinAdd
                    sum = CSng(sum + 10 * Log10(PowerSpec(bin)) * (0.5 + (edgeHi / binWidth - CDbl(bin))))    'determine the power spectrum for the level to adjust down
                    If sum <= 0 Then
                        temp.SetLevel(-999, centres(band))
                    Else
                        temp.SetLevel(sum, centres(band))  'set the 3rd octave level squared (each sample may be in 2 thirdoctave bands?)
                    End If
            End Select
        Next band
        Return temp
    End Function
End Class
