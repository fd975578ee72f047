''' <summary>
''' Holds a font's name, size and style as plain settable values and turns them into a
''' System.Drawing.Font on demand. Each constructor fills any setting it does not take with Arial,
''' 14 or Regular.
''' </summary>
Public Class FontI
   Private pName As String
      Public Property Name() As String
         Get
            Return pName
         End Get
         Set(ByVal Value As String)
            pName = Value
         End Set
      End Property


    Private pSize As Single
      Public Property Size() As Single
         Get
            Return pSize
         End Get
         Set(ByVal Value As Single)
            pSize = Value
         End Set
      End Property

    Private pStyle As System.Drawing.FontStyle
      Public Property Style() As System.Drawing.FontStyle
         Get
            Return pStyle
         End Get
         Set(ByVal Value As System.Drawing.FontStyle)
            pStyle = Value
         End Set
      End Property

    Public ReadOnly Property Font() As System.Drawing.Font
        Get
            ' A new Font is built from the current fields on every read, so a change to Name, Size
            ' or Style shows on the next read; each returned Font is a separate disposable GDI+
            ' object.
            Dim F As New System.Drawing.Font(Me.pName, Me.pSize, Me.pStyle)
            Return F
        End Get
    End Property

    Sub New()
        pName = "Arial"
        ' The size is in points, the unit the three-argument Font constructor uses.
        pSize = 14
        pStyle = System.Drawing.FontStyle.Regular
    End Sub

    Sub New(ByVal Name As String)
        pName = Name
        pSize = 14
        pStyle = System.Drawing.FontStyle.Regular
    End Sub

    Sub New(ByVal Name As String, ByVal Size As Single)
        pName = Name
        pSize = Size
        pStyle = System.Drawing.FontStyle.Regular
    End Sub

    Sub New(ByVal Name As String, ByVal Size As Single, ByVal Style As System.Drawing.FontStyle)
        pName = Name
        pSize = Size
        pStyle = Style
    End Sub

End Class
