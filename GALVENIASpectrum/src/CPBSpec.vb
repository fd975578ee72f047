' Models a constant-percentage-bandwidth spectrum as one SpecValue per entry of the shared
' SpecData band table, plus an inclusive index range and a bandwidth. The bandwidth decides
' whether every band is used, or every third band from FstOctBand. IndexOf turns a frequency into
' a table index, and the constructor, setters and LevelAt all rely on it, so _bw must be set
' before any lookup. Range members step from _fstBand to _lstBand by BandStep and use only OK
' bands. Rw and NRC read fixed bands and give no value unless all of them are OK.
Imports System.Math

''' <summary>
''' Only Status_OK bands take part in sums, extremes and ratings. Status_Error wins over every other
''' state when spectra are combined, and Status_Missing is what a new SpecValue starts with.
''' </summary>
Public Enum SpecStatus
    Status_OK
    Status_Missing
    Status_NotCalculated
    Status_Error
End Enum

''' <summary>
''' Octave spectra use every third entry of the shared band table, starting at FstOctBand. ThirdOct
''' spectra use every entry.
''' </summary>
Public Enum SpecBandwidth
    Octave
    ThirdOct
End Enum

<Serializable()> Public Class CPBSpectrum
    ''' <summary>
    ''' There is always one entry per band of the shared table, indexed by global band index,
    ''' whatever the bandwidth or range. Entries outside the range are kept but ignored by
    ''' range-based reads.
    ''' </summary>
    Private _levels() As SpecValue
    Private _bw As SpecBandwidth = SpecBandwidth.ThirdOct
    Private _data As New SpecData()
    ''' <summary>
    ''' These are inclusive global band indices. Loops step from _fstBand by BandStep, so in an
    ''' octave spectrum _lstBand is only reached when the two differ by a multiple of 3.
    ''' </summary>
    Private _fstBand As Integer
    Private _lstBand As Integer
    Private _description As String

    ''' <summary>
    ''' The default spectrum is third-octave over the whole band table, with every band Missing.
    ''' </summary>
    Public Sub New()
        _fstBand = 0
        _lstBand = _data.NAllBands - 1
        Clear()
    End Sub

    Public Sub New(ByVal Bandwidth As SpecBandwidth, ByVal FreqLo As Single, ByVal FreqHi As Single)
        ' _bw must be assigned before the IndexOf calls, because IndexOf picks its search grid and
        ' band width from it.
        _bw = Bandwidth
        _fstBand = IndexOf(FreqLo)
        _lstBand = IndexOf(FreqHi)
        ' Construction is aborted if either end frequency falls outside every band of the chosen
        ' grid.
        If _fstBand = -1 Or _lstBand = -1 Then Throw New Exception("Invalid frequency")
        Clear()
    End Sub

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal Value As String)
            _description = Value
        End Set
    End Property

    ''' <summary>
    ''' Every band of the whole table becomes Missing with level -999, not just the bands in the
    ''' range.
    ''' </summary>
    Public Sub Clear()
        ReDim _levels(_data.NAllBands - 1)
        For c As Integer = 0 To _data.NAllBands - 1
            _levels(c) = New SpecValue()
        Next
    End Sub

    ''' <summary>
    ''' Returns True as soon as one band in the range is OK. An all-Missing, NotCalculated or Error
    ''' spectrum gives False.
    ''' </summary>
    Public Function HasData() As Boolean
        For c As Integer = _fstBand To _lstBand Step BandStep()
            If _levels(c).Status = SpecStatus.Status_OK Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Scans the grid for a band whose limits (centre divided and multiplied by fmul) contain
    ''' Frequency. For third octaves a centre of 1000 covers 890.9 up to but not including 1122.5;
    ''' for octaves it covers 707.1 up to 1414.2. The loop has no early exit, so the last matching
    ''' band is returned, and no match returns -1.
    ''' </summary>
    Private Function IndexOf(ByVal Frequency As Single) As Integer
        Dim fmul As Single 'FREQUENCY MULTIPLIER
        Dim ffirst As Integer  'FIRST FREQUENCY (STARTING POINT OF THE GLOBAL FREQ ARRAY
        Dim fstep As Integer   'FREQUENCY STEP IN THE GLOBAL FREQ ARRAY
        IndexOf = -1
        Select Case _bw
            Case SpecBandwidth.Octave
                fmul = Sqrt(2)
                ffirst = _data.FstOctBand
                fstep = 3
            Case SpecBandwidth.ThirdOct
                fmul = 2 ^ (1 / 6)
                ffirst = 0
                fstep = 1
        End Select
        For c As Integer = ffirst To _data.NAllBands - 1 Step fstep
            If Frequency >= _data.Freq(c) / fmul And Frequency < _data.Freq(c) * fmul Then
                IndexOf = c
            End If
        Next
    End Function

    ''' <summary>
    ''' Third octaves count one band per index and octaves one band per 3 indices. For example,
    ''' indices 3 to 30 give 27/3+1 = 10 octave bands.
    ''' </summary>
    Public ReadOnly Property NBands() As Integer
        Get
            Select Case _bw
                Case SpecBandwidth.Octave
                    Return (_lstBand - _fstBand) / 3 + 1
                Case SpecBandwidth.ThirdOct
                    Return _lstBand - _fstBand + 1
            End Select
        End Get
    End Property

    Private Function BandStep() As Integer
        Select Case _bw
            Case SpecBandwidth.Octave
                Return 3
            Case SpecBandwidth.ThirdOct
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Returns clones of the in-range bands in frequency order, so changing the returned objects
    ''' does not change the spectrum.
    ''' </summary>
    Public ReadOnly Property Levels() As SpecValue()
        Get
            Dim res(NBands - 1) As SpecValue
            Dim fc As Integer = _fstBand
            For c As Integer = 0 To NBands - 1
                res(c) = _levels(fc).Clone()
                fc = fc + BandStep()
            Next
            Return res
        End Get
    End Property

    ''' <summary>
    ''' This is the default property, so spectrum(freq) reads a band. It does not check the range,
    ''' and a frequency with no band makes IndexOf return -1, so the array access throws.
    ''' </summary>
    Default Public ReadOnly Property LevelAt(ByVal Freq As Single) As SpecValue
        Get
            Dim fi As Integer = IndexOf(Freq)
            Return _levels(fi).Clone()
        End Get
    End Property

    ''' <summary>
    ''' Starts from a Missing value so the first OK band is always taken, then keeps any louder one.
    ''' With no OK band, the Missing value with level -999 is returned.
    ''' </summary>
    Public ReadOnly Property LevelHi() As SpecValue
        Get
            Dim res As New SpecValue
            For c As Integer = _fstBand To _lstBand Step BandStep()
                If (_levels(c).Status = SpecStatus.Status_OK) AndAlso ((res.Status <> SpecStatus.Status_OK) Or (_levels(c).Level > res.Level)) Then
                    res = _levels(c).Clone()
                End If
            Next
            LevelHi = res
        End Get
    End Property

    ''' <summary>
    ''' Same walk as LevelHi, but keeps the quietest OK band.
    ''' </summary>
    Public ReadOnly Property LevelLo() As SpecValue
        Get
            Dim res As New SpecValue
            For c As Integer = _fstBand To _lstBand Step BandStep()
                If (_levels(c).Status = SpecStatus.Status_OK) AndAlso ((res.Status <> SpecStatus.Status_OK) Or (_levels(c).Level < res.Level)) Then
                    res = _levels(c).Clone()
                End If
            Next
            LevelLo = res
        End Get
    End Property

    ''' <summary>
    ''' Writes successive values into successive bands of the grid, starting at FromFreq. An octave
    ''' spectrum given three values writes indices p, p+3 and p+6. Values landing outside the range
    ''' are skipped but still advance p, so the array stays aligned with frequency.
    ''' </summary>
    Public Sub SetLevels(ByVal Level() As Single, ByVal FromFreq As Single)
        Dim p As Integer = IndexOf(FromFreq)
        If p = -1 Then Throw New Exception("Invalid frequency")
        For c As Integer = 0 To Level.Length - 1
            If (p >= _fstBand) And (p <= _lstBand) Then
                _levels(p).Level = Level(c)
                _levels(p).Status = SpecStatus.Status_OK
            End If
            p = p + BandStep()
        Next
    End Sub

    ''' <summary>
    ''' Unlike SetLevels, this does not check the range, so a band outside it is stored but ignored
    ''' by range-based reads.
    ''' </summary>
    Public Sub SetLevel(ByVal Level As Single, ByVal AtFreq As Single)
        Dim p As Integer = IndexOf(AtFreq)
        If p = -1 Then Throw New Exception("Invalid frequency")
        _levels(p).Level = Level
        _levels(p).Status = SpecStatus.Status_OK
    End Sub

    ''' <summary>
    ''' Stores a clone, so later changes to the caller's object are not seen here.
    ''' </summary>
    Public Sub SetLevel(ByVal Level As SpecValue, ByVal AtFreq As Single)
        Dim p As Integer = IndexOf(AtFreq)
        If p = -1 Then Throw New Exception("Invalid frequency")
        _levels(p) = Level.Clone()
    End Sub

    Public ReadOnly Property Frequencies() As Single()
        Get
            Dim res(NBands - 1) As Single
            Dim fc As Integer = _fstBand
            For c As Integer = 0 To NBands - 1
                res(c) = _data.Freq(fc)
                fc = fc + BandStep()
            Next
            Return res
        End Get
    End Property

    Public ReadOnly Property txtFrequencies() As String()
        Get
            Dim res(NBands - 1) As String
            Dim fc As Integer = _fstBand
            For c As Integer = 0 To NBands - 1
                res(c) = _data.FreqTxt(fc)
                fc = fc + BandStep()
            Next
            Return res
        End Get
    End Property

    ''' <summary>
    ''' With the flag set, every point in each label becomes an underscore, so a label such as
    ''' "31.5" gives "31_5". The loop repeats until no point remains.
    ''' </summary>
    Public ReadOnly Property txtFrequencies(ByVal ReplacePointWithUnderscore As Boolean) As String()
        Get
            Dim res(NBands - 1) As String
            Dim txt As String
            Dim fc As Integer = _fstBand
            For c As Integer = 0 To NBands - 1
                txt = _data.FreqTxt(fc)
                If ReplacePointWithUnderscore Then
                    While InStr(txt, ".") > 0
                        Mid(txt, InStr(txt, "."), 1) = "_"
                    End While
                End If
                res(c) = txt
                fc = fc + BandStep()
            Next
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Computes the energy sum of OK bands after adding each band's weighting correction from the
    ''' table: 10·log10(Σ10^((L+A)/10)). Two bands of 60 with corrections of 0 give 63.0. With no OK
    ''' band the sum stays 0, and a Missing value is returned instead of the log of zero.
    ''' </summary>
    Public ReadOnly Property Awt() As SpecValue
        Get
            Dim res As New SpecValue
            Dim ls As Single = 0
            For c As Integer = _fstBand To _lstBand Step BandStep()
                If _levels(c).Status = SpecStatus.Status_OK Then
                    ls = ls + 10 ^ ((_levels(c).Level + _data.Awt(c)) / 10)
                End If
            Next
            If ls > 0 Then
                res.Level = 10 * Math.Log10(ls)
                res.Status = SpecStatus.Status_OK
            End If
            Awt = res
        End Get
    End Property

    ''' <summary>
    ''' Computes the unweighted energy sum of OK bands; for example, 70 and 60 give
    ''' 10·log10(10^7+10^6) = 70.4. The result is Missing when no band is OK.
    ''' </summary>
    Public ReadOnly Property Lin() As SpecValue
        Get
            Dim res As New SpecValue
            Dim ls As Single = 0
            For c As Integer = _fstBand To _lstBand Step BandStep()
                If _levels(c).Status = SpecStatus.Status_OK Then
                    ls = ls + 10 ^ (_levels(c).Level / 10)
                End If
            Next
            If ls > 0 Then
                res.Level = 10 * Math.Log10(ls)
                res.Status = SpecStatus.Status_OK
            End If
            Lin = res
        End Get
    End Property

    ''' <summary>
    ''' Rates the bands from 100 to 3150 (16 third-octave slots, limit 32) or from 125 to 2000 (5
    ''' octave slots, limit 10), whatever the spectrum's own range. Any Error band gives Error, and
    ''' any other non-OK band gives NotCalculated.
    ''' </summary>
    Public ReadOnly Property Rw() As SpecValue
        Get
            Dim res As New SpecValue
            Dim c As Integer
            Dim cmin As Integer
            Dim cmax As Integer
            Dim L As Single
            Dim val1() As Single = {0}
            Dim ref() As Single = {0}

            Select Case _bw
                Case SpecBandwidth.ThirdOct
                    cmin = IndexOf(100)
                    cmax = IndexOf(3150)
                    ReDim val1(15)
                    ReDim ref(15)
                    L = 32
                Case SpecBandwidth.Octave
                    cmin = IndexOf(125)
                    cmax = IndexOf(2000)
                    ReDim val1(4)
                    ReDim ref(4)
                    L = 10
            End Select

            For c = cmin To cmax Step BandStep()
                If _levels(c).Status = SpecStatus.Status_Error Then
                    res.Status = SpecStatus.Status_Error
                    Rw = res
                    Exit Property
                End If
                If _levels(c).Status <> SpecStatus.Status_OK Then
                    res.Status = SpecStatus.Status_NotCalculated
                    Rw = res
                    Exit Property
                End If
                ' (c - cmin) / BandStep maps the global index to a 0-based slot. The division is
                ' exact because c moves in BandStep steps from cmin.
                val1((c - cmin) / BandStep()) = _levels(c).Level
                ref((c - cmin) / BandStep()) = _data.RwRefVal(c).Level
            Next

            ' Shifts the reference in whole steps to the largest offset whose deviation sum does
            ' not exceed L. With values equal to the reference, third-octave sums grow by 16 per
            ' step: offset 2 gives 32 and offset 3 gives 48, so RwOff ends at 2 and the result is
            ' 54. A sum exactly equal to L at the start keeps offset 0.
            Dim RwOff As Single = 0
            Dim D As Single = Dev(val1, ref, RwOff)

            If D < L Then
                While D <= L
                    RwOff = RwOff + 1
                    D = Dev(val1, ref, RwOff)
                End While
                ' The loop exits one step past the last acceptable offset, so the offset is
                ' stepped back by one.
                RwOff = RwOff - 1
            ElseIf D > L Then
                While D > L
                    RwOff = RwOff - 1
                    D = Dev(val1, ref, RwOff)
                End While
            End If
            res.Status = SpecStatus.Status_OK
            res.Level = 52 + RwOff
            Rw = res
        End Get
    End Property

    ''' <summary>
    ''' Sums only shortfalls, meaning bands where the value lies below the shifted reference. Bands
    ''' above the reference add nothing.
    ''' </summary>
    Private Function Dev(ByVal Vals() As Single, ByVal Ref() As Single, ByVal Offset As Single) As Single
        Dev = 0
        For fq As Integer = 0 To Vals.Length - 1
            If Vals(fq) < Ref(fq) + Offset Then Dev = Dev + (Ref(fq) + Offset - Vals(fq))
        Next
    End Function

    ''' <summary>
    ''' Returns the mean of four bands: the one holding 250 and the three found 3, 6 and 9 indices
    ''' above it. An Error or other non-OK band stops the calculation with that status. It reads
    ''' absolute indices, so bandwidth and range do not matter.
    ''' </summary>
    Public ReadOnly Property NRC() As SpecValue
        Get
            Dim res As New SpecValue
            Dim c As Integer
            Dim levs(3) As Single
            c = IndexOf(250)
            For i As Integer = 0 To 3
                Dim p As Integer = c + 3 * i
                If _levels(p).Status = SpecStatus.Status_Error Then
                    res.Status = SpecStatus.Status_Error
                    NRC = res
                    Exit Property
                End If
                If _levels(p).Status <> SpecStatus.Status_OK Then
                    res.Status = SpecStatus.Status_NotCalculated
                    NRC = res
                    Exit Property
                End If
                levs(i) = _levels(p).Level
            Next
            res.Level = 0
            For i As Integer = 0 To 3
                res.Level = res.Level + levs(i)
            Next
            res.Level = res.Level / 4
            res.Status = SpecStatus.Status_OK
            NRC = res
        End Get
    End Property

    ''' <summary>
    ''' Builds a default spectrum first, then copies bandwidth, range, levels and description.
    ''' AllLevels clones each entry, so the copy shares no SpecValue with this one.
    ''' </summary>
    Public Function Clone() As CPBSpectrum
        Dim Res As New CPBSpectrum
        Res.Bandwidth = _bw
        Res.Fstband = _fstBand
        Res.Lstband = _lstBand
        Res.AllLevels = _levels
        Res.Description = _description
        Clone = Res
    End Function

    ''' <summary>
    ''' The getter returns clones of the whole table. The setter copies as many entries as both
    ''' arrays hold, leaving stored entries beyond a shorter input unchanged and ignoring extra
    ''' input entries.
    ''' </summary>
    Public Property AllLevels() As SpecValue()
        Get
            Dim Res(_levels.Length() - 1) As SpecValue
            For n As Integer = 0 To _levels.Length - 1
                Res(n) = _levels(n).Clone()
            Next
            AllLevels = Res
        End Get
        Set(ByVal Value As SpecValue())
            For n As Integer = 0 To Value.Length - 1
                If n < _levels.Length() Then _levels(n) = Value(n).Clone()
            Next
        End Set
    End Property

    ''' <summary>
    ''' Setting Bandwidth, Fstband or Lstband neither recomputes nor checks the others, so Clone and
    ''' SpectrumBounds set all three together.
    ''' </summary>
    Public Property Bandwidth() As SpecBandwidth
        Get
            Bandwidth = _bw
        End Get
        Set(ByVal Value As SpecBandwidth)
            _bw = Value
        End Set
    End Property

    Public Property Fstband() As Integer
        Get
            Fstband = _fstBand
        End Get
        Set(ByVal Value As Integer)
            _fstBand = Value
        End Set
    End Property

    Public Property Lstband() As Integer
        Get
            Lstband = _lstBand
        End Get
        Set(ByVal Value As Integer)
            _lstBand = Value
        End Set
    End Property
End Class
