Option Strict Off
Option Explicit On

Partial Public Class frmAddSourceFile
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

    Friend WithEvents txtAudioFile As System.Windows.Forms.TextBox
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radBackground As System.Windows.Forms.RadioButton
    Friend WithEvents radForeground As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtdBA As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SpecControl As GALVENIA.Spectrum.SpecControl
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radLeq As System.Windows.Forms.RadioButton
    Friend WithEvents radLmax As System.Windows.Forms.RadioButton
    Friend WithEvents radLmin As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddSourceFile))
        Me.txtAudioFile = New System.Windows.Forms.TextBox()
        Me.txtDisplayName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radForeground = New System.Windows.Forms.RadioButton()
        Me.radBackground = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtdBA = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SpecControl = New GALVENIA.Spectrum.SpecControl()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.radLmin = New System.Windows.Forms.RadioButton()
        Me.radLmax = New System.Windows.Forms.RadioButton()
        Me.radLeq = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAudioFile
        '
        Me.txtAudioFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAudioFile.Enabled = False
        Me.txtAudioFile.Location = New System.Drawing.Point(8, 48)
        Me.txtAudioFile.Name = "txtAudioFile"
        Me.txtAudioFile.Size = New System.Drawing.Size(396, 20)
        Me.txtAudioFile.TabIndex = 0
        Me.txtAudioFile.Text = ""
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplayName.Location = New System.Drawing.Point(8, 344)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(396, 20)
        Me.txtDisplayName.TabIndex = 2
        Me.txtDisplayName.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 320)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Display Name:"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(88, 440)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 24)
        Me.cmdOK.TabIndex = 4
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(232, 440)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(8, 16)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(112, 24)
        Me.cmdBrowse.TabIndex = 6
        Me.cmdBrowse.Text = "Select File . . ."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.radForeground)
        Me.GroupBox1.Controls.Add(Me.radBackground)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 376)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(392, 48)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type of Sound:"
        '
        'radForeground
        '
        Me.radForeground.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radForeground.Location = New System.Drawing.Point(240, 16)
        Me.radForeground.Name = "radForeground"
        Me.radForeground.Size = New System.Drawing.Size(88, 16)
        Me.radForeground.TabIndex = 1
        Me.radForeground.Text = "Foreground"
        '
        'radBackground
        '
        Me.radBackground.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radBackground.Location = New System.Drawing.Point(112, 16)
        Me.radBackground.Name = "radBackground"
        Me.radBackground.Size = New System.Drawing.Size(88, 16)
        Me.radBackground.TabIndex = 0
        Me.radBackground.Text = "Background"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(360, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 24)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "dBA"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtdBA
        '
        Me.txtdBA.Enabled = False
        Me.txtdBA.Location = New System.Drawing.Point(312, 112)
        Me.txtdBA.Name = "txtdBA"
        Me.txtdBA.Size = New System.Drawing.Size(48, 20)
        Me.txtdBA.TabIndex = 10
        Me.txtdBA.Text = ""
        Me.txtdBA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "File Spectrum (FSD = 0dB)"
        '
        'SpecControl
        '
        Me.SpecControl.Location = New System.Drawing.Point(8, 144)
        Me.SpecControl.Name = "SpecControl"
        Me.SpecControl.Size = New System.Drawing.Size(400, 160)
        Me.SpecControl.TabIndex = 12
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radLmin)
        Me.GroupBox2.Controls.Add(Me.radLmax)
        Me.GroupBox2.Controls.Add(Me.radLeq)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(192, 40)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        '
        'radLmin
        '
        Me.radLmin.Location = New System.Drawing.Point(128, 16)
        Me.radLmin.Name = "radLmin"
        Me.radLmin.Size = New System.Drawing.Size(48, 16)
        Me.radLmin.TabIndex = 2
        Me.radLmin.Text = "Lmin"
        '
        'radLmax
        '
        Me.radLmax.Location = New System.Drawing.Point(64, 16)
        Me.radLmax.Name = "radLmax"
        Me.radLmax.Size = New System.Drawing.Size(56, 16)
        Me.radLmax.TabIndex = 1
        Me.radLmax.Text = "Lmax"
        '
        'radLeq
        '
        Me.radLeq.Checked = True
        Me.radLeq.Location = New System.Drawing.Point(8, 16)
        Me.radLeq.Name = "radLeq"
        Me.radLeq.Size = New System.Drawing.Size(48, 16)
        Me.radLeq.TabIndex = 0
        Me.radLeq.TabStop = True
        Me.radLeq.Text = "Leq"
        '
        'frmAddSourceFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 480)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.SpecControl)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtdBA)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.txtAudioFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmAddSourceFile"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Audio File to Library"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
