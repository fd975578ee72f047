<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditLibrary
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdAddItem As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveItem As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents lblItems As System.Windows.Forms.Label
    Friend WithEvents cmdAddSection As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveSection As System.Windows.Forms.Button
    Friend WithEvents lstSections As System.Windows.Forms.ListBox
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents cmdViewItem As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstSections = New System.Windows.Forms.ListBox()
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.cmdAddItem = New System.Windows.Forms.Button()
        Me.cmdRemoveItem = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblSection = New System.Windows.Forms.Label()
        Me.lblItems = New System.Windows.Forms.Label()
        Me.cmdAddSection = New System.Windows.Forms.Button()
        Me.cmdRemoveSection = New System.Windows.Forms.Button()
        Me.cmdViewItem = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstSections
        '
        Me.lstSections.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstSections.Location = New System.Drawing.Point(8, 24)
        Me.lstSections.Name = "lstSections"
        Me.lstSections.Size = New System.Drawing.Size(176, 238)
        Me.lstSections.TabIndex = 0
        '
        'lstItems
        '
        Me.lstItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstItems.Location = New System.Drawing.Point(192, 24)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(176, 238)
        Me.lstItems.TabIndex = 1
        '
        'cmdAddItem
        '
        Me.cmdAddItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddItem.Location = New System.Drawing.Point(384, 24)
        Me.cmdAddItem.Name = "cmdAddItem"
        Me.cmdAddItem.Size = New System.Drawing.Size(96, 24)
        Me.cmdAddItem.TabIndex = 2
        Me.cmdAddItem.Text = "Add Item"
        '
        'cmdRemoveItem
        '
        Me.cmdRemoveItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveItem.Location = New System.Drawing.Point(384, 56)
        Me.cmdRemoveItem.Name = "cmdRemoveItem"
        Me.cmdRemoveItem.Size = New System.Drawing.Size(96, 24)
        Me.cmdRemoveItem.TabIndex = 3
        Me.cmdRemoveItem.Text = "Remove Item"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(384, 232)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(96, 24)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'lblSection
        '
        Me.lblSection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSection.Location = New System.Drawing.Point(8, 8)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.Size = New System.Drawing.Size(176, 16)
        Me.lblSection.TabIndex = 5
        Me.lblSection.Text = "Section:"
        '
        'lblItems
        '
        Me.lblItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItems.Location = New System.Drawing.Point(192, 8)
        Me.lblItems.Name = "lblItems"
        Me.lblItems.Size = New System.Drawing.Size(176, 16)
        Me.lblItems.TabIndex = 6
        Me.lblItems.Text = "Items in "
        '
        'cmdAddSection
        '
        Me.cmdAddSection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddSection.Location = New System.Drawing.Point(384, 144)
        Me.cmdAddSection.Name = "cmdAddSection"
        Me.cmdAddSection.Size = New System.Drawing.Size(96, 24)
        Me.cmdAddSection.TabIndex = 7
        Me.cmdAddSection.Text = "Add Section"
        '
        'cmdRemoveSection
        '
        Me.cmdRemoveSection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRemoveSection.Location = New System.Drawing.Point(384, 176)
        Me.cmdRemoveSection.Name = "cmdRemoveSection"
        Me.cmdRemoveSection.Size = New System.Drawing.Size(96, 24)
        Me.cmdRemoveSection.TabIndex = 8
        Me.cmdRemoveSection.Text = "Remove Section"
        '
        'cmdViewItem
        '
        Me.cmdViewItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdViewItem.Location = New System.Drawing.Point(384, 88)
        Me.cmdViewItem.Name = "cmdViewItem"
        Me.cmdViewItem.Size = New System.Drawing.Size(96, 24)
        Me.cmdViewItem.TabIndex = 9
        Me.cmdViewItem.Text = "View Item"
        '
        'frmEditLibrary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 280)
        Me.Controls.Add(Me.cmdViewItem)
        Me.Controls.Add(Me.cmdRemoveSection)
        Me.Controls.Add(Me.cmdAddSection)
        Me.Controls.Add(Me.lblItems)
        Me.Controls.Add(Me.lblSection)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdRemoveItem)
        Me.Controls.Add(Me.cmdAddItem)
        Me.Controls.Add(Me.lstItems)
        Me.Controls.Add(Me.lstSections)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmEditLibrary"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmEditLibrary"
        Me.ResumeLayout(False)

    End Sub

End Class
