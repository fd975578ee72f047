''' <summary>
''' ScalingType defines the functionality behind the scaling bounds
''' </summary>
Public Enum ScalingType
    ''' <summary>
    ''' Fixed ScalingType: Holds a fixed value and does not allow any changes during rescaling
    ''' procedures.
    ''' </summary>
    Fixed = 0
    ''' <summary>
    ''' RescaleToBounds ScalingType: Takes the value from the corresponding scaling bounds
    ''' upon the rescaling procedure.
    ''' </summary>
    RescaleToBounds = 1
    ''' <summary>
    ''' FitAroundBounds ScalingTypeL Takes the value from the corresponding scaling bounds
    ''' upon rescaling, rounds the values to fit the scale head values at round numbers
    ''' around the bounds values.
    ''' </summary>
    FitAroundBounds = 2
End Enum

' *************************************************************************
'
' *************************************************************************

Public Class Template

#Region "Template - "

    ''' <summary>
    ''' Margins in pixels between the control edge and the plotting area. XLeft and XRight are the
    ''' left and right margins, YLow is the bottom margin and YHigh the top one. ReScale subtracts
    ''' them from the control size.
    ''' </summary>
    Private pMargin As New Bounds

    ''' <summary>
    ''' User-coordinate range currently mapped onto the plotting area. All conversions measure from
    ''' its XLeft and YLow edges.
    ''' </summary>
    Private pScale As New Bounds

    ''' <summary>
    ''' Per-edge switches read by CheckLimits: an edge of pScale is clamped to pScaleLimits only
    ''' when the matching edge here is set.
    ''' </summary>
    Private pScaleLimited As New Bounds

    ''' <summary>
    ''' Edge values that CheckLimits clamps pScale to.
    ''' </summary>
    Private pScaleLimits As New Bounds

    Private pScaleTypeX As ScalingType
    Private pScaleTypeY As ScalingType

    ''' <summary>
    ''' When True, ReScale keeps ScaleX equal to ScaleY by widening or narrowing one axis of pScale.
    ''' </summary>
    Private pMaintainRatio As Boolean = False

    ''' <summary>
    ''' Set True by the methods that change the mapping. This class never clears it, so consumers
    ''' reset it through Dirty after redrawing.
    ''' </summary>
    Private pDirty As Boolean = True

    ''' <summary>
    ''' Pixels per user unit on each axis, derived in ReScale and its helpers.
    ''' </summary>
    Private ScaleX As Single
    Private ScaleY As Single
    ''' <summary>
    ''' Control width and height in pixels, set only by SizeTemplate. Both stay zero until it is
    ''' called, so conversions made before then give meaningless results.
    ''' </summary>
    Private ScaleW As Single
    Private ScaleH As Single


#End Region ' Template - Properties

#Region "Template -     CREATORS ***"

#Region "Template -         New"

    ''' <summary>
    ''' Zero margins, a 0..100 range on both axes and FitAroundBounds, so auto-scaling rounds ranges
    ''' to neat step values. No ReScale runs here, so the pixel factors stay zero until
    ''' SizeTemplate.
    ''' </summary>
    Public Sub New()
        With pMargin
            .XLeft = 0
            .XRight = 0
            .YLow = 0
            .YHigh = 0
        End With
        With pScale
            .XLeft = 0
            .XRight = 100
            .YLow = 0
            .YHigh = 100
        End With
        pScaleTypeX = ScalingType.FitAroundBounds
        pScaleTypeY = ScalingType.FitAroundBounds
    End Sub

    ''' <summary>
    ''' Same defaults as the parameterless constructor, with only the pixel margins given.
    ''' </summary>
    Public Sub New(ByVal MarLeft As Single, ByVal MarRight As Single, _
                   ByVal MarBottom As Single, ByVal MarTop As Single)
        With pMargin
            .XLeft = MarLeft
            .XRight = MarRight
            .YLow = MarBottom
            .YHigh = MarTop
        End With
        With pScale
            .XLeft = 0
            .XRight = 100
            .YLow = 0
            .YHigh = 100
        End With
        pScaleTypeX = ScalingType.FitAroundBounds
        pScaleTypeY = ScalingType.FitAroundBounds
    End Sub

    ''' <summary>
    ''' With explicit ranges both axes use RescaleToBounds, so later auto-scales take data bounds
    ''' without rounding.
    ''' </summary>
    Public Sub New(ByVal MarLeft As Single, ByVal MarRight As Single, _
                   ByVal MarBottom As Single, ByVal MarTop As Single, _
                   ByVal ScaXLo As Single, ByVal ScaXHi As Single, _
                   ByVal ScaYLo As Single, ByVal ScaYHi As Single)
        With pMargin
            .XLeft = MarLeft
            .XRight = MarRight
            .YLow = MarBottom
            .YHigh = MarTop
        End With
        With pScale
            .XLeft = ScaXLo
            .XRight = ScaXHi
            .YLow = ScaYLo
            .YHigh = ScaYHi
        End With
        pScaleTypeX = ScalingType.RescaleToBounds
        pScaleTypeY = ScalingType.RescaleToBounds
    End Sub

    Public Sub New(ByVal MarLeft As Single, ByVal MarRight As Single, _
                   ByVal MarBottom As Single, ByVal MarTop As Single, _
                   ByVal ScaXLo As Single, ByVal ScaXHi As Single, _
                   ByVal ScaYLo As Single, ByVal ScaYHi As Single, _
                   ByVal ScTypeX As ScalingType, ByVal ScTypeY As ScalingType)
        With pMargin
            .XLeft = MarLeft
            .XRight = MarRight
            .YLow = MarBottom
            .YHigh = MarTop
        End With
        With pScale
            .XLeft = ScaXLo
            .XRight = ScaXHi
            .YLow = ScaYLo
            .YHigh = ScaYHi
        End With
        pScaleTypeX = ScTypeX
        pScaleTypeY = ScTypeY
    End Sub

