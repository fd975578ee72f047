Option Strict Off
Option Explicit On 
Partial Class LineSelector
    Inherits System.Windows.Forms.UserControl
#Region "Windows Form Designer generated code "
    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Points As GALVENIA.GraphicsV3.PointSelector
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Pic As System.Windows.Forms.PictureBox
    Friend WithEvents updnTransparency As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents updnWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdColour As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdHLColour As System.Windows.Forms.Button
    Friend WithEvents chkHL As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LineSelector))
        Me.Points = New GALVENIA.GraphicsV3.PointSelector
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Pic = New System.Windows.Forms.PictureBox
        Me.updnTransparency = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.updnWidth = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdHLColour = New System.Windows.Forms.Button
        Me.cmdColour = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkHL = New System.Windows.Forms.CheckBox
        Me.Panel1.SuspendLayout()
        CType(Me.updnTransparency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.updnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Points
        '
        Me.Points.Location = New System.Drawing.Point(0, 32)
        Me.Points.Name = "Points"
        Me.Points.Size = New System.Drawing.Size(288, 160)
        Me.Points.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Points:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkHL)
        Me.Panel1.Controls.Add(Me.Pic)
        Me.Panel1.Controls.Add(Me.updnTransparency)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.updnWidth)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cmdHLColour)
        Me.Panel1.Controls.Add(Me.cmdColour)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(0, 200)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(288, 184)
        Me.Panel1.TabIndex = 10
        '
        'Pic
        '
        Me.Pic.BackColor = System.Drawing.SystemColors.Window
        Me.Pic.Location = New System.Drawing.Point(40, 104)
        Me.Pic.Name = "Pic"
        Me.Pic.Size = New System.Drawing.Size(208, 48)
        Me.Pic.TabIndex = 17
        Me.Pic.TabStop = False
        '
        'updnTransparency
        '
        Me.updnTransparency.Location = New System.Drawing.Point(224, 64)
        Me.updnTransparency.Name = "updnTransparency"
        Me.updnTransparency.Size = New System.Drawing.Size(48, 20)
        Me.updnTransparency.TabIndex = 16
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(128, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Transparency %:"
        '
        'updnWidth
        '
        Me.updnWidth.Location = New System.Drawing.Point(224, 28)
        Me.updnWidth.Name = "updnWidth"
        Me.updnWidth.Size = New System.Drawing.Size(48, 20)
        Me.updnWidth.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(168, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Width:"
        '
        'cmdHLColour
        '
        Me.cmdHLColour.Location = New System.Drawing.Point(8, 64)
        Me.cmdHLColour.Name = "cmdHLColour"
        Me.cmdHLColour.Size = New System.Drawing.Size(96, 24)
        Me.cmdHLColour.TabIndex = 12
        Me.cmdHLColour.Text = "Highlight Colour"
        '
        'cmdColour
        '
        Me.cmdColour.Location = New System.Drawing.Point(8, 28)
        Me.cmdColour.Name = "cmdColour"
        Me.cmdColour.Size = New System.Drawing.Size(96, 24)
        Me.cmdColour.TabIndex = 11
        Me.cmdColour.Text = "Colour"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Line:"
        '
        'chkHL
        '
        Me.chkHL.Location = New System.Drawing.Point(104, 160)
        Me.chkHL.Name = "chkHL"
        Me.chkHL.Size = New System.Drawing.Size(88, 16)
        Me.chkHL.TabIndex = 18
        Me.chkHL.Text = "Highlighted"
        '
        'LineSelector
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Points)
        Me.Name = "LineSelector"
        Me.Size = New System.Drawing.Size(288, 392)
        Me.Panel1.ResumeLayout(False)
        CType(Me.updnTransparency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.updnWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
