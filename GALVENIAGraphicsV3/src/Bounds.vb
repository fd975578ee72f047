''' <summary>
''' Holds a rectangular range in user coordinates as left and right X edges and low and high Y
''' edges, and does not check their order. clone returns a separate Bounds with the same edges, so a
''' snapshot stays fixed when the original changes.
''' </summary>
Public Class Bounds
	Private pXLeft As Single
	Private pXRight As Single
	Private pYLow As Single
	Private pYHigh As Single
	
	Public Property XLeft() As Single
		Get
			XLeft = pXLeft
		End Get
		Set(ByVal Value As Single)
			pXLeft = Value
		End Set
	End Property
	
	Public Property XRight() As Single
		Get
			XRight = pXRight
		End Get
		Set(ByVal Value As Single)
			pXRight = Value
		End Set
	End Property
	
	Public Property YLow() As Single
		Get
			YLow = pYLow
		End Get
		Set(ByVal Value As Single)
			pYLow = Value
		End Set
	End Property
	
	Public Property YHigh() As Single
		Get
			YHigh = pYHigh
		End Get
		Set(ByVal Value As Single)
			pYHigh = Value
		End Set
	End Property

    Function clone() As Bounds
        Dim B As New Bounds
        B.XLeft = pXLeft
        B.XRight = pXRight
        B.YLow = pYLow
        B.YHigh = pYHigh
        clone = B
    End Function
End Class