#End Region ' Template -         New

#End Region ' Template -     CREATORS ***

#Region "Template -     DIRECT PROPERTIES ***"

    ''' <summary>
    ''' Raised by scale, margin and size changes; the drawing side reads it and clears it here after
    ''' redrawing.
    ''' </summary>
    Public Property Dirty() As Boolean
        Get
            Return pDirty
        End Get
        Set(ByVal value As Boolean)
            pDirty = value
        End Set
    End Property ' dirty

    Public ReadOnly Property Margin() As Bounds
        Get
            Return pMargin
        End Get
    End Property ' Margin

    Public Property MaintainRatio() As Boolean
        Get
            Return pMaintainRatio
        End Get
        Set(ByVal value As Boolean)
            pMaintainRatio = value
            ' Switching on recomputes at once; switching off leaves the factors as they are until
            ' the next ReScale.
            If value Then
                ReScale()
            End If
        End Set
    End Property

    Public Property Scale() As Bounds
        Get
            Return pScale
        End Get
        Set(ByVal value As Bounds)
            ' The Bounds object itself is stored, so ratio adjustments in ReScale change the
            ' caller's object too.
            pScale = value
            ReScale()
            pDirty = True
        End Set
    End Property ' Scale

    ''' <summary>
    ''' Limited area that the drawing is allowed to be positioned at:
    ''' X, Y bounds are defined in this sense that values outside this area
    ''' will be taken down to their boundy-touching values. This is used to
    ''' limit the drawing area with certain bounds.
    ''' </summary>
    Public Property ScaleLimited() As Bounds
        Get
            Return pScaleLimited
        End Get
        Set(ByVal value As Bounds)
            pScaleLimited = value
        End Set
    End Property ' ScaleLimited

    ''' <summary>
    ''' Fixed limits of area that defines the area that user is allowed to work in;
    ''' limited within these bounds: This is used to limit the possible zoom area.
    ''' </summary>
    Public Property ScaleLimits() As Bounds
        Get
            Return pScaleLimits
        End Get
        Set(ByVal value As Bounds)
            pScaleLimits = value
        End Set
    End Property ' ScaleLimits

    ''' <summary>
    ''' Int floors the Single sizes, so a width of 320.7 gives 320.
    ''' </summary>
    Public ReadOnly Property SizePixels() As Size
        Get
            Return New Size(Int(ScaleW), Int(ScaleH))
        End Get
    End Property

    Public Property ScaleTypeX() As ScalingType
        Get
            Return pScaleTypeX
        End Get
        Set(ByVal value As ScalingType)
            pScaleTypeX = value
        End Set
    End Property ' ScaleTypeX

    Public Property ScaleTypeY() As ScalingType
        Get
            Return pScaleTypeY
        End Get
        Set(ByVal value As ScalingType)
            pScaleTypeY = value
        End Set
    End Property ' ScaleTypeY

#End Region ' Template -     DIRECT PROPERTIES ***

#Region "Template -     FUNCTIONS ***"

#Region "Template -         Standard"

#Region "Template -             SetMargin"

    ''' <summary>
    ''' Margins are pixel values, so the factors are recomputed right away.
    ''' </summary>
    Public Function SetMargin(ByVal Left As Single, ByVal Right As Single, _
                            ByVal Bottom As Single, ByVal Top As Single)
        With pMargin
            .XLeft = Left
            .XRight = Right
            .YLow = Bottom
            .YHigh = Top
        End With
        ReScale()
        pDirty = True
    End Function ' SetMargin

