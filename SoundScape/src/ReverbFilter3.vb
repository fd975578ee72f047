Imports GALVENIA.Audio.FilterGeneral
Imports GALVENIA.Spectrum

''' <summary>
''' Fits FIR zeros so that the power gain of one pass through a delay line matches, band by band,
''' the loss per pass implied by the reverberation time.
''' </summary>
Public Class ReverbFilter3

    Inherits Filter

    Private _nZeros As Integer

    ' Public Methods
    Public Sub New(RTVals As CPBSpectrum, _
            DelaySamples As Long, _
            SampleRate As Double, _
            NZeros As Integer)

        MyBase.New()

        ' Parameters are the (x, y) of each conjugate zero pair, followed by one real zero, so
        ' there are 3 values for one pair and 5 for two. The {0.0} fallback never reaches the
        ' solver because Create rejects other counts.
        Dim initialParms() As Double = {0.0}
        ' Use this initial value for 1 allpass filter
        If NZeros = 1 Then
            initialParms = {0.0, 0.0, -0.5} ' Minus sign assures a left-hand complex plane zero on the real axis
            ' Use these values for 2 allpass filters
        ElseIf NZeros = 2 Then
            initialParms = {0.0, 0.0, 0.1, 0.1, -0.5}
        End If

        Create(RTVals, DelaySamples, SampleRate, NZeros, initialParms)

    End Sub

    ' Public Methods
    Public Sub New(RTVals As CPBSpectrum, _
            DelaySamples As Long, _
            SampleRate As Double, _
            NPoleZeros As Integer, _
            InitialParameters() As Double)

        MyBase.New()

        Create(RTVals, DelaySamples, SampleRate, NPoleZeros, InitialParameters)

    End Sub

    Public Sub Create(RTVals As CPBSpectrum, _
            DelaySamples As Long, _
            SampleRate As Double, _
            NZeros As Integer, _
            InitialParameters() As Double)

        If NZeros <> 1 And NZeros <> 2 Then
            Throw New Exception("Must specify 1 or 2 zeros")
        End If

        _nZeros = NZeros

        Dim RTInterp As CPBSpectrum

        ' Returns Nothing when fewer than two bands are set.
        RTInterp = Extend(RTVals, SampleRate)

        If RTInterp Is Nothing Then
            Throw New Exception("Require at least two TL values to be set")
        End If

        ' Have to interpolate specified points and at the top and bottom of the spectrum
        ' The RT specification toends to go to zero at low frequencies and stay at the first
        ' spec value at high frequencies

        Dim T60s() As SpecValue
        T60s = RTInterp.Levels
        Dim Freqs() As Single
        Freqs = RTInterp.Frequencies
        Dim i As Integer

        For i = 0 To T60s.Length - 1
            If T60s(i).Status = SpecStatus.Status_OK Then
                _npts += 1
            End If
        Next
        ReDim _xn(_npts - 1)
        ReDim _yn(_npts - 1)
        ReDim _val(_npts - 1)
        ReDim _valWt(_npts - 1)
        _npts = 0
        _wtMult = 0.0F
        Dim theta As Single
        Dim pow As Single
        For i = 0 To T60s.Length - 1
            If T60s(i).Status = SpecStatus.Status_OK Then
                ' Loss in dB per pass: a pass lasts DelaySamples / SampleRate seconds, and the RT
                ' is the time taken to fall 60 dB. Example: 1500 samples at 48000 Hz with an RT of
                ' 1 s give -1.875 dB. A zero RT divides by zero.
                _val(_npts) = (60 * DelaySamples) / (-T60s(i).Level * SampleRate)
                ' The band frequency is placed on the unit circle at angle 2*pi*f/fs.
                theta = 2 * Math.PI * Freqs(i) / SampleRate
                _xn(_npts) = Math.Cos(theta)
                _yn(_npts) = Math.Sin(theta)
                pow = Math.Pow(10, _val(_npts) * 0.1)
                ' The weight pow/(1-pow) is the energy of the whole geometric train of repeats, so
                ' bands with long decay dominate the fit. Example: -1.875 dB gives pow 0.649 and
                ' weight 1.85, while an RT of 4 s gives -0.469 dB, pow 0.898 and weight 8.8.
                _valWt(_npts) = pow / (1 - pow)
                _wtMult += _valWt(_npts)
                _npts += 1
            End If
        Next
        ' For positive RTs pow lies between 0 and 1, so every weight is positive and the total
        ' cannot be zero.
        _wtMult = 1.0F / _wtMult  ' Had to wait unti we knew the total weighting

        _sampleRate = SampleRate

        Dim dsInitialPars As Double() = InitialParameters
        Dim dsStepSize As Double() = Nothing
        Dim lng As Integer

        Select Case _nZeros
            Case 1
                lng = 3
                dsStepSize = {0.1, 0.1, 0.1}
            Case 2
                lng = 5
                dsStepSize = {0.1, 0.1, 0.1, 0.1, 0.1}
        End Select


        ' Create a unit circle
        For i = 0 To 100
            theta = i * Math.PI / 100
            _xCirc(i) = Math.Cos(theta)
            _yCirc(i) = Math.Sin(theta)
        Next

        ' Minimum-change threshold for the solver, scaled by the number of fitted bands.
        Dim dsMinChange As Double = 0.1 * _npts

        Dim dsFilter As New DownhillSimplexSolver(lng, AddressOf TLDifference, _
                                                  dsInitialPars, dsStepSize, _
                                                  dsMinChange)
        ' Re-evaluated at the chosen point because _bestGain holds the offset from the last call
        ' only, and SetCoefficients reads it.
        TLDifference(dsFilter.MinPoint)
        SetCoefficients(dsFilter.MinPoint)


    End Sub

    Private Function Extend(RT As CPBSpectrum, SampleRate As Double) As CPBSpectrum

        ' Keeps the set bands up to the highest one, then fills every band above it up to Nyquist,
        ' each at 0.8 times the band below. Example: a last RT of 0.5 s gives 0.4, 0.32 and 0.256
        ' s.
        Dim n As Integer = RT.NBands
        Dim freqin() As Single = RT.Frequencies
        Dim freqs() As Single
        Dim i As Integer

        Dim nPtsSaved = 0
        Dim saveIndex As Integer
        Dim lev() As SpecValue = RT.Levels
        For i = 0 To n - 1
            If lev(i).Status = SpecStatus.Status_OK Then
                nPtsSaved += 1
                saveIndex = i
            End If
        Next
        If nPtsSaved < 2 Then Return Nothing

        ' Pad out the data
        Dim interpSpec As New CPBSpectrum(RT.Bandwidth, RT.Frequencies(0), SampleRate / 2.0F)
        freqs = interpSpec.Frequencies

        For i = 0 To saveIndex
            If lev(i).Status = SpecStatus.Status_OK Then
                interpSpec.SetLevel(lev(i).Level, freqin(i))
            End If
        Next
        Dim lev2 As Single = lev(saveIndex).Level
        For i = saveIndex + 1 To freqs.Length - 1
            lev2 = lev2 * 0.8
            interpSpec.SetLevel(lev2, freqs(i))
        Next

        Return interpSpec

    End Function

    ' Find the difference between given filter parameters and required TL values
    Public Function TLDifference(Params As Double()) As Double

        Dim TLFilt(_npts - 1) As Single
        Dim i As Integer
        Dim ii As Integer
        Dim maxVal As Single
        Dim sum As Single
        Dim diff As Single

        ' Filter power gain in dB at each band: the product of the conjugate-pair gains and the
        ' real-zero gain.
        For i = 0 To _npts - 1
            TLFilt(i) = 1.0F
            For ii = 0 To _nZeros - 1
                TLFilt(i) = TLFilt(i) * GainFromConjZero(Params(2 * ii), _
                                                          Params(2 * ii + 1), _
                                                          _xn(i), _yn(i))
            Next

            TLFilt(i) = TLFilt(i) * GainFromSingleZero(Params(2 * _nZeros), _xn(i), _yn(i))
            TLFilt(i) = 10 * Math.Log10(TLFilt(i))
        Next

        maxVal = MaxGain(Params)

        sum = 0.0F
        For i = 0 To _npts - 1
            sum += (_val(i) - TLFilt(i)) * _valWt(i)
        Next
        ' Constant dB offset applied to the whole filter, taken from the weighted difference
        ' between target and filter response; _wtMult already divides by the total weight.
        sum = sum * _wtMult

        ' Don't want a filter the goes above 0dB so modify if necessary
        If sum > -maxVal - 0.01 Then sum = -maxVal - 0.01

        ' Stored for SetCoefficients; only the value from the last evaluation survives.
        _bestGain = sum

        Dim sumDiff As Single = 0.0
        For i = 0 To _npts - 1
            diff = _val(i) - (TLFilt(i) + sum)
            sumDiff += diff * diff * _valWt(i)
        Next

        ' Weighted squared error after the offset, which is the cost the solver minimises.
        Return sumDiff * _wtMult

    End Function

    ' Get the squared gain as a funtion of frequency for a complex conjugate zero of a polynomial
    Private Function GainFromConjZero( _
                ByVal Zerox As Single, _
                ByVal Zeroy As Single, _
                ByVal Circx As Single, _
                ByVal Circy As Single) As Single

        Dim CZerox As Single = Circx - Zerox
        Dim ZeroxSq As Single = CZerox * CZerox
        Dim ZeroySq As Single = Zeroy * Zeroy
        Dim CircySq As Single = Circy * Circy
        ' Expansion of |z-p|^2 * |z-conj(p)|^2, with z = (Circx, Circy) on the unit circle and p =
        ' (Zerox, Zeroy).
        Return ZeroxSq * ZeroxSq + 2 * ZeroxSq * (ZeroySq + CircySq) + _
               (ZeroySq - CircySq) * (ZeroySq - CircySq)

    End Function

    ' Get the squared gain as a funtion of frequency for a complex single zero of a polynomial
    Private Function GainFromSingleZero( _
                ByVal Zerox As Single, _
                ByVal Circx As Single, _
                ByVal Circy As Single) As Single

        ' |z-x|^2 for a real zero x.
        Return (Zerox - Circx) * (Zerox - Circx) + Circy * Circy

    End Function

    ' Return the maximum gain (as Spec Line value) on the circle of integration
    Private Function MaxGain(Params() As Double) As Single

        Dim maxVal, thisVal As Single

        ' The same squared gain as in TLDifference, evaluated on the stored half circle.
        For ic = 0 To 100
            thisVal = 1.0F
            For ii = 0 To _nZeros - 1
                thisVal = thisVal * GainFromConjZero(Params(2 * ii), _
                                                     Params(2 * ii + 1), _
                                                     _xCirc(ic), _yCirc(ic))
            Next
            thisVal = thisVal * GainFromSingleZero(Params(2 * _nZeros), _
                                                   _xCirc(ic), _yCirc(ic))

            If thisVal > maxVal Then maxVal = thisVal
        Next

        Return 10 * Math.Log10(maxVal)

    End Function

    Private Sub SetCoefficients(Pars() As Double)

        Dim nP As Integer = Pars.Length
        Dim i As Integer
        ' Amplitude factor from the dB power offset; for example, -2 dB gives 0.794.
        Dim norm As Double = 10 ^ (_bestGain / 20)
        Dim cAP(nP - 1) As Double
        Dim cFA As Double
        Dim cPA As Double
        Dim cCS As Double
        Dim cPS As Double
        Dim a As Double
        Dim b As Double
        Dim cAcomb(nP) As Double
        Dim ctemp() As Double = {1.0}
        Select Case _nZeros
            Case 1
                a = Pars(0)
                ' One pair gives z^2 - 2a z + (a^2 + b^2).
                b = Pars(0) * Pars(0) + Pars(1) * Pars(1)
                cAP(0) = 1.0
                cAP(1) = -2.0 * a
                cAP(2) = b
            Case 2
                cFA = Pars(0)
                cPA = Pars(2)
                cCS = Pars(0) * Pars(0) + Pars(1) * Pars(1)
                cPS = Pars(2) * Pars(2) + Pars(3) * Pars(3)
                cAP(0) = 1.0
                ' Two pairs give the product of two quadratics of the form above.
                cAP(1) = -2.0 * (cFA + cPA)
                cAP(2) = 4.0 * cFA * cPA + cCS + cPS
                cAP(3) = -2.0 * (cFA * cPS + cPA * cCS)
                cAP(4) = cCS * cPS
        End Select

        ' All of the arrays above have their first values set to 1.0
        ' Use recursion for the multiplication of the all-pass filter to 
        ' avoid round-off errors with double length registers.  The main 
        ' dsp chips do this automatically

        cAcomb(0) = 1.0 ' All pass filter not included here as just want gain
        For i = 1 To nP - 1
            ' Multiplies the pair polynomial by (1 - r z^-1), where r is the real zero in the last
            ' parameter, so Num gets nP+1 taps. Example: a pair at 0 with r = -0.5 gives {1, 0.5,
            ' 0, 0} before scaling.
            cAcomb(i) = cAP(i) - cAP(i - 1) * Pars(nP - 1)
        Next
        cAcomb(nP) = -cAP(nP - 1) * Pars(nP - 1)
        For i = 0 To nP
            cAcomb(i) = cAcomb(i) * norm
        Next

        Dim c1 As New FilterCoefficients

        c1.Num = cAcomb
        ' A Den of {1.0} makes the filter pure FIR, so the feedback loop in DelayLine does
        ' nothing.
        c1.Den = ctemp
        Coefficients = c1
        _finalParameters = Pars

    End Sub

    Public ReadOnly Property FilterParameters As Double()
        Get
            Return _finalParameters
        End Get
    End Property


    Private _npts As Integer
    Private _xn() As Single
    Private _yn() As Single
    Private _val() As Single
    Private _valWt() As Single
    Private _wtMult As Single
    Private _sampleRate As Double
    Private _xCirc(100) As Single   ' Define unit circle for searching for maximum
    Private _yCirc(100) As Single   ' Define unit circle for searching for maximum
    Private _bestGain As Single
    Private _finalParameters() As Double

End Class
