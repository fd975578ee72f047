Imports GALVENIA.Audio.FilterGeneral
Imports GALVENIA.GraphicsV3
Imports GALVENIA.Spectrum
Imports Xunit

Public Class SpectrumTests
    <Fact>
    Public Sub ThirdOctaveSpectrumOfA1kHzSinePeaksAt1kHz()
        Dim fft As New FFTAnalyser(44100, 100, 5000)
        Dim spec As CPBSpectrum = fft.Spectrum(Sine(1000, 1, 4096))
        Dim freqs As Single() = spec.Frequencies
        Dim best As Integer = 0
        For i As Integer = 1 To freqs.Length - 1
            If spec(freqs(i)).Level > spec(freqs(best)).Level Then best = i
        Next
        Assert.Equal(1000.0F, freqs(best))
        ' A sine of amplitude 1 has a mean square of 0.5, -3 dB.
        Assert.InRange(spec(1000).Level, -5.0F, -1.0F)
    End Sub
End Class

Public Class FilterTests
    Friend Shared Function TLSpectrum() As CPBSpectrum
        Dim tl As New CPBSpectrum(SpecBandwidth.ThirdOct, 100, 5000)
        For Each f As Single In tl.Frequencies
            tl.SetLevel(CSng(20 + 10 * Math.Log10(f / 100)), f)
        Next
        Return tl
    End Function

    Friend Shared Function LossAt(ByVal filt As Filter, ByVal freq As Double) As Double
        Dim y As Double() = filt.DoFilter(Sine(freq, 1, 44100))
        Return LevelDb(Sine(freq, 1, 44100), 4410) - LevelDb(y, 4410)
    End Function

    <Fact>
    Public Sub PoleZeroFilterFromTLAttenuatesByTheLossAtABand()
        Dim tl As CPBSpectrum = TLSpectrum()
        Dim filt As New PZFilterFromTL(tl, 44100, 2)
        Assert.InRange(LossAt(filt, 1000), tl(1000).Level - 3, tl(1000).Level + 3)
    End Sub
End Class

Public Class GraphicsTests
    <Fact>
    Public Sub GraphBaseDrawsItsAxesOntoABitmap()
        Dim dwg As New Drawing("Test", New Template(50, 10, 30, 10))
        dwg.Template.SetScaleX(0, 100)
        dwg.Template.SetScaleY(0, 100)
        dwg.Template.SizeTemplate(200, 150)
        Dim layer As New Layer("Base")
        layer.Add(New GraphBase())
        dwg.Add(layer)
        Using bmp As New Bitmap(200, 150), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            dwg.Draw(g)
            Dim dark As Integer = 0
            For y As Integer = 0 To 149
                If bmp.GetPixel(50, y).GetBrightness() < 0.5 Then dark += 1
            Next
            ' The left axis runs down the left margin.
            Assert.True(dark > 50, "left axis not drawn: " & dark)
        End Using
    End Sub
End Class
