<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class LibrarySelectorCtrl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblItems As System.Windows.Forms.Label
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents lstSections As System.Windows.Forms.ListBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblItems = New System.Windows.Forms.Label
        Me.lblSection = New System.Windows.Forms.Label
        Me.lstItems = New System.Windows.Forms.ListBox
        Me.lstSections = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lblItems
        '
        Me.lblItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItems.Location = New System.Drawing.Point(196, 8)
        Me.lblItems.Name = "lblItems"
        Me.lblItems.Size = New System.Drawing.Size(172, 16)
        Me.lblItems.TabIndex = 14
        Me.lblItems.Text = "Items in "
        '
        'lblSection
        '
        Me.lblSection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSection.Location = New System.Drawing.Point(8, 8)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.Size = New System.Drawing.Size(168, 16)
        Me.lblSection.TabIndex = 13
        Me.lblSection.Text = "Section:"
        '
        'lstItems
        '
        Me.lstItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstItems.Location = New System.Drawing.Point(196, 24)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(176, 199)
        Me.lstItems.TabIndex = 12
        '
        'lstSections
        '
        Me.lstSections.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstSections.Location = New System.Drawing.Point(8, 24)
        Me.lstSections.Name = "lstSections"
        Me.lstSections.Size = New System.Drawing.Size(176, 199)
        Me.lstSections.TabIndex = 11
        '
        'LibrarySelectorCtrl
        '
        Me.Controls.Add(Me.lblItems)
        Me.Controls.Add(Me.lblSection)
        Me.Controls.Add(Me.lstItems)
        Me.Controls.Add(Me.lstSections)
        Me.Name = "LibrarySelectorCtrl"
        Me.Size = New System.Drawing.Size(384, 232)
        Me.ResumeLayout(False)

    End Sub

End Class
