Partial Class frmEditSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFSD As System.Windows.Forms.TextBox
    Friend WithEvents txtLevelCal As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseAudio As System.Windows.Forms.Button
    Friend WithEvents cmdBrowsePartition As System.Windows.Forms.Button
    Friend WithEvents cmdBrowseFinishes As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtAudioFiles As System.Windows.Forms.TextBox
    Friend WithEvents txtPartitionTypes As System.Windows.Forms.TextBox
    Friend WithEvents txtWallFinishes As System.Windows.Forms.TextBox
    Friend WithEvents cmdDefAudio As System.Windows.Forms.Button
    Friend WithEvents cmdDefPartition As System.Windows.Forms.Button
    Friend WithEvents cmdDefFinishes As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFSD = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtAudioFiles = New System.Windows.Forms.TextBox()
        Me.cmdBrowseAudio = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtLevelCal = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtPartitionTypes = New System.Windows.Forms.TextBox()
        Me.txtWallFinishes = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdBrowsePartition = New System.Windows.Forms.Button()
        Me.cmdBrowseFinishes = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdDefAudio = New System.Windows.Forms.Button()
        Me.cmdDefPartition = New System.Windows.Forms.Button()
        Me.cmdDefFinishes = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Maximum Peak Sound Level Before Distortion:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtFSD
        '
        Me.txtFSD.Location = New System.Drawing.Point(264, 24)
        Me.txtFSD.Name = "txtFSD"
        Me.txtFSD.Size = New System.Drawing.Size(40, 20)
        Me.txtFSD.TabIndex = 1
        Me.txtFSD.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(312, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "dB Linear"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Library Files:"
        '
        'txtAudioFiles
        '
        Me.txtAudioFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAudioFiles.Location = New System.Drawing.Point(16, 152)
        Me.txtAudioFiles.Name = "txtAudioFiles"
        Me.txtAudioFiles.Size = New System.Drawing.Size(344, 20)
        Me.txtAudioFiles.TabIndex = 4
        Me.txtAudioFiles.Text = ""
        '
        'cmdBrowseAudio
        '
        Me.cmdBrowseAudio.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdBrowseAudio.Location = New System.Drawing.Point(112, 128)
        Me.cmdBrowseAudio.Name = "cmdBrowseAudio"
        Me.cmdBrowseAudio.Size = New System.Drawing.Size(72, 20)
        Me.cmdBrowseAudio.TabIndex = 5
        Me.cmdBrowseAudio.Text = "Browse . . ."
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(144, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "SPL for Calibration:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLevelCal
        '
        Me.txtLevelCal.Location = New System.Drawing.Point(264, 56)
        Me.txtLevelCal.Name = "txtLevelCal"
        Me.txtLevelCal.Size = New System.Drawing.Size(40, 20)
        Me.txtLevelCal.TabIndex = 7
        Me.txtLevelCal.Text = ""
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(312, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "dBA"
        '
        'txtPartitionTypes
        '
        Me.txtPartitionTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartitionTypes.Location = New System.Drawing.Point(16, 216)
        Me.txtPartitionTypes.Name = "txtPartitionTypes"
        Me.txtPartitionTypes.Size = New System.Drawing.Size(344, 20)
        Me.txtPartitionTypes.TabIndex = 9
        Me.txtPartitionTypes.Text = ""
        '
        'txtWallFinishes
        '
        Me.txtWallFinishes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWallFinishes.Location = New System.Drawing.Point(16, 280)
        Me.txtWallFinishes.Name = "txtWallFinishes"
        Me.txtWallFinishes.Size = New System.Drawing.Size(344, 20)
        Me.txtWallFinishes.TabIndex = 10
        Me.txtWallFinishes.Text = ""
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(24, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Audio Files:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 192)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Partition Types:"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 256)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Wall Finishes:"
        '
        'cmdBrowsePartition
        '
        Me.cmdBrowsePartition.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdBrowsePartition.Location = New System.Drawing.Point(112, 192)
        Me.cmdBrowsePartition.Name = "cmdBrowsePartition"
        Me.cmdBrowsePartition.Size = New System.Drawing.Size(72, 20)
        Me.cmdBrowsePartition.TabIndex = 14
        Me.cmdBrowsePartition.Text = "Browse . . ."
        '
        'cmdBrowseFinishes
        '
        Me.cmdBrowseFinishes.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdBrowseFinishes.Location = New System.Drawing.Point(112, 256)
        Me.cmdBrowseFinishes.Name = "cmdBrowseFinishes"
        Me.cmdBrowseFinishes.Size = New System.Drawing.Size(72, 20)
        Me.cmdBrowseFinishes.TabIndex = 15
        Me.cmdBrowseFinishes.Text = "Browse . . ."
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(88, 320)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 24)
        Me.cmdOK.TabIndex = 16
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(224, 320)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdDefAudio
        '
        Me.cmdDefAudio.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdDefAudio.Location = New System.Drawing.Point(208, 128)
        Me.cmdDefAudio.Name = "cmdDefAudio"
        Me.cmdDefAudio.Size = New System.Drawing.Size(72, 20)
        Me.cmdDefAudio.TabIndex = 18
        Me.cmdDefAudio.Text = "Default"
        '
        'cmdDefPartition
        '
        Me.cmdDefPartition.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdDefPartition.Location = New System.Drawing.Point(208, 192)
        Me.cmdDefPartition.Name = "cmdDefPartition"
        Me.cmdDefPartition.Size = New System.Drawing.Size(72, 20)
        Me.cmdDefPartition.TabIndex = 19
        Me.cmdDefPartition.Text = "Default"
        '
        'cmdDefFinishes
        '
        Me.cmdDefFinishes.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdDefFinishes.Location = New System.Drawing.Point(208, 256)
        Me.cmdDefFinishes.Name = "cmdDefFinishes"
        Me.cmdDefFinishes.Size = New System.Drawing.Size(72, 20)
        Me.cmdDefFinishes.TabIndex = 20
        Me.cmdDefFinishes.Text = "Default"
        '
        'frmEditSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(376, 366)
        Me.Controls.Add(Me.cmdDefFinishes)
        Me.Controls.Add(Me.cmdDefPartition)
        Me.Controls.Add(Me.cmdDefAudio)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdBrowseFinishes)
        Me.Controls.Add(Me.cmdBrowsePartition)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtWallFinishes)
        Me.Controls.Add(Me.txtPartitionTypes)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtLevelCal)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdBrowseAudio)
        Me.Controls.Add(Me.txtAudioFiles)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFSD)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmEditSettings"
        Me.Text = "Edit Settings"
        Me.ResumeLayout(False)

    End Sub

End Class
