' Holds the DrawableObjects of one layer and draws the visible ones in list order. With SaveImage
' set, it captures the result as Image and marks itself clean, which Drawing.Draw uses to skip
' redrawing this layer and the layers below it.
Option Explicit On 

Public Class Layer

    Inherits System.Collections.CollectionBase
    Public Name As String = ""
    Public Visible As Boolean = True
    Public Dirty As Boolean = True
    Public SaveImage As Boolean = False
    Public Image As System.Drawing.Bitmap

    Public Sub New(ByVal LayerName As String)
        Name = LayerName
    End Sub

    Public Sub Add(ByVal DrOb As DrawableObject)
        ' Gives the object a back-reference to this layer before storing it.
        DrOb.Layer = Me
        List.Add(DrOb)
    End Sub

    Public Sub Remove(ByVal index As Integer)
        If index > (Me.Count - 1) Or index < 0 Then
            System.Windows.Forms.MessageBox.Show("Index not valid")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property DrwObject(ByVal index As Integer) As DrawableObject
        Get
            If index > (Me.Count - 1) Or index < 0 Then
                ' Error
                Return Nothing
            Else
                Return List.Item(index)
            End If
        End Get
    End Property

    Public Function Draw(ByVal T As Template, ByVal G As System.Drawing.Graphics)
        Dim i As Integer
        If Not Visible Then
            Exit Function
        End If
        For i = 0 To List.Count - 1
            If Me(i).Visible Then
                Me(i).Draw(T, G)
            End If
        Next i
        If SaveImage Then
            ' The image is taken from the shared Graphics at the Template's pixel size, so it also
            ' contains every layer drawn before this one, which is why Drawing.Draw needs only the
            ' highest clean layer's image.
            Image = ImageFns.GetImage(G, T.SizePixels.Width, T.SizePixels.Height)
            Dirty = False
        End If
    End Function

End Class
