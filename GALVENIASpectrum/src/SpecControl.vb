''' <summary>
''' Shows a label and an editable box per band, keeps a single-step undo copy of the spectrum, and
''' reports edits through SpectrumChangedDelegate.
''' </summary>
Public Class SpecControl
    'stores the spectrum values locally in this workspace.  shows relative radio buttons to change or not change values.  

    'pointers to remember attribute values
    Private _s As CPBSpectrum
    Private _sUndo As CPBSpectrum
    Private _locked As Boolean

    'these values will store the display of the individual controls
    Private _boxWdth As Single = 48
    Private _boxHt As Single = 20
    Private _boxSep As Single = 8
    Private _labHt As Single = 20

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetUp()
    End Sub

    ''' <summary>
    ''' A default third-octave spectrum from 100 Hz to 10 kHz is built so the control has boxes
    ''' before Spectrum is set.
    ''' </summary>
    Private Sub SetUp()
        'calculates all boxes dimension.
        _s = New CPBSpectrum(SpecBandwidth.ThirdOct, 100, 10000)
        'reset the lengths of these controls based on frequencies etc
        SetBoxes()
    End Sub

    Private Sub SetBoxes()
        'creates the result boxes for the current spectrum.  if first time loaded, then control will be resized
        'determine the number of bands to put.

        Dim s() As String = _s.txtFrequencies
        Dim f() As Single = _s.Frequencies

        'set up the collections of boxes
        Dim n As Integer = f.Length
        Dim lab(n - 1) As Windows.Forms.Label
        Dim sp(n - 1) As SpecValueControl

        'delete all controls present in the control, with the labels' own fonts
        Do While Me.Controls.Count > 0
            If TypeOf Me.Controls(0) Is Windows.Forms.Label Then Me.Controls(0).Font.Dispose()
            Me.Controls(0).Dispose()
        Loop
        Me.Controls.Clear()

        'set up the new boxes
        Dim i As Integer
        ' Each label is added straight before its box, so box i sits at Controls index 2i+1.
        ' ResetBoxes relies on this order, so nothing else may be added to Controls.
        For i = 0 To n - 1
            lab(i) = New System.Windows.Forms.Label
            lab(i).Font = New Font("Arial", 7)
            lab(i).ForeColor = Color.Blue
            lab(i).Text = s(i)
            lab(i).TextAlign = ContentAlignment.MiddleCenter
            sp(i) = New SpecValueControl(f(i))      'sets the caption as well
            ' Editing a box calls ValueChanged, which updates _s and the undo copy.
            sp(i).ValueChangedDelegate = AddressOf ValueChanged
            sp(i).Value = _s.Levels(i).Clone
            sp(i).DecimalPts = _decimals
            sp(i).Locked = _locked
            lab(i).Width = _boxWdth
            lab(i).Height = _labHt
            sp(i).Width = _boxWdth
            sp(i).Height = _boxHt
            Me.Controls.Add(lab(i))
            Me.Controls.Add(sp(i))
        Next i

        'set the individual box dimensions based on the thirdoct/octave separation
        'adjust the control boundaries so that they encapsulate the bounds of the boxes.  a control can be resized, so thats not too hard

        Select Case _s.Bandwidth
            Case SpecBandwidth.Octave
                ' Octave bands form one row. With the default sizes, 10 bands give a height of 56
                ' and a width of 10*56+8 = 568.
                Me.Height = _boxHt + _labHt + 2 * _boxSep
                Me.Width = n * (_boxWdth + _boxSep) + _boxSep

                Dim x As Single = _boxSep
                Dim y As Single = _boxSep
                For i = 0 To n - 1
                    lab(i).Left = x
                    lab(i).Top = y
                    sp(i).Left = x
                    sp(i).Top = y + _labHt
                    x += _boxWdth + _boxSep
                Next i
            Case SpecBandwidth.ThirdOct
                'for a third octave, split into columns of three bands each
                Dim nCol As Integer = -Int(-n / 3)                      'number of columns in the third octave bands
                ' With the default sizes this is 3*(20+20)+4*8 = 152.
                Me.Height = 3 * (_boxHt + _labHt) + 4 * _boxSep     'regardless how many bands, always 3 sets of bands per column
                Me.Width = nCol * (_boxWdth + _boxSep) + _boxSep

                Dim x As Single = _boxSep                               'start x and y here
                Dim y As Single
                Dim j As Integer    'variable to jump to next column after 3 bands
                Dim k As Integer    'variable index counting up to nCol
                ' The pass with k = nCol places nothing, since every i there is at least n.
                For k = 0 To nCol
                    y = _boxSep
                    For j = 0 To 2
                        i = k * 3 + j       'array element in array i
                        'fill in values for i
                        If i < n Then
                            lab(i).Left = x
                            lab(i).Top = y
                            sp(i).Left = x
                            sp(i).Top = y + _labHt
                            y += _labHt + _boxHt + _boxSep
                        End If
                    Next j
                    x += _boxWdth + _boxSep        'jump to next column to fill
                Next k
        End Select
    End Sub

    ''' <summary>
    ''' Only writes values into the existing boxes, so the spectrum must have the band count
    ''' SetBoxes last built for.
    ''' </summary>
    Private Sub ResetBoxes()
        'distributes the values of the power spectrum into the controls.  does not reset box lengths etc. just values
        Dim s() As SpecValue = _s.Levels

        'set up the appropriate values
        Dim n As Integer = s.Length - 1
        Dim i As Integer
        Dim t As SpecValueControl
        For i = 0 To n
            t = DirectCast(Me.Controls.Item(2 * i + 1), SpecValueControl)   'the first is the label, so counting starts at 1
            t.Value = s(i)
        Next i
    End Sub