#End Region ' Template -             SetMargin

#Region "Template -             CheckLimits"

    ''' <summary>
    ''' Clamps each pScale edge to pScaleLimits when the matching pScaleLimited edge is set. The
    ''' comparison binds before And. It then recomputes the factors so the pixel mapping follows the
    ''' clamped range.
    ''' </summary>
    Private Function CheckLimits()

        ' Ensure that we are within the limits

        If pScaleLimited.XLeft And Scale.XLeft < pScaleLimits.XLeft Then Scale.XLeft = pScaleLimits.XLeft
        If pScaleLimited.XRight And Scale.XRight > pScaleLimits.XRight Then Scale.XRight = pScaleLimits.XRight
        If pScaleLimited.YLow And Scale.YLow < pScaleLimits.YLow Then Scale.YLow = pScaleLimits.YLow
        If pScaleLimited.YHigh And Scale.YHigh > pScaleLimits.YHigh Then Scale.YHigh = pScaleLimits.YHigh

        ReScale()
    End Function

#End Region ' Template -             CheckLimits

#Region "Template -             SetScaleXY"


    Public Function SetScaleX(ByVal Left As Single, ByVal Right As Single)
        ' Marks the axis Fixed so ScaleFit does not round the given range. The SetAutoScale
        ' overloads turn Fixed back into RescaleToBounds before taking new bounds.
        pScaleTypeX = ScalingType.Fixed
        pScale.XLeft = Left
        pScale.XRight = Right
        CheckLimits()
        ReScale()
        pDirty = True
    End Function ' SetScaleX

    Public Function SetScaleY(ByVal Bottom As Single, ByVal Top As Single)
        pScaleTypeY = ScalingType.Fixed
        pScale.YLow = Bottom
        pScale.YHigh = Top
        CheckLimits()
        ReScale()
        pDirty = True
    End Function ' SetScaleY

#End Region ' Template -             SetScaleXY

#Region "Template -             AutoScaleSETs"

#Region "Template -                 AutoScaleSET(Drawable object)"

    Public Function SetAutoScale(ByVal D As DrawableObject)
        ' Hidden objects and objects without a range leave the scale untouched.
        If Not D.Visible Or D.DrawRange Is Nothing Then Exit Function
        If pScaleTypeX = ScalingType.Fixed Then pScaleTypeX = ScalingType.RescaleToBounds
        If pScaleTypeY = ScalingType.Fixed Then pScaleTypeY = ScalingType.RescaleToBounds
        ' The object's range becomes the visible range, then ScaleFit rounds and clamps it.
        pScale = D.DrawRange
        ScaleFit()
        pDirty = True
    End Function

#End Region ' Template -             AutoScaleSET(Drawable object)

#Region "Template -                 AutoScaleSET(Layer)"

    Public Function SetAutoScale(ByVal L As Layer)
        Dim B As Bounds = Nothing, X As Integer
        If Not L.Visible Then Exit Function
        ' Accumulates GraphicsFns.Outer over the ranges of visible members, starting from Nothing.
        ' If no member contributes, B stays Nothing and the current scale is kept.
        For X = 0 To L.Count - 1
            If L(X).Visible Then B = GraphicsFns.Outer(B, L(X).DrawRange)
        Next
        If Not B Is Nothing Then
            If pScaleTypeX = ScalingType.Fixed Then pScaleTypeX = ScalingType.RescaleToBounds
            If pScaleTypeY = ScalingType.Fixed Then pScaleTypeY = ScalingType.RescaleToBounds
            pScale = B
            ScaleFit()
            pDirty = True
        End If
    End Function

#End Region ' Template -                 AutoScaleSET(Layer)

#Region "Template -                 AutoScaleSET(Drawing)"

    Public Function SetAutoScale(ByVal Drw As Drawing)
        Dim B As Bounds = Nothing, X As Integer, Y As Integer
        If Not Drw.Visible Then Exit Function
        ' Walks every visible object in every visible layer. Unlike the Layer overload, pDirty is
        ' set even when nothing was found.
        For X = 0 To Drw.Count - 1
            If Drw(X).Visible Then
                For Y = 0 To Drw(X).Count - 1
                    If Drw(X)(Y).Visible Then B = GraphicsFns.Outer(B, Drw(X)(Y).DrawRange)
                Next
            End If
        Next
        If Not B Is Nothing Then
            If pScaleTypeX = ScalingType.Fixed Then pScaleTypeX = ScalingType.RescaleToBounds
            If pScaleTypeY = ScalingType.Fixed Then pScaleTypeY = ScalingType.RescaleToBounds
            pScale = B
            ScaleFit()
        End If
        pDirty = True
    End Function

#End Region ' Template -                 AutoScaleSET(Drawing)

#End Region ' Template -             AutoScaleSETs

#Region "Template -             ScaleFit"

    ''' <summary>
    ''' Only FitAroundBounds axes are rounded; RescaleToBounds axes keep the bounds as given. Limits
    ''' are applied after rounding, so a clamp can cut off a rounded edge.
    ''' </summary>
    Private Function ScaleFit()
        If pScaleTypeX = ScalingType.FitAroundBounds Then DefRange(pScale.XLeft, pScale.XRight)
        If pScaleTypeY = ScalingType.FitAroundBounds Then DefRange(pScale.YLow, pScale.YHigh)
        CheckLimits()
        ReScale()
    End Function ' ScaleFit

#End Region ' Template -             ScaleFit

#Region "Template -             DefRange"

    ''' <summary>
    ''' Widens Lo..Hi outward to multiples of a step of 1, 2 or 5 times a power of ten, picked so
    ''' the range holds roughly 6 to 15 steps. Example: Lo 3 and Hi 87 give E 84 and E/7 = 12, so K
    ''' = 1 and A ≈ 0.08, which is below log10(15/7) ≈ 0.33. The step is therefore 10 and the range
    ''' becomes 0..90.
    ''' </summary>
    Private Function DefRange(ByRef Lo As Single, ByRef Hi As Single)
        Dim K As Single, E As Single, A As Single
        ' Empty or inverted ranges are left unchanged, which also keeps Log10 away from zero or
        ' negative input.
        If Hi <= Lo Then Exit Function
        E = Hi - Lo
        K = Int(Math.Log10(E / 7))
        A = Math.Log10(E / 7) - K
        If A < Math.Log10(15 / 7) Then
            E = Math.Pow(10, K)                         ' 1,_,_,_, ...
        ElseIf A < Math.Log10(30 / 7) Then
            E = 2 * Math.Pow(10, K)                     ' 2,_,_,_, ...
        Else
            E = 5 * Math.Pow(10, K)                     ' 5,_,_,_, ...
        End If
        ' Int floors, so Lo rounds down to a step multiple and the negated form rounds Hi up, e.g.
        ' -10 * Int(-8.7) = 90.
        Lo = E * Int(Lo / E)
        Hi = -E * Int(-Hi / E)

        ' E is used as step factor
    End Function

#End Region ' Template -             DefRange

#Region "Template -             SizeTemplate"

    ''' <summary>
    ''' Must be called with the control size before the conversions are used, and again on each
    ''' resize.
    ''' </summary>
    Public Function SizeTemplate(ByVal ControlWidth As Single, ByVal ControlHeight As Single)
        ScaleW = ControlWidth
        ScaleH = ControlHeight
        ReScale()
        pDirty = True
    End Function

#End Region ' Template -             SizeTemplate

#Region "Template -             ReScale"

    Private Function ReScale()
        Dim XSc As Single, YSc As Single

        ' Pixels per user unit are the usable pixels divided by the range. For example, a width of
        ' 500 with margins of 50 and 50 over 0..100 gives 4.
        XSc = (ScaleW - pMargin.XLeft - pMargin.XRight) / (pScale.XRight - pScale.XLeft)
        YSc = (ScaleH - pMargin.YHigh - pMargin.YLow) / (pScale.YHigh - pScale.YLow)

        If pMaintainRatio Then
            Dim Xc As Single, Yc As Single

            ' Relative change of each new factor against the previous one; a change above 0.0001
            ' counts as changed.
            Xc = Math.Abs((XSc - ScaleX) / ScaleX)
            Yc = Math.Abs((YSc - ScaleY) / ScaleY)

            ' If both axes changed, the smaller factor wins so the whole range still fits, and the
            ' other axis's range is widened. If only X changed, Y follows X; otherwise X follows
            ' Y.
            If Xc > 0.0001 And Yc > 0.0001 Then
                If XSc > YSc Then
                    SetXScaleFromY(YSc)
                Else
                    SetYScaleFromX(XSc)
                End If
            ElseIf Xc > 0.0001 Then
                SetYScaleFromX(XSc)
            Else
                SetXScaleFromY(YSc)
            End If
        Else
            ScaleX = XSc
            ScaleY = YSc
        End If
    End Function

#End Region ' Template -             ReScale

#End Region ' Template -         Standard

#Region "Template -         Support functions"
    ' Support functions

#Region "Template -             SetXScaleFromY"

    ''' <summary>
    ''' Sets both factors to NewScaleY and recentres the X range on the width that fits the plotting
    ''' area at that factor. Example: 400 usable pixels at 2 per unit give 200 units, so a 0..100
    ''' range gets 50 added on each side and becomes -50..150.
    ''' </summary>
    Private Function SetXScaleFromY(ByVal NewScaleY As Single)
        Dim XHalfWin As Single

        ScaleY = NewScaleY
        XHalfWin = (ScaleW - pMargin.XRight - pMargin.XLeft) / ScaleY
        XHalfWin = (XHalfWin - (pScale.XRight - pScale.XLeft)) / 2

        pScale.XLeft -= XHalfWin
        pScale.XRight += XHalfWin

        ScaleX = ScaleY
    End Function

