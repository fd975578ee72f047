''' <summary>
''' Runs blocks of samples through a filter given by a FilterCoefficients pair and reports its
''' frequency response in dB. Input and output history is kept between calls, so consecutive blocks
''' filter as one continuous stream. Setting Coefficients calls Reset, which sizes the history from
''' the current SymmetricFIR flag, so the flag must be set before the coefficients. In general mode
''' DoFilter evaluates a difference equation; in symmetric mode Num holds half of an even-length
''' symmetric impulse response, and each tap is applied to a pair of input samples.
''' </summary>
Public Class Filter
    Private _coeff As FilterCoefficients
    Private _lastIn() As Double
    Private _lastOut() As Double
    ''' <summary>
    ''' False selects the general difference-equation mode.
    ''' </summary>
    Private _symmetricFIR As Boolean = False

    Public Sub New()

    End Sub

    Public Property Coefficients() As FilterCoefficients
        Get
            Return _coeff
        End Get
        Set(ByVal Value As FilterCoefficients)
            _coeff = Value
            ' Clears the history so a new coefficient set starts from silence; buffer sizes follow
            ' SymmetricFIR as it is at this moment.
            Reset()
        End Set
    End Property

    Public Property SymmetricFIR() As Boolean
        Get
            Return _symmetricFIR
        End Get
        Set(ByVal Value As Boolean)
            ' Changing this flag does not resize the history buffers; only a later Coefficients
            ' assignment or Reset does.
            _symmetricFIR = Value
        End Set
    End Property

    ''' <summary>
    ''' Precondition: data must be at least as long as the history buffers (Num length, or twice
    ''' that in symmetric mode), because the final copy reads the last samples of this block.
    ''' </summary>
    Public Function DoFilter(ByVal data() As Double) As Double()
        Dim datum As Double
        Dim idx As Long
        Dim DataLen As Long = data.Length
        Dim nCoeffs As Integer
        Dim limit As Integer = _coeff.Num.Length
        nCoeffs = _coeff.Den.Length
        Dim outputData(DataLen - 1) As Double
        Dim i As Long
        Dim num As Integer
        Dim den As Integer
        Dim k As Integer
        Dim dataidx As Integer

        For i = 0 To DataLen - 1
            If Not _symmetricFIR Then
                For num = 0 To limit - 1
                    If i - num < 0 Then
                        ' Negative sample indices reach back into the previous block: with limit
                        ' 3, i=0 and num=1 read _lastIn(2), the last input of the previous call.
                        outputData(i) += _lastIn(i - num + limit) * _coeff.Num(num)
                    Else
                        outputData(i) += data(i - num) * _coeff.Num(num)
                    End If
                Next num

                ' Den(0) is skipped and taken as 1, giving y[i] = sum of Num(n)·x[i−n] minus sum
                ' of Den(d)·y[i−d] for d ≥ 1; a Den of length 1 leaves a pure FIR filter.
                For den = 1 To nCoeffs - 1
                    If i - den < 0 Then
                        outputData(i) -= _lastOut(i - den + nCoeffs) * _coeff.Den(den)
                    Else
                        outputData(i) -= outputData(i - den) * _coeff.Den(den)
                    End If
                Next den

            Else
                ' For Symmetric Filters, no maths anymore
                ' to set them as symmetric you must have as many filter coeff as data
                For num = 0 To limit - 1
                    If i < num Then
                        ' Here the history holds 2·limit inputs, so index i−num+2·limit maps x[−1]
                        ' to its last element.
                        datum = _lastIn(i - num + 2 * limit)
                    Else
                        datum = data(i - num)
                    End If
                    ' Takes the mirror partner of tap num: the full impulse is 2·limit long, so
                    ' x[i−num] and x[i−(2·limit−1−num)] share Num(num); with limit 256, num 0
                    ' pairs x[i] with x[i−511].
                    idx = i - 2 * limit + 1 + num
                    If idx < 0 Then
                        datum += _lastIn(idx + 2 * limit)
                    Else
                        datum += data(idx)
                    End If
                    outputData(i) += datum * _coeff.Num(num)
                Next num
            End If
        Next i

        ' Copy last filter.num input and output samples into filter structure
        nCoeffs = _lastIn.Length
        For k = 0 To nCoeffs - 1
            dataidx = DataLen - nCoeffs + k
            _lastIn(k) = data(dataidx)
        Next k
        nCoeffs = _lastOut.Length
        For k = 0 To nCoeffs - 1
            dataidx = DataLen - nCoeffs + k
            _lastOut(k) = outputData(dataidx)
        Next k

        Return outputData
    End Function

    ''' <summary>
    ''' Single-precision copy of the Double overload with the same indexing and preconditions;
    ''' changes to either need repeating in the other.
    ''' </summary>
    Public Function DoFilter(ByVal data() As Single) As Single()
        Dim datum As Single
        Dim idx As Long
        Dim DataLen As Long = data.Length
        Dim nCoeffs As Integer
        Dim limit As Integer = _coeff.Num.Length
        nCoeffs = _coeff.Den.Length
        Dim outputData(DataLen - 1) As Single
        Dim i As Long
        Dim num As Integer
        Dim den As Integer
        Dim k As Integer
        Dim dataidx As Integer

        For i = 0 To DataLen - 1
            If Not _symmetricFIR Then
                For num = 0 To limit - 1
                    If i - num < 0 Then
                        outputData(i) += _lastIn(i - num + limit) * _coeff.Num(num)
                    Else
                        outputData(i) += data(i - num) * _coeff.Num(num)
                    End If
                Next num

                For den = 1 To nCoeffs - 1
                    If i - den < 0 Then
                        outputData(i) -= _lastOut(i - den + nCoeffs) * _coeff.Den(den)
                    Else
                        outputData(i) -= outputData(i - den) * _coeff.Den(den)
                    End If
                Next den

            Else
                ' For Symmetric Filters, no maths anymore
                ' to set them as symmetric you must have as many filter coeff as data
                For num = 0 To limit - 1
                    If i < num Then
                        datum = _lastIn(i - num + 2 * limit)
                    Else
                        datum = data(i - num)
                    End If
                    idx = i - 2 * limit + 1 + num
                    If idx < 0 Then
                        datum += _lastIn(idx + 2 * limit)
                    Else
                        datum += data(idx)
                    End If
                    outputData(i) += datum * _coeff.Num(num)
                Next num
            End If
        Next i

        ' Copy last filter.num input and output samples into filter structure
        nCoeffs = _lastIn.Length
        For k = 0 To nCoeffs - 1
            dataidx = DataLen - nCoeffs + k
            _lastIn(k) = data(dataidx)
        Next k
        nCoeffs = _lastOut.Length
        For k = 0 To nCoeffs - 1
            dataidx = DataLen - nCoeffs + k
            _lastOut(k) = outputData(dataidx)
        Next k

        Return outputData
    End Function

    Public Sub Reset()
        If Not _symmetricFIR Then
            ReDim _lastIn(_coeff.Num.Length - 1)
            ReDim _lastOut(_coeff.Den.Length - 1)
        Else
            ' In symmetric mode the input history must span the whole mirrored impulse, twice the
            ' stored tap count.
            ReDim _lastIn(_coeff.Num.Length * 2 - 1)
            ReDim _lastOut(_coeff.Den.Length * 2 - 1)
        End If
    End Sub

    Public Function PowerGain() As Double()
        Dim Numi As Double
        Dim cosPhase, sinPhase As Double
        Dim dNum, dDen As Double
        Dim power As Double
        Dim Denr, Deni As Double
        Dim phase As Double
        Dim Numr As Double
        Dim i, j As Integer
        Dim phaseAng As Double

        Dim nPoints As Integer = 400
        Dim lastPoint As Integer = nPoints - 1
        Dim rtnVal(lastPoint) As Double

        j = 0
        phase = 0.0
        For i = 0 To lastPoint
            Numr = _coeff.Num(0)
            Numi = 0.0
            ' Starting Denr at 1 treats Den(0) as 1, matching DoFilter.
            Denr = 1.0
            Deni = 0.0
            ' Gives 400 frequencies evenly spaced from 0 to π radians per sample, from DC to half
            ' the sample rate; point 399 is exactly Nyquist.
            phaseAng = Math.PI * i / lastPoint
            For j = 1 To _coeff.Num.Length - 1
                phase = j * phaseAng
                cosPhase = Math.Cos(phase)
                sinPhase = Math.Sin(phase)
                Numr += _coeff.Num(j) * cosPhase
                Numi += _coeff.Num(j) * sinPhase
            Next j

            For j = 1 To _coeff.Den.Length - 1
                phase = j * phaseAng
                cosPhase = System.Math.Cos(phase)
                sinPhase = System.Math.Sin(phase)
                Denr += _coeff.Den(j) * cosPhase
                Deni += _coeff.Den(j) * sinPhase
            Next j

            ' dNum equals |N|²·|D|², so dividing by |D|⁴ leaves |N|²/|D|², the power gain; the
            ' sign of the phase does not affect this magnitude.
            dNum = (Numr * Denr + Numi * Deni) ^ 2 + (Numi * Denr - Numr * Deni) ^ 2
            dDen = (Denr ^ 2 + Deni ^ 2) ^ 2
            power = dNum / dDen
            ' Converts to dB; a power of zero gives negative infinity.
            rtnVal(i) = 10.0 * Math.Log10(power)
        Next i

        Return rtnVal
    End Function

    ''' <summary>
    ''' The clone refers to the same FilterCoefficients object but gets its own empty history;
    ''' SymmetricFIR is copied first so Reset sizes the buffers for the right mode.
    ''' </summary>
    Public Function Clone() As Filter
        Dim rtnFilter As New Filter
        rtnFilter.SymmetricFIR = _symmetricFIR
        rtnFilter.Coefficients = _coeff
        Return rtnFilter
    End Function
End Class
