''' <summary>
''' Prime delay lengths for the reverberators.
''' </summary>
Public Class Primes

    ''' <summary>
    ''' Two sets of N distinct primes, one per reverberator, each with a mean within 10% of Target:
    ''' the 2N primes nearest Target, dealt alternately in order of their value. Nothing when no
    ''' such sets exist, as for a target too small to have 2N primes around it.
    ''' </summary>
    Public Shared Function AveragingClosestTo(ByVal Target As Single, ByVal N As Integer) As Integer()()
        Dim limit As Integer = CInt(2 * Target) + 20 * N + 10
        Dim isComposite(limit) As Boolean
        Dim found As New List(Of Integer)
        For p As Integer = 2 To limit
            If Not isComposite(p) Then
                found.Add(p)
                For m As Long = CLng(p) * p To limit Step p
                    isComposite(CInt(m)) = True
                Next
            End If
        Next
        found.Sort(Function(a, b) Math.Abs(a - Target).CompareTo(Math.Abs(b - Target)))
        If found.Count < 2 * N Then Return Nothing
        found.Sort(0, 2 * N, Nothing)

        Dim sets()() As Integer = {New Integer(N - 1) {}, New Integer(N - 1) {}}
        For i As Integer = 0 To 2 * N - 1
            sets(i Mod 2)(i \ 2) = found(i)
        Next
        For Each s As Integer() In sets
            Array.Sort(s)
            If Math.Abs(s.Average() - Target) > 0.1 * Target Then Return Nothing
        Next
        Return sets
    End Function

End Class