#End Region ' Template -             SetXScaleFromY

#Region "Template -             SetYScaleFromX"

    ''' <summary>
    ''' Mirror of SetXScaleFromY for the Y range, splitting the change evenly so the middle of the
    ''' view stays put.
    ''' </summary>
    Private Function SetYScaleFromX(ByVal NewScaleX As Single)
        Dim YHalfWin As Single

        ScaleX = NewScaleX
        YHalfWin = (ScaleH - pMargin.YLow - pMargin.YHigh) / ScaleX
        YHalfWin = (YHalfWin - (pScale.YHigh - pScale.YLow)) / 2

        pScale.YLow -= YHalfWin
        pScale.YHigh += YHalfWin

        ScaleY = ScaleX
    End Function

#End Region ' Template -             SetYScaleFromX

#End Region ' Template -         Support functions

#Region "Template -         TranPoint"

    ''' <summary>
    ''' Pixel Y grows downward while user Y grows upward, so Y is measured up from the bottom
    ''' margin. Example: ScaleH 300, bottom margin 20, YLow 0, ScaleY 2 and y 10 give 300 - 20 - 20
    ''' = 260.
    ''' </summary>
    Public Function TranPoint(ByVal x As Single, ByVal y As Single) As PointF
        Dim PTF As PointF

        PTF.X = pMargin.XLeft + ((x - pScale.XLeft) * ScaleX)
        PTF.Y = ScaleH - ((y - pScale.YLow) * ScaleY) - pMargin.YLow

        Return PTF
    End Function

    ''' <summary>
    ''' Same mapping as the coordinate overload, taking both values from one PointF.
    ''' </summary>
    Public Function TranPoint(ByVal PtF As PointF) As PointF
        Dim PP As PointF

        PP.X = pMargin.XLeft + ((PtF.X - pScale.XLeft) * ScaleX)
        PP.Y = ScaleH - ((PtF.Y - pScale.YLow) * ScaleY) - pMargin.YLow

        Return PP
    End Function

#End Region ' Template -         TranPoint

#Region "Template -         Conversions"

    ''' <summary>
    ''' Inverse of XToPixel, mapping a pixel column back to user X.
    ''' </summary>
    Public Function XToUser(ByVal x As Single) As Single
        Return pScale.XLeft + ((x - pMargin.XLeft) / ScaleX)
    End Function

    ''' <summary>
    ''' Inverse of YToPixel, found by solving p = ScaleH - (u - YLow) * ScaleY - margin for u.
    ''' </summary>
    Public Function YToUser(ByVal y As Single) As Single
        Return pScale.YLow - ((y - ScaleH + pMargin.YLow) / ScaleY)
    End Function

    Public Function XToPixel(ByVal x As Single) As Single
        Return pMargin.XLeft + ((x - pScale.XLeft) * ScaleX)
    End Function

    Public Function YToPixel(ByVal y As Single)
        Return ScaleH - ((y - pScale.YLow) * ScaleY) - pMargin.YLow
    End Function

#End Region ' Template -         Conversions

#End Region ' Template -     FUNCTIONS ***

End Class ' Template
