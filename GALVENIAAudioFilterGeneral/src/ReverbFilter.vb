' Designs an all-zero filter whose loss in dB on each pass matches a reverberation-time spectrum
' for a given delay length. Create extends the RT spectrum to half the sample rate and converts
' each band to the loss needed per pass through the delay. It then gives TLDifference to a
' downhill simplex solver, which searches a gain, the radius and angle of each zero pair, and one
' final tap coefficient. TLAtF computes the loss for one parameter vector in closed form, and both
' the range test and the fit use it. The best point is expanded into numerator taps over a
' denominator of 1 and kept for FilterParameters.
Option Explicit On
Option Strict On
Imports GALVENIA.Spectrum

Public Class ReverbFilter
    Inherits Filter

    ''' <summary>
    ''' Either 1 or 2; it sets the parameter count to 4 or 6 and picks which factors TLAtF
    ''' multiplies.
    ''' </summary>
    Private _nZeros As Integer
    ''' <summary>
    ''' Target loss per pass in dB; only bands filled from Status_OK RT values take part in the fit.
    ''' </summary>
    Private _tlRequired As CPBSpectrum
    Private _sampleRate As Double
    ''' <summary>
    ''' Solver's minimum point, in the same layout as InitialParameters, so it can be passed back to
    ''' the second constructor.
    ''' </summary>
    Private _finalParameters() As Double

    ''' <summary>
    ''' Parameter layout: index 0 is gain in dB, then radius and angle for each zero pair, and last
    ''' is the coefficient a of 1 + a z^-1. An NZeros other than 1 or 2 leaves initP empty, and
    ''' Create then throws on the zero count.
    ''' </summary>
    Public Sub New(ByVal RTVals As CPBSpectrum, ByVal DelaySamples As Long, _
                    ByVal SampleRate As Double, ByVal NZeros As Integer)
        Dim initP() As Double = New Double() {}
        Select Case NZeros
            Case 1
                initP = New Double() {-5.0#, 0.0#, Math.PI / 2.0#, 0.5#}
            Case 2
                initP = New Double() {-5.0#, 0.05#, Math.PI / 2.0#, 0.1#, Math.PI / 2.0#, 0.5#}
        End Select
        Me.Create(RTVals, DelaySamples, SampleRate, NZeros, initP)
    End Sub

    Public Sub New(ByVal RTVals As CPBSpectrum, ByVal DelaySamples As Long, _
                    ByVal SampleRate As Double, ByVal NPoleZeros As Integer, ByVal InitialParameters() As Double)

        Me.Create(RTVals, DelaySamples, SampleRate, NPoleZeros, InitialParameters)

    End Sub

    ''' <summary>
    ''' Being public, it can run again on an existing instance, which replaces Coefficients and
    ''' FilterParameters.
    ''' </summary>
    Public Sub Create(ByVal RTVals As CPBSpectrum, ByVal DelaySamples As Long, _
                    ByVal SampleRate As Double, ByVal NZeros As Integer, ByVal InitialParameters() As Double)

        If NZeros <> 1 And NZeros <> 2 Then
            Throw New Exception("Must specify 1 or 2 zeros")
        Else
            _nZeros = NZeros
        End If

        ' Extend the values to make sure everything is well defined
        Dim ext As CPBSpectrum = Extend(RTVals, SampleRate)
        If ext Is Nothing Then
            Throw New Exception("Require at least two TL values to be set")
        Else
            ' Gets the same bandwidth and frequency range as ext but no levels; the loop below
            ' sets them.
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
                ' Spreads a 60 dB decay over the passes in one RT. For example, RT 2 s, 4800
                ' samples delay at 48000 Hz gives 60*4800/(48000*2) = 3 dB per pass.
                lv = CSng(60.0# * DelaySamples / (SampleRate * tls(i).Level))
                _tlRequired.SetLevel(lv, f(i))
            End If
        Next

        _sampleRate = SampleRate
        Dim nParams As Int32, i1 As Int32
        Dim initSteps() As Double, initPoint() As Double
        ' Some robustness for bad initialisation...
        ReDim initSteps(-1)
        ' Used as given; its length is checked once nParams is known.
        initPoint = InitialParameters

        Select Case _nZeros
            Case 1
                nParams = 4
                ' Initial steps / frequency error in polarised frame
                initSteps = New Double() {-2.0#, 0.1, 0.1, 0.1}
            Case 2
                nParams = 6
                ' Initial steps
                initSteps = New Double() {-2.0#, 0.1, 0.1, 0.1, 0.1, 0.1}
        End Select
        ' Rejects a wrong-length vector from the second constructor before the solver or
        ' TLDifference indexes past its end.
        If initPoint.Length <> nParams Then
            Throw New Exception("Incorrect number of initial parameters")
        End If

        ' Notice use using min level over all of spectrum to specify simplex size
        ' Compromise, but should make sure algorithm serches all of spec to find solution
        Dim tolerance As Double = _tlRequired.LevelLo.Level / 10.0!
        ' Sets a floor of 0.2 so that a tiny lowest level cannot make the stopping tolerance
        ' vanish.
        If tolerance < 0.2 Then
            ' Ensure sufficient convergence if RT gets small at some point
            tolerance = 0.2
        End If

        ' MinPoint is read straight after construction, so the search is finished by the next
        ' statement.
        Dim ds As New DownhillSimplexSolver(nParams, AddressOf Me.TLDifference, initPoint, initSteps, tolerance)

        Dim den() As Double, scaleGain As Double
        Dim zeroPoly() As Double, num() As Double, minParams() As Double
        Dim p0 As Double, p1 As Double, r02 As Double, r12 As Double

        minParams = ds.MinPoint
        ' Turns gain in dB into amplitude, e.g. -6 dB gives about 0.5.
        scaleGain = Math.Pow(10.0#, minParams(0) / 20.0#)
        ' zeroPoly holds the zero pairs' polynomial (3 taps, or 5 with two pairs). It is then
        ' convolved with 1 + a z^-1, where a is the last parameter.
        ReDim zeroPoly(nParams - 2)
        Select Case _nZeros
            Case 1
                p0 = minParams(1) * Math.Cos(minParams(2))
                r02 = minParams(1) * minParams(1)

                zeroPoly(0) = 1.0#
                zeroPoly(1) = -2.0# * p0
                zeroPoly(2) = r02

            Case 2
                p0 = minParams(1) * Math.Cos(minParams(2))
                p1 = minParams(3) * Math.Cos(minParams(4))
                r02 = minParams(1) * minParams(1)
                r12 = minParams(3) * minParams(3)

                zeroPoly(0) = 1.0#
                zeroPoly(1) = -2.0# * (p0 + p1)
                zeroPoly(2) = 4.0# * p0 * p1 + r02 + r12
                zeroPoly(3) = -2.0# * (p0 * r12 + p1 * r02)
                zeroPoly(4) = r02 * r12

        End Select
        ReDim num(nParams - 1)
        num(0) = 1.0#
        For i1 = 1 To nParams - 2
            ' E.g. zeroPoly {1, 0, 0.25} with a = 0.5 gives num {1, 0.5, 0.25, 0.125}.
            num(i1) = zeroPoly(i1) + zeroPoly(i1 - 1) * minParams(nParams - 1)
        Next
        ' Highest tap is the last zeroPoly tap times a, which completes the convolution with 1 + a
        ' z^-1.
        num(nParams - 1) = zeroPoly(nParams - 2) * minParams(nParams - 1)
        For i1 = 0 To nParams - 1
            num(i1) *= scaleGain
        Next

        ' With a denominator of 1 alone, the filter has no feedback.
        ReDim den(0)
        den(0) = 1
        Dim fc As New FilterCoefficients
        fc.Num = num
        fc.Den = den

        Me.Coefficients = fc
        _finalParameters = minParams

    End Sub

    ''' <summary>
    ''' Returns Nothing when fewer than two bands have Status_OK. Otherwise it copies the OK bands,
    ''' from the first input band up to the highest OK band, into a spectrum that reaches half the
    ''' sample rate. Each band above them gets 0.8 times the level of the band below.
    ''' </summary>
    Private Function Extend(ByVal RT As CPBSpectrum, ByVal SampleRate As Double) As CPBSpectrum
        Dim lv As Single
        Dim nInputBands As Integer = RT.NBands

        Dim inputFreq() As Single = RT.Frequencies
        Dim nLastValid As Integer, nValid As Integer
        Dim outputSpectrum As CPBSpectrum

        Dim i As Integer, j As Integer

        Dim f() As Single, tls() As SpecValue = RT.Levels

        ' Check enough valid data, and trim invalid data
        nValid = 0
        For i = 0 To nInputBands - 1
            If tls(i).Status = SpecStatus.Status_OK Then
                nValid += 1
                ' Overwritten on each match, so it ends as the index of the highest OK band.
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
            ' Compounds, e.g. a last RT of 2 gives 1.6, then 1.28.
            lv = CSng(lv * 0.8)
            outputSpectrum.SetLevel(lv, f(j))
        Next

        Return outputSpectrum

    End Function

    ''' <summary>
    ''' Cost for the simplex. Out-of-range parameters, or a loss of 0 dB or less anywhere, return
    ''' the 99999 penalty; otherwise it returns the squared dB error over OK bands.
    ''' </summary>
    Public Function TLDifference(ByVal Params() As Double) As Double

        Select Case _nZeros
            Case 1

                'p
                If Params(1) < 0 Or Params(1) >= 1 Then
                    ' Radii, angles and the final coefficient are each held to [0, 1) or [0, pi).
                    Return 99999
                End If


                'r2
                If Params(3) < 0 Or Params(3) >= 1 Then
                    Return 99999
                End If

                'p angle
                If Params(2) < 0 Or Params(2) >= Math.PI Then
                    Return 99999
                End If
            Case 2

                'p
                If Params(1) < 0 Or Params(1) >= 1 Then
                    Return 99999
                End If
                If Params(3) < 0 Or Params(3) >= 1 Then
                    Return 99999
                End If
                'r2
                If Params(5) < 0 Or Params(5) >= 1 Then
                    Return 99999
                End If

                'p angle
                If Params(2) < 0 Or Params(2) >= Math.PI Then
                    Return 99999
                End If
                If Params(4) < 0 Or Params(4) >= Math.PI Then
                    Return 99999
                End If
        End Select

        ' Require positive filter output for all F
        Dim AF As Int32, SampleRateOn1000 As Double = _sampleRate / 1000.0
        ' Tests 501 frequencies spaced SampleRate/1000 apart, from 0 Hz up to half the rate.
        For AF = 0 To 500
            If TLAtF(Params, AF * SampleRateOn1000) <= 0.0# Then
                Return 99999.0#
            End If
        Next

        ' The sum is later divided by the total band count minus one, not by the number of OK
        ' bands.
        Dim diff As Double = 0.0#, valAtF As Double
        Dim f() As Single = _tlRequired.Frequencies
        Dim tls() As SpecValue = _tlRequired.Levels
        Dim i As Int32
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
    ''' Builds the squared magnitude as a product of factors. Each zero pair gives 1 + r^2 - 2r
    ''' cos(w - theta) and its mirror at w + theta, and the last factor is 1 + a^2 + 2a cos w. The
    ''' result is the negated dB value less the gain. For example, at 0 Hz with a = 0.5, the last
    ''' factor is 2.25, about 3.5 dB.
    ''' </summary>
    Private Function TLAtF(ByVal Params() As Double, ByVal F As Double) As Double


        Dim w0 As Double = (2.0# * Math.PI * F) / _sampleRate
        TLAtF = 1.0#
        Select Case _nZeros
            Case 1
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 - Params(2))
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 + Params(2))
                TLAtF *= 1.0# + Params(3) * Params(3) + 2.0# * Params(3) * Math.Cos(w0)
            Case 2
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 - Params(2))
                TLAtF *= 1.0# + Params(1) * Params(1) - 2.0# * Params(1) * Math.Cos(w0 + Params(2))
                TLAtF *= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 - Params(4))
                TLAtF *= 1.0# + Params(3) * Params(3) - 2.0# * Params(3) * Math.Cos(w0 + Params(4))
                TLAtF *= 1.0# + Params(5) * Params(5) + 2.0# * Params(5) * Math.Cos(w0)
        End Select
        Return -(10.0# * Math.Log10(TLAtF) + Params(0))

    End Function

    ReadOnly Property FilterParameters() As Double()
        Get
            Return _finalParameters
        End Get
    End Property
End Class
