''' <summary>
''' Holds one band's level with its status. A new value starts as Missing with level -999, the
''' marker the spectrum code leaves wherever no usable level exists. Clone gives an independent copy
''' that the spectrum code relies on to avoid shared objects.
''' </summary>
<Serializable()> Public Class SpecValue
    Private _level As Single
    Private _status As SpecStatus

    Public Sub New()
        _level = -999
        _status = SpecStatus.Status_Missing
    End Sub

    Public Sub New(ByVal L As Single, ByVal Stat As SpecStatus)
        _level = L
        _status = Stat
    End Sub

    Public Property Level() As Single
        Get
            Return _level
        End Get
        Set(ByVal L As Single)
            _level = L
        End Set
    End Property

    Public Property Status() As SpecStatus
        Get
            Status = _status
        End Get
        Set(ByVal S As SpecStatus)
            _status = S
        End Set
    End Property

    Public Function Clone() As SpecValue
        Clone = New SpecValue(_level, _status)
    End Function
End Class
