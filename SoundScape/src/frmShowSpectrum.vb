' Plots spectra on the picPec picture box through a GraphicsV3 drawing that SetUp builds with
' three layers: a base graph, an empty "Lines" layer and a "Text" layer holding the Rw label.
' SetSpectra turns a SpectrumSet into two SpecLine objects, adds them to "Lines", sets the label
' text and invalidates the box. The Paint handler then draws the whole drawing. The Resize handler
' rescales the template to the box and moves the label.
Imports GALVENIA.GraphicsV3
Imports SoundScape.TLFilter

Public Class frmShowSpectrum

    Private _dwg As New Drawing("Spectrum")

    ''' <summary>
    ''' Drawable line over paired x and y arrays. It keeps the caller's arrays by reference and
    ''' hands drawing and bounds to GraphicsFns.
    ''' </summary>
    Private Class SpecLine
        Implements DrawableObjectLine

        Private _info As New DrawInfoLine
        Private _visible As Boolean = True
        Private _layer As Layer
        Private _drawmode As New DrawModeClass(DrawModeType.Normal)
        Private _x() As Single
        Private _y() As Single

        Public Sub New(ByVal x() As Single, ByVal y() As Single)
            _x = x
            _y = y
        End Sub

        Sub Draw(ByVal T As Template, ByVal G As System.Drawing.Graphics) Implements DrawableObjectLine.Draw
            GraphicsFns.DrawLine(T, G, _info, _x, _y, _drawmode)
        End Sub

        Property DrawMode() As DrawModeClass Implements DrawableObjectLine.DrawMode
            Get
                Return _drawmode
            End Get
            Set(ByVal Value As DrawModeClass)
                _drawmode = Value
            End Set
        End Property

        Function DrawRange() As Bounds Implements DrawableObjectLine.DrawRange
            Return GraphicsFns.DrawRangeLine(_x, _y)
        End Function

        Property Layer() As Layer Implements DrawableObjectLine.Layer
            Get
                Return _layer
            End Get
            Set(ByVal Value As Layer)
                _layer = Value
            End Set
        End Property

        Property Visible() As Boolean Implements DrawableObjectLine.Visible
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

        Property Info() As DrawInfoLine Implements DrawableObjectLine.Info
            Get
                Return _info
            End Get
            Set(ByVal value As DrawInfoLine)
                _info = value
            End Set
        End Property
    End Class
    Private _rwTxt As DrawableObjectText

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetUp()

    End Sub

    Private Sub SetUp()
        _dwg.Template = New Template(50, 10, 30, 10)
        ' The x axis runs from 0 to 22050, the same span SetSpectra spreads the gain points over,
        ' and the y axis runs from -70 to 0.
        _dwg.Template.SetScaleX(0, 22050)
        _dwg.Template.SetScaleY(-70, 0)
        ' The template must be sized before TextLoc runs, because TextLoc converts between pixel
        ' and user units.
        _dwg.Template.SizeTemplate(picSpec.Width, picSpec.Height)

        Dim G As New GALVENIA.GraphicsV3.GraphBase
        Dim L As New GALVENIA.GraphicsV3.Layer("Base")
        L.Add(G)
        _dwg.Add(L)

        Dim L2 As New GALVENIA.GraphicsV3.Layer("Lines")
        _dwg.Add(L2)

        Dim L3 As New GALVENIA.GraphicsV3.Layer("Text")
        Dim Pt As PointF = TextLoc()


        _rwTxt = New DrawableObjectText("Rw", Pt.X, Pt.Y)
        _rwTxt.Info.Font.Style = FontStyle.Bold

        L3.Add(_rwTxt)
        _dwg.Add(L3)

    End Sub

    ''' <summary>
    ''' Converts the scale's top-right corner to pixels, shifts it 80 pixels in x and 30 in y, and
    ''' converts back to user units, so the label keeps a fixed pixel offset from the corner at any
    ''' size.
    ''' </summary>
    Private Function TextLoc() As PointF
        Dim Pt As New PointF
        With _dwg.Template
            Pt.X = .XToUser(.XToPixel(.Scale.XRight) - 80)
            Pt.Y = .YToUser(.YToPixel(.Scale.YHigh) + 30)

        End With
        Return Pt
    End Function

    Public Sub SetSpectra(ByVal Spectra As SpectrumSet)


        'setup x data, 0-22050
        Dim xVals() As Single

        'Get TL Data
        Dim x() As Single = Spectra.TLFreq
        Dim y() As Single = Spectra.LVals

        Dim tlLine As New SpecLine(x, y)
        With tlLine.Info
            .Points.Shape = New PointShape("Square")
            .Points.FillColor = Color.Red
            .Points.OutlineColor = Color.Red
            .Points.Size = 5
            .LineColor = Color.White
        End With

        Dim Gain() As Single = Spectra.Gain
        ' The gain points are spaced evenly across the x scale; for example, five values give x =
        ' i*22050/4, which is 0, 5512.5, 11025, 16537.5 and 22050.
        ReDim xVals(Gain.Length - 1)
        For i As Integer = 0 To Gain.Length - 1
            xVals(i) = i * 22050 / (Gain.Length - 1)
        Next

        Dim specline2 As New SpecLine(xVals, Gain)
        specline2.Info.LineColor = Color.Blue
        specline2.Info.LineWidth = 3

        With _dwg.Layer("Lines")
            .Add(tlLine)
            .Add(specline2)
        End With

        ' An Rw of -999 marks a missing value.
        If Spectra.Rw = -999 Then
            _rwTxt.Text = "Rw N/A"
        Else
            ' Str puts a leading space before positive numbers and Trim removes it, so 52 shows as
            ' "Rw52".
            _rwTxt.Text = "Rw" & Trim(Str(Spectra.Rw))
        End If

        ' Invalidating the box raises Paint, which redraws every layer with the new lines and
        ' text.
        picSpec.Invalidate()

    End Sub

    Private Sub picSpec_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picSpec.Paint
        _dwg.Draw(e.Graphics)

    End Sub

    Private Sub picSpec_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picSpec.Resize
        _dwg.Template.SizeTemplate(picSpec.Width, picSpec.Height)
        ' Resize can fire before SetUp has created the label, hence the Nothing check.
        If Not _rwTxt Is Nothing Then
            With TextLoc()
                _rwTxt.x = .X
                _rwTxt.y = .Y
            End With
        End If


    End Sub
End Class
