''' <summary>
''' Carries drawing options for an object: a DrawModeType, an object-part index and a
''' clip-to-template flag. The part defaults to -1 and clipping to True. A constructor that omits a
''' value keeps its default, so New(Type, ClipToTemplate) leaves the part at -1. The properties read
''' and write the three fields directly and do not check the part index.
''' </summary>
Public Class DrawModeClass
    Private pType As DrawModeType = DrawModeType.Normal
    Private pPart As Integer = -1
    Private pClipToTemplate As Boolean = True
    Public Property Type() As DrawModeType
        Get
            Return pType
        End Get
        Set(ByVal Value As DrawModeType)
            pType = Value
        End Set
    End Property
    Public Property ObjectPart() As Integer
        Get
            Return pPart
        End Get
        Set(ByVal Value As Integer)
            pPart = Value
        End Set
    End Property
    Public Property ClipToTemplate() As Boolean
        Get
            Return pClipToTemplate
        End Get
        Set(ByVal Value As Boolean)
            pClipToTemplate = Value
        End Set
    End Property
    Public Sub New()
        pType = DrawModeType.Normal
        pPart = -1
    End Sub
    Public Sub New(ByVal Type As DrawModeType)
        pType = Type
        pPart = -1
    End Sub
    Public Sub New(ByVal Type As DrawModeType, ByVal ClipToTemplate As Boolean)
        pType = Type
        pClipToTemplate = ClipToTemplate
    End Sub
    Public Sub New(ByVal Type As DrawModeType, ByVal ClipToTemplate As Boolean, ByVal ObjectPart As Integer)
        pType = Type
        pClipToTemplate = ClipToTemplate
        pPart = ObjectPart
    End Sub
End Class
