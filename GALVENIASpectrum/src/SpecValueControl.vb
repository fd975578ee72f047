''' <summary>
''' Shows one SpecValue in a text box and lets the user edit it. Redraw maps the status to text and
''' colour, and locks Error and NotCalculated values against editing. Entering the box shows the
''' edit colour. Leaving it parses the text into a new value, calls the registered delegate only if
''' status or level changed, and then redraws. The Frequency passed at construction is only stored
''' for the owner to read back.
''' </summary>
Public Class SpecValueControl
    Private _val As SpecValue
    Private _decimals As Integer = 1
    Private _fmt As String = "#.0"
    Private _locked As Boolean = False
    Private _freq As Single

    Private _colNormal As Color = Color.Black
    Private _colErr As Color = Color.Red
    Private _colEdit As Color = Color.Magenta

    Private _valueChangedDelegate As ValueChanged

    Public Delegate Sub ValueChanged(ByVal Sender As SpecValueControl)

    Public Sub New(ByVal Frequency As Single)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _freq = Frequency
        SetUp()

    End Sub

    ''' <summary>
    ''' Makes the text box cover the whole control and stretch with it when the control is resized.
    ''' </summary>
    Private Sub SetUp()
        txtValue.Left = Left
        txtValue.Width = Width
        txtValue.Top = Top
        txtValue.Height = Height
        txtValue.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        txtValue.TextAlign = HorizontalAlignment.Center
    End Sub

    Public WriteOnly Property ValueChangedDelegate() As ValueChanged
        Set(ByVal Value As ValueChanged)
            _valueChangedDelegate = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the format string: 0 gives "0", so a zero level still shows, and 2 gives "#.00". It then calls Redraw, which reads
    ''' the current Value, so Value must be set first.
    ''' </summary>
    Public Property DecimalPts() As Integer
        Get
            Return _decimals
        End Get
        Set(ByVal Value As Integer)
            _decimals = Value
            _fmt = "#"
            If _decimals > 0 Then _fmt = _fmt & ".0" Else _fmt = "0"
            For c As Integer = 2 To _decimals
                _fmt = _fmt & "0"
            Next
            Redraw()
        End Set
    End Property

    ''' <summary>
    ''' Redraw also sets this from the value's status, so each redraw replaces a lock set by the
    ''' caller.
    ''' </summary>
    Public Property Locked() As Boolean
        Get
            Return _locked
        End Get
        Set(ByVal Val As Boolean)
            _locked = Val
            txtValue.ReadOnly = _locked
        End Set
    End Property

    Public ReadOnly Property Frequency() As Single
        Get
            Return _freq
        End Get
    End Property

    Public Property Value() As SpecValue
        Get
            Return _val
        End Get
        Set(ByVal Val As SpecValue)
            _val = Val
            Redraw()
        End Set
    End Property

    Private Sub Redraw()
        ' Error and NotCalculated also lock the box, so Enter and Leave ignore it until an OK or
        ' Missing value arrives.
        Select Case _val.Status
            Case SpecStatus.Status_Error
                txtValue.ForeColor = _colErr
                txtValue.Text = "#ERR"
                Locked = True
            Case SpecStatus.Status_NotCalculated
                txtValue.ForeColor = _colErr
                txtValue.Text = "#N/A"
                Locked = True
            Case SpecStatus.Status_Missing
                txtValue.ForeColor = _colNormal
                txtValue.Text = ""
                Locked = False
            Case SpecStatus.Status_OK
                txtValue.ForeColor = _colNormal
                txtValue.Text = Format(_val.Level, _fmt)
                Locked = False
        End Select
    End Sub

    Private Sub txtValue_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.Enter
        If _locked Then Exit Sub
        txtValue.ForeColor = _colEdit
        txtValue.Refresh()
    End Sub

    Private Sub txtValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.Leave
        If _locked Then Exit Sub
        Dim nv As New SpecValue()
        ' Empty or non-numeric text leaves the new value Missing with level -999, so clearing the
        ' box turns the band Missing.
        If IsNumeric(txtValue.Text) Then
            nv.Status = SpecStatus.Status_OK
            nv.Level = CSng(txtValue.Text)
        End If
        ' The delegate fires only on a real change of status or level, so retyping the same number
        ' reports nothing.
        If nv.Status <> _val.Status Or nv.Level <> _val.Level Then
            _val = nv
            If Not (_valueChangedDelegate Is Nothing) Then _valueChangedDelegate.Invoke(Me)
        End If
        Redraw()
    End Sub
End Class
