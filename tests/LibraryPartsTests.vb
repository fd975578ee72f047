Imports GALVENIA.Audio.FilterGeneral
Imports GALVENIA.GraphicsV3
Imports GALVENIA.Spectrum
Imports Xunit

Public Class SpectrumTests
    <Fact>
    Public Sub ThirdOctaveSpectrumOfA1kHzSinePeaksAt1kHz()
        ' Analyses at 44100 Hz in bands from 100 to 5000 Hz.
        Dim fft As New FFTAnalyser(44100, 100, 5000)
        Dim spec As CPBSpectrum = fft.Spectrum(Sine(1000, 1, 4096))
        Dim freqs As Single() = spec.Frequencies
        Dim best As Integer = 0
        ' Scans for the loudest band; on a tie the lower band wins.
        For i As Integer = 1 To freqs.Length - 1
            If spec(freqs(i)).Level > spec(freqs(best)).Level Then best = i
        Next
        Assert.Equal(1000.0F, freqs(best))
        ' A sine of amplitude 1 has a mean square of 0.5, -3 dB.
        Assert.InRange(spec(1000).Level, -5.0F, -1.0F)
        ' The same level at 16 times the length shows the result is normalised by the sample
        ' count.
        Assert.InRange(fft.Spectrum(Sine(1000, 1, 65536))(1000).Level, -5.0F, -1.0F)
    End Sub

    <Fact>
    Public Sub LinearAverageOfAFlatPowerSpectrumIsTheSameInEveryBand()
        ' 2048 bins of 20 dB at 44100 Hz are 10.77 Hz apart: 20 dB per bin over 10.77 Hz.
        Dim spec As CPBSpectrum = New FFTAnalyser(44100, 100, 5000).DoThirdOct(Enumerable.Repeat(100.0, 2048).ToArray(), FFTAnalyser.SpecAveraging.LinAv)
        For Each f As Single In spec.Frequencies
            Assert.InRange(spec(f).Level, 20 / (44100 / 4096) - 0.01, 20 / (44100 / 4096) + 0.01)
        Next
    End Sub

    <Fact>
    Public Sub SpectrumBoxesFollowAnUndoToOtherBandsAndKeepAShownLevelOnLeaving()
        Using ctl As New SpecControl
            ctl.Spectrum = New CPBSpectrum(SpecBandwidth.Octave, 125, 4000)
            ctl.UndoChange()
            ' Six octave bands from 125 to 4000 Hz give 12 controls, two per band.
            Assert.Equal(2 * ctl.Spectrum.NBands, ctl.Controls.Count)
        End Using
        ' txtValue_Leave is private and is invoked the way the Leave event would call it.
        Dim leave As Reflection.MethodInfo = GetType(SpecValueControl).GetMethod("txtValue_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim changes As Integer = 0
        Using box As New SpecValueControl(1000)
            ' The count must stay at zero: neither setting Value nor leaving with the shown text
            ' reports a change.
            box.ValueChangedDelegate = Sub(sender) changes += 1
            box.Value = New SpecValue(0, SpecStatus.Status_OK)
            box.DecimalPts = 0
            ' Leaving a box that shows 0 keeps its status OK rather than treating the zero as
            ' unset.
            leave.Invoke(box, {Nothing, EventArgs.Empty})
            Assert.Equal(SpecStatus.Status_OK, box.Value.Status)
            ' Where the decimal sign is a comma, 12.5 shows as "12,5" and reads back the same.
            Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            Try
                box.DecimalPts = 1
                box.Value = New SpecValue(12.5F, SpecStatus.Status_OK)
                leave.Invoke(box, {Nothing, EventArgs.Empty})
            Finally
                ' The thread's culture is restored even if the check fails, so later tests on this
                ' thread see the usual culture.
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
            Assert.Equal(12.5F, box.Value.Level)
            Assert.Equal(0, changes)
        End Using
    End Sub

    <Fact>
    Public Sub OctaveRwOfTheReferenceCurveEqualsItsThirdOctaveTwin()
        Dim ref As Single() = {33, 36, 39, 42, 45, 48, 51, 52, 53, 54, 55, 56, 56, 56, 56, 56}
        Dim third As New CPBSpectrum(SpecBandwidth.ThirdOct, 100, 3150)
        ' The 16 levels fill the third-octave bands from 100 Hz onward.
        third.SetLevels(ref, 100)
        Dim octave As New CPBSpectrum(SpecBandwidth.Octave, 125, 2000)
        octave.SetLevels(New Single() {36, 45, 52, 55, 56}, 125)
        ' Shifting the reference curve up 2 dB leaves 16 bands each 2 dB short, 32 dB in all,
        ' which the rule still allows. Its 500 Hz value, 52 + 2, gives 54.
        Assert.Equal(54.0F, third.Rw.Level)
        ' For octaves the same 2 dB shift gives 5 × 2 = 10 dB short, the octave limit, so the
        ' result also comes out at 54.
        Assert.Equal(third.Rw.Level, octave.Rw.Level)
    End Sub

    <Fact>
    Public Sub AWeightedLevelOfA400HzBandFollowsIEC61672()
        Dim spec As New CPBSpectrum(SpecBandwidth.ThirdOct, 100, 5000)
        spec.SetLevel(80, 400)
        ' A-weighting at 400 Hz is -4.8 dB, so 80 dB becomes 75.2, compared to one decimal place.
        Assert.Equal(75.2, spec.Awt.Level, 1)
    End Sub
End Class

Public Class FilterTests
    Friend Shared Function TLSpectrum() As CPBSpectrum
        Dim tl As New CPBSpectrum(SpecBandwidth.ThirdOct, 100, 5000)
        For Each f As Single In tl.Frequencies
            ' Loss rises 10 dB per decade: 20 dB at 100 Hz, 30 dB at 1000 Hz and about 37 dB at
            ' 5000 Hz.
            tl.SetLevel(CSng(20 + 10 * Math.Log10(f / 100)), f)
        Next
        Return tl
    End Function

    Friend Shared Function LossAt(ByVal filt As Filter, ByVal freq As Double) As Double
        ' The loss is the input level minus the filtered level, so a positive value means
        ' attenuation. The sine is built twice, once to filter and once as the reference.
        Dim y As Double() = filt.DoFilter(Sine(freq, 1, 44100))
        Return LevelDb(Sine(freq, 1, 44100), 4410) - LevelDb(y, 4410)
    End Function

    <Fact>
    Public Sub PoleZeroFilterFromTLAttenuatesByTheLossAtABand()
        Dim tl As CPBSpectrum = TLSpectrum()
        Dim filt As New PZFilterFromTL(tl, 44100, 2)
        ' The band value at 1 kHz is 30 dB, so the loss must be 27 to 33 dB.
        Assert.InRange(LossAt(filt, 1000), tl(1000).Level - 3, tl(1000).Level + 3)
    End Sub

    <Fact>
    Public Sub IIRFilterFromTLArraysAttenuatesByTheLossAtABand()
        Dim freqs As Single() = {125, 250, 500, 1000, 2000, 4000}
        Dim tl As Single() = {20, 25, 30, 35, 40, 45}
        ' The fit starts from random steps: a fixed seed makes it repeatable.
        Rnd(-1) : Randomize(1)
        Dim filt As New IIRFilterFromTL(freqs, tl, 44100, 6)
        ' The random fit is only expected near the target, so the tolerance is ±8 dB.
        Assert.InRange(LossAt(filt, 1000), 35 - 8, 35 + 8)
    End Sub

    <Fact>
    Public Sub AFilterIsZeroAt1kHzAndMinus19At100Hz()
        Assert.InRange(LossAt(New A_Filter, 1000), -0.2, 0.2)
        ' A-weighting is 0 dB at 1 kHz and about -19.1 dB at 100 Hz, so the loss must be near 19.1
        ' dB.
        Assert.InRange(LossAt(New A_Filter, 100), 18.6, 19.6)
    End Sub

    <Fact>
    Public Sub LowPassFilterPassesLowTonesAndCutsHighOnes()
        ' 3 × 44100 / 8 = 16537.5 Hz. A 1 kHz tone passes almost untouched, while 21 kHz, still
        ' below the 22050 Hz Nyquist limit, must drop by over 20 dB.
        Dim filt As New LP_Or_HP_Filter(True, 3 * 44100 / 8, 44100, 0, 4)
        Assert.InRange(LossAt(filt, 1000), -0.2, 0.2)
        Assert.True(LossAt(filt, 21000) > 20)
    End Sub

    <Fact>
    Public Sub ReverbFilterIsBuiltFromAnRTSpectrumThatStopsBelowNyquist()
        Dim rt As New CPBSpectrum(SpecBandwidth.Octave, 125, 4000)
        ' The six octave levels end at 4000 Hz, far below the 22050 Hz Nyquist frequency.
        rt.SetLevels(New Single() {1.2, 1, 0.9, 0.8, 0.7, 0.6}, 125)
        Dim filt As New OneZFilterForReverb(rt, 4410, 44100, 1)
        Assert.True(LossAt(filt, 1000) > 0)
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
            ' Counts dark pixels in column 50, where the left margin ends. More than 50 of the 150
            ' rows means a line runs over a third of the height.
            For y As Integer = 0 To 149
                If bmp.GetPixel(50, y).GetBrightness() < 0.5 Then dark += 1
            Next
            ' The left axis runs down the left margin.
            Assert.True(dark > 50, "left axis not drawn: " & dark)
        End Using
    End Sub

    ''' <summary>A template with no margins showing 0 to 100 both ways, width pixels by 100.</summary>
    Private Shared Function Square(ByVal width As Integer) As Template
        ' With no margins and both scales from 0 to 100, a width of 100 gives one unit per pixel,
        ' and y = 0 lies at the bottom row.
        Dim t As New Template(0, 0, 0, 0)
        t.SetScaleX(0, 100)
        t.SetScaleY(0, 100)
        t.SizeTemplate(width, 100)
        Return t
    End Function

    <Fact>
    Public Sub DrawPointsDrawsTheLastAndASinglePoint()
        Dim t As Template = Square(100)
        Dim info As New DrawInfoPoint With {.Shape = New PointShape("Square"), .Size = 6, .FillColor = Color.Red, .OutlineColor = Color.Red}
        Using bmp As New Bitmap(100, 100), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            GraphicsFns.DrawPoints(t, g, info, {20, 80}, {50, 50}, New DrawModeClass(DrawModeType.Normal))
            GraphicsFns.DrawPointsSpaced(t, g, info, 50, 50, {20}, New DrawModeClass(DrawModeType.Normal))
            ' The last of the two points, (80, 50), must be drawn.
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(80, 50).ToArgb())
            ' The single spaced value 20 sits at x = 50. Because y grows upward, it maps to pixel
            ' row 100 − 20 = 80.
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(50, 80).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub HighlightsKeepTheirColourAndAWhiteFillSurvivesXml()
        Dim t As Template = Square(100)
        Dim info As New DrawInfoPoint With {.Shape = New PointShape("Square"), .Size = 6, .FillColor = Color.Red, .OutlineColor = Color.Red, .HLColor = Color.Blue, .Transparency = 255}
        Dim text As New DrawInfoText With {.ColourHL = Color.Blue}
        Using bmp As New Bitmap(100, 100), g As Graphics = Graphics.FromImage(bmp)
            GraphicsFns.DrawPoint(t, g, info, 50, 50, New DrawModeClass(DrawModeType.Highlighted))
            Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(50, 50).ToArgb())
            GraphicsFns.DrawText(t, g, text, 10, 10, "A", New DrawModeClass(DrawModeType.Highlighted))
            ' Drawing highlighted uses ColourHL but leaves the stored Colour black.
            Assert.Equal(Color.Black.ToArgb(), text.Colour.Color.ToArgb())
        End Using

        info.Transparency = 0
        info.FillColor = Color.White
        ' A white fill with Transparency 0 must come back white after a round trip through XML.
        Assert.Equal(Color.White.ToArgb(), ModelTests.XmlCopy(info).FillColor.ToArgb())
    End Sub

    <Fact>
    Public Sub ANewScaleAndAKeptRatioPlacePointsAtOnce()
        Dim t As Template = Square(200)
        t.Scale = New Bounds With {.XLeft = 0, .XRight = 200, .YLow = 0, .YHigh = 100}
        ' The new scale applies at once without another SizeTemplate: 0 to 200 across 200 pixels
        ' puts x = 200 at pixel 200.
        Assert.Equal(200.0F, t.XToPixel(200), 1)
        t.Scale = New Bounds With {.XLeft = 0, .XRight = 100, .YLow = 0, .YHigh = 100}
        t.MaintainRatio = True
        ' Without the kept ratio, 0 to 100 would span 200 pixels across but only 100 down. With
        ' it, both spans must agree within one pixel. Pixel rows grow downward, so the y
        ' difference is taken from 0 to 100.
        Assert.Equal(t.XToPixel(100) - t.XToPixel(0), t.YToPixel(0) - t.YToPixel(100), 1)
    End Sub
End Class
