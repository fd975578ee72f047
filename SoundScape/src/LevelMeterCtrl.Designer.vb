<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LevelMeterCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents picMeter As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picMeter = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.picMeter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picMeter
        '
        Me.picMeter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMeter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMeter.Location = New System.Drawing.Point(0, 12)
        Me.picMeter.Name = "picMeter"
        Me.picMeter.Size = New System.Drawing.Size(301, 14)
        Me.picMeter.TabIndex = 0
        Me.picMeter.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Peak Level"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LevelMeterCtrl
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.picMeter)
        Me.Name = "LevelMeterCtrl"
        Me.Size = New System.Drawing.Size(304, 26)
        CType(Me.picMeter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
