''' <summary>
''' On a mouse press, picks the selectable object nearest the pointer, searching either a whole
''' Drawing or a single Layer depending on which constructor was used. Each searched selectable
''' object is reset to normal drawing, and the nearest one is marked Selected and reported through
''' ObjectSelected.
''' </summary>
Public Class Selector
	Public Event ObjectSelected(ByVal SelObject As DrawableObjectSelectable)
	
	Private WithEvents pPic As PictureBox
	Private pTem As Template
	Private pEnabled As Boolean = True
	Private pLayer As Layer
	Private pDwg As Drawing
	
	Public Sub New(ByVal Pic As PictureBox, ByVal T As Template, ByVal SelectInDrawing As Drawing)
		pPic = Pic
		pTem = T
		pDwg = SelectInDrawing
	End Sub
	
	Public Sub New(ByVal Pic As PictureBox, ByVal T As Template, ByVal SelectInLayer As Layer)
		pPic = Pic
		pTem = T
		pLayer = SelectInLayer
	End Sub
	
	Public Property Enabled() As Boolean
		Get
			Enabled = pEnabled
		End Get
		Set(ByVal Value As Boolean)
			pEnabled = Value
		End Set
	End Property
	
	Private Sub Pic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pPic.MouseDown
		If Not pEnabled Then Exit Sub
		Dim S As DrawableObjectSelectable
		Dim X, Y As Single
		' -1 means there is no candidate yet, and distances are compared only once one exists.
		Dim MinDist As Double = -1
		Dim MinObj As Integer = -1
		Dim MinLayer As Integer
		Dim ThisObj As Integer
		Dim ThisDist As Double
		X = pTem.XToUser(e.X)
		Y = pTem.YToUser(e.Y)
		If pLayer Is Nothing Then
			MinLayer = -1
			Dim TempLayer As Integer
			For TempLayer = 0 To pDwg.Count - 1
				ThisDist = MinInLayer(X, Y, pDwg.Layer(TempLayer), ThisObj)
				' Strict less-than keeps the earlier layer when distances tie.
				If ThisDist <> -1 And (MinDist = -1 Or ThisDist < MinDist) Then
					MinDist = ThisDist
					MinObj = ThisObj
					MinLayer = TempLayer
				End If
			Next TempLayer
			If Not MinLayer = -1 And Not MinObj = -1 Then S = pDwg.Layer(MinLayer).DrwObject(MinObj)
		Else
			MinDist = MinInLayer(X, Y, pLayer, MinObj)
			If MinObj <> -1 Then S = pLayer.DrwObject(MinObj)
		End If
		If Not S Is Nothing Then
			S.DrawMode = New DrawModeClass(DrawModeType.Selected)
			RaiseEvent ObjectSelected(S)
		End If
	End Sub
	
	''' <summary>
	''' Returns the smallest Distance among the layer's selectable objects and sets iObj to that
	''' object's index, taking the first one on a tie. With no selectable object it returns -1 and
	''' leaves iObj unchanged. All these objects are given one shared Normal draw mode, which clears
	''' any earlier selection.
	''' </summary>
	Private Function MinInLayer(ByVal X1 As Double, ByVal Y1 As Double, ByVal L As Layer, ByRef iObj As Integer) As Double
		Dim dObj As DrawableObject
		Dim MinDist As Double = -1
		Dim ThisDist As Double
		Dim DM As New DrawModeClass(DrawModeType.Normal)
		Dim i As Integer
		For i = 0 To L.Count - 1
			dObj = L.DrwObject(i)
			If TypeOf dObj Is DrawableObjectSelectable Then
				dObj.DrawMode = DM
				ThisDist = CType(dObj, DrawableObjectSelectable).Distance(X1, Y1)
				If MinDist = -1 Or ThisDist < MinDist Then
					MinDist = ThisDist
					iObj = i
				End If
			End If
		Next i
		MinInLayer = MinDist
	End Function
End Class
