''' <summary>
''' Holds a low and a high single-precision value and does not check that Low is below High.
''' </summary>
Public Class Range
	Private pLow As Single
	Private pHigh As Single
	Public Property Low() As Single
		Get
			Low = pLow
		End Get
		Set(ByVal Value As Single)
			pLow = Value
		End Set
	End Property
	
	Public Property High() As Single
		Get
			High = pHigh
		End Get
		Set(ByVal Value As Single)
			pHigh = Value
		End Set
	End Property
End Class
