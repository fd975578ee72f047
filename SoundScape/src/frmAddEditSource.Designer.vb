<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddEditSource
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gpLocation As System.Windows.Forms.GroupBox
    Friend WithEvents radPointInRoom As System.Windows.Forms.RadioButton
    Friend WithEvents radDiffuseInRoom As System.Windows.Forms.RadioButton
    Friend WithEvents radAdjacentRoom As System.Windows.Forms.RadioButton
    Friend WithEvents radExternal As System.Windows.Forms.RadioButton
    Friend WithEvents lblSPLText As System.Windows.Forms.Label
    Friend WithEvents txtSPL As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents LibrarySelector As SoundScape.LibrarySelectorCtrl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDisplayName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.gpLocation = New System.Windows.Forms.GroupBox
        Me.radExternal = New System.Windows.Forms.RadioButton
        Me.radAdjacentRoom = New System.Windows.Forms.RadioButton
        Me.radDiffuseInRoom = New System.Windows.Forms.RadioButton
        Me.radPointInRoom = New System.Windows.Forms.RadioButton
        Me.lblSPLText = New System.Windows.Forms.Label
        Me.txtSPL = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.LibrarySelector = New SoundScape.LibrarySelectorCtrl
        Me.gpLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Use Sound from this Library File:"
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplayName.Location = New System.Drawing.Point(8, 24)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(376, 20)
        Me.txtDisplayName.TabIndex = 3
        Me.txtDisplayName.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Name For This Sound Source:"
        '
        'gpLocation
        '
        Me.gpLocation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gpLocation.Controls.Add(Me.radExternal)
        Me.gpLocation.Controls.Add(Me.radAdjacentRoom)
        Me.gpLocation.Controls.Add(Me.radDiffuseInRoom)
        Me.gpLocation.Controls.Add(Me.radPointInRoom)
        Me.gpLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpLocation.Location = New System.Drawing.Point(80, 256)
        Me.gpLocation.Name = "gpLocation"
        Me.gpLocation.Size = New System.Drawing.Size(192, 128)
        Me.gpLocation.TabIndex = 5
        Me.gpLocation.TabStop = False
        Me.gpLocation.Text = "Source Location:"
        '
        'radExternal
        '
        Me.radExternal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radExternal.Location = New System.Drawing.Point(16, 96)
        Me.radExternal.Name = "radExternal"
        Me.radExternal.Size = New System.Drawing.Size(136, 16)
        Me.radExternal.TabIndex = 3
        Me.radExternal.Text = "External Environment"
        '
        'radAdjacentRoom
        '
        Me.radAdjacentRoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radAdjacentRoom.Location = New System.Drawing.Point(16, 72)
        Me.radAdjacentRoom.Name = "radAdjacentRoom"
        Me.radAdjacentRoom.Size = New System.Drawing.Size(144, 16)
        Me.radAdjacentRoom.TabIndex = 2
        Me.radAdjacentRoom.Text = "In An Adjacent Room"
        '
        'radDiffuseInRoom
        '
        Me.radDiffuseInRoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radDiffuseInRoom.Location = New System.Drawing.Point(16, 48)
        Me.radDiffuseInRoom.Name = "radDiffuseInRoom"
        Me.radDiffuseInRoom.Size = New System.Drawing.Size(144, 16)
        Me.radDiffuseInRoom.TabIndex = 1
        Me.radDiffuseInRoom.Text = "Diffuse Source In Room"
        '
        'radPointInRoom
        '
        Me.radPointInRoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radPointInRoom.Location = New System.Drawing.Point(16, 24)
        Me.radPointInRoom.Name = "radPointInRoom"
        Me.radPointInRoom.Size = New System.Drawing.Size(144, 16)
        Me.radPointInRoom.TabIndex = 0
        Me.radPointInRoom.Text = "Point In Room"
        '
        'lblSPLText
        '
        Me.lblSPLText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSPLText.Location = New System.Drawing.Point(16, 400)
        Me.lblSPLText.Name = "lblSPLText"
        Me.lblSPLText.Size = New System.Drawing.Size(136, 16)
        Me.lblSPLText.TabIndex = 6
        Me.lblSPLText.Text = "SPLText"
        Me.lblSPLText.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSPL
        '
        Me.txtSPL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSPL.Location = New System.Drawing.Point(152, 400)
        Me.txtSPL.Name = "txtSPL"
        Me.txtSPL.Size = New System.Drawing.Size(48, 20)
        Me.txtSPL.TabIndex = 7
        Me.txtSPL.Text = ""
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(208, 400)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "dBA"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(48, 440)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(88, 24)
        Me.cmdOK.TabIndex = 9
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(192, 440)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
        Me.cmdCancel.TabIndex = 10
        Me.cmdCancel.Text = "Cancel"
        '
        'LibrarySelector
        '
        Me.LibrarySelector.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LibrarySelector.Location = New System.Drawing.Point(8, 80)
        Me.LibrarySelector.Name = "LibrarySelector"
        Me.LibrarySelector.Size = New System.Drawing.Size(376, 168)
        Me.LibrarySelector.TabIndex = 11
        '
        'frmAddEditSource
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 488)
        Me.Controls.Add(Me.LibrarySelector)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSPL)
        Me.Controls.Add(Me.lblSPLText)
        Me.Controls.Add(Me.gpLocation)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDisplayName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmAddEditSource"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAddEditSource"
        Me.gpLocation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
