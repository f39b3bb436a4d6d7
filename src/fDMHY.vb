' A form that reads a paged listing of resources into a list view and, on request, fetches one
' resource's page to pull out its magnet link. One shared WebClient does both downloads. The token
' passed with each request tells the single completion handler which kind of page arrived, so it
' knows whether to parse table rows or search for the link. Connecting controls are switched off
' when a listing is requested and switched back on in the completion handler, whatever the
' outcome. Closing the form only hides it, so its state and WebClient last for the life of the
' main form.
Imports System.ComponentModel
Imports System.Net
Imports System.Text

Public Class fDMHY
    Private Const DEFAULT_ADDRESS As String = "http://share.dmhy.org/topics/list/"
    Private Const DMHY_ROOT As String = "http://share.dmhy.org"

    Private Enum DownloadTokens
        MainPage = 0
        ResourcePage = 1
    End Enum

    ''' <summary>
    ''' Tooltip shown on each list row; its placeholders take the date, the description and the
    ''' size, in that order.
    ''' </summary>
    Private Const TOOLTIP_TEXT_FORMAT As String = "发布时间: {0}" & vbCrLf & "描述: {1}" & vbCrLf & "大小: {2}"

    ''' <summary>
    ''' Guards InitializeControls so the WebClient handlers are attached only once; a second
    ''' attachment would make each completion run twice.
    ''' </summary>
    Private m_bIsLoaded As Boolean = False
    Private WC As New System.Net.WebClient
    ''' <summary>
    ''' Holds one address per parsed row, in the same order as the list view items, including
    ''' "#Error" placeholders.
    ''' </summary>
    Private m_colLinks As New List(Of String)

    ''' <summary>
    ''' The title of the row whose page is being fetched, saved at click time and shown only when
    ''' that page's download completes.
    ''' </summary>
    Private m_strCurrentDescription As String = String.Empty

    Private Sub NewLog(ByVal Message As String)
        ' Each log entry is prefixed with the current local time and ends with a line break, so
        ' entries stack one per line.
        Dim OneLine As String = String.Format("[{0}] {1}" & vbCrLf, Date.Now.ToString, Message)
        txtMessage.AppendText(OneLine)
    End Sub

    Private Sub WC_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' Fires for every progress report, so one download can log many lines.
        NewLog("Status: " & e.ProgressPercentage & "%")
    End Sub

    Private Sub EnableConnectingControls(ByVal Enabled As Boolean)
        ' The connect controls and the cancel button are always in opposite states, so cancel is
        ' only usable while a listing fetch is pending.
        cmdConnect.Enabled = Enabled
        cmdCancelAll.Enabled = Not Enabled
        txtPageNumber.Enabled = Enabled
        lvResources.Enabled = Enabled
    End Sub

    Private Sub WC_DownloadDataCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadDataCompletedEventArgs)
        ' The token is the boxed enum passed as the user state to DownloadDataAsync; it selects
        ' the parsing branch below.
        Dim token As DownloadTokens = CType(e.UserState, DownloadTokens)
        Dim strContent As String = String.Empty
        If e.Cancelled = True Then
            NewLog("操作已取消。")
        ElseIf e.Error IsNot Nothing Then
            NewLog(e.Error.Message)
        Else
            ' The body is decoded as UTF-8 whatever charset the server declares.
            strContent = Encoding.UTF8.GetString(e.Result)
        End If

        ' On cancel or error the content stays empty, so parsing is skipped but the controls are
        ' still re-enabled below.
        If Not String.IsNullOrEmpty(strContent) Then
            Dim Doc As New mshtml.HTMLDocumentClass

            ' Writing the text through IHTMLDocument2 has MSHTML parse it into a queryable DOM
            ' without any browser window.
            Dim doc2 As mshtml.IHTMLDocument2 = Doc
            doc2.write(strContent)

            Select Case token
                Case DownloadTokens.MainPage
                    Dim colTbodies As mshtml.IHTMLElementCollection = Doc.getElementsByTagName("tbody")
                    If Not colTbodies Is Nothing Then
                        ' Takes the second tbody in the document; item(0) would be the first. If
                        ' there is none, no rows are added.
                        Dim tbody As mshtml.IHTMLElement = TryCast(colTbodies.item(1), mshtml.IHTMLElement)
                        If Not tbody Is Nothing Then
                            Dim colRows As mshtml.IHTMLElementCollection = TryCast(tbody.children, mshtml.IHTMLElementCollection)
                            If Not colRows Is Nothing Then
                                ' Every child of the tbody becomes one list row, even when its
                                ' cells cannot be read; failed fields hold "#Error" instead.
                                Dim enumer As IEnumerator = colRows.GetEnumerator
                                Dim strDatePublished As String = String.Empty
                                Dim strCurrentDescription As String = String.Empty
                                Dim strCurrentSize As String = String.Empty
                                Dim strCurrentURL As String = String.Empty
                                Dim ItemsToAdd As New List(Of ListViewItem)
                                Do While enumer.MoveNext = True
                                    Dim row As mshtml.IHTMLElement = TryCast(enumer.Current, mshtml.IHTMLElement)
                                    If Not row Is Nothing Then
                                        Dim cols As mshtml.IHTMLElementCollection = TryCast(row.children, mshtml.IHTMLElementCollection)
                                        If Not cols Is Nothing Then
                                            ' Only cells 0, 2 and 4 of a row are read: the date,
                                            ' the title and the size.
                                            Dim datecol As mshtml.IHTMLElement = TryCast(cols.item(0), mshtml.IHTMLElement)
                                            If Not datecol Is Nothing Then
                                                Dim datecol_childs As mshtml.IHTMLElementCollection = TryCast(datecol.children, mshtml.IHTMLElementCollection)
                                                If Not datecol_childs Is Nothing Then
                                                    Dim div As mshtml.IHTMLElement = TryCast(datecol_childs.item(0), mshtml.IHTMLElement)
                                                    If Not div Is Nothing Then
                                                        strDatePublished = div.innerText
                                                    Else
                                                        strDatePublished = "#Error"
                                                    End If
                                                Else
                                                    strDatePublished = "#Error"
                                                End If
                                            Else
                                                strDatePublished = "#Error"
                                            End If

                                            Dim thirdcol As mshtml.IHTMLElement = TryCast(cols.item(2), mshtml.IHTMLElement)  'DESCRIPTION

                                            If Not thirdcol Is Nothing Then
                                                Dim thirdcol_childs As mshtml.IHTMLElementCollection = TryCast(thirdcol.children, mshtml.IHTMLElementCollection)
                                                If Not thirdcol_childs Is Nothing Then
                                                    Dim intLinkIndex As Integer
                                                    ' If the title cell starts with a span, the link is
                                                    ' the second child. For example, children [span, a]
                                                    ' give index 1, while [a] gives index 0.
                                                    If thirdcol_childs.length > 0 Then
                                                        Dim firstChild As mshtml.IHTMLElement = TryCast(thirdcol_childs.item(0), mshtml.IHTMLElement)
                                                        If Not firstChild Is Nothing Then
                                                            If String.Compare(firstChild.tagName, "span", True) = 0 Then
                                                                intLinkIndex = 1
                                                            Else
                                                                intLinkIndex = 0
                                                            End If
                                                        Else
                                                            intLinkIndex = 0
                                                        End If

                                                    Else
                                                        intLinkIndex = 0
                                                    End If
                                                    Dim lnkTitle As mshtml.IHTMLElement = TryCast(thirdcol_childs.item(intLinkIndex), mshtml.IHTMLElement)
                                                    If Not lnkTitle Is Nothing Then
                                                        strCurrentDescription = lnkTitle.innerText
                                                        strCurrentURL = TryCast(lnkTitle.getAttribute("href", 0), String)
                                                        ' The first six characters of the href are dropped
                                                        ' before the site root is prefixed, giving an
                                                        ' absolute page address.
                                                        strCurrentURL = DMHY_ROOT & strCurrentURL.Substring(6)
                                                    Else
                                                        strCurrentDescription = "#Error"
                                                        strCurrentURL = "#Error"
                                                    End If
                                                Else
                                                    strCurrentDescription = "#Error"
                                                    strCurrentURL = "#Error"
                                                End If
                                            Else
                                                strCurrentDescription = "#Error"
                                                strCurrentURL = "#Error"
                                            End If

                                            Dim lastcol As mshtml.IHTMLElement = TryCast(cols.item(4), mshtml.IHTMLElement)
                                            If Not lastcol Is Nothing Then
                                                strCurrentSize = lastcol.innerText
                                            Else
                                                strCurrentSize = "#Error"
                                            End If
                                        Else
                                            strDatePublished = "#Error"
                                            strCurrentDescription = "#Error"
                                            strCurrentURL = "#Error"
                                            strCurrentSize = "#Error"
                                        End If
                                    Else
                                        strDatePublished = "#Error"
                                        strCurrentDescription = "#Error"
                                        strCurrentURL = "#Error"
                                        strCurrentSize = "#Error"
                                    End If

                                    Dim current As New ListViewItem(strDatePublished)
                                    current.SubItems.Add(strCurrentDescription)
                                    current.SubItems.Add(strCurrentSize)
                                    current.SubItems.Add(strCurrentURL)
                                    current.ToolTipText = String.Format(TOOLTIP_TEXT_FORMAT, strDatePublished, strCurrentDescription, strCurrentSize)
                                    m_colLinks.Add(strCurrentURL)
                                    ItemsToAdd.Add(current)

                                Loop
                                ' Rows are collected first and added in one call, so the list is
                                ' filled once rather than per row.
                                lvResources.Items.AddRange(ItemsToAdd.ToArray)
                                lvResources.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
                                ' The copy button only becomes enabled here; its click handler
                                ' checks that a link is actually present.
                                If lvResources.Items.Count > 0 Then cmdCopyMagnetLink.Enabled = True
                                cmdGetMagnet.Enabled = lvResources.Items.Count > 0
                            End If
                        End If
                    End If
                Case DownloadTokens.ResourcePage
                    ' Finds the first magnet href. For example, with href="magnet:?a" starting at
                    ' 10, i moves to 16 and the closing quote is at 25, so Substring(16, 9) yields
                    ' magnet:?a without quotes.
                    Dim i As Integer = strContent.IndexOf("href=""magnet:?")
                    If i >= 0 Then
                        i = i + "href=""".Length
                        Dim j As Integer = strContent.IndexOf(""""c, i)
                        ' If no magnet link or closing quote is found, both text boxes keep their
                        ' previous contents.
                        If j >= 0 Then
                            txtResourceDescription.Text = m_strCurrentDescription
                            txtMagnetLink.Text = strContent.Substring(i, j - i)
                        End If
                    End If
                Case Else
                    ' Only the two tokens are ever passed, so any other value means an unexpected
                    ' state and is raised as an error.
                    Throw New Exception("Catcher01")
            End Select

            ' The MSHTML document is closed and dropped and a collection is forced so the COM
            ' document is freed promptly after each page.
            Doc.close()
            Doc = Nothing
            System.GC.Collect()
        End If
        ' Runs after every completion, whether it succeeded, failed or was cancelled, which undoes
        ' the disabling done when the listing was requested.
        EnableConnectingControls(True)
    End Sub

    Private Sub InitializeControls()
        lvResources.Columns.Clear()
        lvResources.Columns.Add("时间")
        lvResources.Columns.Add("描述")
        lvResources.Columns.Add("大小")
        ' Column order must match the subitems added per row: time, description, size, page
        ' address. cmdGetMagnet reads indexes 1 and 3.
        lvResources.Columns.Add("页面地址")
        lvResources.FullRowSelect = True
        lvResources.MultiSelect = False
        txtSourcePage.Text = DEFAULT_ADDRESS

        lvResources.ShowItemToolTips = True

        cmdGetMagnet.Enabled = False
        cmdCopyMagnetLink.Enabled = False

        AddHandler WC.DownloadProgressChanged, AddressOf WC_DownloadProgressChanged
        AddHandler WC.DownloadDataCompleted, AddressOf WC_DownloadDataCompleted
        EnableConnectingControls(True)
    End Sub


    Private Sub fDMHY_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancelling the close keeps the form alive; it is hidden and the main form's menu check
        ' is cleared to match.
        e.Cancel = True
        fMain.mnuSitesDMHY.Checked = False
        Me.Hide()
    End Sub

    Private Sub fDMHY_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not m_bIsLoaded Then
            InitializeControls()
            Me.DoubleBuffered = True
            m_bIsLoaded = True
        End If
    End Sub


    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConnect.Click
        If WC.IsBusy = True Then
            NewLog("正在处理，请稍候...")
        Else
            ' The page address is the source text plus "page/" plus the number as typed. For
            ' example, source "X/" and page "3" give "X/page/3"; a source without a trailing slash
            ' joins without one.
            Dim URL As String = txtSourcePage.Text & "page/" & txtPageNumber.Text
            NewLog("正在连接到 " & URL & " ...")
            ' The list and the address list are cleared together so they stay parallel.
            lvResources.Items.Clear()
            m_colLinks.Clear()
            EnableConnectingControls(False)
            ' New Uri throws synchronously if the typed address is invalid, before the controls
            ' could be re-enabled by a completion.
            WC.DownloadDataAsync(New Uri(URL), DownloadTokens.MainPage)

        End If
    End Sub

    Private Sub cmdCancelAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelAll.Click
        If WC.IsBusy Then
            ' Cancelling still raises the completion event with Cancelled set, which logs it and
            ' re-enables the controls.
            WC.CancelAsync()
        End If
    End Sub

    Private Sub cmdGetMagnet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetMagnet.Click
        If lvResources.SelectedItems.Count > 0 Then
            ' Only one request at a time is allowed on the shared WebClient; a second
            ' DownloadDataAsync while busy would fail.
            If WC.IsBusy = True Then
                NewLog("正在处理，请稍候...")
            Else
                ' Subitem 1 holds the description and subitem 3 the page address, as added in the
                ' completion handler.
                m_strCurrentDescription = lvResources.SelectedItems(0).SubItems(1).Text
                Dim URL As String = lvResources.SelectedItems(0).SubItems(3).Text
                NewLog("正在连接到 " & lvResources.SelectedItems(0).SubItems(3).Text & " ...")
                ' A row whose title cell could not be read holds "#Error" as its address, which is
                ' no URI: the error is logged like a failed download.
                Try
                    WC.DownloadDataAsync(New Uri(URL), DownloadTokens.ResourcePage)
                Catch ex As UriFormatException
                    NewLog(ex.Message)
                End Try
            End If
        End If
    End Sub

    Private Sub lvResources_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResources.ItemActivate
        ' Activating a row, by double-click or Enter, takes the same path as the button.
        cmdGetMagnet.PerformClick()
    End Sub

    Private Sub cmdCopyMagnetLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopyMagnetLink.Click
        ' Nothing is copied and no message is shown while no magnet link has been extracted.
        If txtMagnetLink.Text.Length > 0 Then
            Clipboard.SetText(txtMagnetLink.Text)
            MessageBox.Show("复制成功:" & vbCrLf & txtMagnetLink.Text, My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
