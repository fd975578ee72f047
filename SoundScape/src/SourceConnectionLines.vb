''' <summary>
''' Keeps references to the sources control and the paths control, with private types describing
''' line end points. PathEdges is a typed list of PathEdge objects whose indexer returns Nothing for
''' an out-of-range index instead of throwing.
''' </summary>
Public Class SourceConnectionLines
    'Provides co-ordinates for the lines that connect sources to paths
    Private _sources As SoundSourcesCtrl
    Private _paths As SoundPathsCtrl

    Private Class SourceEdge
        Public Pt1 As System.Drawing.PointF
        Public Pt2 As System.Drawing.PointF
        Public PathHandles As PathHandles
    End Class
    Private Class PathEdge
        Public Pt1 As System.Drawing.PointF
        Public Pt2 As System.Drawing.PointF
        Public Handle As Integer
    End Class

    Private Class PathEdges
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal Index As Integer) As PathEdge
            Get
                ' For example, with 3 edges both Item(3) and Item(-1) return Nothing.
                If Index < 0 Or Index >= Count Then Return Nothing
                Return CType(MyBase.List(Index), PathEdge)
            End Get
        End Property

        Public Sub Add(ByVal Edge As PathEdge)
            MyBase.List.Add(Edge)
        End Sub
    End Class

    Public Sub New(ByVal SourcesCtrl As SoundSourcesCtrl, ByVal PathsCtrl As SoundPathsCtrl)
        _sources = SourcesCtrl
        _paths = PathsCtrl
    End Sub

    Public Sub ReDraw()

    End Sub
End Class
