Imports GALVENIA.Audio.FilterGeneral
Imports GALVENIA.Spectrum

'======================================================================================================
' Class definition for DelayLine.  This class defines a delay line with a filter appropriate to the 
' time constant at a particular frequency
'======================================================================================================
Public Class DelayLine


    Private _delaySamples As Long       ' Number of samples in main delay line (maximum delay)
    Private _lineLgth As Long           ' Length of circular buffer
    Private _rate As Double             ' Sample rate (Samples per second)
    Private _filCoeff As FilterCoefficients
    Private _numLgth As Integer         ' Length of num(erator) coefficient array
    Private _denLgth As Integer         ' Length of den(omonator) coefficient array
    Private _lastOut As Double()
    Private _line As Double()           ' Circular buffer holding delay line values
    Private _writePt As Long            ' Write pointer
    Private _filterParameters() As Double ' Zero parameters for filter

    Public Sub New( _
                   DelaySamples As Long, _
                   RT As CPBSpectrum, _
                   Rate As Double, NFilterZeros As Integer)

        Dim delayFilt As ReverbFilter3

        delayFilt = New ReverbFilter3(RT, DelaySamples, Rate, NFilterZeros)

        _filCoeff = delayFilt.Coefficients
        _filterParameters = delayFilt.FilterParameters

        ' Must follow the filter fit, because the buffer lengths depend on the number of
        ' coefficients it produced.
        Initialise(DelaySamples, RT, Rate)

    End Sub

    Public Sub New( _
               DelaySamples As Long, _
               RT As CPBSpectrum, _
               Rate As Double, NFilterZeros As Integer, _
               InitialFilterParameters() As Double)

        Dim delayFilt As ReverbFilter

        delayFilt = New ReverbFilter(RT, DelaySamples, Rate, _
                NFilterZeros, _
                InitialFilterParameters)

        _filCoeff = delayFilt.Coefficients
        _filterParameters = delayFilt.FilterParameters

        Initialise(DelaySamples, RT, Rate)

    End Sub

    Private Sub Initialise( _
                   DelaySamples As Long, _
                   RT As CPBSpectrum, _
                   Rate As Double)

        _delaySamples = DelaySamples
        _rate = Rate
        _numLgth = _filCoeff.Num.Length
        _denLgth = _filCoeff.Den.Length
        ' The buffer holds the main delay plus the filter taps, so Num(k) weights the sample
        ' written DelaySamples + k steps ago. Example: 100 samples and 4 taps give 103 slots, with
        ' taps at delays 100 to 103.
        _lineLgth = _delaySamples + _numLgth - 1
        ReDim _line(_lineLgth - 1)
        ReDim _lastOut(_denLgth - 1)
        _writePt = 0


    End Sub

    Public Overloads Function NextSample(DataIn As Single) As Single

        Dim sum As Double

        ' Convolve num coefficients
        Dim readPt As Long = _writePt
        Dim i As Integer

        ' Reading starts at the write slot before it is overwritten, so the oldest sample meets
        ' the last coefficient.
        For i = _numLgth - 1 To 0 Step -1
            sum += _line(readPt) * _filCoeff.Num(i)
            readPt += 1
            If readPt = _lineLgth Then readPt = 0 ' Wrap the circular buffer
        Next

        ' Convolve den coefficients
        For i = 1 To _denLgth - 1 Step 1
            ' Den(0) is never read and is taken as 1; Den(i) weights the output from i samples
            ' back. With a single Den value this loop does nothing.
            sum -= _lastOut(i - 1) * _filCoeff.Den(i)
        Next


        ' Add new input value
        _line(_writePt) = DataIn

        ' Move previous output values along
        For i = _denLgth - 2 To 1 Step -1
            ' Runs downwards so each value is copied before it is overwritten.
            _lastOut(i) = _lastOut(i - 1)
        Next

        ' Place output value of filter in array of output values
        _lastOut(0) = sum
        _writePt += 1

        ' Wrap the circular buffer
        If _writePt = _lineLgth Then _writePt = 0

        Return sum

    End Function

    Public Sub Clear()

        ' Fresh arrays are all zero, so the write pointer can stay where it is.
        ReDim _line(_lineLgth - 1)
        ReDim _lastOut(_denLgth - 1)

    End Sub

    Public ReadOnly Property LastOut As Double
        Get
            ' Most recent filter output as Double, before NextSample narrows it to Single.
            Return _lastOut(0)
        End Get
    End Property

    Public ReadOnly Property FilterParameters As Double()
        Get
            Return _filterParameters
        End Get
    End Property

End Class
'======================================================================================================
' End of class DelayLine
