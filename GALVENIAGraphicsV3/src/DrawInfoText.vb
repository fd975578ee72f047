''' <summary>
''' Groups a font, a text brush and a highlight colour as public fields.
''' </summary>
Public Class DrawInfoText
    Public Font As New FontI("Arial", 12)
    Public Colour As New SolidBrush(Color.Black)
    Public ColourHL As Color = Color.Black
End Class
