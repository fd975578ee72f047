' Stand-in for the outside Windale Transform library, which no package registry serves. Written
' from its caller (GALVENIA.Audio.FilterGeneral.FIRFilterFromTL): an inverse DFT of real values.
Namespace Windale.Transform
    Public Class TransformNET
        ''' <summary>
        ''' Inverse DFT of the N real values in input, scaled by 1/N: output(k, 0) is the real and
        ''' output(k, 1) the imaginary part of point k.
        ''' </summary>
        Public Sub IFFT(ByVal input As Double(), ByVal output As Double(,))
            Dim n As Integer = input.Length
            For k As Integer = 0 To n - 1
                Dim re As Double = 0, im As Double = 0
                For t As Integer = 0 To n - 1
                    Dim angle As Double = 2 * Math.PI * ((CLng(k) * t) Mod n) / n
                    re += input(t) * Math.Cos(angle)
                    im += input(t) * Math.Sin(angle)
                Next
                output(k, 0) = re / n
                output(k, 1) = im / n
            Next
        End Sub
    End Class
End Namespace
