<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDMHY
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDMHY))
        Me.cmdCancelAll = New System.Windows.Forms.Button
        Me.cmdConnect = New System.Windows.Forms.Button
        Me.txtSourcePage = New System.Windows.Forms.TextBox
        Me.lvResources = New System.Windows.Forms.ListView
        Me.cmdGetMagnet = New System.Windows.Forms.Button
        Me.txtMagnetLink = New System.Windows.Forms.TextBox
        Me.txtMessage = New System.Windows.Forms.TextBox
        Me.txtPageNumber = New System.Windows.Forms.NumericUpDown
        Me.lblPage = New System.Windows.Forms.Label
        Me.txtResourceDescription = New System.Windows.Forms.TextBox
        Me.cmdCopyMagnetLink = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.txtPageNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancelAll
        '
        Me.cmdCancelAll.Location = New System.Drawing.Point(673, 6)
        Me.cmdCancelAll.Name = "cmdCancelAll"
        Me.cmdCancelAll.Size = New System.Drawing.Size(65, 31)
        Me.cmdCancelAll.TabIndex = 10
        Me.cmdCancelAll.Text = "取消(&C)"
        Me.cmdCancelAll.UseVisualStyleBackColor = True
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(583, 6)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(84, 31)
        Me.cmdConnect.TabIndex = 9
        Me.cmdConnect.Text = "连接到(&N)"
        Me.cmdConnect.UseVisualStyleBackColor = True
        '
        'txtSourcePage
        '
        Me.txtSourcePage.Location = New System.Drawing.Point(12, 12)
        Me.txtSourcePage.Name = "txtSourcePage"
        Me.txtSourcePage.ReadOnly = True
        Me.txtSourcePage.Size = New System.Drawing.Size(480, 21)
        Me.txtSourcePage.TabIndex = 8
        '
        'lvResources
        '
        Me.lvResources.Location = New System.Drawing.Point(12, 39)
        Me.lvResources.Name = "lvResources"
        Me.lvResources.Size = New System.Drawing.Size(726, 324)
        Me.lvResources.TabIndex = 11
        Me.lvResources.UseCompatibleStateImageBehavior = False
        Me.lvResources.View = System.Windows.Forms.View.Details
        '
        'cmdGetMagnet
        '
        Me.cmdGetMagnet.Location = New System.Drawing.Point(621, 369)
        Me.cmdGetMagnet.Name = "cmdGetMagnet"
        Me.cmdGetMagnet.Size = New System.Drawing.Size(117, 30)
        Me.cmdGetMagnet.TabIndex = 12
        Me.cmdGetMagnet.Text = "获取磁力链接(&G)"
        Me.cmdGetMagnet.UseVisualStyleBackColor = True
        '
        'txtMagnetLink
        '
        Me.txtMagnetLink.Location = New System.Drawing.Point(77, 411)
        Me.txtMagnetLink.Name = "txtMagnetLink"
        Me.txtMagnetLink.ReadOnly = True
        Me.txtMagnetLink.Size = New System.Drawing.Size(538, 21)
        Me.txtMagnetLink.TabIndex = 13
        '
        'txtMessage
        '
        Me.txtMessage.Location = New System.Drawing.Point(12, 441)
        Me.txtMessage.Multiline = True
        Me.txtMessage.Name = "txtMessage"
        Me.txtMessage.ReadOnly = True
        Me.txtMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessage.Size = New System.Drawing.Size(726, 95)
        Me.txtMessage.TabIndex = 14
        '
        'txtPageNumber
        '
        Me.txtPageNumber.Location = New System.Drawing.Point(527, 12)
        Me.txtPageNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPageNumber.Name = "txtPageNumber"
        Me.txtPageNumber.Size = New System.Drawing.Size(50, 21)
        Me.txtPageNumber.TabIndex = 16
        Me.txtPageNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblPage
        '
        Me.lblPage.AutoSize = True
        Me.lblPage.Location = New System.Drawing.Point(498, 15)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(23, 12)
        Me.lblPage.TabIndex = 15
        Me.lblPage.Text = "页:"
        '
        'txtResourceDescription
        '
        Me.txtResourceDescription.Location = New System.Drawing.Point(77, 375)
        Me.txtResourceDescription.Name = "txtResourceDescription"
        Me.txtResourceDescription.ReadOnly = True
        Me.txtResourceDescription.Size = New System.Drawing.Size(538, 21)
        Me.txtResourceDescription.TabIndex = 17
        '
        'cmdCopyMagnetLink
        '
        Me.cmdCopyMagnetLink.Location = New System.Drawing.Point(621, 405)
        Me.cmdCopyMagnetLink.Name = "cmdCopyMagnetLink"
        Me.cmdCopyMagnetLink.Size = New System.Drawing.Size(117, 30)
        Me.cmdCopyMagnetLink.TabIndex = 18
        Me.cmdCopyMagnetLink.Text = "复制磁力链接(&Y)"
        Me.cmdCopyMagnetLink.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 378)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "描述:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 414)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "磁力链接:"
        '
        'fDMHY
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(750, 548)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCopyMagnetLink)
        Me.Controls.Add(Me.txtResourceDescription)
        Me.Controls.Add(Me.txtPageNumber)
        Me.Controls.Add(Me.lblPage)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.txtMagnetLink)
        Me.Controls.Add(Me.cmdGetMagnet)
        Me.Controls.Add(Me.lvResources)
        Me.Controls.Add(Me.cmdCancelAll)
        Me.Controls.Add(Me.cmdConnect)
        Me.Controls.Add(Me.txtSourcePage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "fDMHY"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AMG - 动漫花园"
        CType(Me.txtPageNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancelAll As System.Windows.Forms.Button
    Friend WithEvents cmdConnect As System.Windows.Forms.Button
    Friend WithEvents txtSourcePage As System.Windows.Forms.TextBox
    Friend WithEvents lvResources As System.Windows.Forms.ListView
    Friend WithEvents cmdGetMagnet As System.Windows.Forms.Button
    Friend WithEvents txtMagnetLink As System.Windows.Forms.TextBox
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents txtPageNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents txtResourceDescription As System.Windows.Forms.TextBox
    Friend WithEvents cmdCopyMagnetLink As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
