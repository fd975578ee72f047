''' <summary>
''' DrawModeType enumerator defines the possible drawing modes
''' that the DrawableObject can hold in the current moment. It
''' is always possible to override it externally (for any specific
''' goal, not necesarilly important in general sense), but the basic
''' principle helps the control to differentiate objects within each
''' other.
''' </summary>
Public Enum DrawModeType
    Normal
    Highlighted
    Selected
    PartSeleted
End Enum

''' <summary>
''' DrawableObject interface.
''' </summary>
Public Interface DrawableObject

    ''' <summary>
    ''' Template.SetAutoScale only reads the range of objects for which this is True.
    ''' </summary>
    Property Visible() As Boolean

    ''' <summary>
    ''' Holds the current DrawModeType state. Other code can override it to tell objects apart.
    ''' </summary>
    Property DrawMode() As DrawModeClass

    Property Layer() As Layer

    ''' <summary>
    ''' The Template is passed so an implementation can map its own coordinates to pixels with
    ''' TranPoint or XToPixel and YToPixel.
    ''' </summary>
    Sub Draw(ByVal T As Template, ByVal G As Graphics)
    ''' <summary>
    ''' Template.SetAutoScale skips an object that returns Nothing and takes the returned bounds
    ''' as the new scale.
    ''' </summary>
    Function DrawRange() As Bounds

End Interface ' DrawableObject

Public Interface DrawableObjectSelectable

    Inherits DrawableObject

    ''' <summary>
    ''' X and Y are Double, while Template works in Single.
    ''' </summary>
    Function Distance(ByVal X As Double, ByVal Y As Double) As Double

End Interface ' DrawableObjectSelectable

Public Interface DrawableObjectPoint

    Inherits DrawableObject

    Property Info() As DrawInfoPoint

End Interface ' DrawableObjectPoint

' *********************************************************************************************
' *********************************************************************************************

Public Interface DrawableObjectLine

    Inherits DrawableObject

    Property Info() As DrawInfoLine

End Interface ' DrawableObjectLine


' *********************************************************************************************
' *********************************************************************************************

Public Interface DrawableObjectArea

    Inherits DrawableObject

    Property Info() As DrawInfoArea

End Interface ' DrawableObjectArea
