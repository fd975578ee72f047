Imports System.Numerics

''' <summary>
''' Builds filter coefficients from z-plane zeros and poles, for the filters designed from an
''' analogue prototype by the bilinear transform.
''' </summary>
Friend Module ZPlane
    ''' <summary>
    ''' The z-plane point that the bilinear transform at SampleRate makes of the s-plane point s.
    ''' </summary>
    Function Bilinear(ByVal s As Complex, ByVal SampleRate As Double) As Complex
        Return (2 * SampleRate + s) / (2 * SampleRate - s)
    End Function

    ''' <summary>
    ''' Angular frequency, pre-warped so that the bilinear transform maps it to Hz.
    ''' </summary>
    Function Warp(ByVal Hz As Double, ByVal SampleRate As Double) As Double
        Return 2 * SampleRate * Math.Tan(Math.PI * Hz / SampleRate)
    End Function

    ''' <summary>
    ''' Coefficients with Num holding the zeros and Den the poles (Den(0) = 1), scaled so that the
    ''' gain at Hz is 1.
    ''' </summary>
    Function Coefficients(ByVal Zeros() As Complex, ByVal Poles() As Complex, ByVal Hz As Double, ByVal SampleRate As Double) As FilterCoefficients
        Dim c As New FilterCoefficients
        c.Num = Expand(Zeros)
        c.Den = Expand(Poles)
        Dim z As Complex = Complex.FromPolarCoordinates(1, -2 * Math.PI * Hz / SampleRate)
        Dim gain As Double = Complex.Abs(Evaluate(c.Num, z) / Evaluate(c.Den, z))
        For i As Integer = 0 To c.Num.Length - 1
            c.Num(i) /= gain
        Next
        Return c
    End Function

    ''' <summary>
    ''' Coefficients of the product of (1 - r z^-1) over the roots r, which come in conjugate
    ''' pairs or are real, so the imaginary parts cancel.
    ''' </summary>
    Private Function Expand(ByVal Roots() As Complex) As Double()
        Dim p(Roots.Length) As Complex
        p(0) = Complex.One
        For Each r As Complex In Roots
            For k As Integer = Roots.Length To 1 Step -1
                p(k) -= r * p(k - 1)
            Next
        Next
        Return Array.ConvertAll(p, Function(v) v.Real)
    End Function

    ''' <summary>
    ''' The polynomial in z^-1 at zInv = z^-1.
    ''' </summary>
    Private Function Evaluate(ByVal Coeffs() As Double, ByVal zInv As Complex) As Complex
        Dim sum As Complex = Complex.Zero
        For k As Integer = Coeffs.Length - 1 To 0 Step -1
            sum = sum * zInv + Coeffs(k)
        Next
        Return sum
    End Function
End Module
