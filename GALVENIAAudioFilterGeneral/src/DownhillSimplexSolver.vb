''' <summary>
''' Downhill simplex minimiser. All work happens in the constructor; read MinValue and MinPoint
''' afterwards.
''' </summary>
Public Class DownhillSimplexSolver
    Public Delegate Function MinFunction(ByVal Params() As Double) As Double

    Private _nParams As Integer
    Private _nX As Integer
    Private _minPt() As Double
    Private _minVal As Double
    Private _gotResult As Boolean = False
    Private _lastResult As Double

    ''' <summary>
    ''' Runs up to 50 passes of exactly 100 simplex moves each. Every pass restarts a fresh simplex
    ''' of NParams+1 vertices around the best point so far. Throws when the length of InitVals or
    ''' InitDiffs differs from NParams.
    ''' </summary>
    Public Sub New(ByVal NParams As Integer, ByVal Fn As MinFunction, ByVal InitVals() As Double, ByVal InitDiffs() As Double, ByVal Tolerance As Double)
        Dim hidx, lidx, nhidx As Integer
        Dim i, j, ipts, nsteps, imove As Integer
        Dim iter, imove_max As Integer
        Dim value(), centroidpt(), reflectpt(), extendpt(), [try] As Double
        Dim extendval As Double
        Dim prop As Double
        Dim pts()() As Double

        If InitVals.Length <> NParams Or InitDiffs.Length <> NParams Then _
            Throw New System.Exception("Incorrect dimensions in Simplex Solver")

        _nParams = NParams
        _nX = _nParams - 1
        pts = New Double(_nParams)() {}
        For i = 0 To _nParams
            pts(i) = New Double(_nX) {}
        Next i
        ReDim value(_nParams)
        ReDim centroidpt(_nX)
        ReDim reflectpt(_nX)
        ReDim extendpt(_nX)
        iter = 0
        imove_max = 100
        nsteps = 50
        Dim InitPt() As Double = DirectCast(InitVals.Clone, Double())

        Do Until iter = nsteps Or _gotResult
            imove = 0

            ' probe around initial point with random changes
            For i = 0 To _nX
                ' initialising other vertices
                For j = 0 To _nParams
                    pts(j)(i) = InitPt(i)
                Next j
                ' Vertex i moves only parameter i, by a uniform random offset in [-InitDiffs(i),
                ' InitDiffs(i)). Vertex _nParams stays on InitPt, so a restart never loses the
                ' best point found.
                pts(i)(i) = pts(i)(i) + InitDiffs(i) * 2 * (Rnd() - 0.5)
            Next i

            ' evaluate the initial vertices
            For j = 0 To _nParams
                value(j) = Fn(pts(j))
            Next j
            Do While imove < imove_max
                imove = imove + 1

                ' find best, worst, and next worst values
                LoHi(value, lidx, hidx, nhidx)

                ' get centroid pt
                centroidpt = Centroid(pts, hidx)

                ' reflect high point
                reflectpt = Reflect(pts(hidx), centroidpt)
                [try] = Fn(reflectpt)

                If [try] <= value(lidx) Then
                    ' probe along the line from the reflected pt to the centroid pt a short way
                    extendpt = Reflect(centroidpt, reflectpt)
                    extendval = Fn(extendpt)
                    If [try] > extendval Then
                        ' this is even better than the reflected point, so use it
                        pts(hidx) = extendpt.Clone
                        value(hidx) = extendval
                    Else
                        ' otherwise use the reflected point
                        pts(hidx) = reflectpt.Clone
                        value(hidx) = [try]
                    End If
                ElseIf [try] >= value(nhidx) Then
                    ' reflected point is worse than 2nd highest
                    If [try] < value(hidx) Then
                        ' so substitute for the max point of the system
                        pts(hidx) = reflectpt.Clone
                        value(hidx) = [try]
                    End If

                    ' try interpolating between this (new) highest point and the reflected point
                    extendpt = Average(pts(hidx), reflectpt)
                    extendval = Fn(extendpt)

                    If extendval < value(hidx) Then
                        pts(hidx) = extendpt.Clone
                        value(hidx) = extendval
                    Else
                        ' we are in some sort of trouble here, so
                        ' try interpolating between the highest and lowest
                        reflectpt = Average(pts(hidx), pts(lidx))
                        [try] = Fn(reflectpt)

                        ' if that doesn't improve things, try a different point
                        If [try] < value(hidx) Then
                            pts(hidx) = reflectpt.Clone
                            value(hidx) = [try]
                        Else
                            ' reflect the highest point through the lowest to see if we get anything useful
                            extendpt = Reflect(pts(hidx), pts(lidx))
                            extendval = Fn(extendpt)
                            If extendval < value(hidx) Then
                                pts(hidx) = extendpt.Clone
                                value(hidx) = extendval

                            Else
                                ' we are now probably (hopefully) in the neighbourhood of some sort of
                                ' minimum so interpolate between the highest and lowest
                                prop = 0.0
                                ' The four samples lie at weights t = 1 (worst vertex), 0.5
                                ' (midpoint), 0 (best) and -1 (worst reflected through best),
                                ' where t is the weight on pts(hidx) in Interpolate. If PropValue
                                ' returns False, [try] still holds the midpoint value that already
                                ' failed, so the vertex collapses below.
                                If PropValue(value(hidx), [try], value(lidx), extendval, prop) Then
                                    extendpt = Interpolate(pts(hidx), pts(lidx), prop)
                                    [try] = Fn(extendpt)
                                End If
                                If [try] < value(hidx) Then
                                    ' so use this new point
                                    pts(hidx) = extendpt.Clone
                                    value(hidx) = [try]
                                Else ' couldn't improve it, so just collapse the system on the last good/known min
                                    ' The worst vertex becomes a duplicate of the best, and the
                                    ' flattened simplex is only rebuilt at the next pass.
                                    pts(hidx) = pts(lidx).Clone
                                    value(hidx) = value(lidx)
                                End If ' try<value(hidx)
                            End If ' extendval<value(hidx)
                        End If ' try<value(hidx)
                    End If ' extendval<value(hidx)

                Else
                    ' reflected pt is lower than 2nd highest, so use it
                    pts(hidx) = reflectpt.Clone
                    value(hidx) = [try]
                End If 'try <= value(lidx)

            Loop ' do..loop until imove=imove_max
            ' done one iteration
            ' find lowest
            ipts = 0
            For i = 0 To _nParams
                If value(i) < value(ipts) Then ipts = i
            Next

            InitPt = DirectCast(pts(ipts).Clone, Double())
            If iter > 0 Then
                ' And binds tighter than Or. Stop when the best value is under Tolerance, or when
                ' it moved less than Tolerance/50 since the last pass while under 5*Tolerance, or
                ' on the final pass. So MinPoint is always set once the constructor returns.
                ' Example: with Tolerance 0.01, 0.03 is accepted if the previous pass gave 0.0301.
                ' The first pass is never accepted because _lastResult has no earlier value.
                If value(ipts) < Tolerance Or Math.Abs(value(ipts) - _lastResult) < Tolerance / 50.0 And value(ipts) < Tolerance * 5.0 Or iter = nsteps - 1 Then
                    _gotResult = True
                    _minPt = DirectCast(InitPt.Clone, Double())
                    _minVal = value(ipts)
                End If
            End If
            _lastResult = value(ipts)
            iter = iter + 1

        Loop
    End Sub
    ''' <summary>
    ''' Returns the indices of the lowest, highest and second highest values; iNHi always differs
    ''' from iHi. Needs at least two values.
    ''' </summary>
    Private Sub LoHi(ByVal Y() As Double, ByRef iLo As Integer, ByRef iHi As Integer, ByRef iNHi As Integer)
        Dim i As Integer

        iLo = 0
        If Y(0) > Y(1) Then
            iHi = 0
            iNHi = 1
        Else
            iHi = 1
            iNHi = 0
        End If
        For i = 0 To _nParams
            If Y(i) < Y(iLo) Then iLo = i
            If Y(i) > Y(iHi) Then
                iNHi = iHi
                iHi = i
            ElseIf Y(i) > Y(iNHi) Then
                If i <> iHi Then iNHi = i
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mean of every vertex except iHi. Dividing by _nParams divides by the count of those
    ''' vertices.
    ''' </summary>
    Private Function Centroid(ByVal MP()() As Double, ByVal iHi As Double) As Double()
        Dim rtnVal(_nX) As Double
        Dim i, j As Integer

        For i = 0 To _nParams
            If i <> iHi Then
                For j = 0 To _nX
                    rtnVal(j) += MP(i)(j)
                Next j
            End If
        Next i

        For j = 0 To _nX
            rtnVal(j) = rtnVal(j) / _nParams
        Next j

        Return rtnVal
    End Function
    ''' <summary>
    ''' Mirrors Highest through Centroid: Highest (1, 1) and Centroid (2, 0) give (3, -1).
    ''' </summary>
    Private Function Reflect(ByVal Highest() As Double, ByVal Centroid() As Double) As Double()
        Dim j As Integer
        Dim rtnVal(_nX) As Double

        For j = 0 To _nX
            rtnVal(j) = 2.0 * Centroid(j) - Highest(j)
        Next j

        Return rtnVal
    End Function

    Private Function Average(ByVal P1() As Double, ByVal P2() As Double) As Double()
        Dim j As Integer
        Dim rtnVal(_nX) As Double

        For j = 0 To _nX
            rtnVal(j) = 0.5 * (P1(j) + P2(j))
        Next j

        Return rtnVal
    End Function

    ''' <summary>
    ''' Returns the root (-b - Sqrt(det)) / (2a) of a*t^2 + b*t + c built from the four samples.
    ''' Returns False when det is zero or negative, leaving Value unchanged.
    ''' </summary>
    Private Function PropValue(ByVal Y1 As Double, ByVal Y2 As Double, ByVal Y3 As Double, ByVal Y4 As Double, ByRef Value As Double) As Boolean
        Dim a As Double
        Dim b As Double
        Dim c As Double
        Dim det As Double

        a = 3.0 * Y1 - 8.0 * Y2 + 6.0 * Y3 - Y4
        b = Y1 - 2.0 * Y3 + Y4
        c = -Y1 * 0.5 + Y2 * 8.0 / 3.0 - 2.0 * Y3 - Y4 / 6.0

        det = b * b - 4.0 * a * c
        If det <= 0 Then Return False

        Value = 0.5 * (-b - Math.Sqrt(det)) / a
        Return True
    End Function

    ''' <summary>
    ''' Prop is the weight on P1: 1 gives P1, 0 gives P2, -1 gives 2*P2 - P1.
    ''' </summary>
    Private Function Interpolate(ByVal P1() As Double, ByVal P2() As Double, ByVal Prop As Double) As Double()
        Dim j As Integer
        Dim rtnVal(_nX) As Double

        For j = 0 To _nX
            rtnVal(j) = P1(j) * Prop + P2(j) * (1.0 - Prop)
        Next j

        Return rtnVal
    End Function

    Public ReadOnly Property MinValue() As Double
        Get
            Return _minVal
        End Get
    End Property

    Public ReadOnly Property MinPoint() As Double()
        Get
            Return _minPt
        End Get
    End Property
End Class
