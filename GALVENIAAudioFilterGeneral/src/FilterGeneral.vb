Imports GALVENIA.Spectrum
Imports GALVENIA.Audio
Imports System.Math

''' <summary>
''' Fits numerator and feedback coefficients so the filter's TL matches a target spectrum, rejecting
''' unstable denominators during the search.
''' </summary>
Public Class IIRFilterFromTL
    Inherits Filter

    Private _nCoeffs As Integer = 257
    Private _order As Integer = 5
    Private _gainReq() As Double
    Private _tlRequired As CPBSpectrum
    Private _sampleRate As Double

    'Designs the filter from frequencies and TL - so that must be supplied
    'sampled at fine intervals, because using the dnhill simplex solver
    Public Sub New(ByVal TLFreq() As Single, ByVal TLValue() As Single, ByVal SampleRate As Double, ByVal FilterOrder As Integer)

        Dim i As Integer
        Dim Solver As DownhillSimplexSolver
        Dim NTLVal As Integer = TLFreq.Length
        Dim TLExt As TLExtender
        Dim InterpFreq() As Single, InterpTL() As Single
        Dim Interp As Interpolator
        Dim NFreq As Integer
        Dim Length0 As Double
        Dim NumCoeffs() As Double
        Dim DenCoeffs() As Double

        _order = FilterOrder

        If TLValue.Length <> NTLVal Then
            Throw New Exception("TL frequencies array is not the same size as TL values")
        End If

        If NTLVal < 3 Then
            Throw New Exception("Require at least 3 TL values")
        End If

        'Check frequencies ascending
        For i = 1 To NTLVal - 1
            If TLFreq(i) <= TLFreq(i - 1) Then
                Throw New Exception("TL frequencies are not sorted in ascending order")
            End If
        Next

        'Extend the TL values if lower than 20 Hz is not specified
        TLExt = New TLExtender(TLFreq, TLValue, SampleRate)
        InterpFreq = TLExt.Freq
        InterpTL = TLExt.TL
        Interp = New Interpolator(InterpFreq, InterpTL)

        'Fill the _gainReq array with desired gain values - note gain not log mag for all of the filter domain
        ReDim _gainReq(_nCoeffs - 1)
        For i = 0 To _nCoeffs - 1
            ' Sample i sits at (SampleRate/2) * i / 256, covering DC to Nyquist in 257 points.
            ' FilterMagDifference evaluates the filter at angle PI * i / 256, which are the same
            ' points.
            _gainReq(i) = Interp.Interpolate((SampleRate / 2) * i / (_nCoeffs - 1))
            ' Converts TL in dB to linear power gain, e.g. 20 dB gives 0.01.
            _gainReq(i) = 10 ^ (-_gainReq(i) / 10)
        Next

        ' Matches the 2*_order - 1 parameter count that FilterMagDifference checks.
        NFreq = 2 * FilterOrder - 1
        ReDim NumCoeffs(NFreq - 1)
        ReDim DenCoeffs(NFreq - 1)
        'First constraint - have numerator and denominator related
        NumCoeffs(0) = 1
        Length0 = 0.5
        For i = 0 To NFreq - 1
            DenCoeffs(i) = 0.5
        Next i
        Solver = New DownhillSimplexSolver(2 * _order - 1, AddressOf FilterMagDifference, NumCoeffs, DenCoeffs, Length0)

        _sampleRate = SampleRate
        TakeCoefficients(Solver.MinPoint)

    End Sub

    'Designs the filter from the TL spectrum variable
    Public Sub New(ByVal TLVals As CPBSpectrum, ByVal SampleRate As Double, ByVal FilterOrder As Integer)

        Dim Num() As Double, Den() As Double
        Dim NCoeffs As Integer
        Dim Solver As DownhillSimplexSolver
        Dim i As Integer, LengthConstraint As Double

        _order = FilterOrder

        'Create the TL required by extending the TL spection if necessary
        _tlRequired = Extend(TLVals, SampleRate)

        If _tlRequired Is Nothing Then
            Throw New Exception("Require at least two TL values to be set")
        End If

        _sampleRate = SampleRate

        'Set up the required arguments for the solver for the Tl difference between filter and request
        NCoeffs = 2 * _order - 1
        ' There are 2*order - 1 parameters: order numerator terms plus order - 1 feedback terms,
        ' with the leading denominator 1 implied. Order 5 gives 5 + 4 = 9.
        ReDim Num(NCoeffs - 1), Den(NCoeffs - 1)

        'First constrain the coefficients - the numerator and denom. on the unit circle are related by times e^-jwp
        'and we'll take one to be constant (=1) - hence populate a constraint direction array
        Num(0) = 1
        LengthConstraint = 1

        For i = 0 To NCoeffs - 1
            Den(i) = 1
        Next i

        Solver = New DownhillSimplexSolver(2 * _order - 1, AddressOf TLDifference, Num, Den, LengthConstraint)

        TakeCoefficients(Solver.MinPoint)

    End Sub

    'The minimising point is stored in 2n-1 vector - an there is only 2n-2 coefficients so one is fixed at 1
    Private Sub TakeCoefficients(ByVal MinCoeffs() As Double)
        Dim Num() As Double, Den() As Double, i As Integer
        Dim Coeffs As FilterCoefficients
        'Get the numerator and denominator now from theminpoint
        ' Num takes MinPoint(0 .. order-1). Den(1 .. order-1) take MinPoint(order .. 2*order-2),
        ' the same slots TLDifference reads as feedback terms.
        ReDim Num(_order - 1), Den(_order - 1)
        For i = 0 To _order - 1
            Num(i) = MinCoeffs(i)
            If i = 0 Then
                Den(i) = 1
            Else
                Den(i) = MinCoeffs(_order + i - 1)
            End If
        Next i

        Coeffs = New FilterCoefficients
        Coeffs.Num = Num
        Coeffs.Den = Den
        Me.Coefficients = Coeffs

    End Sub

    Private Function Extend(ByVal TLVals As CPBSpectrum, ByVal SampleRate As Double) As CPBSpectrum

        'The TL is constrained by additional data with the TL set equal to the TL of the last
        'data point + 20db/decade

        Dim NBand As Integer, Frequencies() As Single, ExtTL As CPBSpectrum
        Dim ExtFreq() As Single
        Dim TLLevels() As SpecValue
        Dim NData As Integer
        Dim LastIndex As Integer
        Dim i As Integer, j As Integer
        Dim NewTL As Single

        'Store the number of bands
        NBand = TLVals.NBands
        Frequencies = TLVals.Frequencies
        TLLevels = TLVals.Levels

        'Count how many data points are specified
        NData = 0
        LastIndex = 0
        For i = 0 To NBand - 1
            If TLLevels(i).Status = SpecStatus.Status_OK Then
                NData += 1
                LastIndex = i
            End If
        Next i

        ' Returns Nothing when fewer than two bands are Status_OK; both constructors turn that into an
        ' exception.
        If NData < 2 Then Return Nothing

        'Create the extended spectrum and create a new frequency array
        ExtTL = New CPBSpectrum(TLVals.Bandwidth, TLVals.Frequencies(0), (CSng(SampleRate) / 2))

        ExtFreq = ExtTL.Frequencies

        'Add in the values already set
        For j = 0 To LastIndex
            If TLLevels(j).Status = SpecStatus.Status_OK Then
                ExtTL.SetLevel(TLLevels(j).Level, Frequencies(j))
            End If
        Next j

        'Increase the set values by 20 Db/ euquivalent to increasing reverb time tby 6 dB/octave, frequency*2
        For j = (LastIndex + 1) To ExtFreq.Length - 1
            '20Log10(10F/F0 * A0/A1) = 20Log10(10F/F0) - 20Log10(A1/A0)]

            'Beyond the last set data point
            NewTL = TLLevels(LastIndex).Level + 20 * Log10(ExtFreq(j) / Frequencies(LastIndex))
            ' Continues from the last Status_OK band at 20 dB per decade. For example, 40 dB at 1000 Hz
            ' gives 40 + 20*Log10(4) ≈ 52 dB at 4000 Hz. Bands up to LastIndex that are not Status_OK
            ' are not set here.
            ExtTL.SetLevel(NewTL, ExtFreq(j))

        Next j

        Return ExtTL

    End Function

    Public Function TLDifference(ByVal Params() As Double) As Double

        Dim Num() As Double, Den() As Double
        Dim Diff As Double
        Dim Freq() As Single
        Dim TLSpec() As SpecValue
        Dim i As Integer
        Dim LevelReq As Double

        'The parameters are the coefficients in the form a0, a1,... a_(n-1), b1...b(n-1)
        If Params.Length <> 2 * _order - 1 Then
            Throw New Exception("Incorrect number of parameters supplied")
        End If

        ReDim Num(_order - 1), Den(_order - 2)
        For i = 0 To _order - 1
            Num(i) = Params(i)
        Next i
        For i = 0 To _order - 2
            Den(i) = Params(_order + i)
        Next i

        'Determine the TL of the filter at the required TL frequencies
        Diff = 0
        ' Only Status_OK bands add to Diff, but the sum (with the DC term) is divided by the total
        ' number of bands, so its scale depends on how many bands the extended spectrum has.
        Freq = _tlRequired.Frequencies
        TLSpec = _tlRequired.Levels
        For i = 0 To Freq.Length - 1
            If TLSpec(i).Status = SpecStatus.Status_OK Then
                LevelReq = TLInBand(Num, Den, Freq(i), _tlRequired.Bandwidth)
                Diff += (TLSpec(i).Level - LevelReq) ^ 2
            End If
        Next i

        'Also force the level at DC to be that specified in the extreme low
        Diff += System.Math.Pow(TLAtDC(Num, Den), 2)

        'The quantity returned is the mean squared difference betwen filter and required TL 
        Return Diff / Freq.Length

    End Function

    Private Function TLInBand(ByVal B() As Double, ByVal A() As Double, ByVal CentreF As Single, ByVal BW As SpecBandwidth) As Double

        'Returns the TL in dBs in the bad centred at CentreF and with width depending on the specified BW
        'Uses bandcentred quadrature all-pass filter to estimate the power gain loss

        Dim c() As Double
        Dim NumImag, Phase, Cos1, Sin1, CosP, SinP As Double
        Dim AveGain As Double
        Dim NumFreq, NFreq, LastFreq, i As Integer
        Dim CurrentFreq As Double
        Dim NumReal As Double
        Dim CurrentPhaseAngle As Double

        NFreq = 10
        LastFreq = NFreq - 1

        'Warn if unstable - infinity returned
        ReDim c(_order - 1)
        c(0) = 1
        For i = 0 To _order - 2
            c(i + 1) = A(i)
        Next i
        ' Returning 9999 dB makes the squared difference in TLDifference huge, which steers the
        ' simplex away from unstable denominators.
        If FilterUnstable(c) Then
            Return 9999
        End If

        'Loop over the width
        NumFreq = 0
        AveGain = 0
        For i = 0 To LastFreq

            NumReal = B(0)
            NumImag = 0
            CosP = 1
            SinP = 0
            Select Case BW
                Case SpecBandwidth.ThirdOct
                    ' Ten frequencies are spread geometrically across the band. Third octaves span
                    ' CentreF*2^(-1/6) to CentreF*2^(1/6), and octaves span CentreF*2^(-1/2) to
                    ' CentreF*2^(1/2). For 1000 Hz that is about 891 to 1122 Hz and 707 to 1414
                    ' Hz. Other bandwidth values leave CurrentFreq unchanged.
                    CurrentFreq = CentreF * Pow(2, (2 * i - LastFreq) / (6 * LastFreq))
                Case SpecBandwidth.Octave
                    CurrentFreq = CentreF * Pow(2, (2 * i - LastFreq) / (2 * LastFreq))
            End Select

            ' Samples at or above Nyquist are skipped. If all ten are skipped, NumFreq stays 0 and
            ' the returned TL is NaN.
            If CurrentFreq < _sampleRate / 2 Then
                NumFreq += 1
                'Determine the power gain
                CurrentPhaseAngle = 2 * PI * CurrentFreq / _sampleRate
                For j As Integer = 1 To _order - 1
                    Phase = j * CurrentPhaseAngle
                    Cos1 = Cos(Phase)
                    Sin1 = Sin(Phase)
                    NumReal += B(j) * Cos1
                    NumImag += B(j) * Sin1
                    CosP += A(j - 1) * Cos1
                    SinP += A(j - 1) * Sin1
                Next j
                ' Power gains are averaged linearly across the band and converted to dB only at
                ' the end, so a narrow deep notch counts for less than its depth in dB.
                Dim Gain As Double
                ' The numerator of this expression equals |N|^2 * |D|^2, so dividing by |D|^4
                ' leaves |N|^2 / |D|^2. That is the power gain of B over (1 + A) at this
                ' frequency.
                Gain = ((NumReal * CosP + NumImag * SinP) ^ 2 + (NumImag * CosP - NumReal * SinP) ^ 2) / ((CosP ^ 2 + SinP ^ 2) ^ 2)
                AveGain += Gain
            End If

        Next i

        'The mean is the expected value of the power gain
        'Convert to log MAg and take sign into account
        Return (-10 * Log10(AveGain / NumFreq))

    End Function

    Private Function TLAtDC(ByVal B() As Double, ByVal A() As Double) As Double

        'Calculates the TL of the filter affectively at DC (< 25Hz)
        'We calculate the TL relative to input so signal output is weighted sum of input and alll previous outputs
        'IE at exact DC, input = outptu, gain =1

        Dim Num As Double, Den As Double
        Dim i As Integer

        Num = B(0)
        Den = 1
        For i = 1 To _order - 1
            Num += B(i)
            Den += A(i - 1)
        Next i

        ' At DC the response is sum(B) / (1 + sum(A)). This TL is 0 only when that ratio is ±1,
        ' and TLDifference adds its square, so the fit pulls the DC gain toward unit magnitude.
        Return (-10 * Log10((Num / Den) ^ 2))

    End Function

    ''' <summary>
    ''' Step-down (reflection coefficient) test on a denominator whose first entry is 1; both
    ''' callers build A as 1 followed by the feedback terms. A is overwritten in place with the
    ''' lower-order polynomials, so it must be a scratch copy, and both callers pass a freshly built
    ''' local array.
    ''' </summary>
    Private Function FilterUnstable(ByVal A() As Double) As Boolean

        '  This function tests the stability of the filter defined by its denominator coefficients A
        '  Whether Ai > 1 the ith root at magnitude 1
        '  NB much of this function is worked out from the original algorithm in Matlab

        Dim Last As Integer = A.Length - 1
        Dim TempA(Last) As Double
        Dim i, j, k As Integer

        ' For a polynomial with leading 1, the last coefficient is the product of the roots, so a
        ' magnitude above 1 means at least one root lies outside the unit circle.
        If Abs(A(Last)) > 1 Then
            Return True
        End If

        For i = 0 To Last

            '  %convert to vector of reflection coefficients
            For j = 0 To Last - i
                ' Each pass takes k = A(Last - i) and forms the next lower order as (A(j) -
                ' k*A(Last-i-j)) / (1 - k^2). With A(0) = 1, TempA(0) stays 1. Only magnitudes
                ' strictly above 1 are flagged, so a k of exactly ±1 divides by zero instead of
                ' returning True.
                TempA(j) = (A(j) - A(Last - i) * A(Last - i - j)) / (1 - A(Last - i) ^ 2)
            Next j

            'Check whether magnitude of coefficient is bought outside the unit circle
            If Abs(A(Last - i)) > 1 Then
                Return True
            End If

            'Reassign the filter coefficients
            For k = 0 To Last - i
                A(k) = TempA(k)
            Next k

        Next i

        Return False

    End Function

    'This function tests how the filter matches the required magnitude response at all the frequencies FOR DESIGN ONLY
    'NB is the sum of squares of the absolute errors - initially they were the squares but terms too significant in
    'final result
    Public Function FilterMagDifference(ByVal Params() As Double) As Double

        Dim Num() As Double, Den() As Double, TempA() As Double
        Dim Diff As Double
        Dim CosW As Double, SinW As Double, CosWP As Double, SinWP As Double
        Dim Cos1 As Double, Sin1 As Double, Phase As Double
        Dim i As Integer, j As Integer
        Dim Gain As Double, CurrentWP As Double
        Dim CurrentLogMag As Double

        'The parameters are the coefficients in the form a0, a1,... a_(n-1), b1...b(n-1)
        If Params.Length <> 2 * _order - 1 Then
            Throw New Exception("Incorrect number of parameters supplied")
        End If

        ReDim Num(_order - 1), TempA(_order - 2)

        For i = 0 To _order - 1
            Num(i) = Params(i)
        Next i
        For i = 0 To _order - 2
            TempA(i) = Params(_order + i)
        Next i

        ReDim Den(_order - 1)
        Den(0) = 1

        For i = 0 To _order - 2
            Den(i + 1) = TempA(i)
        Next i

        If FilterUnstable(Den) Then
            Return 9999
        End If

        'Do for each specified point
        Diff = 0
        For i = 0 To _nCoeffs - 1

            CosW = Num(0)
            SinW = 0
            CosWP = 1
            SinWP = 0
            ' This grid must stay in step with the one used to fill _gainReq. Only the first
            ' constructor fills _gainReq, so this function depends on that constructor.
            CurrentWP = PI * i / (_nCoeffs - 1)
            For j = 1 To _order - 1

                Phase = j * CurrentWP
                Cos1 = Cos(Phase)
                Sin1 = Sin(Phase)

                CosW += Num(j) * Cos1
                SinW += Num(j) * Sin1
                CosWP += TempA(j - 1) * Cos1
                SinWP += TempA(j - 1) * Sin1

            Next j

            'Now we get the gain values evaluated from the differential equation input and output
            'and the gain values from the required response curve (linear interpolation)
            'Take the logarthmic difference and get the error as the sum of squares of the differences in log Mag

            Gain = ((CosW * CosWP + SinW * SinWP) ^ 2 + (SinW * CosWP - CosW * SinWP) ^ 2) / ((CosWP ^ 2 + SinWP ^ 2) ^ 2)

            'The current mag if we want the log mag is given by
            CurrentLogMag = 10 * Log10(Gain / _gainReq(i))

            Diff = Diff + CurrentLogMag ^ 2

        Next i

        'The mean squared difference, on the scale of the 9999 returned for an unstable filter
        Return (Diff / _nCoeffs)

    End Function

