' Builds new spectra from existing ones: per-band sums and averages, per-band maxima and minima,
' and level changes to a single spectrum. Multi-spectrum operations first call SpectrumBounds,
' which rejects mixed bandwidths and narrows to the band range every input shares. They then read
' each input band by frequency through the spectrum's default property, and merge statuses so that
' Error overrides everything and an OK level replaces Missing or NotCalculated. Single-spectrum
' operations rebuild the source's range band by band and keep each band's status.
Imports System.Windows.Forms

Public Class SpecMath
    ''' <summary>
    ''' LinAdd sums the level numbers and LogAdd sums energies. LinAv divides the level sum by the
    ''' count of OK inputs, and LogAv subtracts 10·log10(count) from the energy sum.
    ''' </summary>
    Public Enum SpecAveraging
        LogAv
        LinAv
        LogAdd
        LinAdd
    End Enum
    'EACH FUNCTION EXISTS IN TWO VERSIONS
    'ONE DOES AN ARITHMETIC AVERAGE
    'THE OTHER DOES A LOGARITHMIC AVERAGE

    'THE OPERATIONS THAT OPERATE ON BOTH SPECTRA CAN CALCULATE FROM THE OVERLAPPING PART OF THE SPECTRA ONLY
    'OR PAD THE LEAST SPECTRUM WITH ZERO LEVEL (ill defined by definition) AND CALCULATE FOR THE WHOLE OF ONE OR THE OTHER

    Public Shared Function Add(ByVal Spec1 As CPBSpectrum, ByVal Spec2 As CPBSpectrum) As CPBSpectrum
        ' The two-spectrum overloads only pack their arguments into an array and defer to the
        ' array version.
        Dim Specs(1) As CPBSpectrum
        Specs(0) = Spec1
        Specs(1) = Spec2
        Return Add(Specs)
    End Function

    Public Shared Function LogAdd(ByVal Spec1 As CPBSpectrum, ByVal Spec2 As CPBSpectrum) As CPBSpectrum
        Dim Specs(1) As CPBSpectrum
        Specs(0) = Spec1
        Specs(1) = Spec2
        Return LogAdd(Specs)
    End Function

    Public Shared Function LinAverage(ByVal Spec1 As CPBSpectrum, ByVal Spec2 As CPBSpectrum) As CPBSpectrum
        Dim Specs(1) As CPBSpectrum
        Specs(0) = Spec1
        Specs(1) = Spec2
        Return LinAverage(Specs)
    End Function

    Public Shared Function LogAverage(ByVal Spec1 As CPBSpectrum, ByVal Spec2 As CPBSpectrum) As CPBSpectrum
        Dim Specs(1) As CPBSpectrum
        Specs(0) = Spec1
        Specs(1) = Spec2
        Return LogAverage(Specs)
    End Function

    Public Shared Function Add(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        Return DoAdd(Specs, SpecAveraging.LinAdd)
    End Function

    Public Shared Function LogAdd(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        Return DoAdd(Specs, SpecAveraging.LogAdd)
    End Function

    Public Shared Function LinAverage(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        Return DoAdd(Specs, SpecAveraging.LinAv)
    End Function

    Public Shared Function LogAverage(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        Return DoAdd(Specs, SpecAveraging.LogAv)
    End Function

    ''' <summary>
    ''' The result covers the same range and keeps each band's status, and only OK bands are shifted
    ''' (55 with dB = 3 gives 58). Non-OK bands keep the new value's -999.
    ''' </summary>
    Public Shared Function AdddB(ByVal Spec As CPBSpectrum, ByVal dB As Single) As CPBSpectrum
        Dim Freqs() As Single = Spec.Frequencies
        Dim nFreq As Integer = Freqs.Length - 1
        ' The constructor maps the first and last frequencies back to band indices through
        ' IndexOf, so the result has the source's range.
        Dim Result As New CPBSpectrum(Spec.Bandwidth, Freqs(0), Freqs(nFreq))
        Dim Level As SpecValue
        Dim SourceLevels() As SpecValue = Spec.Levels
        For n As Integer = 0 To nFreq
            Level = New SpecValue
            Level.Status = SourceLevels(n).Status
            If Level.Status = SpecStatus.Status_OK Then
                Level.Level = SourceLevels(n).Level + dB
            End If
            Result.SetLevel(Level, Freqs(n))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Treats ScaleFactor as a power ratio, so 2 adds 3.01 dB and 0.5 subtracts 3.01 dB. A factor
    ''' of zero or less has no logarithm, so every band is marked Error.
    ''' </summary>
    Public Shared Function Scale(ByVal Spec As CPBSpectrum, ByVal ScaleFactor As Single) As CPBSpectrum
        Dim Freqs() As Single = Spec.Frequencies
        Dim nFreq As Integer = Freqs.Length - 1
        Dim Result As New CPBSpectrum(Spec.Bandwidth, Freqs(0), Freqs(nFreq))
        Dim Level As SpecValue
        Dim SourceLevels() As SpecValue = Spec.Levels
        Dim Underflow As Boolean = (ScaleFactor <= 0)
        Dim dB As Single
        If Not Underflow Then dB = 10 * Math.Log10(ScaleFactor)
        For n As Integer = 0 To nFreq
            Level = New SpecValue
            If Underflow Then
                Level.Status = SpecStatus.Status_Error
            Else
                Level.Status = SourceLevels(n).Status
                If Level.Status = SpecStatus.Status_OK Then
                    Level.Level = SourceLevels(n).Level + dB
                End If
            End If
            Result.SetLevel(Level, Freqs(n))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Multiplies the level number itself, so 60 with Multiplier 2 gives 120, unlike Scale, which
    ''' shifts by a decibel amount.
    ''' </summary>
    Public Shared Function Multiply(ByVal Spec As CPBSpectrum, ByVal Multiplier As Single) As CPBSpectrum
        Dim Freqs() As Single = Spec.Frequencies
        Dim nFreq As Integer = Freqs.Length - 1
        Dim Result As New CPBSpectrum(Spec.Bandwidth, Freqs(0), Freqs(nFreq))
        Dim Level As SpecValue
        Dim SourceLevels() As SpecValue = Spec.Levels
        For n As Integer = 0 To nFreq
            Level = New SpecValue
            Level.Status = SourceLevels(n).Status
            If Level.Status = SpecStatus.Status_OK Then
                Level.Level = SourceLevels(n).Level * Multiplier
            End If
            Result.SetLevel(Level, Freqs(n))
        Next
        Return Result
    End Function

    Public Shared Function Max(ByVal Spec1 As CPBSpectrum, ByVal Spec2 As CPBSpectrum) As CPBSpectrum
        Dim Specs(1) As CPBSpectrum
        Specs(0) = Spec1
        Specs(1) = Spec2
        Return Max(Specs)
    End Function

    Public Shared Function Max(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        Return DoMaxMin(Specs, True)
    End Function

    Public Shared Function Min(ByVal Spec1 As CPBSpectrum, ByVal Spec2 As CPBSpectrum) As CPBSpectrum
        Dim Specs(1) As CPBSpectrum
        Specs(0) = Spec1
        Specs(1) = Spec2
        Return Min(Specs)
    End Function

    Public Shared Function Min(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        Return DoMaxMin(Specs, False)
    End Function

    ''' <summary>
    ''' For each band of the shared range, walks all inputs and folds their OK levels with Combine,
    ''' then applies the averaging. For 60 and 66: LinAdd gives 126, LinAv 63, LogAdd 66.97, and
    ''' LogAv 66.97 - 3.01 = 63.96. Returns Nothing when SpectrumBounds does.
    ''' </summary>
    Private Shared Function DoAdd(ByVal Specs() As CPBSpectrum, ByVal AvType As SpecAveraging) As CPBSpectrum
        Dim Fcmax As Integer
        Dim Res As CPBSpectrum = SpectrumBounds(Specs)
        If Not Res Is Nothing Then
            Dim Freqs() As Single = Res.Frequencies()
            Dim nf As Integer = Freqs.Length() - 1
            Dim Levels(nf) As SpecValue
            Dim Val1 As SpecValue
            For c As Integer = 0 To nf
                Levels(c) = New SpecValue()
                ' Fcmax counts the OK contributions to this band and is used as the divisor for
                ' the averages.
                Fcmax = 0
                For s As Integer = 0 To Specs.Length() - 1
                    ' Once a band is Error, the remaining inputs are skipped for it, so Error
                    ' stays final.
                    If Not (Levels(c).Status = SpecStatus.Status_Error) Then
                        'GET NEXT LEVEL
                        Val1 = Specs(s)(Freqs(c))

                        'COMBINE STATES FROM BOTH SPECTRA
                        Select Case Val1.Status
                            Case SpecStatus.Status_Error
                                'ERROR FROM ZERO LEVEL WINS EVERTHING
                                Levels(c).Status = SpecStatus.Status_Error
                                Levels(c).Level = -999
                            Case SpecStatus.Status_Missing, SpecStatus.Status_NotCalculated
                                'NULL DOESN'T GET WORSE IN THIS AGIMATIC ROUTINE
                            Case SpecStatus.Status_OK
                                Select Case Levels(c).Status
                                    Case SpecStatus.Status_Missing, SpecStatus.Status_NotCalculated
                                        'NULL LOSES TO REAL
                                        Levels(c).Status = SpecStatus.Status_OK
                                        Levels(c).Level = Val1.Level
                                    Case SpecStatus.Status_OK
                                        'COMBINE GOOD VALUES
                                        Levels(c).Level = Combine(Levels(c).Level, Val1.Level, AvType)
                                End Select
                                ' Counts every OK contribution, including the first one that
                                ' replaced the Missing start value.
                                Fcmax = Fcmax + 1
                        End Select
                    End If
                Next
                ' Averaging runs only on OK bands, which had at least one OK input, so Fcmax is
                ' never zero here.
                If Levels(c).Status = SpecStatus.Status_OK Then
                    Select Case AvType
                        Case SpecAveraging.LinAv
                            Levels(c).Level = Levels(c).Level / Fcmax
                        Case SpecAveraging.LogAv
                            Levels(c).Level = Levels(c).Level - 10 * Math.Log10(Fcmax)
                    End Select
                End If
            Next
            'SET CALCULATED LEVELS FROM BOTH SPECTRA WHERE OVERLAPPING FREQUENCIES EXIST AND REJECT EVERYWHERE ELSE
            For n As Integer = 0 To nf
                Res.SetLevel(Levels(n), Freqs(n))
            Next
        End If
        DoAdd = Res
    End Function

    ''' <summary>
    ''' The log form adds energies, so 60 and 60 give 63.01. The linear form adds the level numbers.
    ''' </summary>
    Private Shared Function Combine(ByVal L1 As Single, ByVal L2 As Single, ByVal AvType As SpecAveraging) As Single
        Select Case AvType
            Case SpecAveraging.LinAdd, SpecAveraging.LinAv
                Combine = L1 + L2
            Case SpecAveraging.LogAdd, SpecAveraging.LogAv
                Combine = 10 * Math.Log10(10 ^ (L1 / 10) + 10 ^ (L2 / 10))
        End Select
    End Function

    ''' <summary>
    ''' Returns the intersection of all input ranges: the highest first band and the lowest last
    ''' band. An empty array gives Nothing. A bandwidth mismatch shows a message box and gives
    ''' Nothing, which the callers pass back unchanged.
    ''' </summary>
    Private Shared Function SpectrumBounds(ByVal Specs() As CPBSpectrum) As CPBSpectrum
        If Specs.Length = 0 Then Return Nothing
        Dim BW As SpecBandwidth = Specs(0).Bandwidth
        Dim fst As Integer = Specs(0).Fstband
        Dim lst As Integer = Specs(0).Lstband
        For s As Integer = 1 To Specs.Length() - 1
            If Specs(s).Bandwidth <> BW Then
                MsgBox("Cannot combine spectra with different bandwidths")
                Return Nothing
            End If
            If Specs(s).Fstband > fst Then fst = Specs(s).Fstband
            If Specs(s).Lstband < lst Then lst = Specs(s).Lstband
        Next
        ' The default constructor leaves every band Missing; only the range and bandwidth are then
        ' narrowed.
        Dim Res As New CPBSpectrum()
        Res.Bandwidth = BW
        Res.Fstband = fst
        Res.Lstband = lst
        SpectrumBounds = Res
    End Function

    ''' <summary>
    ''' Uses the same band walk and status merging as DoAdd, but keeps the larger or smaller OK
    ''' level with no averaging, so Max of 60 and 66 gives 66.
    ''' </summary>
    Private Shared Function DoMaxMin(ByVal Specs() As CPBSpectrum, ByVal IsMax As Boolean) As CPBSpectrum
        Dim Res As CPBSpectrum = SpectrumBounds(Specs)
        If Not Res Is Nothing Then
            Dim Freqs() As Single = Res.Frequencies()
            Dim nf As Integer = Freqs.Length() - 1
            Dim Levels(nf) As SpecValue
            Dim Val1 As SpecValue
            For c As Integer = 0 To nf
                Levels(c) = New SpecValue()
                For s As Integer = 0 To Specs.Length() - 1
                    If Not (Levels(c).Status = SpecStatus.Status_Error) Then
                        'GET NEXT LEVEL
                        Val1 = Specs(s)(Freqs(c))

                        'COMBINE STATES FROM BOTH SPECTRA
                        Select Case Val1.Status
                            Case SpecStatus.Status_Error
                                'ERROR FROM ZERO LEVEL WINS EVERTHING
                                Levels(c).Status = SpecStatus.Status_Error
                                Levels(c).Level = -999
                            Case SpecStatus.Status_Missing, SpecStatus.Status_NotCalculated
                                'NULL DOESN'T GET WORSE IN THIS AGIMATIC ROUTINE
                            Case SpecStatus.Status_OK
                                Select Case Levels(c).Status
                                    Case SpecStatus.Status_Missing, SpecStatus.Status_NotCalculated
                                        'NULL LOSES TO REAL
                                        Levels(c).Status = SpecStatus.Status_OK
                                        Levels(c).Level = Val1.Level
                                    Case SpecStatus.Status_OK
                                        'COMBINE GOOD VALUES
                                        Levels(c).Level = CombineMaxMin(Levels(c).Level, Val1.Level, IsMax)
                                End Select
                        End Select
                    End If
                Next
            Next
            'SET CALCULATED LEVELS FROM BOTH SPECTRA WHERE OVERLAPPING FREQUENCIES EXIST AND REJECT EVERYWHERE ELSE
            For n As Integer = 0 To nf
                Res.SetLevel(Levels(n), Freqs(n))
            Next
        End If
        DoMaxMin = Res
    End Function

    ''' <summary>
    ''' IIf evaluates both branches and returns an Object that is converted back to Single. On a tie
    ''' L2 is returned, which equals L1.
    ''' </summary>
    Private Shared Function CombineMaxMin(ByVal L1 As Single, ByVal L2 As Single, ByVal IsMax As Boolean) As Single
        If IsMax Then
            CombineMaxMin = IIf(L1 > L2, L1, L2)
        Else
            CombineMaxMin = IIf(L1 < L2, L1, L2)
        End If
    End Function

End Class