#Region "events"
    Public WriteOnly Property SpectrumChangedDelegate() As SpectrumChanged
        Set(ByVal Value As SpectrumChanged)
            _spectrumChangedDelegate = Value
        End Set
    End Property

    Private _spectrumChangedDelegate As SpectrumChanged

    Public Sub ValueChanged(ByVal Sender As SpecValueControl)
        ' The undo copy is taken before the edit, so UndoChange returns to the state just before
        ' it. Only one step is kept.
        _sUndo = _s.Clone
        _s.SetLevel(Sender.Value.Clone, Sender.Frequency)
        ' The listener is told only after _s holds the new level.
        If _spectrumChangedDelegate IsNot Nothing Then _spectrumChangedDelegate(Me)
    End Sub
#End Region

#Region "Properties"
    Public Property Spectrum() As CPBSpectrum
        Get
            Return _s
        End Get
        Set(ByVal Value As CPBSpectrum)
            'set the spectrum to Value; set the undo value to the original value
            _sUndo = _s.Clone
            _s = Value.Clone
            SetBoxes()
        End Set
    End Property

    Public Property Locked() As Boolean
        Get
            Return _locked
        End Get
        Set(ByVal Value As Boolean)
            ' Boxes are rebuilt only on a real change, since SetBoxes recreates every control.
            If Value <> _locked Then
                _locked = Value
                SetBoxes()
            End If
        End Set
    End Property

    Public Property DecimalPts() As Integer
        Get
            Return _decimals
        End Get
        Set(ByVal Value As Integer)
            _decimals = Value
            ' Always rebuilds every box, even when the value is unchanged.
            SetBoxes()
        End Set
    End Property

    ''' <summary>
    ''' Swaps the current and undo spectra, so a second call redoes the change. Does nothing before
    ''' the first edit or set.
    ''' </summary>
    Public Sub UndoChange()
        'simple undo redo mechanism
        If _sUndo Is Nothing Then Exit Sub
        Dim s As CPBSpectrum = _s.Clone
        _s = _sUndo.Clone
        _sUndo = s
        ' The boxes are rebuilt when the restored spectrum has other bands than those shown.
        If _s.Bandwidth = s.Bandwidth And _s.NBands = s.NBands AndAlso _s.Frequencies(0) = s.Frequencies(0) Then
            ResetBoxes()
        Else
            SetBoxes()
        End If
    End Sub

#End Region

    Private _decimals As Integer = 1

    Public Delegate Sub SpectrumChanged(ByVal Sender As SpecControl)
End Class
