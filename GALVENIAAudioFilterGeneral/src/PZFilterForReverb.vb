Option Explicit On
Option Strict On
Imports GALVENIA.Spectrum

''' <summary>
''' Fits a filter with one or two conjugate zero pairs over as many conjugate pole pairs. The target
''' is the loss per delay pass implied by reverberation times. Numerator and denominator end up with
''' 3 taps each, or 5 with two pairs.
''' </summary>
Public Class PZFilterForReverb
    Inherits Filter

    Private _nPoleZeros As Integer
    Private _tlRequired As CPBSpectrum
    Private _sampleRate As Double

    Public Sub New(ByVal RTVals As CPBSpectrum, ByVal DelaySamples As Long, _
                    ByVal SampleRate As Double, ByVal NPoleZeros As Integer)

        ' The later Select Case blocks have branches only for 1 and 2, so this check has to come
        ' first.
        If NPoleZeros <> 1 And NPoleZeros <> 2 Then
            Throw New Exception("Must specify 1 or 2 poles & zeros")
        Else
            _nPoleZeros = NPoleZeros
        End If

        ' Extend the values to make sure everything is well defined
        Dim ext As CPBSpectrum = Extend(RTVals, SampleRate)
        ' Extend returns Nothing when fewer than two bands have Status Status_OK.
        If ext Is Nothing Then
            Throw New Exception("Require at least two TL values to be set")
        Else
            ' Starts blank over the same band range as the extended spectrum. Only the bands
            ' filled below are compared by TLDifference.
            Me._tlRequired = New CPBSpectrum(ext.Bandwidth, ext.Frequencies(0), ext.Frequencies(ext.NBands - 1))
        End If

        ' Extend sets values to zero dB RT where it does not know
        ' The correct values.  This is not appropriate.  Set these values
        ' back to no definition, willing partial + poor answer over
        ' all fiequencies, inappropriate suppression above realistic values.
        Dim lv As Single, i As Int32
        Dim tls() As SpecValue = ext.Levels
        Dim f() As Single = ext.Frequencies
        For i = 0 To tls.Length - 1
            If tls(i).Status = SpecStatus.Status_OK Then
                ' Loss in dB per pass through the delay, spreading 60 dB of decay over the RT.
                ' E.g. 4410 delay samples at 44100 Hz with an RT of 2 s gives 60*4410/(44100*2) =
                ' 3 dB. An RT of zero gives an infinite level.
                lv = CSng(60.0# * DelaySamples / (SampleRate * tls(i).Level))
                _tlRequired.SetLevel(lv, f(i))
            End If
        Next

        _sampleRate = SampleRate

        Dim nParams As Int32, i1 As Int32
        Dim initPoint() As Double, initSteps() As Double
        ReDim initPoint(-1), initSteps(-1)
        Select Case _nPoleZeros
            Case 1
                ' Layout is gain in dB, zero radius, zero angle, pole radius, pole angle. All
                ' radii start at zero.
                nParams = 5
                ' Initial point
                initPoint = New Double() {0, 0, Math.PI / 2, 0, Math.PI / 2}

                ' Initial steps / frequency error in polarised frame
                initSteps = New Double() {2, 0.1, 0.1, 0.1, 0.1}
            Case 2
                ' Layout is gain in dB, then radius and angle for two zero pairs (indices 1-4) and
                ' two pole pairs (indices 5-8).
                nParams = 9
                ' Initial point
                initPoint = New Double() {0, 0, Math.PI / 2, 0, Math.PI / 2, 0, Math.PI / 2, 0, Math.PI / 2}

                ' Initial steps
                initSteps = New Double() {2, 0.1, 0.1, 0.1, 0.1, 0.1, 0.1, 0.1, 0.1}
        End Select

        ' The tolerance is a tenth of LevelLo's level, e.g. 3 dB gives 0.3. The floor keeps it
        ' at 0.1 or more.
        Dim tolerance As Double = Me._tlRequired.LevelLo.Level / 10.0!
        If tolerance < 0.1 Then
            ' Can fall to zero if RT values are very low
            tolerance = 0.1
        End If

        ' Notice use using min level over all of spectrum to specify simplex size
        ' Compromise, but should make sure algorithm serches all of spec to find solution
        Dim ds As New DownhillSimplexSolver(nParams, AddressOf Me.TLDifference, initPoint, initSteps, tolerance)

        Dim scaleGain As Double
        Dim num() As Double, den() As Double, params() As Double

        ' Some robustness for bad initialisation...
        ReDim num(-1), den(-1)

        params = ds.MinPoint
        ' Params(0) is the gain in dB, turned into an amplitude factor, e.g. 6 dB gives about 2.0.
        scaleGain = Math.Pow(10.0#, params(0) / 20.0#)
        Select Case _nPoleZeros
            Case 1
                Dim p0 As Double, p1 As Double, r02 As Double, r12 As Double
                ReDim num(2), den(2)
                ' A conjugate pair at radius r and angle a gives 1 - 2 r cos(a) z^-1 + r^2 z^-2.
                ' Here p holds r cos(a) and r02 holds r^2.
                p0 = params(1) * Math.Cos(params(2))
                p1 = params(3) * Math.Cos(params(4))
                r02 = params(1) * params(1)
                r12 = params(3) * params(3)

                num(0) = 1.0#
                num(1) = -2.0# * p0
                num(2) = r02
                ' The gain goes into the numerator only, so den(0) stays 1.
                For i1 = 0 To 2
                    num(i1) *= scaleGain
                Next
                den(0) = 1.0#
                den(1) = -2.0# * p1
                den(2) = r12

            Case 2
                Dim p0 As Double, p1 As Double, p2 As Double, p3 As Double
                Dim r02 As Double, r12 As Double, r22 As Double, r32 As Double
                ReDim num(4), den(4)
                p0 = params(1) * Math.Cos(params(2))
                p1 = params(3) * Math.Cos(params(4))
                p2 = params(5) * Math.Cos(params(6))
                p3 = params(7) * Math.Cos(params(8))
                r02 = params(1) * params(1)
                r12 = params(3) * params(3)
                r22 = params(5) * params(5)
                r32 = params(7) * params(7)

                num(0) = 1.0#
                ' This is the product of the two quadratics. With a = -2p and b = r^2 for each,
                ' the taps are 1, a0+a1, a0 a1 + b0 + b1, a0 b1 + a1 b0, b0 b1.
                num(1) = -2.0# * (p0 + p1)
                num(2) = 4.0# * p0 * p1 + r02 + r12
                num(3) = -2.0# * (p0 * r12 + p1 * r02)
                num(4) = r02 * r12
                For i1 = 0 To 4
                    num(i1) *= scaleGain
                Next
                den(0) = 1.0#
                den(1) = -2.0# * (p2 + p3)
                den(2) = 4.0# * p2 * p3 + r22 + r32
                den(3) = -2.0# * (p2 * r32 + p3 * r22)
                den(4) = r22 * r32

        End Select

        Dim fc As New FilterCoefficients
        fc.Num = num
        fc.Den = den

        Me.Coefficients = fc

    End Sub
    ''' <summary>
    ''' Builds a spectrum from the first input band up to Nyquist. Bands with Status Status_OK are copied
    ''' up to the highest such band. Each band above that gets 0.8 times the level of the band
    ''' below, e.g. 2, 1.6, 1.28.
    ''' </summary>
    Private Function Extend(ByVal RT As CPBSpectrum, ByVal SampleRate As Double) As CPBSpectrum
        Dim nInputBands As Integer = RT.NBands

        Dim inputFreq() As Single = RT.Frequencies
        Dim nLastValid As Integer, nValid As Integer
        Dim outputSpectrum As CPBSpectrum

        Dim lv As Single
        Dim i As Integer, j As Integer
        Dim f() As Single, tls() As SpecValue = RT.Levels

        ' Check enough valid data, and trim invalid data
        nValid = 0
        For i = 0 To nInputBands - 1
            If tls(i).Status = SpecStatus.Status_OK Then
                nValid += 1
                ' This is overwritten on every match, so after the loop it holds the index of the
                ' highest band with Status Status_OK.
                nLastValid = i
            End If
        Next
        If nValid < 2 Then
            Return Nothing
        End If

        'Re-do the spectrum values
        outputSpectrum = New CPBSpectrum(RT.Bandwidth, RT.Frequencies(0), CSng(SampleRate) / 2)
        f = outputSpectrum.Frequencies

        For i = 0 To nLastValid
            If tls(i).Status = SpecStatus.Status_OK Then
                outputSpectrum.SetLevel(tls(i).Level, inputFreq(i))
            End If
        Next

        'Last valid value below Nyquist
        lv = tls(nLastValid).Level
        'Fill out the rest of the spectrum...
        For j = nLastValid + 1 To f.Length - 1
            ' Each filled band has an RT 20% shorter than the one below, so once converted the
            ' higher bands get larger losses.
            lv = CSng(lv * 0.8)
            outputSpectrum.SetLevel(lv, f(j))
        Next

        Return outputSpectrum
        
    End Function
    ''' <summary>
    ''' Cost for the simplex. It returns 99999 for parameters out of range or a loss that is not
    ''' positive at a checked frequency. Otherwise it returns the squared dB error over bands with
    ''' Status Status_OK.
    ''' </summary>
    Public Function TLDifference(ByVal Params() As Double) As Double

        Dim AF As Int32
        Dim k As Int32
        ' Radius must lie in [0, 1) and angle in [0, π), for indices 1-4, or 1-8 with two pairs. A
        ' pole radius below 1 keeps the poles inside the unit circle.
        For k = 1 To CInt(IIf(_nPoleZeros = 1, 3, 7)) Step 2
            If Params(k) < 0 Or Params(k) >= 1 Then Return 99999
            If Params(k + 1) < 0 Or Params(k + 1) >= Math.PI Then Return 99999
        Next

        Dim fStep As Double = _sampleRate / (2.0# * 500.0#)
        For AF = 0 To 500
            ' A loss of zero dB or less at any of 501 frequencies from 0 Hz to half the rate
            ' rejects the point.
            If TLAtF(Params, AF * fStep) <= 0 Then Return 99999
        Next

        Dim diff As Double = 0.0#, valAtF As Double
        Dim f() As Single = _tlRequired.Frequencies
        Dim tls() As SpecValue = _tlRequired.Levels
        Dim i As Int32
        ' The sum is divided by one less than the total band count, whatever the number of set
        ' bands. E.g. errors of 1 and 2 dB on two set bands out of four give (1 + 4) / 3, about
        ' 1.67.
        For i = 0 To f.Length - 1
            If tls(i).Status = SpecStatus.Status_OK Then
                valAtF = TLAtF(Params, f(i))
                diff += (tls(i).Level - valAtF) * (tls(i).Level - valAtF)
            End If

        Next

        ' Mean difference
        Return diff / (f.Length - 1)

        End Function

    ''' <summary>
    ''' Each factor 1 + r^2 - 2 r cos(w0 ∓ a) equals |1 - r e^(±ja) e^(-jw0)|^2. The zero factors
    ''' over the pole factors therefore give the squared magnitude response. The result is minus the
    ''' sum of its dB value and the gain Params(0).
    ''' </summary>
    Private Function TLAtF(ByVal Params() As Double, ByVal F As Double) As Double
        Dim w0 As Double = (2.0# * Math.PI * F) / _sampleRate
        TLAtF = 1.0#
        Select Case _nPoleZeros
            Case 1
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 - Params(2))
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 + Params(2))
                TLAtF /= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 - Params(4))
                TLAtF /= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 + Params(4))
            Case 2
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 - Params(2))
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 + Params(2))
                TLAtF *= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 - Params(4))
                TLAtF *= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 + Params(4))

                TLAtF /= 1.0# + Params(5) * Params(5) - 2.0# * Params(5) * Math.Cos(w0 - Params(6))
                TLAtF /= 1.0# + Params(5) * Params(5) - 2.0# * Params(5) * Math.Cos(w0 + Params(6))
                TLAtF /= 1.0# + Params(7) * Params(7) - 2.0# * Params(7) * Math.Cos(w0 - Params(8))
                TLAtF /= 1.0# + Params(7) * Params(7) - 2.0# * Params(7) * Math.Cos(w0 + Params(8))
        End Select
        Return -(10.0# * Math.Log10(TLAtF) + Params(0))

    End Function

    Private Function TLInBand2(ByVal Params() As Double, ByVal CentreF As Double, ByVal BW As SpecBandwidth) As Double
        Dim f As Double
        Dim w0 As Double, response As Double
        Dim nTerms As Integer = 10, nBands As Integer = nTerms - 1
        Dim i As Integer
        Dim nValidBands As Int32 = 0
        Dim res As Double = 0.0#
        For i = 0 To nBands
            Select Case BW
                Case SpecBandwidth.ThirdOct
                    f = CentreF * 2 ^ (CDbl(2 * i - nBands) / (6 * nBands))
                Case SpecBandwidth.Octave
                    f = CentreF * 2 ^ (CDbl(2 * i - nBands) / (2 * nBands))
            End Select
            If f < _sampleRate / 2.0# Then
                nValidBands += 1
                w0 = (2.0# * Math.PI * f) / _sampleRate
                response = 1.0
                response *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 - Params(2))
                response *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 + Params(2))
                response *= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 - Params(4))
                response *= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 + Params(4))

                response /= 1.0# + Params(5) * Params(5) - 2.0# * Params(5) * Math.Cos(w0 - Params(6))
                response /= 1.0# + Params(5) * Params(5) - 2.0# * Params(5) * Math.Cos(w0 + Params(6))
                response /= 1.0# + Params(7) * Params(7) - 2.0# * Params(7) * Math.Cos(w0 - Params(8))
                response /= 1.0# + Params(7) * Params(7) - 2.0# * Params(7) * Math.Cos(w0 + Params(8))
                res += response

            End If
        Next
        Return -(10.0# * Math.Log10(res / nValidBands) + Params(0))

    End Function

    Private Function TLInBand(ByVal Z(,) As Double, ByVal P(,) As Double, ByVal G As Double, ByVal CentreF As Single, ByVal BW As SpecBandwidth) As Double
        Dim f As Double, c As Double, s As Double
        Dim w0 As Double, response As Double
        Dim nTerms As Integer = 10, nBands As Integer = nTerms - 1
        Dim i As Integer
        Dim nValidBands As Int32 = 0
        Dim res As Double = 0.0#
        For i = 0 To nBands
            Select Case BW
                Case SpecBandwidth.ThirdOct
                    f = CentreF * 2 ^ (CDbl(2 * i - nBands) / (6 * nBands))
                Case SpecBandwidth.Octave
                    f = CentreF * 2 ^ (CDbl(2 * i - nBands) / (2 * nBands))
            End Select
            If f < _sampleRate / 2.0# Then
                nValidBands += 1
                w0 = (2.0# * Math.PI * f) / _sampleRate
                c = Math.Cos(w0)
                s = Math.Sin(w0)

                ' Sort by distance from unit circle... hope this makes numerically stable
                Dim j As Int32, jc As Double, js As Double, jc2 As Double
                response = G
                For j = 0 To 1

                    jc = (c - Z(j, 0)) * (c - Z(j, 0))
                    js = (s - Z(j, 1)) * (s - Z(j, 1))
                    jc2 = (s + Z(j, 1)) * (s + Z(j, 1))


                    response = response * (jc + js) * (jc + jc2)

                    jc = (c - P(j, 0)) * (c - P(j, 0))
                    js = (s - P(j, 1)) * (s - P(j, 1))
                    jc2 = (s + P(j, 1)) * (s + P(j, 1))

                    response /= (jc + js) * (jc + jc2)
                Next
                res += response

            End If
        Next
        Return -10.0# * Math.Log10(res / nValidBands)

    End Function

End Class
