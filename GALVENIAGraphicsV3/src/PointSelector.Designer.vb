Partial Class PointSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.updnSize = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.cmdShape = New System.Windows.Forms.Button
        Me.cmdOutlineColour = New System.Windows.Forms.Button
        Me.updnWidth = New System.Windows.Forms.NumericUpDown
        Me.cmdFillColour = New System.Windows.Forms.Button
        Me.cmdHighlightColour = New System.Windows.Forms.Button
        Me.updnTransparency = New System.Windows.Forms.NumericUpDown
        Me.cmdIcon = New System.Windows.Forms.Button
        Me.pic = New System.Windows.Forms.PictureBox
        Me.chkHL = New System.Windows.Forms.CheckBox
        CType(Me.updnSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updnTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(176, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Size:"
        '
        'updnSize
        '
        Me.updnSize.Location = New System.Drawing.Point(224, 8)
        Me.updnSize.Name = "updnSize"
        Me.updnSize.Size = New System.Drawing.Size(48, 20)
        Me.updnSize.TabIndex = 3
        Me.updnSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(136, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 16)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Outline Width:"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(128, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Transparency %:"
        '
        'cmdShape
        '
        Me.cmdShape.Location = New System.Drawing.Point(8, 8)
        Me.cmdShape.Name = "cmdShape"
        Me.cmdShape.Size = New System.Drawing.Size(96, 24)
        Me.cmdShape.TabIndex = 10
        Me.cmdShape.Text = "Shape"
        '
        'cmdOutlineColour
        '
        Me.cmdOutlineColour.Location = New System.Drawing.Point(8, 48)
        Me.cmdOutlineColour.Name = "cmdOutlineColour"
        Me.cmdOutlineColour.Size = New System.Drawing.Size(96, 24)
        Me.cmdOutlineColour.TabIndex = 11
        Me.cmdOutlineColour.Text = "Outline Colour"
        '
        'updnWidth
        '
        Me.updnWidth.Location = New System.Drawing.Point(224, 48)
        Me.updnWidth.Name = "updnWidth"
        Me.updnWidth.Size = New System.Drawing.Size(48, 20)
        Me.updnWidth.TabIndex = 12
        Me.updnWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmdFillColour
        '
        Me.cmdFillColour.Location = New System.Drawing.Point(8, 88)
        Me.cmdFillColour.Name = "cmdFillColour"
        Me.cmdFillColour.Size = New System.Drawing.Size(96, 24)
        Me.cmdFillColour.TabIndex = 13
        Me.cmdFillColour.Text = "Fill Colour"
        '
        'cmdHighlightColour
        '
        Me.cmdHighlightColour.Location = New System.Drawing.Point(8, 128)
        Me.cmdHighlightColour.Name = "cmdHighlightColour"
        Me.cmdHighlightColour.Size = New System.Drawing.Size(96, 24)
        Me.cmdHighlightColour.TabIndex = 15
        Me.cmdHighlightColour.Text = "Highlight Colour"
        '
        'updnTransparency
        '
        Me.updnTransparency.Location = New System.Drawing.Point(224, 88)
        Me.updnTransparency.Name = "updnTransparency"
        Me.updnTransparency.Size = New System.Drawing.Size(48, 20)
        Me.updnTransparency.TabIndex = 16
        '
        'cmdIcon
        '
        Me.cmdIcon.Location = New System.Drawing.Point(160, 128)
        Me.cmdIcon.Name = "cmdIcon"
        Me.cmdIcon.Size = New System.Drawing.Size(80, 24)
        Me.cmdIcon.TabIndex = 17
        Me.cmdIcon.Text = "Icon"
        '
        'pic
        '
        Me.pic.BackColor = System.Drawing.SystemColors.Window
        Me.pic.Location = New System.Drawing.Point(296, 40)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(56, 48)
        Me.pic.TabIndex = 18
        Me.pic.TabStop = False
        '
        'chkHL
        '
        Me.chkHL.Location = New System.Drawing.Point(296, 96)
        Me.chkHL.Name = "chkHL"
        Me.chkHL.Size = New System.Drawing.Size(64, 32)
        Me.chkHL.TabIndex = 19
        Me.chkHL.Text = "High-lighted"
        '
        'PointSelector
        '
        Me.Controls.Add(Me.chkHL)
        Me.Controls.Add(Me.pic)
        Me.Controls.Add(Me.cmdIcon)
        Me.Controls.Add(Me.updnTransparency)
        Me.Controls.Add(Me.cmdHighlightColour)
        Me.Controls.Add(Me.cmdFillColour)
        Me.Controls.Add(Me.updnWidth)
        Me.Controls.Add(Me.cmdOutlineColour)
        Me.Controls.Add(Me.cmdShape)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.updnSize)
        Me.Controls.Add(Me.Label2)
        Me.Name = "PointSelector"
        Me.Size = New System.Drawing.Size(368, 168)
        CType(Me.updnSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updnWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updnTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents cmdShape As System.Windows.Forms.Button
    Friend WithEvents cmdOutlineColour As System.Windows.Forms.Button
    Friend WithEvents cmdFillColour As System.Windows.Forms.Button
    Friend WithEvents cmdHighlightColour As System.Windows.Forms.Button
    Friend WithEvents cmdIcon As System.Windows.Forms.Button
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents updnSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents updnWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents updnTransparency As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkHL As System.Windows.Forms.CheckBox

End Class
