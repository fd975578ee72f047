''' <summary>
''' Holds one shared AudioPlayer_NAudio for the whole program.
''' </summary>
Public Class Audio
    Private Shared _player As New AudioPlayer_NAudio

    Public Shared ReadOnly Property Player() As AudioPlayer_NAudio
        Get
            Return _player
        End Get
    End Property

End Class
