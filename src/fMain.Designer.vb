<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.msMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSites = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSitesKTXP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSitesDMHY = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUI = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUITopMost = New System.Windows.Forms.ToolStripMenuItem()
        Me.msMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'msMain
        '
        Me.msMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuSites, Me.mnuUI, Me.mnuHelp})
        Me.msMain.Location = New System.Drawing.Point(0, 0)
        Me.msMain.Name = "msMain"
        Me.msMain.Size = New System.Drawing.Size(304, 24)
        Me.msMain.TabIndex = 1
        Me.msMain.Text = "菜单"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(59, 20)
        Me.mnuFile.Text = "文件(&F)"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(112, 22)
        Me.mnuFileExit.Text = "退出(&X)"
        '
        'mnuSites
        '
        Me.mnuSites.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSitesKTXP, Me.mnuSitesDMHY})
        Me.mnuSites.Name = "mnuSites"
        Me.mnuSites.Size = New System.Drawing.Size(59, 20)
        Me.mnuSites.Text = "站点(&S)"
        '
        'mnuSitesKTXP
        '
        Me.mnuSitesKTXP.Name = "mnuSitesKTXP"
        Me.mnuSitesKTXP.Size = New System.Drawing.Size(152, 22)
        Me.mnuSitesKTXP.Text = "极影BT(&K)"
        '
        'mnuSitesDMHY
        '
        Me.mnuSitesDMHY.Name = "mnuSitesDMHY"
        Me.mnuSitesDMHY.Size = New System.Drawing.Size(152, 22)
        Me.mnuSitesDMHY.Text = "动漫花园(&D)"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(59, 20)
        Me.mnuHelp.Text = "帮助(&H)"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(152, 22)
        Me.mnuHelpAbout.Text = "关于(&A)"
        '
        'mnuUI
        '
        Me.mnuUI.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuUITopMost})
        Me.mnuUI.Name = "mnuUI"
        Me.mnuUI.Size = New System.Drawing.Size(59, 20)
        Me.mnuUI.Text = "界面(&U)"
        '
        'mnuUITopMost
        '
        Me.mnuUITopMost.Name = "mnuUITopMost"
        Me.mnuUITopMost.Size = New System.Drawing.Size(152, 22)
        Me.mnuUITopMost.Text = "总在最上(&M)"
        '
        'fMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(304, 20)
        Me.Controls.Add(Me.msMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.msMain
        Me.Name = "fMain"
        Me.Text = "Anime Magnet Gripper (AMG)"
        Me.msMain.ResumeLayout(False)
        Me.msMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents msMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSites As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSitesKTXP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSitesDMHY As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUITopMost As System.Windows.Forms.ToolStripMenuItem

End Class
