' Holds the settings for a reverberator: a per-octave RT spectrum, box room dimensions and an
' accuracy level that selects filter sizes. Volume and SurfaceArea are derived from the
' dimensions. NFilterDelays and NFilterZeros change only through Accuracy.
Imports GALVENIA.Spectrum

<Serializable()> Public Class ReverberatorProps
    ''' <summary>
    ''' Octave bands from 125 to 4000 make six bands, matching the six levels the constructor sets.
    ''' </summary>
    Private _rt As New CPBSpectrum(SpecBandwidth.Octave, 125, 4000)
    Private _length As Single = 10
    Private _width As Single = 10
    Private _height As Single = 3
    ''' <summary>
    ''' These starting counts match the Accuracy 5 row below, which is the default accuracy.
    ''' </summary>
    Private _nFilterDelays As Integer = 25
    Private _nFilterZeros As Integer = 2
    Private _accuracy As Integer = 5
    Sub New()
        Dim Lev() As Single = {0.5, 0.5, 0.5, 0.5, 0.4, 0.3}
        _rt.SetLevels(Lev, 125)
    End Sub
    Public Property RT() As CPBSpectrum
        Get
            Return _rt
        End Get
        Set(ByVal Value As CPBSpectrum)
            _rt = Value
        End Set
    End Property

    Public Property Length() As Single
        Get
            Return _length
        End Get
        Set(ByVal Value As Single)
            _length = Value
        End Set
    End Property
    Public Property Width() As Single
        Get
            Return _width
        End Get
        Set(ByVal Value As Single)
            _width = Value
        End Set
    End Property
    Public Property Height() As Single
        Get
            Return _height
        End Get
        Set(ByVal Value As Single)
            _height = Value
        End Set
    End Property
    Public Property Accuracy() As Integer
        Get
            Return _accuracy
        End Get
        Set(ByVal Value As Integer)
            _accuracy = Value
            ' Accuracy 3 and any other unlisted value fall through to 15 delays and 1 zero.
            Select Case _accuracy
                Case 1 : _nFilterDelays = 5 : _nFilterZeros = 1
                Case 2 : _nFilterDelays = 10 : _nFilterZeros = 1
                Case 4 : _nFilterDelays = 20 : _nFilterZeros = 1
                Case 5 : _nFilterDelays = 25 : _nFilterZeros = 2
                Case Else : _nFilterDelays = 15 : _nFilterZeros = 1
            End Select
        End Set
    End Property
    Public ReadOnly Property Volume() As Single
        Get
            ' The default 10 x 10 x 3 room gives Volume 300 and SurfaceArea 2*(100+30+30) = 320.
            Return _length * _width * _height
        End Get
    End Property
    Public ReadOnly Property SurfaceArea() As Single
        Get
            Return 2 * (_length * _width + _width * _height + _length * _height)
        End Get
    End Property
    Public ReadOnly Property NFilterDelays() As Integer
        Get
            Return _nFilterDelays
        End Get
    End Property
    Public ReadOnly Property NFilterZeros() As Integer
        Get
            Return _nFilterZeros
        End Get
    End Property

    Function Clone() As ReverberatorProps
        Dim X As New ReverberatorProps()
        ' RT goes through its own Clone rather than being assigned directly.
        X.RT = _rt.Clone
        X.Length = _length
        X.Width = _width
        X.Height = _height
        ' Accuracy is set through the property, so the delay and zero counts are recomputed from
        ' it rather than copied.
        X.Accuracy = _accuracy
        Return X
    End Function

End Class
