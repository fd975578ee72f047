Option Explicit On
Option Strict On
Imports GALVENIA.Spectrum

''' <summary>
''' Fits one or two conjugate pole pairs over as many conjugate zero pairs to a transmission-loss
''' spectrum, keeping the best of twelve simplex runs. The search parameters are unbounded;
''' ParamsConvert maps them to radii and angles.
''' </summary>
Public Class PZFilterFromTL
    Inherits Filter

    Private _nPoleZeros As Integer
    Private _tlRequired As CPBSpectrum
    Private _sampleRate As Double
    ''' <summary>
    ''' Upper bound on every radius from ParamsConvert, poles and zeros alike, so poles stay
    ''' strictly inside the unit circle.
    ''' </summary>
    Private _maxPoleRad As Double = 0.993

    Public Sub New(ByVal TLVals As CPBSpectrum, ByVal SampleRate As Double, ByVal NPoleZeros As Integer)

        If NPoleZeros <> 1 And NPoleZeros <> 2 Then
            Throw New Exception("Must specify 1 or 2 poles & zeros")
        Else
            _nPoleZeros = NPoleZeros
        End If

        ' Extend the values to make sure everything is well defined
        ' Could just optimise without extending the values
        ' However, defining everything is probably more accurate
        Me._tlRequired = Extend(TLVals, SampleRate)
        ' Extend returns Nothing when fewer than two bands have Status Status_OK.
        If Me._tlRequired Is Nothing Then
            Throw New Exception("Require at least two TL values to be set")
        End If


        ' Repeat the full design algorithm 11 more times
        ' Return answer with the minimum value
        ' Algorithm is fast for realistic numbers of bands
        ' Nearly always find the minimum
        _sampleRate = SampleRate

        Dim nParams As Int32, i As Int32
        Dim minParams() As Double, tolerance As Double, minval As Double
        Dim initPoint() As Double = New Double() {}, initSteps() As Double = New Double() {}

        Select Case _nPoleZeros
            Case 1
                nParams = 5
                ' Initial point
                initPoint = New Double() {0, 0, -Math.Log(3.0#), 0, Math.Log(3.0#)}

                ' Initial steps / parameter range
                initSteps = New Double() {10, 2, 2, 2, 2}
            Case 2
                nParams = 9
                ' Initial point
                initPoint = New Double() {0, 0, -Math.Log(15.0#), 0, -Math.Log(7.0#), 0, -Math.Log(3.0#), 0, Math.Log(3.0#)}

                ' Initial steps
                initSteps = New Double() {10, 2, 2, 2, 2, 2, 2, 2, 2}
        End Select

        tolerance = 1.0#

        Dim ds As New DownhillSimplexSolver(nParams, AddressOf Me.TLDifference, initPoint, initSteps, tolerance)

        minParams = ds.MinPoint
        minval = ds.MinValue

        ' Eleven more runs from the same start point, twelve in all. A run replaces the best only
        ' when strictly lower, so ties keep the earliest.
        For i = 0 To 10
            ds = New DownhillSimplexSolver(nParams, AddressOf Me.TLDifference, initPoint, initSteps, tolerance)
            If ds.MinValue < minval Then
                minParams = ds.MinPoint
                minval = ds.MinValue

            End If
        Next

        Dim RParams() As Double, G As Double, p0 As Double, p1 As Double, p2 As Double, p3 As Double
        Dim num() As Double, den() As Double
        ' Robustness for bad problem initialisation
        ReDim num(-1), den(-1)

        RParams = ParamsConvert(minParams)
        G = Math.Pow(10.0#, minParams(0) / 20.0#)
        Dim r02 As Double, r12 As Double, r22 As Double, r32 As Double, i1 As Int32
        Select Case _nPoleZeros
            Case 1
                ReDim num(2), den(2)
                ' RParams pairs 0-1 (and 2-3 with two pairs) are the poles and go to den. The
                ' remaining pairs are zeros and go to num, matching the order in TLAtF.
                p0 = RParams(0) * Math.Cos(RParams(1))
                p1 = RParams(2) * Math.Cos(RParams(3))
                r02 = RParams(0) * RParams(0)
                r12 = RParams(2) * RParams(2)

                num(0) = 1.0#
                num(1) = -2.0# * p1
                num(2) = r12
                For i1 = 0 To 2
                    num(i1) *= G
                Next
                den(0) = 1.0#
                den(1) = -2.0# * p0
                den(2) = r02

            Case 2
                ReDim num(4), den(4)
                p0 = RParams(0) * Math.Cos(RParams(1))
                p1 = RParams(2) * Math.Cos(RParams(3))
                p2 = RParams(4) * Math.Cos(RParams(5))
                p3 = RParams(6) * Math.Cos(RParams(7))
                r02 = RParams(0) * RParams(0)
                r12 = RParams(2) * RParams(2)
                r22 = RParams(4) * RParams(4)
                r32 = RParams(6) * RParams(6)

                num(0) = 1.0#
                num(1) = -2.0# * (p2 + p3)
                num(2) = 4.0# * p2 * p3 + r22 + r32
                num(3) = -2.0# * (p2 * r32 + p3 * r22)
                num(4) = r22 * r32
                For i1 = 0 To 4
                    num(i1) *= G
                Next
                den(0) = 1.0#
                den(1) = -2.0# * (p0 + p1)
                den(2) = 4.0# * p0 * p1 + r02 + r12
                den(3) = -2.0# * (p0 * r12 + p1 * r02)
                den(4) = r02 * r12
        End Select

        Dim fc As New FilterCoefficients
        fc.Num = num
        fc.Den = den

        Me.Coefficients = fc

    End Sub

    ''' <summary>
    ''' Above the highest band with Status Status_OK, the level rises 30 dB per decade from that band.
    ''' E.g. 20 dB at 1 kHz gives about 29 dB at 2 kHz and 50 dB at 10 kHz. Returns Nothing if fewer
    ''' than two bands have Status Status_OK.
    ''' </summary>
    Private Function Extend(ByVal TLVals As CPBSpectrum, ByVal SampleRate As Double) As CPBSpectrum
        Dim nInputBands As Integer = TLVals.NBands

        Dim inputFreq() As Single = TLVals.Frequencies
        Dim nLastValid As Integer, nValid As Integer
        Dim outputSpectrum As CPBSpectrum

        Dim lv As Single
        Dim i As Integer, j As Integer
        Dim f() As Single, tls() As SpecValue = TLVals.Levels

        ' Check enough valid data, and trim invalid data
        nValid = 0
        For i = 0 To nInputBands - 1
            If tls(i).Status = SpecStatus.Status_OK Then
                nValid += 1
                nLastValid = i
            End If
        Next
        If nValid < 2 Then
            Return Nothing
        End If

        'Re-do the spectrum values
        outputSpectrum = New CPBSpectrum(TLVals.Bandwidth, TLVals.Frequencies(0), CSng(SampleRate) / 2)
        f = outputSpectrum.Frequencies

        For i = 0 To nLastValid
            If tls(i).Status = SpecStatus.Status_OK Then
                outputSpectrum.SetLevel(tls(i).Level, inputFreq(i))
            End If
        Next

        'Fill out the rest of the spectrum...
        For j = nLastValid + 1 To f.Length - 1
            ' Synthesise at 30 dB per decade from the last valid value
            lv = CSng(tls(nLastValid).Level + 30.0# * Math.Log10(f(j) / inputFreq(nLastValid)))
            outputSpectrum.SetLevel(lv, f(j))
        Next

        Return outputSpectrum

    End Function

    ''' <summary>
    ''' Squared dB error over bands with Status Status_OK, divided by one less than the total band count.
    ''' No range penalty is needed because ParamsConvert bounds every radius and angle.
    ''' </summary>
    Public Function TLDifference(ByVal Params() As Double) As Double

        'Return difference in TL
        Dim s As Int32
        Dim diff As Double = 0.0
        Dim freqs() As Single = _tlRequired.Frequencies
        Dim RParams() As Double, filterTL As Double

        Dim tls() As SpecValue = _tlRequired.Levels

        RParams = ParamsConvert(Params)
        For s = 0 To freqs.Length - 1
            If tls(s).Status = SpecStatus.Status_OK Then
                filterTL = TLAtF(RParams, Params(0), freqs(s))
                diff += (tls(s).Level - filterTL) * (tls(s).Level - filterTL)
            End If
        Next

        ' Mean difference
        Return diff / (freqs.Length - 1)

    End Function

    ''' <summary>
    ''' P holds radius/angle pairs from ParamsConvert. The first _nPoleZeros pairs are poles and are
    ''' divided out; the rest are zeros and are multiplied in. Returns minus the sum of the dB
    ''' response and GaindB.
    ''' </summary>
    Private Function TLAtF(ByVal P() As Double, ByVal GaindB As Double, ByVal F As Double) As Double

        Dim res As Double
        Dim den As Double, DColinearTerm As Double
        Dim w0 As Double = 2.0# * Math.PI * F / _sampleRate

        res = 1

        Dim i1, i2 As Int32
        For i1 = 0 To 2 * _nPoleZeros - 2 Step 2

            den = 1.0# + P(i1) * P(i1)
            DColinearTerm = 2.0# * P(i1)
            res /= den - DColinearTerm * Math.Cos(w0 - P(i1 + 1))
            res /= den - DColinearTerm * Math.Cos(w0 + P(i1 + 1))

        Next


        For i2 = 2 * _nPoleZeros To 4 * _nPoleZeros - 2 Step 2

            den = 1.0# + P(i2) * P(i2)
            DColinearTerm = 2.0# * P(i2)
            res *= den - DColinearTerm * Math.Cos(w0 - P(i2 + 1))
            res *= den - DColinearTerm * Math.Cos(w0 + P(i2 + 1))
        Next

        Return -(10.0# * Math.Log10(res) + GaindB)

    End Function

    ''' <summary>
    ''' Logistic mapping: Params(1), (3), ... become radii in (0, 0.993) and Params(2), (4), ...
    ''' become angles in (0, π). A value of 0 gives radius 0.4965 and angle π/2. Params(0), the
    ''' gain, is not mapped.
    ''' </summary>
    Private Function ParamsConvert(ByVal Params() As Double) As Double()
        Dim R() As Double, R2 As Double
        ReDim R(_nPoleZeros * 4 - 1)
        Dim i As Int32
        For i = 0 To 4 * _nPoleZeros - 2 Step 2

            R2 = Math.Exp(Params(i + 1))
            R(i) = _maxPoleRad * R2 / (1.0# + R2)
            R2 = Math.Exp(Params(i + 2))
            R(i + 1) = Math.PI * R2 / (1.0# + R2)

        Next
        Return R

    End Function
End Class
