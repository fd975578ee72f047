Partial Class SoundSourceCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        If disposing Then _penRect.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Pic As System.Windows.Forms.PictureBox
    Friend WithEvents lblDisplayName As System.Windows.Forms.Label
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents lvlMeter As LevelMeterCtrl
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SoundSourceCtrl))
        Me.Pic = New System.Windows.Forms.PictureBox
        Me.lblDisplayName = New System.Windows.Forms.Label
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.lblLevel = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lvlMeter = New SoundScape.LevelMeterCtrl
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pic
        '
        Me.Pic.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pic.Location = New System.Drawing.Point(219, 4)
        Me.Pic.Name = "Pic"
        Me.Pic.Size = New System.Drawing.Size(33, 34)
        Me.Pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.Pic.TabIndex = 1
        Me.Pic.TabStop = False
        '
        'lblDisplayName
        '
        Me.lblDisplayName.AllowDrop = True
        Me.lblDisplayName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayName.Location = New System.Drawing.Point(4, 4)
        Me.lblDisplayName.Name = "lblDisplayName"
        Me.lblDisplayName.Size = New System.Drawing.Size(52, 34)
        Me.lblDisplayName.TabIndex = 2
        Me.lblDisplayName.Text = "lblDisplayName"
        Me.lblDisplayName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "")
        Me.ImageList.Images.SetKeyName(1, "")
        Me.ImageList.Images.SetKeyName(2, "")
        '
        'lblLevel
        '
        Me.lblLevel.BackColor = System.Drawing.SystemColors.Info
        Me.lblLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLevel.Location = New System.Drawing.Point(173, 6)
        Me.lblLevel.Name = "lblLevel"
        Me.lblLevel.Size = New System.Drawing.Size(40, 28)
        Me.lblLevel.TabIndex = 3
        Me.lblLevel.Text = "lblLevel"
        Me.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lvlMeter
        '
        Me.lvlMeter.Location = New System.Drawing.Point(62, 4)
        Me.lvlMeter.Name = "lvlMeter"
        Me.lvlMeter.Size = New System.Drawing.Size(104, 29)
        Me.lvlMeter.TabIndex = 4
        '
        'SoundSourceCtrl
        '
        Me.Controls.Add(Me.lvlMeter)
        Me.Controls.Add(Me.lblLevel)
        Me.Controls.Add(Me.lblDisplayName)
        Me.Controls.Add(Me.Pic)
        Me.Name = "SoundSourceCtrl"
        Me.Size = New System.Drawing.Size(258, 42)
        CType(Me.Pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
