''' <summary>
''' Bar meter drawn in picMeter. Max must be greater than Min, because every pixel position is
''' derived from the span Max - Min.
''' </summary>
Public Class LevelMeterCtrl
    ' Until SetUp the meter spans -40 to +5 dB with overload above 0 dB, as the main meter does.
    Private _maxVal As Single = 5, _minVal As Single = -40, _olVal As Single = 0
    Private _scale As Single
    Private _rect As Rectangle
    Private _brush As New SolidBrush(Color.Blue)
    Private _penLine As New Pen(Color.Gray)
    Private _ticInterval As Single = 10, _ticLgth As Single
    Private _graphics As Graphics

    Public Sub SetUp(ByVal Max As Single, ByVal Min As Single, ByVal Overload As Single)
        ' Passed values:
        '  Max: 	    Maximum value to be shown on the meter
        '  Min: 	    Minimum value to be shown on the meter
        '  Overload:    Level above which the meter is going to be filled with red colour

        _maxVal = Max : _minVal = Min
        _olVal = Overload
        Rescale()
        _graphics = Me.CreateGraphics   ' The graphics context should be based on the dialog,
        '                               not just the picture box.  That way we will have access to 
        '                               the area of the dialog over the picture box.
    End Sub

    Public Sub SetValue(ByVal Level As Single)
        If Level < _minVal Then Level = _minVal
        If Level > _maxVal Then Level = _maxVal

        ' The level is converted to a bar width in pixels. For example, Min -60, Max 0 and a 300
        ' pixel box give a scale of 5, so a level of -30 draws 150 pixels.
        _rect.Width = (Level - _minVal) * _scale

        ' The bar turns red only when the level is strictly above the overload level; a level
        ' equal to it stays blue.
        If Level > _olVal Then
            _brush.Color = Color.Red
        Else
            _brush.Color = Color.Blue
        End If

        picMeter.Invalidate()
    End Sub

    '----------------------------------------------------------------------------------------------
    Private Sub picMeter_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMeter.Paint
        Dim x As Single

        ' Draw the bar
        e.Graphics.FillRectangle(_brush, _rect)

        ' Draw vertical tic marks
        x = _minVal + _ticInterval
        Do While x < _maxVal
            Dim px As Single = (x - _minVal) * _scale
            e.Graphics.DrawLine(_penLine, px, 0, px, picMeter.Height)
            x = x + _ticInterval
        Loop

    End Sub

    Private Sub picMeter_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMeter.Resize
        _rect.Height = picMeter.Height
        Rescale()
    End Sub

    Private Sub Rescale()
        Dim ScaleOld As Single = _scale
        _scale = picMeter.Width / (_maxVal - _minVal)

        ' Only done after the first rescale. The existing bar is stretched by the new/old scale
        ' ratio, so after a resize it still shows the same level without a new SetValue.
        If ScaleOld > 0 Then
            _rect.Width = _rect.Width * _scale / ScaleOld
        End If
        picMeter.Invalidate()
    End Sub

End Class
