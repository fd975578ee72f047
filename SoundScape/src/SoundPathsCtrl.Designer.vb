<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SoundPathsCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblName As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label()
        Me.panPaths = New System.Windows.Forms.Panel()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(8, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(104, 24)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Sound Paths"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panPaths
        '
        Me.panPaths.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panPaths.AutoScroll = True
        Me.panPaths.Location = New System.Drawing.Point(8, 24)
        Me.panPaths.Name = "panPaths"
        Me.panPaths.Size = New System.Drawing.Size(208, 208)
        Me.panPaths.TabIndex = 1
        '
        'SoundPathsCtrl
        '
        Me.Controls.Add(Me.panPaths)
        Me.Controls.Add(Me.lblName)
        Me.Name = "SoundPathsCtrl"
        Me.Size = New System.Drawing.Size(224, 240)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panPaths As System.Windows.Forms.Panel

End Class
