''' <summary>
''' Exercises the KTXP window: the show list from the playbill page, a show's torrent pages,
''' page-number clamping, a selected row's magnet link, the right-click popup, and cancelling. Shows
''' and rows arrive newest first, three rows to a page, as the sites server serves them.
''' </summary>
Public Class KtxpTests

    <Fact>
    Public Sub ConnectListsTheShowsOnce()
        ' Connecting a second time must not repeat the shows in the list.
        LoadKtxpShows()
        Dim form As fKTXP = LoadKtxpShows()
        Assert.Equal({"葬送的芙莉莲", "药屋少女的呢喃", "Spy Family"}, Ui(Function() form.lstPrograms.Items.Cast(Of String).ToArray))
    End Sub

    <Fact>
    Public Sub DoubleClickAndLoadListAShowsTorrentsPageByPage()
        Dim form As fKTXP = LoadKtxpShow(0)
        Assert.Equal(3, Ui(Function() form.lvResources.Items.Count))
        Ui(Sub() form.txtPageNumber.Text = "2")
        Click(form.cmdLoadPage)
        AwaitDownload(form.cmdConnect, form.cmdCancelAll)
        ' Page 2 of the first show starts with id 1. The search page carries only the torrent
        ' link, so the magnet cell holds that link's hash plus tracker parameters, and the
        ' root-relative link reads back with the site address in front.
        Assert.Equal({"2026/12/01 20:30", "[字幕组] 葬送的芙莉莲 第01话 1080p", "512.3MB",
                      "magnet:?xt=urn:btih:3B245504CF5F11BBDBE1201CEA6A6BF45AEE1BC0&tr.0=http://tracker.ktxp.com:6868/announce&tr.1=udp://tracker.ktxp.com:6868/announce",
                      "http://bt.ktxp.com/down/1/3B245504CF5F11BBDBE1201CEA6A6BF45AEE1BC0.torrent"}, Row(form.lvResources, 0))
    End Sub

    <Fact>
    Public Sub APageNumberBelowOneLoadsPageOne()
        Dim form As fKTXP = LoadKtxpShow(2)
        Ui(Sub() form.txtPageNumber.Text = "0")
        Click(form.cmdLoadPage)
        AwaitDownload(form.cmdConnect, form.cmdCancelAll)
        ' The server has no page 0, so the form must request page 1 and put 1 back in the box; the
        ' third show has only two rows.
        Assert.Equal("1", Ui(Function() form.txtPageNumber.Text))
        Assert.Equal(2, Ui(Function() form.lvResources.Items.Count))
    End Sub

    <Fact>
    Public Sub SelectingARowShowsItsMagnetLinkAndCopyCopiesIt()
        Dim form As fKTXP = LoadKtxpShow(1)
        Ui(Sub() form.lvResources.Items(1).Selected = True)
        Dim link As String = Ui(Function() form.txtMagnetLink.Text)
        Assert.StartsWith("magnet:?xt=urn:btih:C0FFEE00112233445566778899AABBCCDDEEFF00&", link)
        Assert.Equal(link, ConfirmCopy(Sub() form.cmdCopyMagnet.PerformClick()))
    End Sub

    <Fact>
    Public Sub RightClickOpensThePopupThatCopiesTheTorrentAddress()
        Dim form As fKTXP = LoadKtxpShow(1)
        Ui(Sub() form.lvResources.Items(0).Selected = True)
        Raise(form.lvResources, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
        Assert.True(Ui(Function() form.ctxPopup.Visible))
        Assert.Equal("http://bt.ktxp.com/down/7/FEDCBA9876543210FEDCBA9876543210FEDCBA98.torrent",
                     ConfirmCopy(Sub() form.mnuPopupCopyTorrentLink.PerformClick()))
    End Sub

    <Fact>
    Public Sub CancelStopsTheRunningDownload()
        Dim form As fKTXP = LoadKtxpShows()
        CancelRunningDownload(form.cmdConnect, form.cmdCancelAll)
        Assert.EndsWith("操作已取消。", LastLog(form.txtMessage))
        ' The show list is gone, so no page of a show can be loaded.
        Assert.False(Ui(Function() form.cmdLoadPage.Enabled))
    End Sub
End Class
