''' <summary>
''' Circular buffer of Length levels used as a delay. With Length 4 and adds a to e, Read returns c,
''' the level from Length−2 adds back. Clear zeroes only the values.
''' </summary>
Public Class LevelQ
    Private _l() As Single
    Private _len, _wpos, _rpos As Integer

    Public Sub New(ByVal Length As Integer)
        _len = Length
        ReDim _l(_len - 1)
        _wpos = 0
        _rpos = 1
    End Sub

    Public Sub Add(ByVal Level As Single)
        _l(_wpos) = Level
        _wpos = _wpos + 1
        If _wpos = _len Then _wpos = 0
        _rpos = _wpos + 1
        If _rpos = _len Then _rpos = 0
    End Sub

    Public Function Read() As Single
        Return _l(_rpos)
    End Function

    Public Sub Clear()
        For ii = 0 To _len - 1
            _l(ii) = 0
        Next
    End Sub

End Class
