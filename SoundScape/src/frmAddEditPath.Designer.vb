<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddEditPath
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDisplayName As System.Windows.Forms.TextBox
    Friend WithEvents gpPathType As System.Windows.Forms.GroupBox
    Friend WithEvents radPartition As System.Windows.Forms.RadioButton
    Friend WithEvents radDirect As System.Windows.Forms.RadioButton
    Friend WithEvents radDiffuse As System.Windows.Forms.RadioButton
    Friend WithEvents chkIncludeDirect As System.Windows.Forms.CheckBox
    Friend WithEvents lblDistance As System.Windows.Forms.Label
    Friend WithEvents txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents lblMetres As System.Windows.Forms.Label
    Friend WithEvents gpPartitionSize As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtLength As System.Windows.Forms.TextBox
    Friend WithEvents LibrarySelector As SoundScape.LibrarySelectorCtrl

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDisplayName = New System.Windows.Forms.TextBox
        Me.gpPathType = New System.Windows.Forms.GroupBox
        Me.radDiffuse = New System.Windows.Forms.RadioButton
        Me.radDirect = New System.Windows.Forms.RadioButton
        Me.radPartition = New System.Windows.Forms.RadioButton
        Me.chkIncludeDirect = New System.Windows.Forms.CheckBox
        Me.lblDistance = New System.Windows.Forms.Label
        Me.txtDistance = New System.Windows.Forms.TextBox
        Me.lblMetres = New System.Windows.Forms.Label
        Me.gpPartitionSize = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.LibrarySelector = New SoundScape.LibrarySelectorCtrl
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.gpPathType.SuspendLayout()
        Me.gpPartitionSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Name For This Sound Path:"
        '
        'txtDisplayName
        '
        Me.txtDisplayName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisplayName.Location = New System.Drawing.Point(8, 24)
        Me.txtDisplayName.Name = "txtDisplayName"
        Me.txtDisplayName.Size = New System.Drawing.Size(368, 20)
        Me.txtDisplayName.TabIndex = 5
        Me.txtDisplayName.Text = ""
        '
        'gpPathType
        '
        Me.gpPathType.Controls.Add(Me.radDiffuse)
        Me.gpPathType.Controls.Add(Me.radDirect)
        Me.gpPathType.Controls.Add(Me.radPartition)
        Me.gpPathType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gpPathType.Location = New System.Drawing.Point(16, 56)
        Me.gpPathType.Name = "gpPathType"
        Me.gpPathType.Size = New System.Drawing.Size(240, 96)
        Me.gpPathType.TabIndex = 7
        Me.gpPathType.TabStop = False
        Me.gpPathType.Text = "Path Type:"
        '
        'radDiffuse
        '
        Me.radDiffuse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radDiffuse.Location = New System.Drawing.Point(16, 72)
        Me.radDiffuse.Name = "radDiffuse"
        Me.radDiffuse.Size = New System.Drawing.Size(200, 16)
        Me.radDiffuse.TabIndex = 2
        Me.radDiffuse.Text = "Diffuse Sound Through the Room"
        '
        'radDirect
        '
        Me.radDirect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radDirect.Location = New System.Drawing.Point(16, 48)
        Me.radDirect.Name = "radDirect"
        Me.radDirect.Size = New System.Drawing.Size(160, 16)
        Me.radDirect.TabIndex = 1
        Me.radDirect.Text = "In Room, at a Distance"
        '
        'radPartition
        '
        Me.radPartition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radPartition.Location = New System.Drawing.Point(16, 24)
        Me.radPartition.Name = "radPartition"
        Me.radPartition.Size = New System.Drawing.Size(128, 16)
        Me.radPartition.TabIndex = 0
        Me.radPartition.Text = "Through a Partition"
        '
        'chkIncludeDirect
        '
        Me.chkIncludeDirect.Location = New System.Drawing.Point(184, 168)
        Me.chkIncludeDirect.Name = "chkIncludeDirect"
        Me.chkIncludeDirect.Size = New System.Drawing.Size(96, 32)
        Me.chkIncludeDirect.TabIndex = 8
        Me.chkIncludeDirect.Text = "Include Direct Sound"
        '
        'lblDistance
        '
        Me.lblDistance.Location = New System.Drawing.Point(40, 168)
        Me.lblDistance.Name = "lblDistance"
        Me.lblDistance.Size = New System.Drawing.Size(112, 16)
        Me.lblDistance.TabIndex = 9
        Me.lblDistance.Text = "Distance to Source:"
        Me.lblDistance.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtDistance
        '
        Me.txtDistance.Location = New System.Drawing.Point(56, 184)
        Me.txtDistance.Name = "txtDistance"
        Me.txtDistance.Size = New System.Drawing.Size(40, 20)
        Me.txtDistance.TabIndex = 10
        Me.txtDistance.Text = ""
        '
        'lblMetres
        '
        Me.lblMetres.Location = New System.Drawing.Point(104, 184)
        Me.lblMetres.Name = "lblMetres"
        Me.lblMetres.Size = New System.Drawing.Size(48, 16)
        Me.lblMetres.TabIndex = 11
        Me.lblMetres.Text = "metres"
        '
        'gpPartitionSize
        '
        Me.gpPartitionSize.Controls.Add(Me.Label5)
        Me.gpPartitionSize.Controls.Add(Me.Label4)
        Me.gpPartitionSize.Controls.Add(Me.txtLength)
        Me.gpPartitionSize.Controls.Add(Me.Label3)
        Me.gpPartitionSize.Controls.Add(Me.txtHeight)
        Me.gpPartitionSize.Controls.Add(Me.Label1)
        Me.gpPartitionSize.Location = New System.Drawing.Point(40, 224)
        Me.gpPartitionSize.Name = "gpPartitionSize"
        Me.gpPartitionSize.Size = New System.Drawing.Size(288, 56)
        Me.gpPartitionSize.TabIndex = 12
        Me.gpPartitionSize.TabStop = False
        Me.gpPartitionSize.Text = "Partition Size:"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(224, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "m"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(136, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Length"
        '
        'txtLength
        '
        Me.txtLength.Location = New System.Drawing.Point(176, 24)
        Me.txtLength.Name = "txtLength"
        Me.txtLength.Size = New System.Drawing.Size(40, 20)
        Me.txtLength.TabIndex = 3
        Me.txtLength.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(104, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "m"
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(56, 24)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(40, 20)
        Me.txtHeight.TabIndex = 1
        Me.txtHeight.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Height"
        '
        'LibrarySelector
        '
        Me.LibrarySelector.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LibrarySelector.Location = New System.Drawing.Point(8, 320)
        Me.LibrarySelector.Name = "LibrarySelector"
        Me.LibrarySelector.Size = New System.Drawing.Size(376, 168)
        Me.LibrarySelector.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 304)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(264, 16)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Use Transmission Loss from this Library File:"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(304, 72)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(304, 120)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "Cancel"
        '
        'frmAddEditPath
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 488)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LibrarySelector)
        Me.Controls.Add(Me.gpPartitionSize)
        Me.Controls.Add(Me.lblMetres)
        Me.Controls.Add(Me.txtDistance)
        Me.Controls.Add(Me.lblDistance)
        Me.Controls.Add(Me.chkIncludeDirect)
        Me.Controls.Add(Me.gpPathType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDisplayName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmAddEditPath"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAddEditPath"
        Me.gpPathType.ResumeLayout(False)
        Me.gpPartitionSize.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
