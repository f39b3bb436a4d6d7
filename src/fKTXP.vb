' Lets the user browse a torrent index site: it downloads a page of shows, lists them, and on a
' double-click downloads one page of that show's resources into a list view with magnet and
' torrent links. A single WebClient carries every request, and the DownloadTokens value passed as
' its user state tells the shared completion handler which page layout to parse. Each button
' checks IsBusy, so only one request runs at a time. Controls are disabled while a request runs
' and re-enabled when it finishes, whatever the outcome. Closing the form only hides it, so the
' lists and links survive until it is shown again.
Imports System.Net

Public Class fKTXP

    Private Const DEFAULT_ADDRESS As String = "http://bt.ktxp.com/playbill.php"
    Private Const KTXP_ROOT As String = "http://bt.ktxp.com"
    ''' <summary>
    ''' The {0} slot takes the info hash cut from a resource's torrent link in the Resources branch
    ''' of the completion handler.
    ''' </summary>
    Private Const MAGNET_GEN_FORMAT As String = "magnet:?xt=urn:btih:{0}&tr.0=http://tracker.ktxp.com:6868/announce&tr.1=udp://tracker.ktxp.com:6868/announce"
    Private Const TOOLTIP_TEXT_FORMAT As String = "发布时间: {0}" & vbCrLf & "描述: {1}" & vbCrLf & "大小: {2}"

    ''' <summary>
    ''' Lets InitializeControls run only once, so the WebClient handlers are attached only once;
    ''' attaching them twice would parse every download twice.
    ''' </summary>
    Private m_bIsLoaded As Boolean = False
    ''' <summary>
    ''' Holds one link per entry of lstPrograms, in the same order. Both are filled together in the
    ''' Programs branch and cleared together in ClearControls, so an item's list index is also its
    ''' link's index.
    ''' </summary>
    Private m_colProgramLinks As New List(Of String)
    Private m_colResourceLinks As New List(Of String)
    ''' <summary>
    ''' The one client for all downloads. Its IsBusy flag is what keeps requests from overlapping.
    ''' </summary>
    Private WC As New WebClient

    ''' <summary>
    ''' The index into m_colProgramLinks used by cmdLoadPage. It is set on double-click and starts
    ''' at 0, so Load Page before any double-click uses the first show.
    ''' </summary>
    Private Property CurrentProgramIndex As Integer

    ''' <summary>
    ''' Passed as the userToken of DownloadDataAsync and read back from e.UserState to pick the
    ''' parser.
    ''' </summary>
    Private Enum DownloadTokens
        Programs
        Resources
        Links
    End Enum

    Private Sub NewLog(ByVal Message As String)
        Dim strText As String = String.Format("[{0}] {1}" & vbCrLf, Date.Now.ToString, Message)
        txtMessage.AppendText(strText)
    End Sub

    ''' <summary>
    ''' cmdCancelAll is always set to the opposite of the other controls, so Cancel is usable only
    ''' while a download is running.
    ''' </summary>
    Private Sub EnableControls(ByVal Enabled As Boolean)
        lstPrograms.Enabled = Enabled
        lvResources.Enabled = Enabled
        cmdConnect.Enabled = Enabled
        cmdCancelAll.Enabled = Not Enabled
    End Sub

    Private Sub ClearControls()
        lstPrograms.Items.Clear()
        lvResources.Items.Clear()
        m_colProgramLinks.Clear()
        ' Paging reads m_colProgramLinks, so it waits for the next show list.
        lblPage.Enabled = False
        txtPageNumber.Enabled = False
        cmdLoadPage.Enabled = False
    End Sub

    Private Sub WC_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        NewLog("Status: " & e.ProgressPercentage.ToString & "%")
    End Sub

    ''' <summary>
    ''' Decodes the body as UTF-8. On cancel or error strSource stays empty, so parsing is skipped
    ''' but EnableControls(True) at the end still unlocks the form.
    ''' </summary>
    Private Sub WC_DownloadDataCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadDataCompletedEventArgs)
        Dim token As DownloadTokens = CType(e.UserState, DownloadTokens)
        Dim strSource As String = String.Empty

        If e.Cancelled Then
            NewLog("操作已取消。")
        ElseIf e.Error IsNot Nothing Then
            NewLog(e.Error.Message)
        Else
            strSource = System.Text.Encoding.UTF8.GetString(e.Result)
        End If
        If Not String.IsNullOrEmpty(strSource) Then
            ' The HTML is written into an mshtml document so its elements can be queried by tag
            ' name.
            Dim Doc As New mshtml.HTMLDocumentClass
            Dim iDoc As mshtml.IHTMLDocument2 = Doc
            iDoc.write(strSource)
            Select Case token
                Case DownloadTokens.Programs
                    ' Each dd element is one show: its text becomes the list entry and its first
                    ' child's href becomes the show's link.
                    Dim colElements As mshtml.IHTMLElementCollection = Doc.getElementsByTagName("dd")
                    If Not colElements Is Nothing Then
                        For Each Elem As mshtml.IHTMLElement In colElements
                            lstPrograms.Items.Add(Elem.innerText)
                            Dim lnkElement As mshtml.IHTMLElement = TryCast(TryCast(Elem.children, mshtml.IHTMLElementCollection).item(), mshtml.IHTMLElement)
                            Dim strLink As String = TryCast(lnkElement.getAttribute("href", 0), String)
                            ' Drops the first six characters of the href before prefixing the
                            ' root. For example, "about:/x.php?id=1" becomes KTXP_ROOT &
                            ' "/x.php?id=1".
                            strLink = KTXP_ROOT & strLink.Substring(6)
                            m_colProgramLinks.Add(strLink)
                        Next Elem
                        ' Paging controls stay disabled until a show list with shows has been parsed.
                        lblPage.Enabled = m_colProgramLinks.Count > 0
                        txtPageNumber.Enabled = m_colProgramLinks.Count > 0
                        cmdLoadPage.Enabled = m_colProgramLinks.Count > 0
                    Else
                        NewLog("An error occurred.")
                    End If
                Case DownloadTokens.Resources
                    ' Each tr is one resource row, and rows whose parent is a thead are skipped as
                    ' headers.
                    Dim colElements As mshtml.IHTMLElementCollection = Doc.getElementsByTagName("tr")
                    If Not colElements Is Nothing Then
                        ' Declared outside the loop, so a field a row doesn't set keeps the
                        ' previous row's value. For example, when colTDs or colA is Nothing, the
                        ' new item repeats the earlier name and links.
                        Dim strDate As String = String.Empty, strName As String = String.Empty, strHash As String = String.Empty
                        Dim strLink As String = String.Empty, strSize As String = String.Empty, strMagnet As String = String.Empty
                        Dim strTorrent As String = String.Empty
                        Dim colNewItems As New List(Of ListViewItem)

                        For Each Elem As mshtml.IHTMLElement In colElements
                            If Elem.parentElement Is Nothing OrElse String.Compare(Elem.parentElement.tagName, "thead", True) = 0 Then
                                Continue For
                            End If
                            Dim colTDs As mshtml.IHTMLElementCollection = TryCast(Elem.children, mshtml.IHTMLElementCollection)
                            If Not colTDs Is Nothing Then
                                ' Cells are read by position: 0 is the date, 2 holds the link and
                                ' name, and 3 is the size. Cell 1 is not read.
                                Dim tdDate As mshtml.IHTMLElement = TryCast(colTDs.item(0), mshtml.IHTMLElement)
                                If Not tdDate Is Nothing Then
                                    strDate = tdDate.innerText
                                Else
                                    strDate = "#Error"
                                End If
                                Dim tdName As mshtml.IHTMLElement = TryCast(colTDs.item(2), mshtml.IHTMLElement)
                                If Not tdName Is Nothing Then
                                    Dim colA As mshtml.IHTMLElementCollection = TryCast(tdName.children, mshtml.IHTMLElementCollection)
                                    If Not colA Is Nothing Then
                                        Dim lnkName As mshtml.IHTMLElement = TryCast(colA.item(0), mshtml.IHTMLElement)
                                        If Not lnkName Is Nothing Then
                                            strLink = TryCast(lnkName.getAttribute("href", 0), String)
                                            Dim intLastIndex As Integer = strLink.LastIndexOf("/"c)
                                            ' The hash is the text after the last "/" with its
                                            ' final 8 characters removed. For example,
                                            ' ".../abc123.torrent" becomes "abc123.torrent" and
                                            ' then "abc123".
                                            strHash = strLink.Substring(intLastIndex + 1, strLink.Length - intLastIndex - 1)
                                            strHash = strHash.Substring(0, strHash.Length - 8)
                                            strMagnet = String.Format(MAGNET_GEN_FORMAT, strHash)
                                            ' Uses the same six-character trim as the show links.
                                            strTorrent = KTXP_ROOT & strLink.Substring(6)
                                        Else
                                            ' "#Error" marks a field that couldn't be read; it is
                                            ' shown in the list and copied like any other value.
                                            strMagnet = "#Error"
                                            strTorrent = "#Error"
                                        End If
                                        Dim spanName As mshtml.IHTMLElement = TryCast(colA.item(1), mshtml.IHTMLElement)
                                        If Not spanName Is Nothing Then
                                            strName = spanName.innerText
                                        Else
                                            strName = "#Error"
                                        End If
                                    End If
                                Else
                                    strName = "#Error"
                                    strMagnet = "#Error"
                                    strTorrent = "#Error"
                                End If
                                Dim tdSize As mshtml.IHTMLElement = TryCast(colTDs.item(3), mshtml.IHTMLElement)
                                If Not tdSize Is Nothing Then
                                    strSize = tdSize.innerText
                                Else
                                    strSize = "#Error"
                                End If
                            End If
                            ' Subitem order matches the columns added in InitializeControls. The
                            ' magnet is at index 3 and the torrent link at index 4, the indices
                            ' the selection and popup handlers read.
                            Dim ItemX As New ListViewItem(strDate)
                            ItemX.SubItems.Add(strName)
                            ItemX.SubItems.Add(strSize)
                            ItemX.SubItems.Add(strMagnet)
                            ItemX.SubItems.Add(strTorrent)
                            ItemX.ToolTipText = String.Format(TOOLTIP_TEXT_FORMAT, strDate, strName, strSize)
                            colNewItems.Add(ItemX)
                        Next Elem
                        ' The rows are added in one AddRange after the loop instead of one at a
                        ' time.
                        lvResources.Items.AddRange(colNewItems.ToArray)
                        lvResources.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                        ' Copy Magnet is turned on once any row exists. Nothing in this handler
                        ' turns it off again.
                        If lvResources.Items.Count > 0 Then
                            cmdCopyMagnet.Enabled = True
                        End If
                    End If
                ' The Links token has no parser. Any value outside the enum throws.
                Case DownloadTokens.Links
                Case Else
                    Throw New Exception("Catcher01")
            End Select
            Doc.close()
            ' Dropping the reference and forcing a collection lets the runtime release the COM
            ' document now instead of at a later collection.
            Doc = Nothing
            GC.Collect()
        End If
        ' Reached after success, cancel and error alike, so the form never stays locked after a
        ' finished request.
        EnableControls(True)
    End Sub

    Private Sub fKTXP_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close and hiding the form keeps this instance and its state. The main
        ' form's menu check is cleared so it matches the hidden form.
        e.Cancel = True
        My.Forms.fMain.mnuSitesKTXP.Checked = False
        Me.Hide()
    End Sub

    Private Sub fKTXP_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not m_bIsLoaded Then
            InitializeControls()
            Me.DoubleBuffered = True
            m_bIsLoaded = True
        End If
    End Sub

    Private Sub InitializeControls()
        ' The column order here defines the subitem indices used throughout the form.
        lvResources.Columns.Clear()
        lvResources.Columns.Add("发布时间")
        lvResources.Columns.Add("描述")
        lvResources.Columns.Add("大小")
        lvResources.Columns.Add("磁力链接")
        lvResources.Columns.Add("种子文件")
        lvResources.FullRowSelect = True
        lvResources.MultiSelect = False

        txtSourcePage.Text = DEFAULT_ADDRESS

        AddHandler WC.DownloadProgressChanged, AddressOf WC_DownloadProgressChanged
        AddHandler WC.DownloadDataCompleted, AddressOf WC_DownloadDataCompleted

        EnableControls(True)

        ' Paging stays off until a show list with shows has been parsed.
        lblPage.Enabled = False
        txtPageNumber.Enabled = False
        cmdLoadPage.Enabled = False
        mnuPopupSaveTorrentFile.Enabled = False
        cmdCopyMagnet.Enabled = False

        lvResources.ShowItemToolTips = True

        ClearControls()
    End Sub

    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConnect.Click
        ' ClearControls runs before the request so the new show list isn't appended to the old
        ' one. New Uri needs the text box to hold an absolute URL.
        If WC.IsBusy Then
            NewLog("正在处理，请稍候...")
        Else
            NewLog("正在连接到 " & txtSourcePage.Text & " ...")
            ClearControls()
            EnableControls(False)
            WC.DownloadDataAsync(New Uri(txtSourcePage.Text), DownloadTokens.Programs)
        End If
    End Sub

    Private Sub cmdCancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelAll.Click
        If WC.IsBusy Then
            ' Cancelling makes the completion handler run with e.Cancelled set, which logs the
            ' cancel and re-enables the controls.
            WC.CancelAsync()
        End If
    End Sub

    Private Sub lstPrograms_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstPrograms.MouseDoubleClick
        If lstPrograms.SelectedItems.Count > 0 Then
            ' Records the chosen show, resets the page to the minimum and reuses the Load Page
            ' handler through PerformClick.
            CurrentProgramIndex = lstPrograms.SelectedIndex
            txtPageNumber.Value = txtPageNumber.Minimum
            cmdLoadPage.PerformClick()
        End If
    End Sub

    Private Sub cmdLoadPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoadPage.Click
        If WC.IsBusy Then
            NewLog("正在处理，请稍候...")
        Else
            Dim intPages As Integer = 0
            ' Text that isn't a number leaves intPages at 0, and anything below 1 becomes 1. The
            ' corrected value is written back, so "abc" or "0" shows as 1.
            Integer.TryParse(txtPageNumber.Text, intPages)
            If intPages < 1 Then
                intPages = 1
            End If
            txtPageNumber.Text = CStr(intPages)
            ' Appends the page to the stored show link. For example, page 3 gives the link
            ' followed by "&page=3".
            Dim strLink As String = m_colProgramLinks.Item(CurrentProgramIndex) & "&page=" & intPages
            lvResources.Items.Clear()
            m_colResourceLinks.Clear()
            NewLog("正在连接到 " & strLink & " ...")
            EnableControls(False)
            WC.DownloadDataAsync(New Uri(strLink), DownloadTokens.Resources)
        End If
    End Sub

    Private Sub lvResources_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvResources.MouseClick
        ' The popup opens at the click point, and only for a right-click while a row is selected.
        If (lvResources.SelectedItems.Count > 0) AndAlso (e.Button = Windows.Forms.MouseButtons.Right) Then
            ctxPopup.Show(lvResources, e.Location)
        End If
    End Sub

    Private Sub lvResources_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResources.ItemActivate
        ' Activating a row copies the magnet already put in txtMagnetLink by the selection
        ' handler.
        cmdCopyMagnet.PerformClick()
    End Sub

    Private Sub lvResources_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvResources.SelectedIndexChanged
        If lvResources.SelectedItems.Count > 0 Then
            ' Follows the selection. When the selection is cleared, the box keeps the last magnet.
            txtMagnetLink.Text = lvResources.SelectedItems.Item(0).SubItems.Item(3).Text
        End If
    End Sub

    Private Sub cmdCopyMagnet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyMagnet.Click
        ' An empty box copies nothing and shows no message.
        If txtMagnetLink.Text.Length > 0 Then
            Clipboard.SetText(txtMagnetLink.Text)
            MessageBox.Show("复制成功: " & vbCrLf & txtMagnetLink.Text, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mnuPopupCopyMagnetLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupCopyMagnetLink.Click
        cmdCopyMagnet.PerformClick()
    End Sub

    Private Sub mnuPopupOpenMagnetLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupOpenMagnetLink.Click
        If lvResources.SelectedItems.Count > 0 Then
            Dim strLink As String = lvResources.SelectedItems.Item(0).SubItems.Item(3).Text
            ' Process.Start hands the magnet URI to whatever application is registered for it.
            ' Where nothing can open it (the "#Error" placeholder, say), the error is logged.
            Try
                System.Diagnostics.Process.Start(strLink)
            Catch ex As System.ComponentModel.Win32Exception
                NewLog(ex.Message)
            End Try
        End If
    End Sub

    Private Sub mnuPopupCopyTorrentLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupCopyTorrentLink.Click
        If lvResources.SelectedItems.Count > 0 Then
            ' Reads the torrent link column, index 4.
            Dim strLink As String = lvResources.SelectedItems.Item(0).SubItems.Item(4).Text
            Clipboard.SetText(strLink)
            MessageBox.Show("复制成功: " & vbCrLf & strLink, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub mnuPopupSaveTorrentFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPopupSaveTorrentFile.Click

    End Sub
End Class
