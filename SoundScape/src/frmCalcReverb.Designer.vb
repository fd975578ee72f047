<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalcReverb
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

    Friend WithEvents grdCalc As System.Windows.Forms.DataGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRoomVolume As System.Windows.Forms.TextBox
    Friend WithEvents cmdAddSurface As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveSurface As System.Windows.Forms.Button
    Friend WithEvents specRT As GALVENIA.Spectrum.SpecControl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdChangeSurface As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCalcReverb))
        Me.grdCalc = New System.Windows.Forms.DataGrid
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRoomVolume = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdAddSurface = New System.Windows.Forms.Button
        Me.cmdRemoveSurface = New System.Windows.Forms.Button
        Me.specRT = New GALVENIA.Spectrum.SpecControl
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdChangeSurface = New System.Windows.Forms.Button
        CType(Me.grdCalc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdCalc
        '
        Me.grdCalc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdCalc.CaptionVisible = False
        Me.grdCalc.DataMember = ""
        Me.grdCalc.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdCalc.Location = New System.Drawing.Point(16, 48)
        Me.grdCalc.Name = "grdCalc"
        Me.grdCalc.Size = New System.Drawing.Size(432, 280)
        Me.grdCalc.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Room Volume"
        '
        'txtRoomVolume
        '
        Me.txtRoomVolume.Location = New System.Drawing.Point(104, 16)
        Me.txtRoomVolume.Name = "txtRoomVolume"
        Me.txtRoomVolume.Size = New System.Drawing.Size(40, 20)
        Me.txtRoomVolume.TabIndex = 3
        Me.txtRoomVolume.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(144, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "m3"
        '
        'cmdAddSurface
        '
        Me.cmdAddSurface.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddSurface.Location = New System.Drawing.Point(184, 8)
        Me.cmdAddSurface.Name = "cmdAddSurface"
        Me.cmdAddSurface.Size = New System.Drawing.Size(72, 32)
        Me.cmdAddSurface.TabIndex = 5
        Me.cmdAddSurface.Text = "Add Surface"
        '
        'cmdRemoveSurface
        '
        Me.cmdRemoveSurface.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveSurface.Location = New System.Drawing.Point(376, 8)
        Me.cmdRemoveSurface.Name = "cmdRemoveSurface"
        Me.cmdRemoveSurface.Size = New System.Drawing.Size(72, 32)
        Me.cmdRemoveSurface.TabIndex = 6
        Me.cmdRemoveSurface.Text = "Remove Surface"
        '
        'specRT
        '
        Me.specRT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.specRT.DecimalPts = 1
        Me.specRT.Location = New System.Drawing.Point(56, 352)
        Me.specRT.Name = "specRT"
        Me.specRT.Size = New System.Drawing.Size(344, 56)
        Me.specRT.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(64, 336)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Reverberation Time:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(104, 424)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(256, 424)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdChangeSurface
        '
        Me.cmdChangeSurface.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdChangeSurface.Location = New System.Drawing.Point(280, 8)
        Me.cmdChangeSurface.Name = "cmdChangeSurface"
        Me.cmdChangeSurface.Size = New System.Drawing.Size(72, 32)
        Me.cmdChangeSurface.TabIndex = 11
        Me.cmdChangeSurface.Text = "Change Surface"
        '
        'frmCalcReverb
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 464)
        Me.Controls.Add(Me.cmdChangeSurface)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.specRT)
        Me.Controls.Add(Me.cmdRemoveSurface)
        Me.Controls.Add(Me.cmdAddSurface)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtRoomVolume)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grdCalc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmCalcReverb"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reverberation Time Calculation"
        CType(Me.grdCalc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
