Imports System.Numerics

''' <summary>
''' A-weighting as IEC 61672 defines it, 0 dB at 1 kHz, at 44100 Hz: four zeros at 0 Hz and
''' poles at 20.6 Hz (two), 107.7 Hz, 737.9 Hz and 12194 Hz (two), by the bilinear transform.
''' </summary>
Public Class A_Filter
    Inherits Filter

    Private Const _rate As Double = 44100

    Public Sub New()
        Dim poleHz() As Double = {20.598997, 20.598997, 107.65265, 737.86223, 12194.217, 12194.217}
        Dim poles(poleHz.Length - 1) As Complex
        For i As Integer = 0 To poleHz.Length - 1
            poles(i) = Bilinear(-Warp(poleHz(i), _rate), _rate)
        Next
        ' The zeros at 0 Hz land on z = 1; the two the analogue filter has at infinity on z = -1.
        Dim zeros() As Complex = {1, 1, 1, 1, -1, -1}
        Coefficients = ZPlane.Coefficients(zeros, poles, 1000, _rate)
    End Sub
End Class
