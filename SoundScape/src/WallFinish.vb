Imports GALVENIA.Spectrum

''' <summary>
''' A library entry for a wall finish: its octave absorption coefficients.
''' </summary>
<Serializable()> Public Class WallFinish
    Inherits LibraryItem

    Private _absSpectrum As CPBSpectrum

    Public Property AbsSpectrum() As CPBSpectrum
        Get
            Return _absSpectrum
        End Get
        Set(ByVal Value As CPBSpectrum)
            _absSpectrum = Value
        End Set
    End Property
End Class

Public Class WallFinishLibrary
    Inherits Library

    Public Sub New()
        MyBase.New("Wall Finishes", LibraryItemType.WallFinish)
    End Sub
End Class
