Imports GALVENIA.Spectrum

''' <summary>
''' A library entry for a partition: its transmission-loss spectrum.
''' </summary>
<Serializable()> Public Class PartitionType
    Inherits LibraryItem

    Private _tlSpec As CPBSpectrum

    Public Property TLSpec() As CPBSpectrum
        Get
            Return _tlSpec
        End Get
        Set(ByVal Value As CPBSpectrum)
            _tlSpec = Value
        End Set
    End Property
End Class

Public Class PartitionTypeLibrary
    Inherits Library

    Public Sub New()
        MyBase.New("Partition Types", LibraryItemType.Partition)
    End Sub
End Class
