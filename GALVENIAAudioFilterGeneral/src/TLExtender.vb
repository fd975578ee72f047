''' <summary>
''' Extends a TL table so it spans 0 Hz up to half the sample rate, the range FIRFilterFromTL
''' interpolates over. Below the first point it adds either a flat segment or a 20 Hz point on a 20
''' dB-per-decade slope. Above the last point it adds octaves rising by about 6.02 dB each, then a
''' final point at exactly Nyquist.
''' </summary>
Public Class TLExtender
    Private _x() As Single
    Private _y() As Single

    Public Sub New(ByVal TLFreq() As Single, ByVal TLValue() As Single, ByVal SampleRate As Double)
        Dim Yoffset As Integer 'Offset of the supplied TL values after extending them to 20Hz
        Dim ntlPoints As Integer = TLFreq.Length
        If TLFreq(0) <= 20 Then
            Yoffset = 1
            ReDim _x(ntlPoints)
            ReDim _y(ntlPoints)
            _x(0) = 0 ' If the first TL is <=20Hz then add a flat response below the first TL value
            _y(0) = TLValue(0)
        Else
            Yoffset = 2
            ReDim _x(ntlPoints + 1)
            ReDim _y(ntlPoints + 1)
            _x(1) = 20
            ' For example, a first point of 30 dB at 200 Hz gives 10 dB at 20 Hz; negative results
            ' are clamped to 0, and 0 Hz repeats that value.
            _y(1) = TLValue(0) - 20 * Math.Log10(TLFreq(0) / 20)
            If _y(1) < 0 Then _y(1) = 0
            _x(0) = 0
            _y(0) = _y(1)
        End If

        Dim i As Integer
        For i = 0 To ntlPoints - 1
            _x(i + Yoffset) = TLFreq(i)
            _y(i + Yoffset) = TLValue(i)
        Next i

        ' For example, a last point at 5000 Hz with 44100 Hz sampling adds 10000 and 20000 Hz;
        ' 40000 would pass 22050, so the loop stops and the next block adds 22050 Hz at
        ' +20·log10(22050/20000) ≈ 0.85 dB.
        Do While _x(_x.Length - 1) * 2 < SampleRate / 2
            ReDim Preserve _x(_x.Length)
            ReDim Preserve _y(_y.Length)
            _x(_x.Length - 1) = _x(_x.Length - 2) * 2
            _y(_y.Length - 1) = _y(_y.Length - 2) + 20 * Math.Log10(2)
        Loop

        If _x(_x.Length - 1) < SampleRate / 2 Then
            ReDim Preserve _x(_x.Length)
            ReDim Preserve _y(_y.Length)
            _x(_x.Length - 1) = SampleRate / 2
            _y(_y.Length - 1) = _y(_y.Length - 2) + 20 * Math.Log10(SampleRate / (2 * _x(_x.Length - 2)))
        End If

    End Sub

    Public ReadOnly Property Freq() As Single()
        Get
            Return _x
        End Get
    End Property

    Public ReadOnly Property TL() As Single()
        Get
            Return _y
        End Get
    End Property
End Class
