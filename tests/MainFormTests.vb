<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' All tests share one program thread and one single-connection sites server, which is why the
''' assembly turns off parallel runs; a test that ends the program leaves the next MainForm call to
''' restart it.
''' </summary>
Public Class MainFormTests

    <Fact>
    Public Sub StartOpensTheMenuBarCentredAtTheTopOneRowTall()
        Dim main As fMain = MainForm()
        Ui(Sub()
               Dim area As Drawing.Rectangle = Screen.FromControl(main).WorkingArea
               Assert.Same(main, Global.AMG.My.MyProject.Application.ApplicationContext.MainForm)
               Assert.Equal(0, main.Top)
               ' Centred means the gaps to the working area's left and right edges differ by at
               ' most one pixel; for example, a width of 1001 with a 600-wide form leaves gaps of
               ' 200 and 201, giving -1.
               Assert.InRange((main.Left - area.Left) - (area.Right - main.Right), -1, 1)
               ' The client area is exactly as tall as the menu strip, with nothing below it.
               Assert.Equal(main.msMain.Height, main.ClientSize.Height)
           End Sub)
    End Sub

    <Fact>
    Public Sub SiteItemsShowAndHideTheirWindowsAndCloseOnlyHides()
        Dim main As fMain = MainForm()
        Dim ktxp As fKTXP = Harness.Ktxp()
        Dim dmhy As fDMHY = Harness.Dmhy()
        Ui(Sub()
               Assert.True(ktxp.Visible AndAlso main.mnuSitesKTXP.Checked)
               Assert.True(dmhy.Visible AndAlso main.mnuSitesDMHY.Checked)
               main.mnuSitesKTXP.PerformClick()
               Assert.False(ktxp.Visible OrElse main.mnuSitesKTXP.Checked)
               ' Closing a site window only hides it and clears its menu check, so Harness.Dmhy
               ' then shows the same instance again.
               dmhy.Close()
               Assert.False(dmhy.Visible OrElse main.mnuSitesDMHY.Checked)
               Assert.False(dmhy.IsDisposed)
           End Sub)
        Assert.Same(dmhy, Harness.Dmhy())
    End Sub

    <Fact>
    Public Sub TopMostFollowsItsMenuItem()
        Dim main As fMain = MainForm()
        Ui(Sub()
               main.mnuUITopMost.PerformClick()
               Assert.True(main.TopMost)
               main.mnuUITopMost.PerformClick()
               Assert.False(main.TopMost)
           End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTitleAndVersionAndOkClosesIt()
        Dim main As fMain = MainForm()
        ' Post, not Ui, is used because the About box opens modally and would block an Invoke
        ' until it closed.
        Post(Sub() main.mnuHelpAbout.PerformClick())
        Dim about As fAbout = Nothing
        Assert.True(WaitUntil(Function()
                                  about = Application.OpenForms.OfType(Of fAbout).FirstOrDefault(Function(f) f.Visible)
                                  Return about IsNot Nothing
                              End Function))
        Ui(Sub()
               Assert.Equal("AMG", about.lblTitle.Text)
               Assert.Contains("1.0.0.0", about.lblVersion.Text)
               Assert.NotNull(about.picLogo.Image)
               about.cmdOK.PerformClick()
           End Sub)
        Assert.True(WaitUntil(Function() Ui(Function() Not about.Visible)))
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        Dim main As fMain = MainForm()
        Harness.Dmhy()
        Post(Sub() main.mnuFileExit.PerformClick())
        ' ProgramEnded waits up to 10 seconds for the program thread to return from its entry
        ' point.
        Assert.True(ProgramEnded())
    End Sub
End Class
