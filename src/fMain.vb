''' <summary>
''' Keeps the main window as one menu-bar row at the top of the screen, whose items toggle the site
''' forms, open the about dialog, set topmost or exit.
''' </summary>
Public Class fMain

    Private Sub fMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 计算客户区坐标
        ' 也是为下面的位置准备

        Dim area As Rectangle = Screen.FromControl(Me).WorkingArea
        Me.ClientSize = New Size(Me.ClientSize.Width, _
                                 msMain.Height)

        ' Centred across the working area at the top edge, e.g. width 1920 and form 800 give x =
        ' 560.
        Me.Location = New Point(
            (area.Width - Me.Width) / 2, 0)

        Me.mnuHelp.Alignment = ToolStripItemAlignment.Right

        ' 设定尺寸
        Me.MinimumSize = New Size(0, Me.Height)
        ' Equal minimum and maximum heights let only the width change.
        Me.MaximumSize = New Size(area.Width, Me.Height)
        Me.MaximizedBounds = New Rectangle(0, 0, area.Width, Me.Height)
        '<-- 最大化时只有一行

        Me.WindowState = FormWindowState.Maximized
        ' A click then flips the check mark, raising CheckStateChanged, which sets TopMost.
        mnuUITopMost.CheckOnClick = True

    End Sub

    Private Sub mnuSitesKTXP_Click(sender As Object, e As EventArgs) Handles mnuSitesKTXP.Click
        ' The check mark mirrors the form's visibility after each flip.
        fKTXP.Visible = Not fKTXP.Visible
        mnuSitesKTXP.Checked = fKTXP.Visible

    End Sub

    Private Sub mnuFileExit_Click(sender As Object, e As EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    Private Sub mnuSitesDMHY_Click(sender As Object, e As EventArgs) Handles mnuSitesDMHY.Click
        fDMHY.Visible = Not fDMHY.Visible
        mnuSitesDMHY.Checked = fDMHY.Visible
    End Sub

    Private Sub mnuHelpAbout_Click(sender As Object, e As EventArgs) Handles mnuHelpAbout.Click
        fAbout.ShowDialog(Me)
    End Sub

    Private Sub mnuUITopMost_CheckStateChanged(sender As Object, e As EventArgs) Handles mnuUITopMost.CheckStateChanged
        Me.TopMost = mnuUITopMost.Checked
    End Sub
End Class
