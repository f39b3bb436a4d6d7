''' <summary>
''' Drives the DMHY window against the local sites server: loading a list page, cancelling, fetching
''' a row's magnet link by double-click or by button, handling a row with no address, and copying.
''' Each test reaches the form through Harness helpers, which run every action on the program's
''' thread and wait for downloads to end. Expected rows follow the server's data: newest first,
''' three to a page.
''' </summary>
Public Class DmhyTests

    <Fact>
    Public Sub ConnectListsThePageWithDateDescriptionSizeAndAddress()
        Dim form As fDMHY = LoadDmhyPage(2)
        Assert.Equal(3, Ui(Function() form.lvResources.Items.Count))
        ' The page's links are root-relative, yet the address cell is expected to hold the full
        ' share.dmhy.org address; ids 5 and 4 lead page 2 because the rows are sorted by date,
        ' newest first.
        Assert.Equal({"2026/12/09 21:00", "[Team] Spy Family - 02 [720p]", "305.2MB", "http://share.dmhy.org/topics/view/5_0123456789abcdef0123456789abcdef01234567.html"}, Row(form.lvResources, 0))
        Assert.Equal({"2026/12/06 22:10", "[字幕组] 药屋少女的呢喃 第01话 简体", "276.4MB", "http://share.dmhy.org/topics/view/4_c0ffee00112233445566778899aabbccddeeff00.html"}, Row(form.lvResources, 1))
        Assert.Contains("描述: [Team] Spy Family - 02 [720p]", Ui(Function() form.lvResources.Items(0).ToolTipText))
        Assert.Contains("正在连接到 http://share.dmhy.org/topics/list/page/2 ...", Ui(Function() form.txtMessage.Text))
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunningDownload()
        Dim form As fDMHY = Harness.Dmhy()
        CancelRunningDownload(form.cmdConnect, form.cmdCancelAll)
        Assert.EndsWith("操作已取消。", LastLog(form.txtMessage))
    End Sub

    <Fact>
    Public Sub DoubleClickFetchesTheRowsMagnetLinkAndDescription()
        Dim form As fDMHY = LoadDmhyPage(1)
        Ui(Sub() form.lvResources.Items(1).Selected = True)
        ' OnItemActivate is what activating a row by double-click raises, so calling it imitates
        ' one.
        Raise(form.lvResources, "OnItemActivate", EventArgs.Empty)
        Assert.True(WaitUntil(Function() Ui(Function() form.txtMagnetLink.Text) = "magnet:?xt=urn:btih:FEDCBA9876543210FEDCBA9876543210FEDCBA98"))
        Assert.Equal("[字幕组] 药屋少女的呢喃 第02话 简体", Ui(Function() form.txtResourceDescription.Text))
    End Sub

    <Fact>
    Public Sub ARowWithoutAnAddressLogsTheErrorInsteadOfFetching()
        Dim form As fDMHY = LoadDmhyPage(1)
        ' The row as the list parser leaves it when a title cell holds no link.
        Ui(Sub() form.lvResources.Items.Add(New ListViewItem({"#Error", "#Error", "#Error", "#Error"})).Selected = True)
        Click(form.cmdGetMagnet)
        Assert.Contains("URI", LastLog(form.txtMessage))
    End Sub

    <Fact>
    Public Sub CopyPutsTheMagnetLinkOnTheClipboard()
        Const LINK As String = "magnet:?xt=urn:btih:DEADBEEF00000000111111112222222233333333"
        Dim form As fDMHY = LoadDmhyPage(1)
        Ui(Sub() form.lvResources.Items(0).Selected = True)
        Click(form.cmdGetMagnet)
        Assert.True(WaitUntil(Function() Ui(Function() form.txtMagnetLink.Text) = LINK))
        Assert.Equal(LINK, ConfirmCopy(Sub() form.cmdCopyMagnetLink.PerformClick()))
    End Sub
End Class
