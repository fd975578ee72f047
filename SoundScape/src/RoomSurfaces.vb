Imports GALVENIA.Spectrum

''' <summary>
''' The surfaces of a room and its volume, from which the reverberation time follows by Sabine's
''' formula. Saved with the project.
''' </summary>
<Serializable()> Public Class RoomSurfaces

    Private _surfaces As New ArrayList
    Private _roomVolume As Single
    Private _dirty As Boolean

    Public ReadOnly Property Count() As Integer
        Get
            Return _surfaces.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As RoomSurface
        Get
            Return CType(_surfaces(Index), RoomSurface)
        End Get
    End Property

    Public Sub Add(ByVal Surface As RoomSurface)
        _surfaces.Add(Surface)
    End Sub

    Public Sub RemoveAt(ByVal Index As Integer)
        _surfaces.RemoveAt(Index)
    End Sub

    Public Property RoomVolume() As Single
        Get
            Return _roomVolume
        End Get
        Set(ByVal Value As Single)
            _roomVolume = Value
        End Set
    End Property

    ''' <summary>
    ''' Octave reverberation times from 125 to 4000 Hz, 0.161 V over the summed absorption of the
    ''' surfaces. A band with no absorption is left unset.
    ''' </summary>
    Public Function RT() As CPBSpectrum
        Dim result As New CPBSpectrum(SpecBandwidth.Octave, 125, 4000)
        For Each f As Single In result.Frequencies
            Dim absorption As Single = 0
            For Each surface As RoomSurface In _surfaces
                Dim sv As SpecValue = surface.Absorption.LevelAt(f)
                If sv.Status = SpecStatus.Status_OK Then absorption += sv.Level
            Next
            If absorption > 0 Then result.SetLevel(0.161F * _roomVolume / absorption, f)
        Next
        Return result
    End Function

    <Xml.Serialization.XmlIgnore()> Public Property Dirty() As Boolean
        Get
            Return _dirty
        End Get
        Set(ByVal Value As Boolean)
            _dirty = Value
        End Set
    End Property

    <Xml.Serialization.XmlElement(type:=GetType(RoomSurface))> Public Property Surfaces() As ArrayList
        Get
            Return _surfaces
        End Get
        Set(ByVal Value As ArrayList)
            _surfaces = Value
        End Set
    End Property

End Class
