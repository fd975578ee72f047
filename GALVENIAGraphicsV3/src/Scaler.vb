''' <summary>
''' Lets the mouse pan and zoom a Template's user-coordinate scale on a PictureBox. A left press
''' starts a move and a right press starts a zoom. DoRescale then changes the template's scale and
''' raises Rescaled, either on every mouse move or, when MoveContinuous is off, only on release.
''' Each move also tracks the pointer in user coordinates and, if ShowMouseCoords is set, reports it
''' through NewCoords.
''' </summary>
Public Class Scaler
	Public Event NewCoords(ByVal X As Single, ByVal Y As Single)
	Public Event Rescaled()
	
	Enum ScaleMode
		None = 0
		Move = 1
		Scale = 2
	End Enum
	
	Private WithEvents pPic As PictureBox
	Private pTem As Template
	Private pEnabled As Boolean = True
	Private pShowMouseCoords As Boolean = False
	Private pMoveContinuous As Boolean = True
	''' <summary>
	''' Stored as pixels per natural-log unit, so the zoom factor is Exp(pixels / pSensitivity).
	''' With the default, a 300-pixel drag doubles or halves the range, and ScaleSensitivity reads
	''' and writes this pixels-per-doubling figure.
	''' </summary>
	Private pSensitivity As Single = 300 / Math.Log(2)
	Private pScaleMode As ScaleMode = ScaleMode.None
	Private XCur, YCur As Single
	Private XStart, YStart As Single
	Private ScaStart As Bounds
	Private XStartPix, YStartPix As Single
	
	
	Public Sub New(ByVal Pic As PictureBox, ByVal T As Template)
		pPic = Pic
		pTem = T
	End Sub
	
	Public Property Enabled() As Boolean
		Get
			Enabled = pEnabled
		End Get
		Set(ByVal Value As Boolean)
			pEnabled = Value
		End Set
	End Property
	
	Public Property ShowMouseCoords() As Boolean
		Get
			ShowMouseCoords = pShowMouseCoords
		End Get
		Set(ByVal Value As Boolean)
			pShowMouseCoords = Value
		End Set
	End Property
	
	Public Property MoveContinuous() As Boolean
		Get
			MoveContinuous = pMoveContinuous
		End Get
		Set(ByVal Value As Boolean)
			pMoveContinuous = Value
		End Set
	End Property
	
	Public Property ScaleSensitivity() As Single
		Get
			ScaleSensitivity = pSensitivity * Math.Log(2)
		End Get
		Set(ByVal Value As Single)
			pSensitivity = Value / Math.Log(2)
		End Set
	End Property
	
	Private Sub Pic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPic.MouseDown
		If Not pEnabled Then Exit Sub
		If pScaleMode = ScaleMode.None Then
			If e.Button = MouseButtons.Left Then
				pScaleMode = ScaleMode.Move
                pPic.Cursor = New Cursor(Me.GetType, "H_MOVE.CUR")
			ElseIf e.Button = MouseButtons.Right Then
				pScaleMode = ScaleMode.Scale
				pPic.Cursor = Cursors.SizeAll
				XStartPix = e.X
				YStartPix = e.Y
				' Zooming is always computed from this snapshot, so the result depends on the
				' total drag and not on accumulated steps.
				ScaStart = pTem.Scale.clone
			End If
			XStart = pTem.XToUser(e.X)
			YStart = pTem.YToUser(e.Y)
		End If
	End Sub
	
	Private Sub Pic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPic.MouseUp
		If Not pEnabled Then Exit Sub
		If Not pMoveContinuous Then DoRescale(e.X, e.Y)
		If pScaleMode = ScaleMode.Move Or pScaleMode = ScaleMode.Scale Then
			' The move cursor was made for this press.
			If pScaleMode = ScaleMode.Move Then pPic.Cursor.Dispose()
			pScaleMode = ScaleMode.None
			pPic.Cursor = Cursors.Default
		End If
	End Sub
	
	Private Sub Pic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPic.MouseMove
		XCur = pTem.XToUser(e.X)
		YCur = pTem.YToUser(e.Y)
		If pShowMouseCoords Then ShowCoords()
		If pEnabled And pMoveContinuous And (pScaleMode = ScaleMode.Move Or pScaleMode = ScaleMode.Scale) Then DoRescale(e.X, e.Y)
	End Sub
	
	Private Sub DoRescale(ByVal X, ByVal Y)
		Dim DX, DY As Single
		Dim XFactor, YFactor As Single
		If pScaleMode = ScaleMode.Move Then
			' Shifting the scale by the user-coordinate offset puts the grabbed point back under
			' the pointer, so XStart and YStart stay valid for the next move.
			DX = XCur - XStart
			DY = YCur - YStart
			pTem.SetScaleX(pTem.Scale.XLeft - DX, pTem.Scale.XRight - DX)
			pTem.SetScaleY(pTem.Scale.YLow - DY, pTem.Scale.YHigh - DY)
		ElseIf pScaleMode = ScaleMode.Scale Then
			' Zooms about the press point: dragging left or down gives a factor above 1 and widens
			' the range. For example, a range of 0 to 10 grabbed at 5 and dragged 300 pixels left
			' at the default sensitivity gives a factor of 2 and a range of -5 to 15.
			XFactor = Math.Exp((XStartPix - X) / pSensitivity)
			YFactor = Math.Exp((Y - YStartPix) / pSensitivity)
			' When MaintainRatio is set, only the Y range is passed to the template.
			If Not pTem.MaintainRatio Then pTem.SetScaleX(XStart + (ScaStart.XLeft - XStart) * XFactor, XStart + (ScaStart.XRight - XStart) * XFactor)
			pTem.SetScaleY(YStart + (ScaStart.YLow - YStart) * YFactor, YStart + (ScaStart.YHigh - YStart) * YFactor)
		End If
		RaiseEvent Rescaled()
	End Sub
	
	Private Sub ShowCoords()
		Dim Sca As Bounds
		Sca = pTem.Scale
		If XCur >= Sca.XLeft And XCur <= Sca.XRight And YCur >= Sca.YLow And YCur <= Sca.YHigh Then RaiseEvent NewCoords(XCur, YCur)
		Sca = Nothing
	End Sub
End Class
