' Holds an ordered list of Layers together with the Template used for coordinates and sizing, and
' composes them onto a Graphics. ObjectReference locates a shape by layer index and by index
' within that layer. Lookups by index return Nothing when out of range, and lookups by name also
' show a message box. Draw reuses the cached images that layers capture in Layer.Draw, so that
' unchanged lower layers are not redrawn.
Option Explicit On 

Imports Microsoft.VisualBasic

Public Class Drawing

    Inherits System.Collections.CollectionBase

    Public Name As String = ""
    Public Visible As Boolean = True
    ''' <summary>
    ''' Background used to clear the surface when no cached layer image can be used.
    ''' </summary>
    Public ColBG As System.Drawing.Color = System.Drawing.Color.White

    ''' <summary>
    ''' Starts as a new Template; the two-argument constructor replaces it.
    ''' </summary>
    Private pTemplate As New Template

    ''' <summary>
    ''' Holds plain indices, with -1 meaning unset. Removing an earlier object from a layer makes a
    ''' reference point at a different object.
    ''' </summary>
    Public Class ObjectReference

        Private pLayerNo As Integer = -1
        Private pDrwObjectNo As Integer = -1
        Private pObjectPart As Integer = -1 'Used to determine the fill part of a selected area

        Public Property LayerNo() As Integer
            Get
                Return pLayerNo
            End Get
            Set(ByVal Value As Integer)
                pLayerNo = Value
            End Set
        End Property
        Public Property DrwObjectNo() As Integer
            Get
                Return pDrwObjectNo
            End Get
            Set(ByVal Value As Integer)
                pDrwObjectNo = Value
            End Set
        End Property
        ''' <summary>
        ''' Typed as Object, but the value is stored in an Integer field, so any assigned value is
        ''' converted to Integer.
        ''' </summary>
        Public Property ObjectPart() As Object
            Get
                Return pObjectPart
            End Get
            Set(ByVal Value As Object)
                pObjectPart = Value
            End Set
        End Property
        Public Sub New(ByVal LayerNo As Integer, ByVal DrwObjectNo As Integer)
            pLayerNo = LayerNo
            pDrwObjectNo = DrwObjectNo
            pObjectPart = -1
        End Sub
        Public Sub New(ByVal LayerNo As Integer, ByVal DrwObjectNo As Integer, ByVal ObjectPart As Integer)
            pLayerNo = LayerNo
            pDrwObjectNo = DrwObjectNo
            pObjectPart = ObjectPart
        End Sub
    End Class
    Public Sub New(ByVal DrawingName As String)
        MyBase.New()
        Name = DrawingName
    End Sub
    Public Sub New(ByVal DrawingName As String, ByVal Template As Template)
        MyBase.New()
        Name = DrawingName
        pTemplate = Template
    End Sub
    Public Sub Add(ByVal Lay As Layer)
        List.Add(Lay)
    End Sub
    ''' <summary>
    ''' An out-of-range index shows a message instead of throwing.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        If index > (Me.Count - 1) Or index < 0 Then
            System.Windows.Forms.MessageBox.Show("Index not valid")
        Else
            List.RemoveAt(index)
        End If
    End Sub
    Public Property Template() As Template
        Get
            Return pTemplate
        End Get
        Set(ByVal Value As Template)
            pTemplate = Value
        End Set
    End Property
    Default Public ReadOnly Property Layer(ByVal index As Integer) As Layer
        Get
            If (index < 0) Or (index > List.Count - 1) Then
                ' Not valid
                Return Nothing
            Else
                Return List.Item(index)
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the first layer with a matching name, so duplicate names hide the later layers.
    ''' </summary>
    Default Public ReadOnly Property Layer(ByVal Name As String) As Layer
        Get
            Dim Lay As Layer
            Dim l As Long
            For l = 0 To List.Count - 1
                Lay = List.Item(l)
                If Lay.Name = Name Then
                    Return Lay
                End If
            Next l
            MsgBox("Layer '" & Name & "' does not exist")
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' On a miss, Nothing converts to 0 for a Long, so the result alone cannot tell a missing layer
    ''' from layer 0; only the message box shows the difference.
    ''' </summary>
    Public ReadOnly Property LayerNumber(ByVal Name As String) As Long
        Get
            Dim Lay As Layer
            Dim l As Long
            For l = 0 To List.Count - 1
                Lay = List.Item(l)
                If Lay.Name = Name Then
                    Return l
                End If
            Next l
            MsgBox("Layer '" & Name & "' does not exist")
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' True only when both the layer index and the object index are in range.
    ''' </summary>
    ReadOnly Property ObjectExists(ByVal R As ObjectReference) As Boolean
        Get
            Dim Lay As Layer
            If R.LayerNo < 0 Or R.LayerNo > List.Count - 1 Then
                ' Layer doesn't exist
                Return False
            End If
            Lay = List(R.LayerNo)
            If R.DrwObjectNo < 0 Or R.DrwObjectNo > Lay.Count - 1 Then
                ' Part of object not valid
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    ''' <summary>
    ''' Uses the same range checks as ObjectExists and returns Nothing instead of throwing.
    ''' </summary>
    ReadOnly Property DrwObject(ByVal R As ObjectReference) As DrawableObject
        Get
            Dim Lay As Layer
            If R.LayerNo < 0 Or R.LayerNo > List.Count - 1 Then
                ' Layer doesn't exist
                Return Nothing
            End If
            Lay = List(R.LayerNo)
            If R.DrwObjectNo < 0 Or R.DrwObjectNo > Lay.Count - 1 Then
                ' Part of object not valid
                Return Nothing
            End If
            Return Lay.DrwObject(R.DrwObjectNo)
        End Get
    End Property

    ''' <summary>
    ''' Starts from the cached image of the highest layer that has only clean layers below it, and
    ''' redraws the layers above it. With Dirty = False, True, False, True, j is 0, so layer 0's
    ''' image is drawn and layers 1 to 3 are redrawn.
    ''' </summary>
    Public Function Draw(ByVal G As System.Drawing.Graphics)
        Dim i As Integer, j As Integer = -1
        If Not Visible Then
            Exit Function
        End If
        ' A dirty Template forces a full redraw: j stays -1 and every layer is drawn again.
        If Not Template.Dirty Then
            For i = 0 To List.Count - 1
                ' A layer only becomes clean in Layer.Draw right after its Image is captured, so
                ' Layer(j).Image is normally set when it is used below.
                If Layer(i).Dirty Then Exit For
                j = i
            Next i
        End If
        If j = -1 Then
            G.Clear(ColBG)
        Else
            G.DrawImage(Layer(j).Image, 0, 0)
        End If
        For i = j + 1 To List.Count - 1
            Layer(i).Draw(pTemplate, G)
        Next i
        ' Cleared only after the full pass, so the next call can start using cached layer images.
        Me.Template.Dirty = False
    End Function

End Class
