''' <summary>
''' Generated test signals and their levels.
''' </summary>
Public Module Signals
    ''' <summary>
    ''' Returns n samples of amplitude × sin(2π f i / rate), starting at phase 0.
    ''' </summary>
    Public Function Sine(ByVal freq As Double, ByVal amplitude As Double, ByVal n As Integer, Optional ByVal rate As Double = 44100) As Double()
        Dim x(n - 1) As Double
        For i As Integer = 0 To n - 1
            x(i) = amplitude * Math.Sin(2 * Math.PI * freq * i / rate)
        Next
        Return x
    End Function

    ''' <summary>Mean-square level in dB of x from sample first on.</summary>
    Public Function LevelDb(ByVal x As IList(Of Double), Optional ByVal first As Integer = 0) As Double
        Dim sum As Double = 0
        For i As Integer = first To x.Count - 1
            sum += x(i) * x(i)
        Next
        ' An amplitude of 0.5 gives a mean square of 0.125, or about −9.03 dB; all-zero samples
        ' give negative infinity.
        Return 10 * Math.Log10(sum / (x.Count - first))
    End Function

    Public Function LevelDb(ByVal x As Single(), Optional ByVal first As Integer = 0) As Double
        ' Samples are converted to Double first, so the sum of squares is done in double
        ' precision.
        Return LevelDb(Array.ConvertAll(x, Function(v) CDbl(v)), first)
    End Function
End Module
