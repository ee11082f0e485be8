' Lets a user ping a remote host, list remote directories and download fixed data files over FTP,
' either on demand or on a repeating timer. Each button handler reads the host from txtRemoteHost
' into the shared G_RemoteURLRoot and builds remote paths from module-level path and file
' settings. Downloads of the fixed files go through DoDownLoadFile. Auto mode counts one-second
' timer ticks up to the chosen interval, then writes a marker into txtEventAuto, whose change
' handler clicks the one-shot button, which in turn clicks each enabled download button. Progress
' lines go to lstClient through DoDisp1, and DoSetINI runs as the form closes.
Imports System.IO
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports BELDATOR.ModBELDATOR

Public Class frmMain

    'dim

    Dim encUni As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16")
    Dim encSjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")

    Dim Loc_FirstTime As Long

    ''' <summary>
    ''' Lower bound, in timer ticks, for the auto interval. With the one-second tick this is about
    ''' ten seconds.
    ''' </summary>
    Private Const C_MININTERVAL As Integer = 10

    Dim G_ListenPortNo1 As Integer

    ''' <summary>
    ''' Ticks counted since the last auto trigger. Reset to 0 only when it reaches
    ''' Loc_ClientInterval, not when auto mode starts.
    ''' </summary>
    Dim Loc_SystemCount As Integer
    Dim Loc_ClientInterval As Integer

    Private Const C_ME As String = "TCPUDPNET" 'DOS windowの文字列

    Private Const C_TITLE_TCP As String = "DataLoggerLite_Survei" 'DOS windowのタイトル
    Private Const C_TCP_EVENT As String = "####EVENT####"

    ''' <summary>
    ''' These two captions double as the mode flag: other handlers compare btnContStart.Text with
    ''' C_MODE_STOP to tell whether auto mode is running.
    ''' </summary>
    Private Const C_MODE_AUTO As String = "Auto" 'DOS windowのタイトル
    Private Const C_MODE_STOP As String = "Stop" 'DOS windowのタイトル

    ''' <summary>
    ''' Shows message 01 when KSPDoMakeCascadeDir2MakeFile2 returns nonzero, and message 02 when the
    ''' transfer returns nonzero. The transfer is tried only if the first call returned 0. Nothing
    ''' is returned, so callers cannot see a failure.
    ''' </summary>
    Private Sub DoDownLoadFile(sNameOnly As String, sRemoteFullPath As String) 'クライアントデータの送信処理
        ToolStripStatusMessage.Text = ""
        txtMSG.Text = ""
        Dim iRC As Integer

        Dim sLocalFullPath As String
        sLocalFullPath = DoRetFTPLocalFullPath(sNameOnly)

        '.Cascade Make Dir
        iRC = KSPDoMakeCascadeDir2MakeFile2(sLocalFullPath)
        If iRC = 0 Then
            'DownLoad
            iRC = KSPFTP.KSPFTP_GetFile2(sRemoteFullPath, sLocalFullPath, G_RemoteUSER, G_RemotePASS)
            If iRC <> 0 Then
                DoMSGErr02()
            End If
        Else
            DoMSGErr01()
        End If
    End Sub

    Private Sub DoInitScreen()
        ToolStripStatusMessage.Text = ""
        txtMSG.Text = ""
        DoDispTitle()
        lstClient.Items.Clear()
        DoDispTimeStamp()

        txtRemoteHost.Text = G_RemoteURLRoot
        txtINTERVAL.Text = G_Interval.ToString
    End Sub
    Private Sub DoDispTimeStamp()
        Dim dtimNow As DateTime = System.DateTime.Now
        Dim sALL As String
        sALL = dtimNow.ToString("yyyy/MM/dd HH:mm:ss ")
        DoDisp1(sALL)
    End Sub
    Private Sub DoDispTitle()

        Me.Text = C_TITLE_TCP & " Ver." & GC_VerNo
    End Sub

    Private Sub DoMSGErr00()
        MsgBox("正しいＵＲＬを指定してください。", MsgBoxStyle.Critical, Me.Text)
    End Sub
    Private Sub DoMSGErr01()
        MsgBox("ダウンロードファイルを格納するフォルダーが作成できません。", MsgBoxStyle.Critical, Me.Text)
    End Sub
    Private Sub DoMSGErr02()
        MsgBox("DataLoggerLiteからファイルのダウンロードに失敗しました。", MsgBoxStyle.Critical, Me.Text)
    End Sub
    Private Sub DoMSGErr99()
        MsgBox("DataLoggerLiteが確認できません。", MsgBoxStyle.Critical, Me.Text)
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        DoSetINI()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Call DoInit()

        Call KSPLoggingInit_WithMainName(C_ME)

        Call KSPCenterForm(Me)


        DoInitScreen()

    End Sub

    Private Sub btnContStart_Click(sender As Object, e As System.EventArgs) Handles btnContStart.Click

        btnContStart.Enabled = False
        Dim intINTERVAL As Integer
        ' Val turns text such as "abc" into 0, and anything below 10 is raised to 10 and written
        ' back. So "5" becomes 10, while "30" stays 30 ticks.
        intINTERVAL = Val(txtINTERVAL.Text.Trim)
        If intINTERVAL < C_MININTERVAL Then
            intINTERVAL = C_MININTERVAL
            txtINTERVAL.Text = intINTERVAL.ToString
        End If
        Loc_ClientInterval = intINTERVAL

        If btnContStart.Text = C_MODE_AUTO Then
            ' PerformClick runs the ping handler synchronously, so G_PingResult is already set
            ' when it is checked. An empty host leaves it at -1 and counts as failure.
            If btnDoPing.Enabled Then
                btnDoPing.PerformClick()
                If G_PingResult <> 0 Then
                    Call DoMSGErr99()

                    btnContStart.Enabled = True
                    Exit Sub
                End If
            End If


            btnContStart.Text = C_MODE_STOP

            ' A one-second tick; tmrAuto_Tick turns this into Loc_ClientInterval seconds between
            ' runs.
            tmrAuto.Interval = 1000
            tmrAuto.Enabled = True
            btnOneShot.Enabled = True

            '.再スタート中、countで時間間隔を数える。
            txtRemoteHost.ReadOnly = True
            ' Disables the history, chikuseki-directory and root-directory buttons while auto mode
            ' runs. The three download buttons used by the one-shot path stay enabled.
            Call DoControlEnableDisable(False)

        Else
            btnContStart.Text = C_MODE_AUTO
            tmrAuto.Enabled = False
            btnOneShot.Enabled = True

            txtRemoteHost.ReadOnly = False
            Call DoControlEnableDisable(True)
        End If
        btnContStart.Enabled = True
    End Sub

    Private Sub btnEnd_Click(sender As System.Object, e As System.EventArgs) Handles btnEnd.Click
        ' Close raises FormClosing, so DoSetINI runs before End terminates the process.
        Me.Close()
        End
    End Sub


    Private Sub btnOneShot_Click(sender As System.Object, e As System.EventArgs) Handles btnOneShot.Click

        btnOneShot.Enabled = False

        ' In auto mode the ping was already checked when auto mode started, so it is skipped here.
        If btnContStart.Text = C_MODE_STOP Then
            GoTo NEXT_ND00
        End If


        If btnDoPing.Enabled Then
            btnDoPing.PerformClick()
            If G_PingResult <> 0 Then
                Call DoMSGErr99()

                btnOneShot.Enabled = True
                Exit Sub
            End If
        End If


NEXT_ND00:

        ' Each download handler disables its own button while it runs, so a download still in
        ' progress is skipped. History is never part of this sequence.
        If btnDLCurSABUN.Enabled Then
            btnDLCurSABUN.PerformClick()
        End If
        If btnDLCurSYUNJI.Enabled Then
            btnDLCurSYUNJI.PerformClick()
        End If
        If btnDLCHIKUSEKI.Enabled Then
            btnDLCHIKUSEKI.PerformClick()
        End If


        btnOneShot.Enabled = True
    End Sub

    Private Sub btnDoPing_Click(sender As Object, e As System.EventArgs) Handles btnDoPing.Click
        'KSPPingクラス
        G_PingResult = -1

        Dim ipaddress As String = txtRemoteHost.Text.Trim
        If ipaddress = "" Then
            Exit Sub
        End If

        Dim iRC As Integer

        btnDoPing.Enabled = False
        Call DoDisp1("Ping[" & ipaddress & "]")

        ' A return of 0 is treated as a reply and anything else as NG.
        iRC = KSPPing.KSPPing2(ipaddress)


        Dim dtimNow As DateTime = System.DateTime.Now


        Dim sResult As String = ""

        Dim sALL As String
        sALL = dtimNow.ToString("yyyy/MM/dd HH:mm:ss ")

        If iRC = 0 Then
            G_PingResult = 0
            sResult = "OK"
        Else
            G_PingResult = -1
            sResult = "NG"
        End If

        Call DoDisp1WithLineFeed(sALL & sResult)
        txtMSG.Text = sALL & sResult

        btnDoPing.Enabled = True

    End Sub

    Private Sub btnGetDir_Click(sender As System.Object, e As System.EventArgs) Handles btnGetDir.Click
        G_RemoteURLRoot = txtRemoteHost.Text.Trim
        If G_RemoteURLRoot = "" Then
            Call DoMSGErr00()
            Exit Sub
        End If

        btnGetDir.Enabled = False

        Call DoClearBeforeJob()
        ' Keeps the listed directory in G_RemoteURL, which lstClient_DoubleClick later uses as the
        ' folder of the file picked from the list.
        G_RemoteURL = G_RemoteURLRoot
        Call DoDisp1WithLineFeed("Get Remote Dir[" & G_RemoteURL & "]")

        Call KSPFTP.KSPFTP_GetDir(G_RemoteURL, G_RemoteUSER, G_RemotePASS)

        btnGetDir.Enabled = True
    End Sub

    Private Sub btnDLCurSABUN_Click(sender As Object, e As System.EventArgs) Handles btnDLCurSABUN.Click
        G_RemoteURLRoot = txtRemoteHost.Text.Trim
        If G_RemoteURLRoot = "" Then
            Call DoMSGErr00()
            Exit Sub
        End If

        btnDLCurSABUN.Enabled = False

        Dim sNameOnly, sRemoteFullPath As String
        sNameOnly = G_REMOTEFILE_sabun

        ' The remote path is root, path, "/" and file joined as text; with root "R", path "/P" and
        ' file "F" it is "R/P/F". No separator is added between root and path.
        sRemoteFullPath = G_RemoteURLRoot & G_REMOTEPATH_sabun & "/" & G_REMOTEFILE_sabun

        Call DoClearBeforeJob()
        Call DoDisp1WithLineFeed("Get Remote File[" & sNameOnly & "]")

        Call DoDownLoadFile(sNameOnly, sRemoteFullPath)

        btnDLCurSABUN.Enabled = True
    End Sub

    Private Sub btnDLCurSYUNJI_Click(sender As Object, e As System.EventArgs) Handles btnDLCurSYUNJI.Click
        G_RemoteURLRoot = txtRemoteHost.Text.Trim
        If G_RemoteURLRoot = "" Then
            Call DoMSGErr00()
            Exit Sub
        End If

        btnDLCurSYUNJI.Enabled = False

        Dim sNameOnly, sRemoteFullPath As String
        sNameOnly = G_REMOTEFILE_syunji

        sRemoteFullPath = G_RemoteURLRoot & G_REMOTEPATH_syunji & "/" & G_REMOTEFILE_syunji

        Call DoClearBeforeJob()
        Call DoDisp1WithLineFeed("Get Remote File[" & sNameOnly & "]")

        Call DoDownLoadFile(sNameOnly, sRemoteFullPath)

        btnDLCurSYUNJI.Enabled = True
    End Sub

    Private Sub btnDLHistory_Click(sender As Object, e As System.EventArgs) Handles btnDLHistory.Click
        G_RemoteURLRoot = txtRemoteHost.Text.Trim
        If G_RemoteURLRoot = "" Then
            Call DoMSGErr00()
            Exit Sub
        End If

        btnDLHistory.Enabled = False

        Dim sNameOnly, sRemoteFullPath As String
        sNameOnly = G_REMOTEFILE_History

        sRemoteFullPath = G_RemoteURLRoot & G_REMOTEPATH_History & "/" & G_REMOTEFILE_History

        Call DoClearBeforeJob()
        Call DoDisp1WithLineFeed("Get Remote File[" & sNameOnly & "]")

        Call DoDownLoadFile(sNameOnly, sRemoteFullPath)

        btnDLHistory.Enabled = True
    End Sub

    Private Sub btnDLCHIKUSEKI_Click(sender As Object, e As System.EventArgs) Handles btnDLCHIKUSEKI.Click
        G_RemoteURLRoot = txtRemoteHost.Text.Trim
        If G_RemoteURLRoot = "" Then
            Call DoMSGErr00()
            Exit Sub
        End If

        btnDLCHIKUSEKI.Enabled = False

        Dim sNameOnly, sRemoteFullPath As String
        sNameOnly = G_REMOTEFILE_chikuseki

        sRemoteFullPath = G_RemoteURLRoot & G_REMOTEPATH_chikuseki & "/" & G_REMOTEFILE_chikuseki

        Call DoClearBeforeJob()
        Call DoDisp1WithLineFeed("Get Remote File[" & sNameOnly & "]")

        Call DoDownLoadFile(sNameOnly, sRemoteFullPath)

        btnDLCHIKUSEKI.Enabled = True
    End Sub
    Private Sub btnGetDirCHIKUSEKI_Click(sender As Object, e As System.EventArgs) Handles btnGetDirCHIKUSEKI.Click
        G_RemoteURLRoot = txtRemoteHost.Text.Trim
        If G_RemoteURLRoot = "" Then
            Call DoMSGErr00()
            Exit Sub
        End If

        btnGetDirCHIKUSEKI.Enabled = False

        ' Repoints G_RemoteURL at the chikuseki folder, so later double-clicks download from there
        ' instead of from the root.
        G_RemoteURL = G_RemoteURLRoot & G_REMOTEPATH_chikuseki

        Call DoClearBeforeJob()
        Call DoDisp1WithLineFeed("Get Remote Dir[" & G_RemoteURL & "]")

        Call KSPFTP.KSPFTP_GetDir(G_RemoteURL, G_RemoteUSER, G_RemotePASS)

        btnGetDirCHIKUSEKI.Enabled = True
    End Sub

    Private Sub lstClient_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lstClient.DoubleClick
        ' Ignored while auto mode runs or while a one-shot pass has the button disabled.
        If btnContStart.Text = C_MODE_STOP Or btnOneShot.Enabled = False Then
            Exit Sub
        End If

        Dim sSELECTED As String = lstClient.SelectedItem.ToString()
        txtMSG.Text = sSELECTED


        Dim iTYPE, iRC As Integer
        ' iTYPE starts at 0 and is passed to DoRetFileNameOnly. Only type 0 downloads; other
        ' values just show the returned name.
        iTYPE = 0

        Dim sRemoteFullPath, sNameOnly, sLocalFullPath As String

        sNameOnly = DoRetFileNameOnly(iTYPE, sSELECTED)
        sLocalFullPath = DoRetFTPLocalFullPath(sNameOnly)

        Select Case iTYPE
            Case 0
                '.Cascade Make Dir
                iRC = KSPDoMakeCascadeDir2MakeFile2(sLocalFullPath)
                If iRC = 0 Then
                    'DownLoad
                    iRC = KSPFTP.KSPFTP_GetFile(G_RemoteURL, sNameOnly, sLocalFullPath, G_RemoteUSER, G_RemotePASS)
                    If iRC <> 0 Then
                        DoMSGErr02()
                        Exit Sub
                    End If
                Else
                    DoMSGErr01()
                    Exit Sub
                End If
            Case 1
                sLocalFullPath = sNameOnly
            Case Else
                sLocalFullPath = sNameOnly
        End Select

        MsgBox("[" & sLocalFullPath & "]", MsgBoxStyle.OkOnly, Me.Text)

    End Sub

    Private Sub lstClient_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lstClient.SelectedIndexChanged
    End Sub

    Private Sub tmrAuto_Tick(sender As System.Object, e As System.EventArgs) Handles tmrAuto.Tick
        '.塵も積もればだから
        Loc_SystemCount = Loc_SystemCount + 1
        ' With an interval of 10, ticks 1 to 9 return here, and the tenth resets the counter and
        ' sets the marker.
        If Loc_SystemCount < Loc_ClientInterval Then
            Exit Sub
        End If
        Loc_SystemCount = 0


        ' If the marker is still present from an earlier trigger, no new one is written.
        If txtEventAuto.Text = C_TCP_EVENT Then
            Exit Sub
        End If

        ' Setting the text raises TextChanged at once, and that handler runs the one-shot pass and
        ' clears the box.
        txtEventAuto.Text = C_TCP_EVENT
    End Sub


    Private Sub txtEventAuto_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEventAuto.TextChanged
        ' Also catches the re-entry caused by clearing the box below, so clearing does not trigger
        ' anything.
        If txtEventAuto.Text = "" Then
            Exit Sub
        End If

        ' Any text other than the marker is wiped, so typing into the box never starts a download.
        If txtEventAuto.Text <> C_TCP_EVENT Then
            txtEventAuto.Text = ""
            Exit Sub
        End If

        ' Skipped when a one-shot pass is already running; the marker is still cleared so the next
        ' tick can set it again.
        If btnOneShot.Enabled Then
            Call DoDispTimeStamp()
            btnOneShot.PerformClick()
        End If

        txtEventAuto.Text = ""

    End Sub

    Private Sub DoClearBeforeJob()

    End Sub
    ''' <summary>
    ''' Clears the list and both message areas, then forces an immediate repaint of the form and
    ''' list.
    ''' </summary>
    Private Sub DoClearAll()
        Call DoClear1()
        ToolStripStatusMessage.Text = ""
        txtMSG.Text = ""
        Me.Update()
        Me.Refresh()
        lstClient.Refresh()

    End Sub
    ''' <summary>
    ''' Replaces, rather than appends to, the status strip text with a timestamped message.
    ''' </summary>
    Public Sub DoDispStatus(ByVal sMsg As String)
        Dim dtimNow As DateTime = System.DateTime.Now
        ToolStripStatusMessage.Text = dtimNow.ToString("yyyy/MM/dd HH:mm:ss: ") & sMsg
    End Sub
    ''' <summary>
    ''' Adds a blank entry after the text to separate jobs in the list.
    ''' </summary>
    Public Sub DoDisp1WithLineFeed(str As String)
        Call DoDisp1(str)
        Call DoDisp1("")
    End Sub

    Public Sub DoDisp1(str As String)
        Const C_SYORIKEN As Integer = 3000
        '. shikiiti
        If Me.lstClient.Items.Count > C_SYORIKEN Then
            Me.lstClient.Items.Clear()
        End If

        Me.lstClient.Items.Add(str)

        ' Selecting the newest entry scrolls the list to it.
        Me.lstClient.SetSelected(Me.lstClient.Items.Count - 1, True)


        ' Each displayed line is also passed to DoLog1_DayOfMonth.
        Call DoLog1_DayOfMonth(str)
    End Sub

    Public Sub DoClear1()
        Me.lstClient.Items.Clear()
    End Sub

    Public Sub DoDispClient(str As String)
        Const C_SYORIKEN As Integer = 3000
        '. shikiiti
        If Me.lstClient.Items.Count > C_SYORIKEN Then
            Me.lstClient.Items.Clear()
        End If

        Dim sMsg As String = ""
        ' Prefixes the text with the value of DoRetNowTime4LogEtc and a colon; the same prefixed
        ' text is logged.
        sMsg = DoRetNowTime4LogEtc() & ":" & str
        Me.lstClient.Items.Add(sMsg)
        Me.lstClient.SetSelected(Me.lstClient.Items.Count - 1, True)


        Call DoLog1_DayOfMonth(sMsg)
    End Sub

    Public Sub DoDispTextClient(sMsg As String)
        Call DoDispClient(sMsg & vbCrLf)
    End Sub

    ''' <summary>
    ''' Toggles only these three buttons; the download and one-shot buttons are managed by their own
    ''' handlers.
    ''' </summary>
    Private Sub DoControlEnableDisable(bOnOff As Boolean)
        btnDLHistory.Enabled = bOnOff
        btnGetDirCHIKUSEKI.Enabled = bOnOff
        btnGetDir.Enabled = bOnOff
    End Sub

End Class
