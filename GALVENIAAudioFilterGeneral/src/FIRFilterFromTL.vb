' Designs a linear-phase FIR filter whose gain follows a table of TL values in dB against
' frequency. The input is checked, then extended by TLExtender to cover 0 Hz through half the
' sample rate. It is spline-interpolated at 257 evenly spaced frequencies and turned into a
' mirrored linear-amplitude spectrum. That spectrum is inverse-transformed and windowed, and the
' result is stored as half of a symmetric impulse response.
Imports Windale.Transform
Public Class FIRFilterFromTL
    Inherits Filter

    Dim _nCoeffs As Integer = 257

    Public Sub New(ByVal TLFreq() As Single, ByVal TLValue() As Single, ByVal SampleRate As Double)
        Dim coeff As FilterCoefficients
        Dim CoeffDen(0) As Double

        Dim nCoeff As Integer = TLFreq.Length
        If TLValue.Length <> nCoeff Then _
            Throw New System.Exception("TL frequencies array is not the same size as TL values")

        If nCoeff < 3 Then Throw New System.Exception("Require at least 3 TL values")
        Dim i As Integer

        For i = 1 To nCoeff - 1
            If TLFreq(i) <= TLFreq(i - 1) Then
                Throw New System.Exception("TL frequencies are not sorted in ascending order")
            End If
        Next i

        Dim Extender As New TLExtender(TLFreq, TLValue, SampleRate)
        Dim Freq() As Single = Extender.Freq
        Dim dbAtt() As Single = Extender.TL

        Dim Intp As New Interpolator(Freq, dbAtt)
        Dim Atten(_nCoeffs - 1) As Single

        For i = 0 To _nCoeffs - 1
            Atten(i) = Intp.Interpolate(SampleRate / 2.0 * i / (_nCoeffs - 1))
            ' Converts dB attenuation to linear amplitude, so 20 dB gives 0.1 and 0 dB gives 1.
            Atten(i) = 10 ^ (-Atten(i) / 20)
        Next i

        ' Create response points for final filter
        Dim Response(2 * _nCoeffs - 3) As Double
        Dim RespRI(2 * _nCoeffs - 3, 1) As Double

        ' set new response point copy for only first half of original function
        Response(0) = Atten(0)

        For i = 1 To _nCoeffs - 1
            Response(i) = Atten(i)
            ' Mirrors the bins so the 512-point spectrum is symmetric and yields a real impulse:
            ' i=1 fills bins 1 and 511, and i=256 writes bin 256 (Nyquist) twice.
            Response(2 * _nCoeffs - 2 - i) = Atten(i)
        Next i

        'calculate Fourier synthesis
        Dim fourier As New TransformNET
        fourier.IFFT(Response, RespRI)

        ' build window and apply to impulse response
        CoeffDen(0) = 0

        Dim CoeffNum(_nCoeffs - 2) As Double
        For i = 0 To _nCoeffs - 2
            ' Applies a Hamming taper, 1 at i=0 and 0.08 at i=255, written in reverse so Num(255)
            ' is the centre tap and Num(0) the outer tail, matching how DoFilter pairs taps in
            ' symmetric mode.
            CoeffNum(_nCoeffs - 2 - i) = RespRI(i, 0) * (0.54 + 0.46 * Math.Cos(Math.PI * i / (_nCoeffs - 2)))
        Next i

        'make a symmetric (linear phase) filter
        SymmetricFIR = True


        coeff = New FilterCoefficients
        coeff.Num = CoeffNum
        coeff.Den = CoeffDen
        ' SymmetricFIR must already be True here, because the Coefficients setter calls Reset,
        ' which sizes the history buffers from that flag.
        Coefficients = coeff

    End Sub
End Class
