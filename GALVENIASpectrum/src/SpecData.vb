Imports System.Math

''' <summary>
''' Band tables are Shared, so every instance sees the same arrays. They stay Nothing until the
''' first instance is constructed, and each New rebuilds them.
''' </summary>
<Serializable()> Public Class SpecData

    'note - values for A-weighting and Rw are only obtainable at the 1/3 octave level

#Region "Constructor"
    Public Sub New()
        'do a whole lot of set up work here
        'place table of values in here
        'in this there are four arrays
        'frequency (float), ftxt (string), awt (float) and rwref (float)
        ReDim _freq(_nAllBands - 1)
        ReDim _freqTxt(_nAllBands - 1)
        ReDim _awt(_nAllBands - 1)
        ReDim _awtVal(_nAllBands - 1)

        'fill the frequency array.  I'll do it by hand
        _freq(0) = 1
        _freq(1) = 1.25
        _freq(2) = 1.6
        _freq(3) = 2
        _freq(4) = 2.5
        _freq(5) = 3.15
        _freq(6) = 4
        _freq(7) = 5
        _freq(8) = 6.3
        _freq(9) = 8
        Dim i As Integer
        ' Each later band is ten times the band ten places lower, so index 30 is 1000 Hz and index
        ' 43, the last of the 44, is 20000 Hz.
        For i = 10 To _nAllBands - 1
            _freq(i) = _freq(i - 10) * 10
        Next i

        'create a corresponding frequency text array
        For i = 0 To _nAllBands - 1
            If _freq(i) < 1000 Then
                ' Str puts a leading space before positive numbers, hence Trim. From 1000 Hz up
                ' the text is in kHz, e.g. 1250 becomes 1.25 KHz.
                _freqTxt(i) = Trim(Str(_freq(i))) + " Hz"
            Else
                _freqTxt(i) = Trim(Str(_freq(i) / 1000)) + " KHz"
            End If
        Next i

        'initialise the A-weighting array and A-weighting value array
        For i = 0 To 9
            ' -999 marks bands 1 Hz to 8 Hz as having no A-weighting. Their AwtVal entries are
            ' left as a default SpecValue without Status_OK.
            _awt(i) = -999
        Next i
        'NB, in an octave or thirdoctave band the A-weighting is not the simple average of the end bands!
        _awt(10) = -70.4
        _awt(11) = -63.4
        _awt(12) = -56.7
        _awt(13) = -50.5
        _awt(14) = -44.7
        _awt(15) = -39.4
        _awt(16) = -34.6
        _awt(17) = -30.2
        _awt(18) = -26.2
        _awt(19) = -22.5
        _awt(20) = -19.1
        _awt(21) = -16.1
        _awt(22) = -13.4
        _awt(23) = -10.9
        _awt(24) = -8.6
        _awt(25) = -6.6
        _awt(26) = -4.8
        _awt(27) = -3.2
        _awt(28) = -1.9
        _awt(29) = -0.8
        ' Index 30 is 1000 Hz, the reference band where A-weighting is zero.
        _awt(30) = 0
        _awt(31) = 0.6
        _awt(32) = 1
        _awt(33) = 1.2
        _awt(34) = 1.3
        _awt(35) = 1.2
        _awt(36) = 1
        _awt(37) = 0.5
        _awt(38) = -0.1
        _awt(39) = -1.1
        _awt(40) = -2.5
        _awt(41) = -4.3
        _awt(42) = -6.6
        _awt(43) = -9.3
        For i = 0 To _nAllBands - 1
            _awtVal(i) = New SpecValue
            If _awt(i) <> -999 Then
                _awtVal(i).Level = _awt(i)
                _awtVal(i).Status = SpecStatus.Status_OK
            End If
        Next i

        ReDim _rwRefVal(_nAllBands - 1)
        For i = 0 To _nAllBands - 1
            _rwRefVal(i) = New SpecValue
            ' The 16 Rw reference values cover indices 20 to 35, i.e. 100 Hz to 3150 Hz. Other
            ' bands keep a default SpecValue.
            If i > 19 And i < 36 Then
                _rwRefVal(i).Level = _rwRef(i - 20)
                _rwRefVal(i).Status = SpecStatus.Status_OK
            End If
        Next i
    End Sub
#End Region

#Region "Public Properties exposed by the class"
    Public ReadOnly Property NAllBands() As Integer
        Get
            Return _nAllBands
        End Get
    End Property
    Public ReadOnly Property NAllOctBands() As Integer
        Get
            Return _nAllOctBands
        End Get
    End Property
    Public ReadOnly Property FstOctBand() As Integer
        Get
            Return _fstOctBand
        End Get
    End Property
    Public ReadOnly Property Freq() As Single()
        Get
            ' Returns the shared array itself, so writing into it changes it for every instance.
            Return _freq
        End Get
    End Property
    Public ReadOnly Property FreqTxt() As String()
        Get
            Return _freqTxt
        End Get
    End Property
    Public ReadOnly Property Awt() As Single()
        Get
            Return _awt
        End Get
    End Property
    Public ReadOnly Property AwtVal() As SpecValue()
        Get
            Return _awtVal
        End Get
    End Property
    Public ReadOnly Property RwRef() As Single()
        Get
            Return _rwRef
        End Get
    End Property
    Public ReadOnly Property RwRefVal() As SpecValue()
        Get
            Return _rwRefVal
        End Get
    End Property
#End Region

#Region "Private stuff, shared variables stored here"
    Private Shared _freq() As Single
    Private Shared _freqTxt() As String
    Private Shared _awt() As Single
    Private Shared _awtVal() As SpecValue

    Private Shared _rwRef() As Single = {33, 36, 39, 42, 45, 48, 51, 52, 53, 54, 55, 56, 56, 56, 56, 56}
    Private Shared _rwRefVal() As SpecValue

    Private Shared _nAllBands As Integer = 44
    Private Shared _nAllOctBands As Integer = 15
    Private Shared _fstOctBand As Integer = 0
#End Region
End Class
