Imports System.Numerics

''' <summary>
''' Low-pass or high-pass Chebyshev filter of NPoles poles with its pass band edge at CutoffHz,
''' by the bilinear transform. PercentRipple is the pass band ripple; 0 gives a Butterworth
''' filter. The gain in the pass band (at 0 Hz or at Nyquist) is 1.
''' </summary>
Public Class LP_Or_HP_Filter
    Inherits Filter

    Public Sub New(ByVal IsLowPass As Boolean, ByVal CutoffHz As Double, ByVal SampleRate As Double, ByVal PercentRipple As Double, ByVal NPoles As Integer)
        Dim wc As Double = Warp(CutoffHz, SampleRate)
        Dim v As Double
        If PercentRipple > 0 Then
            Dim eps As Double = Math.Sqrt((100 / (100 - PercentRipple)) ^ 2 - 1)
            v = Math.Log(1 / eps + Math.Sqrt(1 / eps ^ 2 + 1)) / NPoles
        End If
        Dim poles(NPoles - 1) As Complex, zeros(NPoles - 1) As Complex
        For k As Integer = 0 To NPoles - 1
            Dim theta As Double = Math.PI * (2 * k + 1) / (2 * NPoles)
            Dim p As New Complex(-Math.Sin(theta), Math.Cos(theta))
            If PercentRipple > 0 Then p = New Complex(-Math.Sinh(v) * Math.Sin(theta), Math.Cosh(v) * Math.Cos(theta))
            poles(k) = Bilinear(If(IsLowPass, wc * p, wc / p), SampleRate)
            zeros(k) = If(IsLowPass, -1, 1)
        Next
        Coefficients = ZPlane.Coefficients(zeros, poles, If(IsLowPass, 0, SampleRate / 2), SampleRate)
    End Sub
End Class
