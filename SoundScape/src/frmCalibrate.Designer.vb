Partial Class frmCalibrate
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdCalOn As System.Windows.Forms.Button
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents gpA As System.Windows.Forms.GroupBox
    Friend WithEvents radMeasure As System.Windows.Forms.RadioButton
    Friend WithEvents radListen As System.Windows.Forms.RadioButton
    Friend WithEvents cmdNext1 As System.Windows.Forms.Button
    Friend WithEvents labMeasure As System.Windows.Forms.Label
    Friend WithEvents labListen As System.Windows.Forms.Label
    Friend WithEvents gpB As System.Windows.Forms.GroupBox
    Friend WithEvents lblGp2 As System.Windows.Forms.Label
    Friend WithEvents lblGp1 As System.Windows.Forms.Label
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCalOn = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.gpA = New System.Windows.Forms.GroupBox()
        Me.lblGp1 = New System.Windows.Forms.Label()
        Me.labListen = New System.Windows.Forms.Label()
        Me.labMeasure = New System.Windows.Forms.Label()
        Me.cmdNext1 = New System.Windows.Forms.Button()
        Me.radListen = New System.Windows.Forms.RadioButton()
        Me.radMeasure = New System.Windows.Forms.RadioButton()
        Me.gpB = New System.Windows.Forms.GroupBox()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.lblGp2 = New System.Windows.Forms.Label()
        Me.gpA.SuspendLayout()
        Me.gpB.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCalOn
        '
        Me.cmdCalOn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCalOn.Location = New System.Drawing.Point(24, 524)
        Me.cmdCalOn.Name = "cmdCalOn"
        Me.cmdCalOn.Size = New System.Drawing.Size(104, 24)
        Me.cmdCalOn.TabIndex = 0
        Me.cmdCalOn.Text = "Calibration On"
        Me.cmdCalOn.Visible = False
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Location = New System.Drawing.Point(400, 524)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(80, 24)
        Me.cmdExit.TabIndex = 2
        Me.cmdExit.Text = "Exit"
        '
        'gpA
        '
        Me.gpA.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpA.Controls.Add(Me.lblGp1)
        Me.gpA.Controls.Add(Me.labListen)
        Me.gpA.Controls.Add(Me.labMeasure)
        Me.gpA.Controls.Add(Me.cmdNext1)
        Me.gpA.Controls.Add(Me.radListen)
        Me.gpA.Controls.Add(Me.radMeasure)
        Me.gpA.Location = New System.Drawing.Point(8, 0)
        Me.gpA.Name = "gpA"
        Me.gpA.Size = New System.Drawing.Size(488, 272)
        Me.gpA.TabIndex = 4
        Me.gpA.TabStop = False
        '
        'lblGp1
        '
        Me.lblGp1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGp1.Location = New System.Drawing.Point(16, 16)
        Me.lblGp1.Name = "lblGp1"
        Me.lblGp1.Size = New System.Drawing.Size(464, 104)
        Me.lblGp1.TabIndex = 6
        '
        'labListen
        '
        Me.labListen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labListen.Location = New System.Drawing.Point(40, 184)
        Me.labListen.Name = "labListen"
        Me.labListen.Size = New System.Drawing.Size(440, 40)
        Me.labListen.TabIndex = 5
        Me.labListen.Text = "I will estimate the calibration level by whether I can understand speech at 2m"
        '
        'labMeasure
        '
        Me.labMeasure.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labMeasure.Location = New System.Drawing.Point(40, 136)
        Me.labMeasure.Name = "labMeasure"
        Me.labMeasure.Size = New System.Drawing.Size(440, 40)
        Me.labMeasure.TabIndex = 4
        Me.labMeasure.Text = "I have a sound level meter and can measure the sound level produced by the calibr" & _
            "ation signal"
        '
        'cmdNext1
        '
        Me.cmdNext1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNext1.Location = New System.Drawing.Point(392, 232)
        Me.cmdNext1.Name = "cmdNext1"
        Me.cmdNext1.Size = New System.Drawing.Size(64, 24)
        Me.cmdNext1.TabIndex = 2
        Me.cmdNext1.Text = "Next"
        '
        'radListen
        '
        Me.radListen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radListen.Checked = True
        Me.radListen.Location = New System.Drawing.Point(16, 184)
        Me.radListen.Name = "radListen"
        Me.radListen.Size = New System.Drawing.Size(16, 16)
        Me.radListen.TabIndex = 1
        Me.radListen.TabStop = True
        '
        'radMeasure
        '
        Me.radMeasure.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.radMeasure.Location = New System.Drawing.Point(16, 132)
        Me.radMeasure.Name = "radMeasure"
        Me.radMeasure.Size = New System.Drawing.Size(16, 24)
        Me.radMeasure.TabIndex = 0
        '
        'gpB
        '
        Me.gpB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gpB.Controls.Add(Me.cmdBack)
        Me.gpB.Controls.Add(Me.lblGp2)
        Me.gpB.Location = New System.Drawing.Point(8, 280)
        Me.gpB.Name = "gpB"
        Me.gpB.Size = New System.Drawing.Size(488, 238)
        Me.gpB.TabIndex = 5
        Me.gpB.TabStop = False
        Me.gpB.Visible = False
        '
        'cmdBack
        '
        Me.cmdBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBack.Location = New System.Drawing.Point(392, 198)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.Size = New System.Drawing.Size(64, 24)
        Me.cmdBack.TabIndex = 8
        Me.cmdBack.Text = "Back"
        '
        'lblGp2
        '
        Me.lblGp2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGp2.Location = New System.Drawing.Point(6, 16)
        Me.lblGp2.Name = "lblGp2"
        Me.lblGp2.Size = New System.Drawing.Size(464, 167)
        Me.lblGp2.TabIndex = 0
        '
        'frmCalibrate
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 562)
        Me.Controls.Add(Me.gpA)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdCalOn)
        Me.Controls.Add(Me.gpB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmCalibrate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calibration of Sound Levels"
        Me.gpA.ResumeLayout(False)
        Me.gpB.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
