Imports GALVENIA.Audio.FilterGeneral
Imports GALVENIA.Spectrum

''' <summary>
''' Feedback delay network: every delay line gets the same shared input term plus its own last
''' output, and the output is the sum of all line outputs.
''' </summary>
Public Class Reverberator

    ' This class implements the FDN reverberator circuit described in 
    ' T. Regan, "The Behaviour of Artificial Reverberation Devices", JAES, Vol 20, No.8, pp. 636-646, 1972

    Private _nDelays As Integer         ' Number of delay lines
    Private _delayLines() As DelayLine  ' Array of delay lines

    Private SQR2 As Double = 1 / Math.Sqrt(2.0)

    Private _1OnN As Double             ' Constant 1/N used in NextSample
    Private _mult As Double

    Private _lastOut As Single = 0.0F ' Last sample output

    ' Array of delay lengths.  These come from a table of prime numbers.  It has been found that using 
    ' prime numbers for delay line lengths reduces "buzzes"
    Public Sub New(DelayLengths() As Integer, _
              RT As CPBSpectrum, _
              Rate As Double, NFilterZeros As Integer)

        _nDelays = DelayLengths.Length
        _1OnN = 1 / _nDelays
        _mult = -2 / _nDelays
        ReDim _delayLines(_nDelays - 1)
        Dim i As Integer
        For i = 0 To _nDelays - 1
            _delayLines(i) = New DelayLine(DelayLengths(i), _
                                           RT, _
                                           Rate, NFilterZeros)
        Next

    End Sub

    Public Sub Clear()

        Dim i As Integer
        For i = 0 To _nDelays - 1
            _delayLines(i).Clear()
        Next

    End Sub

    Public Function DoBuffer(Buffer() As Single) As Single()

        Dim Result(Buffer.Length - 1) As Single
        Dim DelayIn As Double
        Dim DelayOut(_nDelays - 1) As Double
        Dim Data(Buffer.Length - 1) As Single

        ' FDN algorithm is S.Jot - Efficient reconfigurable algorithms for artificial reverberation
        ' It is applied at every time step
        Dim i, j As Integer

        For i = 0 To Buffer.Length - 1
            ' Take previous output from delay lines and mix them according to equation
            DelayIn = (Buffer(i) - 2 * _lastOut) * _1OnN

            For j = 0 To _nDelays - 1
                ' Sum the delay line output and the input value from the previous delay line output, multipled by the allpass filter
                Result(i) += _delayLines(j).NextSample(DelayIn + _delayLines(j).LastOut)
            Next
            ' Kept across calls so the feedback carries on into the first sample of the next
            ' buffer.
            _lastOut = Result(i)

        Next

        Return Result

    End Function

    Private Function InputValue(Line As Integer) As Single

        Dim sumOut As Double = 0.0
        Dim i As Integer
        For i = 0 To _nDelays - 1
            sumOut += _delayLines(i).LastOut
        Next

        ' Same feedback row as in DoBuffer, without the input term.
        sumOut = _delayLines(Line).LastOut + _mult * sumOut
        Return sumOut

    End Function


End Class
