''' <summary>
''' Exposes one shared, read-only calibration signal level.
''' </summary>
Public Class Calibrator

    'Calibration level -10 dBV
    Private Shared _sigLevel As Single = -10

    Public Shared ReadOnly Property SigLevel() As Single
        Get
            SigLevel = _sigLevel
        End Get
    End Property

End Class
