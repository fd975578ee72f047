' Stand-in for the outside Lomont FFT library, which no package registry serves. Written from
' its one caller (GALVENIA.Spectrum.FFTAnalyser): an in-place radix-2 complex FFT.
Namespace Lomont
    Public Class LomontFFT
        ''' <summary>
        ''' Transforms data in place. data holds n complex points as interleaved pairs, data(2k)
        ''' the real and data(2k+1) the imaginary part; n = data.Length / 2 is a power of two.
        ''' Forward uses exp(-i...), the other direction exp(+i...); neither is scaled.
        ''' </summary>
        Public Sub TableFFT(ByVal data As Double(), ByVal forward As Boolean)
            Dim n As Integer = data.Length \ 2
            Dim j As Integer = 0
            For i As Integer = 0 To n - 2
                If i < j Then
                    Swap(data, 2 * i, 2 * j)
                    Swap(data, 2 * i + 1, 2 * j + 1)
                End If
                Dim m As Integer = n \ 2
                Do While m >= 1 AndAlso j >= m
                    j -= m
                    m \= 2
                Loop
                j += m
            Next
            Dim sign As Double = If(forward, -1.0, 1.0)
            Dim size As Integer = 2
            Do While size <= n
                Dim theta As Double = sign * 2 * Math.PI / size
                For start As Integer = 0 To n - 1 Step size
                    For k As Integer = 0 To size \ 2 - 1
                        Dim wr As Double = Math.Cos(theta * k), wi As Double = Math.Sin(theta * k)
                        Dim a As Integer = 2 * (start + k), b As Integer = 2 * (start + k + size \ 2)
                        Dim tr As Double = wr * data(b) - wi * data(b + 1)
                        Dim ti As Double = wr * data(b + 1) + wi * data(b)
                        data(b) = data(a) - tr
                        data(b + 1) = data(a + 1) - ti
                        data(a) += tr
                        data(a + 1) += ti
                    Next
                Next
                size *= 2
            Loop
        End Sub

        Private Shared Sub Swap(ByVal data As Double(), ByVal a As Integer, ByVal b As Integer)
            Dim t As Double = data(a)
            data(a) = data(b)
            data(b) = t
        End Sub
    End Class
End Namespace
