' Holds one named room surface, its area and its wall finish, and gives its absorption as a
' spectrum. Absorption copies the finish's absorption spectrum and multiplies each valid band by
' the area, so surfaces scale by their size.
Imports GALVENIA.Spectrum

<Serializable()> Public Class RoomSurface


#Region " Boiler Plate "
    ''' <summary>
    ''' Parameterless constructor, leaving name, area and finish unset.
    ''' </summary>
    Sub New()


    End Sub    'Sub New

    Sub New(ByVal Name As String, ByVal Area As Single, ByVal Finish As WallFinish)

        _name = Name
        _area = Area
        _finish = Finish

    End Sub
    Private _name As String
    Property Name() As String

        Get
            Return _name
        End Get

        Set(ByVal Value As String)
            _name = Value
        End Set

    End Property

    Private _area As Single
    Property Area() As Single

        Get
            Return _area
        End Get

        Set(ByVal Value As Single)
            _area = Value
        End Set

    End Property

    Private _finish As WallFinish
    Property Finish() As WallFinish

        Get
            Return _finish
        End Get

        Set(ByVal Value As WallFinish)
            _finish = Value
        End Set

    End Property

#End Region

#Region " Calculations "

    ReadOnly Property Absorption() As CPBSpectrum
        Get
            Dim x As CPBSpectrum
            ' Works on a clone so the finish's own spectrum, which other surfaces may use, is not
            ' scaled.
            x = _finish.AbsSpectrum.Clone

            Dim freq() As Single
            freq = x.Frequencies


            Dim i As Integer
            Dim f As Single
            Dim sv As SpecValue


            For i = 0 To freq.Length - 1
                f = freq(i)
                sv = x.LevelAt(f)
                ' Bands with a Status other than 0 keep their level as it is. Example: a level of
                ' 0.3 on an area of 12 becomes 3.6.
                If sv.Status = 0 Then
                    x.SetLevel(sv.Level * _area, f)
                End If
            Next

            Return x
        End Get
    End Property

#End Region

End Class
