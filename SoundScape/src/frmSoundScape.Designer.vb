Imports GALVENIA

Partial Class frmSoundScape
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdPause As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsEditAudio As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsEditPartition As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsEditWall As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsEditPartitionCSV As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsEditWallCSV As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenProj As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveProj As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveProjAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileRecentProj As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents cmdPlay As System.Windows.Forms.Button
    Friend WithEvents panProject As System.Windows.Forms.Panel
    Friend WithEvents cmdCalibrate As System.Windows.Forms.Button
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents cmdExit As System.Windows.Forms.Button
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents mnuHelpOpen As System.Windows.Forms.MenuItem
    Friend WithEvents lvlMeter As LevelMeterCtrl
    Friend WithEvents mnuToolsEditSettings As System.Windows.Forms.MenuItem
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSoundScape))
        Me.cmdPause = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuFileNewProject = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuFileOpenProj = New System.Windows.Forms.MenuItem()
        Me.mnuFileSaveProj = New System.Windows.Forms.MenuItem()
        Me.mnuFileSaveProjAs = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuFileRecentProj = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuFileExit = New System.Windows.Forms.MenuItem()
        Me.mnuTools = New System.Windows.Forms.MenuItem()
        Me.mnuToolsEditAudio = New System.Windows.Forms.MenuItem()
        Me.mnuToolsEditPartition = New System.Windows.Forms.MenuItem()
        Me.mnuToolsEditWall = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.mnuToolsEditPartitionCSV = New System.Windows.Forms.MenuItem()
        Me.mnuToolsEditWallCSV = New System.Windows.Forms.MenuItem()
        Me.mnuToolsEditSettings = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuHelpOpen = New System.Windows.Forms.MenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.MenuItem()
        Me.cmdPlay = New System.Windows.Forms.Button()
        Me.panProject = New System.Windows.Forms.Panel()
        Me.cmdCalibrate = New System.Windows.Forms.Button()
        Me.cmdExit = New System.Windows.Forms.Button()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lvlMeter = New LevelMeterCtrl()
        Me.SuspendLayout()
        '
        'cmdPause
        '
        Me.cmdPause.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPause.Image = CType(resources.GetObject("cmdPause.Image"), System.Drawing.Image)
        Me.cmdPause.Location = New System.Drawing.Point(704, 0)
        Me.cmdPause.Name = "cmdPause"
        Me.cmdPause.Size = New System.Drawing.Size(56, 32)
        Me.cmdPause.TabIndex = 1
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTools, Me.MenuItem2})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNewProject, Me.MenuItem4, Me.mnuFileOpenProj, Me.mnuFileSaveProj, Me.mnuFileSaveProjAs, Me.MenuItem5, Me.mnuFileRecentProj, Me.MenuItem1, Me.mnuFileExit})
        Me.mnuFile.Text = "File"
        '
        'mnuFileNewProject
        '
        Me.mnuFileNewProject.Index = 0
        Me.mnuFileNewProject.Text = "New Project"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "-"
        '
        'mnuFileOpenProj
        '
        Me.mnuFileOpenProj.Index = 2
        Me.mnuFileOpenProj.Text = "Open Project"
        '
        'mnuFileSaveProj
        '
        Me.mnuFileSaveProj.Enabled = False
        Me.mnuFileSaveProj.Index = 3
        Me.mnuFileSaveProj.Text = "Save Project"
        '
        'mnuFileSaveProjAs
        '
        Me.mnuFileSaveProjAs.Enabled = False
        Me.mnuFileSaveProjAs.Index = 4
        Me.mnuFileSaveProjAs.Text = "Save Project As ..."
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.Text = "-"
        '
        'mnuFileRecentProj
        '
        Me.mnuFileRecentProj.Index = 6
        Me.mnuFileRecentProj.Text = "Recent Projects"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 7
        Me.MenuItem1.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 8
        Me.mnuFileExit.Text = "Exit"
        '
        'mnuTools
        '
        Me.mnuTools.Index = 1
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuToolsEditAudio, Me.mnuToolsEditPartition, Me.mnuToolsEditWall, Me.MenuItem3, Me.mnuToolsEditPartitionCSV, Me.mnuToolsEditWallCSV, Me.mnuToolsEditSettings})
        Me.mnuTools.Text = "Tools"
        '
        'mnuToolsEditAudio
        '
        Me.mnuToolsEditAudio.Index = 0
        Me.mnuToolsEditAudio.Text = "Edit Audio Files"
        '
        'mnuToolsEditPartition
        '
        Me.mnuToolsEditPartition.Index = 1
        Me.mnuToolsEditPartition.Text = "Edit Partition Types"
        '
        'mnuToolsEditWall
        '
        Me.mnuToolsEditWall.Index = 2
        Me.mnuToolsEditWall.Text = "Edit Wall Finishes"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 3
        Me.MenuItem3.Text = "-"
        '
        'mnuToolsEditPartitionCSV
        '
        Me.mnuToolsEditPartitionCSV.Index = 4
        Me.mnuToolsEditPartitionCSV.Text = "Partition Types From CSV"
        Me.mnuToolsEditPartitionCSV.Visible = False
        '
        'mnuToolsEditWallCSV
        '
        Me.mnuToolsEditWallCSV.Index = 5
        Me.mnuToolsEditWallCSV.Text = "Wall Finishes From CSV"
        Me.mnuToolsEditWallCSV.Visible = False
        '
        'mnuToolsEditSettings
        '
        Me.mnuToolsEditSettings.Index = 6
        Me.mnuToolsEditSettings.Text = "Settings ..."
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpOpen, Me.mnuHelpAbout})
        Me.MenuItem2.Text = "Help"
        '
        'mnuHelpOpen
        '
        Me.mnuHelpOpen.Index = 0
        Me.mnuHelpOpen.Text = "Open"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Index = 1
        Me.mnuHelpAbout.Text = "About"
        '
        'cmdPlay
        '
        Me.cmdPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPlay.Image = CType(resources.GetObject("cmdPlay.Image"), System.Drawing.Image)
        Me.cmdPlay.Location = New System.Drawing.Point(648, 0)
        Me.cmdPlay.Name = "cmdPlay"
        Me.cmdPlay.Size = New System.Drawing.Size(48, 32)
        Me.cmdPlay.TabIndex = 8
        '
        'panProject
        '
        Me.panProject.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panProject.Location = New System.Drawing.Point(0, 32)
        Me.panProject.Name = "panProject"
        Me.panProject.Size = New System.Drawing.Size(1008, 555)
        Me.panProject.TabIndex = 9
        '
        'cmdCalibrate
        '
        Me.cmdCalibrate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCalibrate.Image = CType(resources.GetObject("cmdCalibrate.Image"), System.Drawing.Image)
        Me.cmdCalibrate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCalibrate.Location = New System.Drawing.Point(816, 0)
        Me.cmdCalibrate.Name = "cmdCalibrate"
        Me.cmdCalibrate.Size = New System.Drawing.Size(72, 32)
        Me.cmdCalibrate.TabIndex = 10
        Me.cmdCalibrate.Text = "Calibrate"
        Me.cmdCalibrate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdExit
        '
        Me.cmdExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExit.Image = CType(resources.GetObject("cmdExit.Image"), System.Drawing.Image)
        Me.cmdExit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExit.Location = New System.Drawing.Point(928, 0)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.Size = New System.Drawing.Size(64, 32)
        Me.cmdExit.TabIndex = 11
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lvlMeter
        '
        Me.lvlMeter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvlMeter.Location = New System.Drawing.Point(416, 0)
        Me.lvlMeter.Name = "lvlMeter"
        Me.lvlMeter.Size = New System.Drawing.Size(224, 26)
        Me.lvlMeter.TabIndex = 12
        '
        'frmSoundScape
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1008, 588)
        Me.Controls.Add(Me.lvlMeter)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdCalibrate)
        Me.Controls.Add(Me.panProject)
        Me.Controls.Add(Me.cmdPlay)
        Me.Controls.Add(Me.cmdPause)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmSoundScape"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SoundScape"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
