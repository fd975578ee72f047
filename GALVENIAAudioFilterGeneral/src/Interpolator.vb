''' <summary>
''' Builds a natural cubic spline through points with strictly increasing x. The constructor solves
''' the tridiagonal system for second derivatives, which are zero at both ends, using a forward
''' sweep followed by back substitution. Interpolate then evaluates the cubic on the interval that
''' contains the query. The x and y arrays are held by reference, so later changes to them affect
''' results.
''' </summary>
Public Class Interpolator
    'Cubic spline interpolation with natural boundary conditions
    ' x(i) in increasing order
    Private _x() As Single
    Private _y() As Single
    Private _ydd() As Single
    Private _nData As Integer

    Public Sub New(ByVal x() As Single, ByVal y() As Single)
        Dim i As Integer
        Dim k As Integer
        Dim sig As Single, p As Single

        _nData = x.Length
        For i = 1 To _nData - 1
            If x(i) <= x(i - 1) Then
                Throw New System.Exception("x-values for interpolation are not in ascending order")
            End If
        Next i
        ReDim _ydd(_nData - 1)
        _x = x
        _y = y

        Dim u(_nData - 1) As Single
        _ydd(0) = 0.0
        u(0) = 0.0
        For i = 1 To _nData - 2
            sig = (x(i) - x(i - 1)) / (x(i + 1) - x(i - 1))
            p = sig * _ydd(i - 1) + 2.0
            ' Until the back pass, _ydd holds the elimination factors rather than second
            ' derivatives.
            _ydd(i) = (sig - 1.0) / p
            u(i) = (y(i + 1) - y(i)) / (x(i + 1) - x(i)) - (y(i) - y(i - 1)) / (x(i) - x(i - 1))
            ' u holds the forward-eliminated right-hand side: the change in slope across knot i,
            ' scaled by the interval widths.
            u(i) = (6 * u(i) / (x(i + 1) - x(i - 1)) - sig * u(i - 1)) / p
        Next i

        _ydd(_nData - 1) = 0.0
        u(_nData - 1) = 0.0
        For k = _nData - 2 To 1 Step -1
            _ydd(k) = _ydd(k) * _ydd(k + 1) + u(k)
        Next k

    End Sub

    Public Function Interpolate(ByVal x As Single) As Single
        Dim h As Single, hn As Single, d As Single
        Dim ym As Single

        Dim i As Integer
        Dim klo As Integer, khi As Integer

        If x < _x(0) Or x > _x(_nData - 1) Then _
            Throw New System.Exception("x value for interpolation is outside the range of supplied values")

        h = 0.0
        d = 0.0
        hn = 0.0
        klo = 0
        ' Finds the last knot at or below x by linear search; stopping at n−2 means x equal to the
        ' final knot still uses the last interval. At least two points are needed.
        For i = 1 To _nData - 2
            If _x(i) <= x Then klo = i
        Next i

        khi = klo + 1
        h = _x(khi) - _x(klo)
        hn = (_x(khi) - x) / h
        d = (x - _x(klo)) / h
        ' Linear blend of the two end values plus cubic corrections weighted by the second
        ' derivatives; at d=0 it returns _y(klo) exactly.
        ym = hn * _y(klo) + d * _y(khi) + ((hn * hn * hn - hn) * _ydd(klo) + (d * d * d - d) * _ydd(khi)) * (h * h) / 6.0

        Return ym


    End Function
End Class
