''' <summary>
''' Runs the program as its own Sub Main does, on a thread of its own, with its downloads pointed at
''' the sites stand-in through http_proxy. Each test acts on the forms on that thread.
''' </summary>
Friend Module Harness

    Private m_Sites As Process
    Private m_Port As Integer
    Private m_Program As Thread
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
        Assert.True(WaitUntil(Function() m_Sites.StandardOutput.ReadLine() IsNot Nothing))
    End Sub

    ''' <summary>The running program's main form; starts the program when it is not running.</summary>
    Public Function MainForm() As fMain
        StartSites()
        If m_Program Is Nothing OrElse Not m_Program.IsAlive Then
            m_Main = Nothing
            m_Program = New Thread(Sub() GetType(fMain).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
            m_Program.SetApartmentState(ApartmentState.STA)
            m_Program.Start()
            Assert.True(WaitUntil(Function()
                                      m_Main = Application.OpenForms.OfType(Of fMain).FirstOrDefault(Function(f) f.IsHandleCreated AndAlso f.Visible)
                                      Return m_Main IsNot Nothing
                                  End Function))
        End If
        Return m_Main
    End Function

    Public Function ProgramEnded() As Boolean
        Return m_Program.Join(10000)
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

    ''' <summary>Clicks the button when it is enabled, then waits until the download it starts has ended.</summary>
    Public Sub ClickAndWait(ByVal button As Button, ByVal cancel As Button)
        Ui(Sub() button.PerformClick())
        Assert.True(WaitUntil(Function() Ui(Function() button.Enabled AndAlso Not cancel.Enabled)))
    End Sub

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
