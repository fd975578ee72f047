''' <summary>
''' Progress window for long operations. Callers set MinValue and MaxValue, then push Value. Time to
''' go is a straight-line projection of the elapsed time.
''' </summary>
Public Class ProgressForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ShowInTaskbar = False

        'Set the timer
        Timer1.Enabled = False
        ' The timer stays off until timing starts or GenerateRequests is set. Each tick then
        ' raises RequestValue.
        Timer1.Interval = 1000

        'Set default progress bar range 0 to 1
        With ProgressBar1
            .Minimum = 0
            ' The default range of 0 to 1 lets Value be set as a fraction when no bounds are
            ' given.
            .Maximum = 1
            .Value = 0
        End With
    End Sub

#Region " Generic methods "
    'Heading - The text heading at the top
    Public Property Heading() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            Text = Value
            Refresh()
        End Set
    End Property
    'Operation - A string containing information on the current operation
    Private pOperation As String = ""
    Public Property Operation() As String
        Get
            Return pOperation
        End Get
        Set(ByVal Value As String)
            pOperation = Value
            lblOperation.Text = pOperation
            Refresh()
        End Set
    End Property
    'MinValue & MaxValue - Extreme values for the progress indicator
    Private pMaxValue As Single = 1
    Private pMinValue As Single = 0
    Public Property MinValue() As Single
        Get
            Return pMinValue
        End Get
        Set(ByVal Value As Single)
            pMinValue = Value
            ' ProgressBar bounds are whole numbers, so fractional bounds are rounded for the bar.
            ' The Single bounds are still used for the time-to-go fraction.
            ProgressBar1.Minimum = Value
            Refresh()
        End Set
    End Property
    Public Property MaxValue() As Single
        Get
            Return pMaxValue
        End Get
        Set(ByVal Value As Single)
            pMaxValue = Value
            ProgressBar1.Maximum = Value
            Refresh()
        End Set
    End Property
    'Value - The value for the progress indicator to display
    Private pValue As Single = 0
    Private pTimeStart As Date
    Private pTimeStarted As Boolean = False
    Public Property Value() As Single
        Get
            Return pValue
        End Get
        Set(ByVal Value As Single)
            pValue = Value
            'Also compute time-left factors
            If pValue < ProgressBar1.Minimum Then pValue = ProgressBar1.Minimum
            If pValue > ProgressBar1.Maximum Then pValue = ProgressBar1.Maximum
            ProgressBar1.Value = pValue
            ' The first Value set starts the clock if StartTiming was not called first.
            If Not pTimeStarted Then
                pTimeStarted = True
                pTimeStart = Now
                If pGenerateRequests Then Timer1.Enabled = True
            End If
            Dim TimeElapsed As Long = DateDiff(DateInterval.Second, pTimeStart, Now)
            lblTimeElapsed.Text = "Time elapsed: " & FormatSecs(TimeElapsed)
            ' Worked example: 30 s elapsed with P = 0.25 gives 30 * 0.75 / 0.25 = 90 s to go.
            Dim P As Single = (pValue - pMinValue) / (pMaxValue - pMinValue)
            ' The estimate stays blank until more than 5% is done, where a short elapsed time
            ' would give a wild projection.
            If P > 0.05 Then
                lblTimeToGo.Text = "Time to go: " & FormatSecs(Int(TimeElapsed * (1 - P) / P))
            Else
                lblTimeToGo.Text = "Time to go: "
            End If
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Formats as h:mm:ss with unpadded hours, e.g. 3725 s gives "1:02:05".
    ''' </summary>
    Private Function FormatSecs(ByVal D As Long) As String
        Dim nh As Long = Int(D / 3600)
        Dim nm As Long = Int((D - 3600 * nh) / 60)
        Dim ns As Long = D - 3600 * nh - 60 * nm
        Return Trim(Str(nh)) & ":" & Format(nm, "00") & ":" & Format(ns, "00")
    End Function

    ''' <summary>
    ''' Restarts the clock, so elapsed time counts from here rather than from the first Value set.
    ''' </summary>
    Public Sub StartTiming()
        pTimeStart = Now
        pTimeStarted = True
        If pGenerateRequests Then Timer1.Enabled = True
    End Sub
    Private pGenerateRequests As Boolean = False
    Private pRequestInterval As Long = 1000
    'GenerateRequests - Property to control RequestValue event generation
    Public Property GenerateRequests() As Boolean
        Get
            Return pGenerateRequests
        End Get
        Set(ByVal Value As Boolean)
            pGenerateRequests = Value
            ' Ticks start at once, even before any Value has been set.
            If pGenerateRequests Then
                Timer1.Enabled = True
            Else
                Timer1.Enabled = False
            End If
        End Set
    End Property

    '(2 below) RequestInterval - Property to control interval between RequestValue events
    Public Property RequestInterval() As Long
        Get
            ' Timer.Interval is an Integer number of milliseconds, so the Long is narrowed on the
            ' way in.
            Return Timer1.Interval
        End Get
        Set(ByVal Value As Long)
            Timer1.Interval = Value
        End Set
    End Property

    '(3 below) Cancelled - If true, indicates the user pressed the Cancel button
    'This property is only active after a Cancelled event is raised
    Private pCancelled As Boolean
    Public Event Cancelled()
    'cmdCancel button
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        pCancelled = True
        RaiseEvent Cancelled()
    End Sub

    '(4 below) RequestValue - Event generated whenever a value is required.  
    'If GenerateRequests event is false, or RequestInterval value is large
    '(longer than typical operation time) then ignore these events and just check
    'for them (via Application.DoEvents) at some regular point.  This signature
    'of RequestValue may need to be added to by scheduled time to go.
    Public Event RequestValue()
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        RaiseEvent RequestValue()
    End Sub

#End Region
End Class
