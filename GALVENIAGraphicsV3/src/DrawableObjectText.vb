Imports System.Drawing.Drawing2D
''' <summary>
''' A text label anchored at one point, carrying its own text settings, visibility, draw mode and
''' layer; all drawing is handed to GraphicsFns.DrawText.
''' </summary>
Public Class DrawableObjectText
    Implements DrawableObject
    ''' <summary>
    ''' Each label gets its own DrawInfoText, so changing one label's text settings leaves the
    ''' others unchanged.
    ''' </summary>
    Public Info As New DrawInfoText
    Private pText As String
    Private px, py As Single
    ''' <summary>
    ''' These three public fields are also the backing stores of the interface properties, so a
    ''' write through either the field or the property changes the same value.
    ''' </summary>
    Public pVisible As Boolean = True
    ''' <summary>
    ''' Each label starts with its own Normal draw mode instance, which Draw passes straight to
    ''' DrawText.
    ''' </summary>
    Public pDrawMode As New DrawModeClass(DrawModeType.Normal)
    Public pLayer As Layer
    ''' <summary>
    ''' x and y are chart coordinates. They are converted to pixels through the template at draw
    ''' time.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal x As Single, ByVal y As Single)
        pText = Text
        px = x
        py = y
    End Sub
    Public Property Text() As String
        Get
            Return pText
        End Get
        Set(ByVal Value As String)
            pText = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting x or y only stores the new anchor; nothing is redrawn until Draw runs again.
    ''' </summary>
    Public Property x() As Single
        Get
            Return px
        End Get
        Set(ByVal Value As Single)
            px = Value
        End Set
    End Property
    Public Property y() As Single
        Get
            Return py
        End Get
        Set(ByVal Value As Single)
            py = Value
        End Set
    End Property
    Public Property Visible() As Boolean Implements DrawableObject.Visible
        Get
            Return pVisible
        End Get
        Set(ByVal Value As Boolean)
            pVisible = Value
        End Set
    End Property
    Public Property DrawMode() As GraphicsV3.DrawModeClass Implements GraphicsV3.DrawableObject.DrawMode
        Get
            Return pDrawMode
        End Get
        Set(ByVal Value As GraphicsV3.DrawModeClass)
            pDrawMode = Value
        End Set
    End Property
    Public Property Layer() As GraphicsV3.Layer Implements GraphicsV3.DrawableObject.Layer
        Get
            Return pLayer
        End Get
        Set(ByVal Value As GraphicsV3.Layer)
            pLayer = Value
        End Set
    End Property
    ''' <summary>
    ''' Draw reads pText, px and py directly, so it uses whatever Text, x and y last stored.
    ''' </summary>
    Public Sub Draw(ByVal T As Template, ByVal G As Graphics) Implements DrawableObject.Draw
        ' The text's top-left corner is placed at the point, in the highlight colour when
        ' highlighted.
        GraphicsFns.DrawText(T, G, Info, px, py, pText, pDrawMode)
    End Sub
    ''' <summary>
    ''' Labels report no range of their own.
    ''' </summary>
    Public Function DrawRange() As Bounds Implements DrawableObject.DrawRange
        Return Nothing
    End Function
End Class
