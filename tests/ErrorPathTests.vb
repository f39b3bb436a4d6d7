''' <summary>
''' Checks the refusal and failure paths of both site windows: a request made while another is held
''' busy, a page past the end that the server answers with 404, and a copy with an empty link box.
''' Holding the single-connection server open keeps a download running long enough to test the busy
''' state.
''' </summary>
Public Class ErrorPathTests

    <Fact>
    Public Sub ASecondRequestWhileOneRunsIsRefused()
        Dim dmhy As fDMHY = LoadDmhyPage(1)
        Dim ktxp As fKTXP = LoadKtxpShow(0)
        Ui(Sub() dmhy.lvResources.Items(2).Selected = True)
        Using HoldSites()
            Click(dmhy.cmdGetMagnet)
            Click(dmhy.cmdConnect)
            Assert.EndsWith("正在处理，请稍候...", LastLog(dmhy.txtMessage))
            ' The refused Connect leaves the three rows already loaded in place.
            Assert.Equal(3, Ui(Function() dmhy.lvResources.Items.Count))
            Click(ktxp.cmdLoadPage)
            Click(ktxp.cmdLoadPage)
            Assert.EndsWith("正在处理，请稍候...", LastLog(ktxp.txtMessage))
        End Using
        AwaitDownload(ktxp.cmdConnect, ktxp.cmdCancelAll)
        ' Once the hold is released, the held magnet request for row 2 still completes.
        Assert.True(WaitUntil(Function() Ui(Function() dmhy.txtMagnetLink.Text).EndsWith("89ABCDEF0123456789ABCDEF0123456789ABCDEF")))
    End Sub

    <Fact>
    Public Sub AFailedDownloadIsLoggedAndTheButtonsComeBack()
        ' Page 4 starts at row 10, which is past the data, so the server answers 404.
        Dim dmhy As fDMHY = LoadDmhyPage(4)
        Assert.Contains("(404)", LastLog(dmhy.txtMessage))
        Dim ktxp As fKTXP = LoadKtxpShow(0)
        Ui(Sub() ktxp.txtPageNumber.Text = "3")
        Click(ktxp.cmdLoadPage)
        AwaitDownload(ktxp.cmdConnect, ktxp.cmdCancelAll)
        Assert.Contains("(404)", LastLog(ktxp.txtMessage))
    End Sub

    <Fact>
    Public Sub CopyWithAnEmptyLinkBoxDoesNothing()
        Dim dmhy As fDMHY = LoadDmhyPage(1)
        Dim ktxp As fKTXP = LoadKtxpShow(0)
        For Each pair In {Tuple.Create(dmhy.txtMagnetLink, dmhy.cmdCopyMagnetLink), Tuple.Create(ktxp.txtMagnetLink, ktxp.cmdCopyMagnet)}
            Ui(Sub()
                   pair.Item1.Clear()
                   Clipboard.SetText("unchanged")
               End Sub)
            Assert.True(Ui(Function() pair.Item2.Enabled))
            Dim click As IAsyncResult = MainForm().BeginInvoke(New Action(Sub() pair.Item2.PerformClick()))
            ' A modal message box would block the posted click, so the wait would time out.
            Assert.True(click.AsyncWaitHandle.WaitOne(5000), "a message box opened")
            Assert.Equal("unchanged", Ui(Function() Clipboard.GetText))
        Next
    End Sub
End Class
