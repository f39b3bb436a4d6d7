''' <summary>
''' Runs the program as its own Sub Main does, on a thread of its own, with its downloads pointed at
''' the sites stand-in through http_proxy. Each test acts on the forms on that thread.
''' </summary>
Friend Module Harness

    Private m_Sites As Process
    Private m_Port As Integer
    Private m_Program As Thread
    Private ReadOnly m_Ended As New ManualResetEvent(False)
    Private ReadOnly m_Restart As New AutoResetEvent(False)
    Private m_Main As fMain

    Private Sub StartSites()
        If m_Sites IsNot Nothing Then Return
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        m_Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim exe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sites.exe")
        m_Sites = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & m_Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() m_Sites.Kill()
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & m_Port)
        m_Sites.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' The running program's main form; starts the program when it is not running. The program
    ''' always runs on the same thread: Mono posts download completions to the first thread that ran
    ''' a form, so a new program thread would never see them.
    ''' </summary>
    Public Function MainForm() As fMain
        StartSites()
        If m_Program Is Nothing Then
            m_Program = New Thread(Sub()
                                       Do
                                           GetType(fMain).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}})
                                           ' The hidden site windows go with the program, as they do when its process ends.
                                           For Each form As Form In Application.OpenForms.Cast(Of Form).ToArray
                                               form.Dispose()
                                           Next
                                           m_Ended.Set()
                                           m_Restart.WaitOne()
                                       Loop
                                   End Sub) With {.IsBackground = True}
            m_Program.SetApartmentState(ApartmentState.STA)
            m_Program.Start()
        ElseIf m_Ended.WaitOne(0) Then
            m_Ended.Reset()
            m_Restart.Set()
        Else
            Return m_Main
        End If
        m_Main = Nothing
        Assert.True(WaitUntil(Function()
                                  m_Main = Application.OpenForms.OfType(Of fMain).FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible)
                                  Return m_Main IsNot Nothing
                              End Function))
        Return m_Main
    End Function

    Public Function ProgramEnded() As Boolean
        Return m_Ended.WaitOne(10000)
    End Function

    ''' <summary>Runs the code on the program's thread and waits for it.</summary>
    Public Function Ui(Of T)(ByVal code As Func(Of T)) As T
        Return CType(MainForm().Invoke(code), T)
    End Function

    Public Sub Ui(ByVal code As Action)
        MainForm().Invoke(code)
    End Sub

    ''' <summary>Starts the code on the program's thread without waiting, for code that opens a modal dialog.</summary>
    Public Sub Post(ByVal code As Action)
        MainForm().BeginInvoke(code)
    End Sub

    Public Function WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until condition()
            If Date.Now > deadline Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>The site window, shown through its menu item as a user shows it.</summary>
    Public Function Dmhy() As fDMHY
        Return Site(Function(main) main.mnuSitesDMHY, Function() Global.AMG.My.MyProject.Forms.fDMHY)
    End Function

    Public Function Ktxp() As fKTXP
        Return Site(Function(main) main.mnuSitesKTXP, Function() Global.AMG.My.MyProject.Forms.fKTXP)
    End Function

    Private Function Site(Of TForm As Form)(ByVal item As Func(Of fMain, ToolStripMenuItem), ByVal form As Func(Of TForm)) As TForm
        Dim main As fMain = MainForm()
        Return Ui(Function()
                      If Not item(main).Checked Then item(main).PerformClick()
                      Return form()
                  End Function)
    End Function

    ''' <summary>
    ''' Keeps the sites stand-in, which answers one connection at a time, busy until disposed, so a
    ''' download started meanwhile stays running.
    ''' </summary>
    Public Function HoldSites() As IDisposable
        Return New TcpClient("127.0.0.1", m_Port)
    End Function

    Public Sub Click(ByVal button As Button)
        Ui(Sub() button.PerformClick())
    End Sub

    ''' <summary>Waits until the running download has ended and the buttons are back.</summary>
    Public Sub AwaitDownload(ByVal connect As Button, ByVal cancel As Button)
        Assert.True(WaitUntil(Function() Ui(Function() connect.Enabled AndAlso Not cancel.Enabled)))
    End Sub

    ''' <summary>Starts a download with the connect button and cancels it while it runs.</summary>
    Public Sub CancelRunningDownload(ByVal connect As Button, ByVal cancel As Button)
        Using HoldSites()
            Click(connect)
            Click(cancel)
            AwaitDownload(connect, cancel)
        End Using
    End Sub

    Public Function LastLog(ByVal log As TextBox) As String
        Return Ui(Function() log.Lines.Last(Function(line) line.Length > 0))
    End Function

    Public Function LoadDmhyPage(ByVal page As Integer) As fDMHY
        Dim form As fDMHY = Dmhy()
        Ui(Sub() form.txtPageNumber.Value = page)
        Click(form.cmdConnect)
        AwaitDownload(form.cmdConnect, form.cmdCancelAll)
        Return form
    End Function

    Public Function LoadKtxpShows() As fKTXP
        Dim form As fKTXP = Ktxp()
        Click(form.cmdConnect)
        AwaitDownload(form.cmdConnect, form.cmdCancelAll)
        Return form
    End Function

    ''' <summary>Lists the torrents of the show at this index, double-clicked as a user does.</summary>
    Public Function LoadKtxpShow(ByVal index As Integer) As fKTXP
        Dim form As fKTXP = LoadKtxpShows()
        Ui(Sub() form.lstPrograms.SelectedIndex = index)
        Raise(form.lstPrograms, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
        AwaitDownload(form.cmdConnect, form.cmdCancelAll)
        Return form
    End Function

    Public Function Row(ByVal list As ListView, ByVal index As Integer) As String()
        Return Ui(Function() list.Items(index).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(cell) cell.Text).ToArray)
    End Function

    ''' <summary>Closes the message box that confirms a copy, and returns what the clipboard holds.</summary>
    Public Function ConfirmCopy(ByVal click As Action) As String
        Post(click)
        Dim box As Form = Nothing
        Assert.True(WaitUntil(Function()
                                  box = Application.OpenForms.OfType(Of Form).FirstOrDefault(Function(f) f.Text = "AMG" AndAlso f.Visible)
                                  Return box IsNot Nothing
                              End Function))
        Ui(Sub() box.Close())
        Return Ui(Function() Clipboard.GetText)
    End Function

    ''' <summary>Raises a protected event of a control, as a mouse gesture there does.</summary>
    Public Sub Raise(ByVal control As Control, ByVal handler As String, ByVal e As EventArgs)
        Ui(Sub() control.GetType.GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {e}))
    End Sub
End Module