End Class

''' <summary>
''' Fits a gain and one or two conjugate zero pairs so the per-pass loss of a delay line matches an
''' RT spectrum.
''' </summary>
Public Class OneZFilterForReverb
    Inherits Filter

    Private _nZeros As Integer
    Private _tlRequired As CPBSpectrum
    Private _sampleRate As Double

    Public Sub New(ByVal RTVals As CPBSpectrum, ByVal DelaySamples As Long, ByVal SampleRate As Double, ByVal NZeros As Integer)

        Dim FilterCoeffs As FilterCoefficients
        Dim Solver As DownhillSimplexSolver
        Dim MinCoeffs() As Double
        Dim NParams As Integer
        Dim RTRLevels() As SpecValue
        Dim RTValue As Single
        Dim RTFreq() As Single
        Dim MinimumTLRequired As Double
        Dim ExtTL As CPBSpectrum
        Dim Zeros() As Double, Poles() As Double
        Dim MinimumTL As Double
        Dim CosAngle As Double, SqZ As Double
        Dim z1 As Double, zsquare1 As Double
        Dim zsquare2 As Double, z2 As Double
        Dim IniZeros() As Double, IniPoles() As Double
        Dim i As Integer

        If NZeros <> 1 And NZeros <> 2 Then
            Throw New Exception("Must specify 1 or 2 zeros")
        End If

        _nZeros = NZeros

        ExtTL = Extend(RTVals, SampleRate)

        If ExtTL Is Nothing Then
            Throw New Exception("Require at least two TL values to be set")
        End If

        'For design purposes we use a spectrum with the lower frequency at the lowest value stored
        _tlRequired = New CPBSpectrum(ExtTL.Bandwidth, ExtTL.Frequencies(0), ExtTL.Frequencies(ExtTL.NBands - 1))

        'Set up the TL required at the specified frequencies based on the RT's at those frequencies
        RTRLevels = ExtTL.Levels
        RTFreq = ExtTL.Frequencies
        For i = 0 To RTRLevels.Length - 1
            If RTRLevels(i).Status = SpecStatus.Status_OK Then
                ' Per-pass loss of the delay line in dB. The loop must lose 60 dB in RT seconds,
                ' and each pass lasts DelaySamples / SampleRate seconds. For example, 4410 samples
                ' at 44100 Hz with RT 2 s gives 60 * 0.1 / 2 = 3 dB.
                RTValue = 60.0 * DelaySamples / (SampleRate * RTRLevels(i).Level)
                _tlRequired.SetLevel(RTValue, RTFreq(i))
            End If
        Next i

        _sampleRate = SampleRate

        'Reset the filter by setting to zero the orders to zero
        ReDim IniZeros(-1)
        ReDim IniPoles(-1)
        ' Parameter layout read by TLDifference and TLAtF: slot 0 is a dB offset, followed by a
        ' radius and angle for each conjugate zero pair (slots 1 and 2, plus 3 and 4 for two
        ' zeros).
        Select Case _nZeros
            Case 1
                'Set the initial parameter values for use by the minimising algorithm:
                'Filter coefficients, reff level at low freq, no poles or zeros
                NParams = 3

                'The first parameter is the minimum level in the centre of the filter to make the 
                'filter the least affective possible
                IniZeros = New Double() {-2, 0, PI / 2}

                IniPoles = New Double() {-2, 0.1, 0.1}
            Case 2
                'Set the initial parameter values for use by the minimising algorithm:
                'Filter coefficients, reff level at low freq, no poles or zeros
                NParams = 5

                'The first parameter is the minimum level in the centre of the filter to make the 
                'filter the least affective possible
                IniZeros = New Double() {-2, 0.05, PI / 2, 0.1, PI / 2}

                IniPoles = New Double() {-2, 0.1, 0.1, 0.1, 0.1}
        End Select

        'The initial length of the simplex - used to set up the simplex for the first iteration - small as it stands above, there was not a great distance
        'between filter and TLRequired curves initially - the length scale larger values are cnsidered too far away from
        'the minimum. Typical factor is about 1/5 of a TL - hence any constraints must be better than this, so decide magnitude of
        'Minimum level required and take 20% below minimum level
        MinimumTLRequired = _tlRequired.LevelLo.Level / 10

        'Below about 1 makes optimisation worse
        If MinimumTLRequired < 0.1 Then MinimumTLRequired = 0.1

        'Minimise the difference between the required TL and the filter TL
        Solver = New DownhillSimplexSolver(NParams, AddressOf TLDifference, IniZeros, IniPoles, MinimumTLRequired)

        'Get the numerator and denominator now from theminpoint
        ReDim Zeros(-1)
        ReDim Poles(-1)
        MinCoeffs = Solver.MinPoint

        ' Slot 0 is subtracted from the TL in dB, which is the same as scaling the numerator
        ' amplitude by 10^(slot0/20). A value of -2 gives about 0.794, i.e. 2 dB more TL.
        MinimumTL = 10 ^ (MinCoeffs(0) / 20)

        'Reconstruct the filter from the minimised coefficients - do for 1 and 2 resonance filters
        Select Case _nZeros
            Case 1

                ReDim Zeros(2)
                ReDim Poles(0)

                ' A conjugate pair with radius r and angle θ gives the numerator 1 - 2r cosθ z^-1
                ' + r^2 z^-2.
                CosAngle = MinCoeffs(1) * Cos(MinCoeffs(2))
                SqZ = MinCoeffs(1) * MinCoeffs(1)
                Zeros(0) = 1
                Zeros(1) = -2 * CosAngle
                Zeros(2) = SqZ

                For i = 0 To 2
                    Zeros(i) = Zeros(i) * MinimumTL
                Next i

                ' The denominator is just 1, so the result is FIR and stable for any coefficients.
                Poles(0) = 1

            Case 2

                ReDim Zeros(4)
                ReDim Poles(0)

                'The pole coefficients are coefficent of delayed inputs (positive, ones are coefficients of negative
                ' i.e. numerator of loop gain, denominator of final transfer function)

                z1 = MinCoeffs(1) * Cos(MinCoeffs(2))
                z2 = MinCoeffs(3) * Cos(MinCoeffs(4))

                zsquare1 = MinCoeffs(1) * MinCoeffs(1)
                zsquare2 = MinCoeffs(3) * MinCoeffs(3)

                Zeros(0) = 1
                Zeros(1) = -2 * (z1 + z2)
                ' Coefficients of the product of the two quadratics (1, -2*z1, r1^2) and (1,
                ' -2*z2, r2^2).
                Zeros(2) = 4 * z1 * z2 + zsquare1 + zsquare2
                Zeros(3) = -2 * (z1 * zsquare2 + z2 * zsquare1)
                Zeros(4) = zsquare1 * zsquare2

                For i = 0 To 4
                    Zeros(i) = Zeros(i) * MinimumTL
                Next i

                Poles(0) = 1

        End Select

        FilterCoeffs = New FilterCoefficients
        FilterCoeffs.Num = Zeros
        FilterCoeffs.Den = Poles
        Me.Coefficients = FilterCoeffs

    End Sub

    Private Function Extend(ByVal RT As CPBSpectrum, ByVal SampleRate As Double) As CPBSpectrum

        'Given the RT spectrum of the required reverb prepare an RT curve decaying at twice
        'the required frequency to ensure the requirement is always met
        'and hence the achieved RT will be that requested

        Dim NBand As Integer, Frequencies() As Single, ExtRT As CPBSpectrum
        Dim ExtFreq() As Single
        Dim RTLevels() As SpecValue
        Dim NData As Integer
        Dim LastIndex As Integer
        Dim i As Integer, j As Integer
        Dim NewRT As Single

        'Store the number of bands
        NBand = RT.NBands
        Frequencies = RT.Frequencies
        RTLevels = RT.Levels

        'Count how many data points are specified
        NData = 0
        LastIndex = 0
        For i = 0 To NBand - 1
            If RTLevels(i).Status = SpecStatus.Status_OK Then
                NData += 1
                LastIndex = i
            End If
        Next i

        If NData < 2 Then Return Nothing

        'Create the extended spectrum and create a new frequency array
        ExtRT = New CPBSpectrum(RT.Bandwidth, RT.Frequencies(0), (CSng(SampleRate) / 2))

        ExtFreq = ExtRT.Frequencies

        'Add in the values already set
        For j = 0 To LastIndex
            If RTLevels(j).Status = SpecStatus.Status_OK Then
                ExtRT.SetLevel(RTLevels(j).Level, Frequencies(j))
            End If
        Next j

        NewRT = RTLevels(LastIndex).Level
        For j = (LastIndex + 1) To ExtFreq.Length - 1

            'Beyond the last set data point each band is 20% shorter than the one below
            NewRT = NewRT * 0.8
            ExtRT.SetLevel(NewRT, ExtFreq(j))

        Next j

        Return ExtRT

    End Function

    Public Function TLDifference(ByVal Params() As Double) As Double

        Dim Diff As Double
        Dim Freq() As Single
        Dim TLSpec() As SpecValue
        Dim i As Integer
        Dim LevelReq As Double

        'Cheaply force any resonances to be a limit away from a pole - some considered cheating!
        'i.e. force a limit - the 3 methods contain good approximation of this but the downhill simplex solver
        'can step over the limit. Note that for a large number of fixed freq std the effect can be made stabler by
        'having a small limit such as 0.001 - typcially biggest perturbation is then 4dBs at 40 Hz.
        'The solver finds a good solution but the more modes fixed the more determinately confirmed in the middle of that frequency band.
        'Also the length must be about 1 dB of error - if not, the solver can switch off, even if all values correct

        For i = 1 To CInt(IIf(_nZeros = 1, 2, 4)) Step 2
            ' The radius is kept in [0, 1) and the angle in [0, π); the conjugate factor in TLAtF
            ' covers the negative angle. Returning 99999 lets the simplex step over a bound and
            ' then retreat.
            If Params(i) < 0 Or Params(i) >= 1 Then Return (99999)
            If Params(i + 1) < 0 Or Params(i + 1) >= PI Then Return (99999)
        Next i

        'If the filter is forced to have a TL of zeor or less at any frequency - cheaply force solver to move elsewhere
        If TLAtF(Params, 0) <= 0 Or TLAtF(Params, _sampleRate / 2) <= 0 Then
            ' A TL of zero or less at DC or Nyquist would mean a per-pass gain of 1 or more there,
            ' so such points are rejected.
            Return (99999)
        End If

        'Determine the TL of the filter at the required TL frequencies
        Diff = 0
        ' Only Status_OK bands add to Diff, and the divisor is the total band count minus one.
        Freq = _tlRequired.Frequencies
        TLSpec = _tlRequired.Levels
        For i = 0 To Freq.Length - 1
            If TLSpec(i).Status = SpecStatus.Status_OK Then
                LevelReq = TLAtF(Params, Freq(i))
                'NB NB if remove square can get solver to go to very negaive TL - since this is an improvement
                'NB NB if level is negative nth power is not a real number
                Diff = Diff + ((TLSpec(i).Level - LevelReq) * (TLSpec(i).Level - LevelReq))
            End If
        Next i

        'The quantity returned is the mean squared difference betwen filter and required TL 
        Return (Diff / (Freq.Length - 1))

    End Function

    ''' <summary>
    ''' Returns the TL in dB at F for a parameter vector: F = 0 gives DC and F = SampleRate/2 gives
    ''' Nyquist.
    ''' </summary>
    Private Function TLAtF(ByVal Params() As Double, ByVal F As Double) As Double

        Dim Angle As Double, MagResponse As Double

        Angle = 2 * PI * F / _sampleRate
        MagResponse = 1

        'Calculate the magnitude response at the current angle from the desired zeros
        Select Case _nZeros
            Case 1
                ' |1 - r e^(±jθ) e^(-jω)|^2 = 1 + r^2 - 2r cos(ω ∓ θ). The product of the two
                ' factors is the squared magnitude of the same quadratic the constructor builds
                ' from these parameters.
                MagResponse *= (1 + Params(1) * Params(1) - 2 * Params(1) * Cos(Angle - Params(2)))
                MagResponse *= (1 + Params(1) * Params(1) - 2 * Params(1) * Cos(Angle + Params(2)))
            Case 2
                MagResponse *= (1 + Params(1) * Params(1) - 2 * Params(1) * Cos(Angle - Params(2)))
                MagResponse *= (1 + Params(1) * Params(1) - 2 * Params(1) * Cos(Angle + Params(2)))
                MagResponse *= (1 + Params(3) * Params(3) - 2 * Params(3) * Cos(Angle - Params(4)))
                MagResponse *= (1 + Params(3) * Params(3) - 2 * Params(3) * Cos(Angle + Params(4)))
        End Select

        'The TL is the negative of the log mag of the filter with an added constant (sensitivity)
        Return -(10 * Log10(MagResponse) + Params(0))

    End Function

End Class
