Partial Class SoundSourcesCtrl
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents panSources As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.panSources = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.BackColor = System.Drawing.Color.FromArgb(CType(224, Byte), CType(224, Byte), CType(224, Byte))
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(8, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(184, 24)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Sources Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panSources
        '
        Me.panSources.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panSources.AutoScroll = True
        Me.panSources.Location = New System.Drawing.Point(8, 24)
        Me.panSources.Name = "panSources"
        Me.panSources.Size = New System.Drawing.Size(208, 208)
        Me.panSources.TabIndex = 1
        '
        'SoundSourcesCtrl
        '
        Me.Controls.Add(Me.panSources)
        Me.Controls.Add(Me.lblName)
        Me.Name = "SoundSourcesCtrl"
        Me.Size = New System.Drawing.Size(224, 240)
        Me.ResumeLayout(False)

    End Sub

End Class
