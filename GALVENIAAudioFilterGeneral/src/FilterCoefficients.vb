''' <summary>
''' Numerator and denominator arrays for Filter, which treats Den(0) as 1.
''' </summary>
Public Class FilterCoefficients
    Public Num() As Double
    Public Den() As Double

    Public Sub New()

    End Sub
End Class
