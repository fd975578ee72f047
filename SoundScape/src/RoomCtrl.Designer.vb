Partial Class RoomCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RoomCtrl))
        Me.specRT = New GALVENIA.Spectrum.SpecControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblRoom = New System.Windows.Forms.Label
        Me.gpDimensions = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbAccuracy = New System.Windows.Forms.ComboBox
        Me.lblAccuracy = New System.Windows.Forms.Label
        Me.lblLevel = New System.Windows.Forms.Label
        Me.cmdCalcReverb = New System.Windows.Forms.Button
        Me.gpDimensions.SuspendLayout()
        Me.SuspendLayout()
        '
        'specRT
        '
        Me.specRT.DecimalPts = 1
        Me.specRT.Location = New System.Drawing.Point(8, 64)
        Me.specRT.Name = "specRT"
        Me.specRT.Size = New System.Drawing.Size(400, 160)
        Me.specRT.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Reverberation Time, seconds:"
        '
        'lblRoom
        '
        Me.lblRoom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRoom.Location = New System.Drawing.Point(112, 8)
        Me.lblRoom.Name = "lblRoom"
        Me.lblRoom.Size = New System.Drawing.Size(192, 24)
        Me.lblRoom.TabIndex = 2
        Me.lblRoom.Text = "ROOM"
        Me.lblRoom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gpDimensions
        '
        Me.gpDimensions.Controls.Add(Me.Label8)
        Me.gpDimensions.Controls.Add(Me.Label7)
        Me.gpDimensions.Controls.Add(Me.Label6)
        Me.gpDimensions.Controls.Add(Me.txtHeight)
        Me.gpDimensions.Controls.Add(Me.txtWidth)
        Me.gpDimensions.Controls.Add(Me.txtLength)
        Me.gpDimensions.Controls.Add(Me.Label5)
        Me.gpDimensions.Controls.Add(Me.Label4)
        Me.gpDimensions.Controls.Add(Me.Label3)
        Me.gpDimensions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpDimensions.Location = New System.Drawing.Point(16, 240)
        Me.gpDimensions.Name = "gpDimensions"
        Me.gpDimensions.Size = New System.Drawing.Size(208, 96)
        Me.gpDimensions.TabIndex = 3
        Me.gpDimensions.TabStop = False
        Me.gpDimensions.Text = "Room Dimensions:"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(88, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "m"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(184, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(16, 16)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "m"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(88, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 16)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "m"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtHeight
        '
        Me.txtHeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHeight.Location = New System.Drawing.Point(48, 64)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(40, 20)
        Me.txtHeight.TabIndex = 5
        Me.txtHeight.Text = ""
        Me.txtHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtWidth
        '
        Me.txtWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtWidth.Location = New System.Drawing.Point(144, 32)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(40, 20)
        Me.txtWidth.TabIndex = 4
        Me.txtWidth.Text = ""
        Me.txtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtLength
        '
        Me.txtLength.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLength.Location = New System.Drawing.Point(48, 32)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(40, 20)
        Me.txtLength.TabIndex = 3
        Me.txtLength.Text = ""
        Me.txtLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Height:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(104, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Width:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Length:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbAccuracy
        '
        Me.cmbAccuracy.Location = New System.Drawing.Point(296, 248)
        Me.cmbAccuracy.Name = "cmbAccuracy"
        Me.cmbAccuracy.Size = New System.Drawing.Size(48, 21)
        Me.cmbAccuracy.TabIndex = 4
        '
        'lblAccuracy
        '
        Me.lblAccuracy.Location = New System.Drawing.Point(240, 248)
        Me.lblAccuracy.Name = "lblAccuracy"
        Me.lblAccuracy.Size = New System.Drawing.Size(64, 32)
        Me.lblAccuracy.TabIndex = 5
        Me.lblAccuracy.Text = "Simulation Accuracy:"
        '
        'lblLevel
        '
        Me.lblLevel.Location = New System.Drawing.Point(312, 32)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(88, 16)
        Me.lblLevel.TabIndex = 6
        Me.lblLevel.Text = "lblLevel"
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdCalcReverb
        '
        Me.cmdCalcReverb.Location = New System.Drawing.Point(240, 296)
        Me.cmdCalcReverb.Name = "cmdCalcReverb"
        Me.cmdCalcReverb.Size = New System.Drawing.Size(104, 32)
        Me.cmdCalcReverb.TabIndex = 7
        Me.cmdCalcReverb.Text = "Calculate Reverb. Time"
        '
        'RoomCtrl
        '
        Me.Controls.Add(Me.cmdCalcReverb)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.cmbAccuracy)
        Me.Controls.Add(Me.gpDimensions)
        Me.Controls.Add(Me.lblRoom)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.specRT)
        Me.Controls.Add(Me.lblAccuracy)
        Me.Name = "RoomCtrl"
        Me.Size = New System.Drawing.Size(416, 360)
        Me.gpDimensions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblRoom As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbAccuracy As System.Windows.Forms.ComboBox
    Friend WithEvents specRT As GALVENIA.Spectrum.SpecControl
    Friend WithEvents gpDimensions As System.Windows.Forms.GroupBox
    Friend WithEvents lblAccuracy As System.Windows.Forms.Label
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents cmdCalcReverb As System.Windows.Forms.Button
End Class
