<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fKTXP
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fKTXP))
        Me.txtSourcePage = New System.Windows.Forms.TextBox()
        Me.cmdConnect = New System.Windows.Forms.Button()
        Me.lstPrograms = New System.Windows.Forms.ListBox()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.lvResources = New System.Windows.Forms.ListView()
        Me.txtMagnetLink = New System.Windows.Forms.TextBox()
        Me.cmdCancelAll = New System.Windows.Forms.Button()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.cmdLoadPage = New System.Windows.Forms.Button()
        Me.ctxPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopupCopyMagnetLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupOpenMagnetLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopupCopyTorrentLink = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopupSaveTorrentFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdCopyMagnet = New System.Windows.Forms.Button()
        Me.txtPageNumber = New System.Windows.Forms.NumericUpDown()
        Me.ctxPopup.SuspendLayout()
        CType(Me.txtPageNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtSourcePage
        '
        Me.txtSourcePage.Location = New System.Drawing.Point(12, 12)
        Me.txtSourcePage.Name = "txtSourcePage"
        Me.txtSourcePage.ReadOnly = True
        Me.txtSourcePage.Size = New System.Drawing.Size(682, 21)
        Me.txtSourcePage.TabIndex = 0
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(700, 6)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(84, 31)
        Me.cmdConnect.TabIndex = 1
        Me.cmdConnect.Text = "连接到(&N)"
        Me.cmdConnect.UseVisualStyleBackColor = True
        '
        'lstPrograms
        '
        Me.lstPrograms.FormattingEnabled = True
        Me.lstPrograms.HorizontalScrollbar = True
        Me.lstPrograms.ItemHeight = 12
        Me.lstPrograms.Location = New System.Drawing.Point(12, 39)
        Me.lstPrograms.Name = "lstPrograms"
        Me.lstPrograms.Size = New System.Drawing.Size(218, 352)
        Me.lstPrograms.TabIndex = 2
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(12, 421)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(843, 81)
        Me.txtMessage.TabIndex = 3
        '
        'lvResources
        '
        Me.lvResources.Location = New System.Drawing.Point(236, 39)
        Me.lvResources.Name = "lvResources"
        Me.lvResources.Size = New System.Drawing.Size(619, 349)
        Me.lvResources.TabIndex = 5
        Me.lvResources.UseCompatibleStateImageBehavior = False
        Me.lvResources.View = System.Windows.Forms.View.Details
        '
        'txtMagnetLink
        '
        Me.txtMagnetLink.Location = New System.Drawing.Point(236, 394)
        Me.txtMagnetLink.Name = "txtMagnetLink"
        Me.txtMagnetLink.ReadOnly = True
        Me.txtMagnetLink.Size = New System.Drawing.Size(539, 21)
        Me.txtMagnetLink.TabIndex = 6
        '
        'cmdCancelAll
        '
        Me.cmdCancelAll.Location = New System.Drawing.Point(790, 6)
        Me.cmdCancelAll.Name = "cmdCancelAll"
        Me.cmdCancelAll.Size = New System.Drawing.Size(65, 31)
        Me.cmdCancelAll.TabIndex = 7
        Me.cmdCancelAll.Text = "取消(&C)"
        Me.cmdCancelAll.UseVisualStyleBackColor = True
        '
        'lblPage
        '
        Me.lblPage.AutoSize = True
        Me.lblPage.Location = New System.Drawing.Point(71, 398)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(23, 12)
        Me.lblPage.TabIndex = 8
        Me.lblPage.Text = "页:"
        '
        'cmdLoadPage
        '
        Me.cmdLoadPage.Location = New System.Drawing.Point(156, 394)
        Me.cmdLoadPage.Name = "cmdLoadPage"
        Me.cmdLoadPage.Size = New System.Drawing.Size(74, 21)
        Me.cmdLoadPage.TabIndex = 10
        Me.cmdLoadPage.Text = "加载(&L)"
        Me.cmdLoadPage.UseVisualStyleBackColor = True
        '
        'ctxPopup
        '
        Me.ctxPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopupCopyMagnetLink, Me.mnuPopupOpenMagnetLink, Me.ToolStripSeparator1, Me.mnuPopupCopyTorrentLink, Me.mnuPopupSaveTorrentFile})
        Me.ctxPopup.Name = "ctxPopup"
        Me.ctxPopup.Size = New System.Drawing.Size(185, 98)
        '
        'mnuPopupCopyMagnetLink
        '
        Me.mnuPopupCopyMagnetLink.Name = "mnuPopupCopyMagnetLink"
        Me.mnuPopupCopyMagnetLink.Size = New System.Drawing.Size(184, 22)
        Me.mnuPopupCopyMagnetLink.Text = "复制磁力链接(&M)"
        '
        'mnuPopupOpenMagnetLink
        '
        Me.mnuPopupOpenMagnetLink.Name = "mnuPopupOpenMagnetLink"
        Me.mnuPopupOpenMagnetLink.Size = New System.Drawing.Size(184, 22)
        Me.mnuPopupOpenMagnetLink.Text = "打开磁力链接(&P)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(181, 6)
        '
        'mnuPopupCopyTorrentLink
        '
        Me.mnuPopupCopyTorrentLink.Name = "mnuPopupCopyTorrentLink"
        Me.mnuPopupCopyTorrentLink.Size = New System.Drawing.Size(184, 22)
        Me.mnuPopupCopyTorrentLink.Text = "复制种子文件地址(&D)"
        '
        'mnuPopupSaveTorrentFile
        '
        Me.mnuPopupSaveTorrentFile.Name = "mnuPopupSaveTorrentFile"
        Me.mnuPopupSaveTorrentFile.Size = New System.Drawing.Size(184, 22)
        Me.mnuPopupSaveTorrentFile.Text = "保存种子文件(&S)..."
        '
        'cmdCopyMagnet
        '
        Me.cmdCopyMagnet.Location = New System.Drawing.Point(781, 393)
        Me.cmdCopyMagnet.Name = "cmdCopyMagnet"
        Me.cmdCopyMagnet.Size = New System.Drawing.Size(74, 21)
        Me.cmdCopyMagnet.TabIndex = 12
        Me.cmdCopyMagnet.Text = "复制(&Y)"
        Me.cmdCopyMagnet.UseVisualStyleBackColor = True
        '
        'txtPageNumber
        '
        Me.txtPageNumber.Location = New System.Drawing.Point(100, 396)
        Me.txtPageNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPageNumber.Name = "txtPageNumber"
        Me.txtPageNumber.Size = New System.Drawing.Size(50, 21)
        Me.txtPageNumber.TabIndex = 13
        Me.txtPageNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'fKTXP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(867, 514)
        Me.Controls.Add(Me.txtPageNumber)
        Me.Controls.Add(Me.cmdCopyMagnet)
        Me.Controls.Add(Me.cmdLoadPage)
        Me.Controls.Add(Me.lblPage)
        Me.Controls.Add(Me.cmdCancelAll)
        Me.Controls.Add(Me.txtMagnetLink)
        Me.Controls.Add(Me.lvResources)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.lstPrograms)
        Me.Controls.Add(Me.cmdConnect)
        Me.Controls.Add(Me.txtSourcePage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "fKTXP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AMG - 极影BT - 节目单"
        Me.ctxPopup.ResumeLayout(False)
        CType(Me.txtPageNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSourcePage As System.Windows.Forms.TextBox
    Friend WithEvents cmdConnect As System.Windows.Forms.Button
    Friend WithEvents lstPrograms As System.Windows.Forms.ListBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents lvResources As System.Windows.Forms.ListView
    Friend WithEvents txtMagnetLink As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancelAll As System.Windows.Forms.Button
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents cmdLoadPage As System.Windows.Forms.Button
    Friend WithEvents ctxPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopupCopyMagnetLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupOpenMagnetLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopupCopyTorrentLink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopupSaveTorrentFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdCopyMagnet As System.Windows.Forms.Button
    Friend WithEvents txtPageNumber As System.Windows.Forms.NumericUpDown
End Class
