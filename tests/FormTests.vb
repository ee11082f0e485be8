Imports System.Reflection

''' <summary>
''' Jobs of the window, clicked on the shown default instance My.Forms.frmMain as the program
''' runs it, against the logger stand-in (stubs/logger.py) on 127.0.0.1.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' Open sets this to the default instance of the form and Dispose closes it; a test that closes
    ''' the form itself also sets it to Nothing so that Dispose skips it.
    ''' </summary>
    Private frm As frmMain
    ''' <summary>
    ''' SETTEI.INI, the download folder and the day-of-month log are all looked up in the folder the
    ''' tests run from.
    ''' </summary>
    Private sDir As String = KSPBAS1.KSPMyAppDir()

    ''' <summary>
    ''' The INI is written before the form is shown, so the values the form reads at start come from
    ''' these lines. The download folder is removed so that Downloaded only sees files fetched in
    ''' this test. The 100 ms pump lets the load handlers run.
    ''' </summary>
    Private Sub Open(ParamArray sIni() As String)
        File.WriteAllLines(Path.Combine(sDir, "SETTEI.INI"), sIni)
        If Directory.Exists(Path.Combine(sDir, "download")) Then
            Directory.Delete(Path.Combine(sDir, "download"), True)
        End If
        frm = My.Forms.frmMain
        frm.Show()
        Pump(100)
    End Sub

    ''' <summary>
    ''' Runs after each test and closes the form unless the test has already closed it and cleared
    ''' frm.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If frm IsNot Nothing Then
            frm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the message loop turning for at least intMs, in 10 ms sleeps. Without it, timers,
    ''' clicks and message boxes would never be processed on the test thread.
    ''' </summary>
    Private Sub Pump(ByVal intMs As Integer)
        Dim dtEnd As DateTime = DateTime.Now.AddMilliseconds(intMs)
        Do While DateTime.Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Clicks the button and closes each message box it shows, returning their texts.
    ''' </summary>
    Private Function Click(ByVal btn As Button) As List(Of String)
        Return Answering(Sub() btn.PerformClick())
    End Function

    ''' <summary>
    ''' While act runs, a 200 ms timer checks the open forms and treats every form other than frm as
    ''' a message box. It reads that box's private msgbox_text field and closes it, so the texts
    ''' come back in the order the boxes appeared. The timer only ticks while the message loop runs,
    ''' inside a modal box or during the 300 ms pump, so a box that appears later is missed.
    ''' </summary>
    Private Function Answering(ByVal act As Action) As List(Of String)
        Dim lstMsg As New List(Of String)
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If f IsNot frm Then
                                         ' Each other open form must have a private instance field
                                         ' named msgbox_text, or GetValue is called on Nothing.
                                         lstMsg.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                         f.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        act()
        Pump(300)
        ' The timer is disposed so that it can't close forms during later steps of the test.
        tmr.Dispose()
        Return lstMsg
    End Function

    Private Function Items() As List(Of String)
        Return frm.lstClient.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
    End Function

    ''' <summary>
    ''' Returns Nothing when the file wasn't fetched. Joining the lines with LF lets the comparison
    ''' with Card ignore CRLF versus LF and a trailing line break.
    ''' </summary>
    Private Function Downloaded(ByVal sName As String) As String
        Dim sFile As String = Path.Combine(sDir, "download", sName)
        Return If(File.Exists(sFile), String.Join(vbLf, File.ReadAllLines(sFile)), Nothing)
    End Function

    ''' <summary>
    ''' Reads the expected copy from stubs/card, four folders above the run folder, joined the same
    ''' way as Downloaded so that the two can be compared directly.
    ''' </summary>
    Private Function Card(ByVal sPath As String) As String
        Return String.Join(vbLf, File.ReadAllLines(Path.Combine(sDir, "..", "..", "..", "..", "stubs", "card", sPath)))
    End Function

    <Fact>
    Public Sub StartReadsIniShowsTitleAndLogs()
        ' RemoteUSER is not in the INI, yet the test expects admin, so a missing key must fall
        ' back to that value.
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1", "Interval=30")
        Assert.Equal("DataLoggerLite_Survei Ver.1.0.0", frm.Text)
        Assert.Equal("127.0.0.1", frm.txtRemoteHost.Text)
        Assert.Equal("30", frm.txtINTERVAL.Text)
        Assert.Equal("admin", G_RemoteUSER)
        ' The first list line is a timestamp followed by a space, and the same line must also be
        ' written to TCPUDPNET plus the day of the month plus .log.
        Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d $", Items()(0))
        Dim sLog As String = Path.Combine(sDir, "TCPUDPNET" & DateTime.Now.ToString("dd") & ".log")
        Assert.Contains(Items()(0), File.ReadAllLines(sLog))
    End Sub

    <Fact>
    Public Sub CloseSavesTheThreeKeysAndKeepsOthers()
        ' After closing, RemoteURLRoot must take the text box value in place. Interval and
        ' RemoteUSER stay as they were, and LocalDLPath is added at the end of the section because
        ' it was missing.
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1", "Interval=20", "RemoteUSER=admin")
        frm.txtRemoteHost.Text = "localhost"
        Click(frm.btnDLHistory)
        frm.Close()
        ' Cleared so that Dispose doesn't close the form a second time.
        frm = Nothing
        Dim sIni As String = Path.Combine(sDir, "SETTEI.INI")
        Assert.Equal({"[DEFAULT]", "RemoteURLRoot=localhost", "Interval=20", "RemoteUSER=admin", "LocalDLPath=download"}, File.ReadAllLines(sIni))
    End Sub

    <Fact>
    Public Sub PingAnswersOkAndEmptyHostFails()
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1")
        Click(frm.btnDoPing)
        ' G_PingResult is expected to be 0 after a successful ping, and -1 after a host of only a
        ' space.
        Assert.Equal(0, G_PingResult)
        Assert.EndsWith("OK", frm.txtMSG.Text)
        Assert.Contains(frm.txtMSG.Text, Items())
        frm.txtRemoteHost.Text = " "
        Click(frm.btnDoPing)
        Assert.Equal(-1, G_PingResult)
    End Sub

    <Fact>
    Public Sub ListingsShowLinesAndReply()
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1")
        Click(frm.btnGetDir)
        ' In a listing line the first character marks the type (d for a folder, - for a file) and
        ' the name comes last. The status bar must show the 226 reply.
        Assert.Contains(Items(), Function(s) s.StartsWith("d") AndAlso s.EndsWith(" SD"))
        Assert.Matches(":226", frm.ToolStripStatusMessage.Text)
        Click(frm.btnGetDirCHIKUSEKI)
        Assert.Contains(Items(), Function(s) s.StartsWith("-") AndAlso s.EndsWith(" chikuseki(20261214).csv"))
    End Sub

    <Fact>
    Public Sub EachDownloadButtonFetchesItsFile()
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1")
        ' A successful download shows no message box. It saves the file in the download folder
        ' under the remote file's name, with the same content as the card copy.
        Assert.Empty(Click(frm.btnDLHistory))
        Assert.Equal(Card("SD/History/System/System.csv"), Downloaded("System.csv"))
        Click(frm.btnDLCurSABUN)
        Assert.Equal(Card("SD/sabun/Log/sabun(-----CURRENT-----).csv"), Downloaded("sabun(-----CURRENT-----).csv"))
        Click(frm.btnDLCurSYUNJI)
        Assert.Equal(Card("SD/syunji/Log/syunji(-----CURRENT-----).csv"), Downloaded("syunji(-----CURRENT-----).csv"))
        Click(frm.btnDLCHIKUSEKI)
        Assert.Equal(Card("SD/chikuseki/Log/chikuseki(-----CURRENT-----).csv"), Downloaded("chikuseki(-----CURRENT-----).csv"))
    End Sub

    <Fact>
    Public Sub DownloadErrorsShowTheirMessages()
        ' REMOTEFILE_History is set to a name the server lacks, so the history download fails with
        ' a single message. An empty host gives a different message and writes no file.
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1", "REMOTEFILE_History=missing.csv")
        Assert.Equal({"DataLoggerLiteからファイルのダウンロードに失敗しました。"}, Click(frm.btnDLHistory))
        frm.txtRemoteHost.Text = ""
        Assert.Equal({"正しいＵＲＬを指定してください。"}, Click(frm.btnDLCurSABUN))
        Assert.Null(Downloaded("sabun(-----CURRENT-----).csv"))
        ' Resets the global so that later history downloads ask for System.csv again.
        G_REMOTEFILE_History = "System.csv"

        ' A download that times out leaves the local file free for the next one.
        frm.txtRemoteHost.Text = "127.0.0.1:" & StallingServer()
        Assert.Equal({"DataLoggerLiteからファイルのダウンロードに失敗しました。"}, Click(frm.btnDLHistory))
        frm.txtRemoteHost.Text = "127.0.0.1"
        Assert.Empty(Click(frm.btnDLHistory))
        Assert.Equal(Card("SD/History/System/System.csv"), Downloaded("System.csv"))
    End Sub

    ''' <summary>
    ''' An FTP server on a free loopback port that logs in, opens the data connection for RETR
    ''' and then sends nothing, so the download times out. Returns the port.
    ''' </summary>
    Private Function StallingServer() As Integer
        ' Port 0 lets the system pick a free port, which is read back after Start at the end of
        ' the function.
        Dim lis As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        lis.Start()
        Dim th As New Threading.Thread(
            Sub()
                ' Serves a single client. The loop ends when the client closes the control
                ' connection, because ReadLine then returns Nothing.
                Dim cli As Net.Sockets.TcpClient = lis.AcceptTcpClient()
                Dim sr As New StreamReader(cli.GetStream())
                Dim sw As New StreamWriter(cli.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                Dim data As Net.Sockets.TcpClient = Nothing
                sw.WriteLine("220 ready")
                Dim sCmd As String = sr.ReadLine()
                Do While sCmd IsNot Nothing
                    Select Case sCmd.Split(" "c)(0)
                        Case "USER" : sw.WriteLine("331 password")
                        Case "PASS" : sw.WriteLine("230 logged in")
                        Case "PWD" : sw.WriteLine("257 ""/""")
                        ' Only a 150 reply is sent and no data ever follows on the data
                        ' connection, so the client waits until its timeout.
                        Case "RETR" : sw.WriteLine("150 sending")
                        Case "PORT"
                            Dim n() As String = sCmd.Substring(5).Split(","c)
                            data = New Net.Sockets.TcpClient(String.Join(".", n, 0, 4), CInt(n(4)) * 256 + CInt(n(5)))
                            sw.WriteLine("200 ok")
                        Case Else : sw.WriteLine("200 ok")
                    End Select
                    sCmd = sr.ReadLine()
                Loop
                cli.Close()
                data.Close()
                lis.Stop()
            End Sub) With {.IsBackground = True}
        th.Start()
        Return CType(lis.LocalEndpoint, Net.IPEndPoint).Port
    End Function

    <Fact>
    Public Sub OneShotPingsAndFetchesTheCurrentFiles()
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1")
        ' OneShot must log the ping line and fetch the three CURRENT files, but not System.csv.
        Assert.Empty(Click(frm.btnOneShot))
        Assert.Contains(Items(), Function(s) s = "Ping[127.0.0.1]")
        Assert.NotNull(Downloaded("sabun(-----CURRENT-----).csv"))
        Assert.NotNull(Downloaded("syunji(-----CURRENT-----).csv"))
        Assert.NotNull(Downloaded("chikuseki(-----CURRENT-----).csv"))
        Assert.Null(Downloaded("System.csv"))
    End Sub

    <Fact>
    Public Sub AutoRunsOneShotEachIntervalUntilStop()
        ' The INI asks for 3, yet 10 is expected in the field after start. Nothing may be fetched
        ' within 8 s, and a file must appear by 11.5 s. While auto runs, the listing and history
        ' buttons are disabled.
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1", "Interval=3")
        Click(frm.btnContStart)
        Assert.Equal("Stop", frm.btnContStart.Text)
        Assert.Equal("10", frm.txtINTERVAL.Text)
        Assert.False(frm.btnGetDir.Enabled Or frm.btnGetDirCHIKUSEKI.Enabled Or frm.btnDLHistory.Enabled)
        Pump(8000)
        Assert.Null(Downloaded("sabun(-----CURRENT-----).csv"))
        Pump(3500)
        Assert.NotNull(Downloaded("sabun(-----CURRENT-----).csv"))
        Click(frm.btnContStart)
        Assert.Equal("Auto", frm.btnContStart.Text)
        Assert.False(frm.tmrAuto.Enabled)
        Assert.True(frm.btnGetDir.Enabled And frm.btnGetDirCHIKUSEKI.Enabled And frm.btnDLHistory.Enabled)

        ' A host under .invalid doesn't resolve, so starting must fail with one message and leave
        ' the timer off and the button reading Auto.
        frm.txtRemoteHost.Text = "logger.invalid"
        Assert.Equal({"DataLoggerLiteが確認できません。"}, Click(frm.btnContStart))
        Assert.Equal("Auto", frm.btnContStart.Text)
        Assert.False(frm.tmrAuto.Enabled)
    End Sub

    <Fact>
    Public Sub DoubleClickFetchesFileOrShowsFolder()
        Open("[DEFAULT]", "RemoteURLRoot=127.0.0.1")
        Click(frm.btnGetDirCHIKUSEKI)
        ' Double-clicking a file line fetches it and shows one box with the local full path in
        ' brackets.
        frm.lstClient.SelectedIndex = Items().FindIndex(Function(s) s.EndsWith("chikuseki(20261214).csv"))
        Dim lstMsg As List(Of String) = Answering(Sub() DoubleClick())
        Assert.Equal({"[" & DoRetFTPLocalFullPath("chikuseki(20261214).csv") & "]"}, lstMsg)
        Assert.Equal(Card("SD/chikuseki/Log/chikuseki(20261214).csv"), Downloaded("chikuseki(20261214).csv"))

        Click(frm.btnGetDir)
        ' A folder line only shows its name in brackets.
        frm.lstClient.SelectedIndex = Items().FindIndex(Function(s) s.EndsWith(" SD"))
        Assert.Equal({"[SD]"}, Answering(Sub() DoubleClick()))

        ' While auto runs, a double-click shows nothing; the second click stops auto again.
        Click(frm.btnContStart)
        frm.lstClient.SelectedIndex = 0
        Assert.Empty(Answering(Sub() DoubleClick()))
        Click(frm.btnContStart)
    End Sub

    Private Sub DoubleClick()
        ' OnDoubleClick is protected on Control, so reflection is used to raise DoubleClick
        ' without mouse input.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.lstClient, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub FixedCredentialCallsUploadSizeStampRenameDelete()
        ' The KSPFTP calls print their results to the console, which is captured here and restored
        ' in Finally even when a call throws.
        Dim sLocal As String = Path.GetTempFileName()
        File.WriteAllText(sLocal, "12345")
        Dim swOut As New StringWriter()
        Dim twOld As TextWriter = Console.Out
        Console.SetOut(swOut)
        Try
            Assert.Equal(0, KSPFTP.KSPFTP_PutFile("127.0.0.1", "up.csv", sLocal))
            KSPFTP.KSPFTP_GetSize("127.0.0.1", "up.csv")
            KSPFTP.KSPFTP_GetFileTime("127.0.0.1", "up.csv")
            KSPFTP.KSPFTP_RenameFile("127.0.0.1", "up2.csv", "up.csv")
            KSPFTP.KSPFTP_Delete("127.0.0.1", "up2.csv")
        Finally
            Console.SetOut(twOld)
        End Try
        Dim sOut() As String = swOut.ToString().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        ' The size of the 5-byte upload is read from the first output line, and a timestamp from
        ' this year from the third.
        Assert.Equal("5", sOut(0))
        Assert.Equal(DateTime.Now.Year, DateTime.Parse(sOut(2)).Year)
        ' After the rename and delete, asking for the size of up2.csv must throw WebException.
        Assert.Throws(Of Net.WebException)(Sub() KSPFTP.KSPFTP_GetSize("127.0.0.1", "up2.csv"))
    End Sub

End Class
