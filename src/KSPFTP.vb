Imports System.Net
Module KSPFTP

    ''' <summary>
    ''' Both timeouts are in milliseconds (9000 = 9 seconds): Timeout bounds the wait in
    ''' GetResponse, and ReadWriteTimeout bounds each read or write on the data stream. Only
    ''' KSPFTP_GetFile2 and KSPFTP_GetDir apply them; the other calls keep the FtpWebRequest
    ''' defaults.
    ''' </summary>
    Public Const GC_FTP_TimeOut As Integer = 9000
    Public Const GC_FTP_RdWrTimeOut As Integer = 9000

    Public Function KSPFTP_GetFile(ByVal sIPorName As String, ByVal sSRCName As String, ByVal sDESFullPath As String, ByVal sUSER As String, ByVal sPASS As String) As Integer
        Dim sSrcFull As String = sIPorName & "/" & sSRCName
        Return KSPFTP_GetFile2(sSrcFull, sDESFullPath, sUSER, sPASS)
    End Function

    ''' <summary>
    ''' Every exception is swallowed and reported only as -1, so callers must check the return
    ''' value; 0 means the whole file was written and the status shown.
    ''' </summary>
    Public Function KSPFTP_GetFile2(ByVal sSRCFullPath As String, ByVal sDESFullPath As String, ByVal sUSER As String, ByVal sPASS As String) As Integer
        Dim intRet As Integer = 0
        Dim fs As IO.FileStream = Nothing
        Dim ftpReq As FtpWebRequest = Nothing
        Try
            Dim bytBuf() As Byte
            Dim ftpRes As FtpWebResponse
            Dim resStrm As IO.Stream
            Dim uriSrc As New Uri("ftp://" & sSRCFullPath)
            ' The URI scheme is ftp, so WebRequest.Create returns an FtpWebRequest and the cast
            ' succeeds.
            ftpReq = CType(WebRequest.Create(uriSrc), FtpWebRequest)
            ftpReq.Credentials = New NetworkCredential(sUSER, sPASS)
            ftpReq.Method = WebRequestMethods.Ftp.DownloadFile
            ftpReq.KeepAlive = False
            ' UseBinary False requests ASCII transfer type, so the server may translate line
            ' endings and the local copy need not be byte-identical to the remote file.
            ftpReq.UseBinary = False
            ' Active mode: the server opens the data connection back to this machine.
            ftpReq.UsePassive = False
            ftpReq.Timeout = GC_FTP_TimeOut
            ftpReq.ReadWriteTimeout = GC_FTP_RdWrTimeOut
            ' Login, the download command and the server's first reply all happen here, so a
            ' timeout or error status throws before the local file is touched.
            ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
            resStrm = ftpRes.GetResponseStream()
            ' The file is opened only after the server has answered, and FileMode.Create truncates
            ' any existing file.
            fs = New IO.FileStream(sDESFullPath, IO.FileMode.Create, IO.FileAccess.Write)
            bytBuf = New Byte(1023) {}
            Do
                ' Read returns 0 only at end of stream; a shorter positive count just means less
                ' data arrived, so each count is written as given.
                Dim intReadSize As Integer = resStrm.Read(bytBuf, 0, bytBuf.Length)
                If intReadSize = 0 Then
                    Exit Do
                End If
                fs.Write(bytBuf, 0, intReadSize)
            Loop
            fs.Close()
            resStrm.Close()
            ' Status descriptions can carry CR/LF; stripping them keeps code and text on one
            ' status line, shown only after the whole file is written.
            My.Forms.frmMain.DoDispStatus(CInt(ftpRes.StatusCode) & ":" & ftpRes.StatusDescription.Replace(vbCr, "").Replace(vbLf, ""))
            ftpRes.Close()
        Catch ex As Exception
            ' Any failure ends here as -1, whether a bad URI, refused login, timeout or local file
            ' error. The local file is closed so it is not left locked, and whatever was already
            ' written to it stays on disk.
            intRet = -1
            ' Abort closes the response stream and the connection without waiting for a reply.
            If fs IsNot Nothing Then fs.Close()
            If ftpReq IsNot Nothing Then ftpReq.Abort()
        End Try
        Return intRet
    End Function

    ''' <summary>
    ''' Any failure throws to the caller; when it does return, the value is always
    ''' 0. Uses fixed credentials rather than G_RemoteUSER and G_RemotePASS.
    ''' </summary>
    Public Function KSPFTP_PutFile(ByVal sIPorName As String, ByVal sDESName As String, ByVal sSRCFullPath As String) As Integer
        Dim bytBuf() As Byte
        Dim fs As IO.FileStream = Nothing
        Dim ftpReq As FtpWebRequest
        Dim ftpRes As FtpWebResponse
        Dim reqStrm As IO.Stream
        Dim uriDes As Uri
        ' The destination URI has the same host-slash-name shape as in KSPFTP_GetFile.
        uriDes = New Uri("ftp://" & sIPorName & "/" & sDESName)
        ftpReq = CType(WebRequest.Create(uriDes), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential("username", "password")
        ftpReq.Method = WebRequestMethods.Ftp.UploadFile
        ftpReq.KeepAlive = False
        ftpReq.UseBinary = False
        ftpReq.UsePassive = False
        ' Connecting, login and the upload command happen here, before the Try, so a failure at
        ' this point reaches the caller without Abort being called.
        reqStrm = ftpReq.GetRequestStream()
        Try
            ' FileMode.Open requires the source to exist; a missing file throws inside the Try, so
            ' the opened upload is aborted.
            fs = New IO.FileStream(sSRCFullPath, IO.FileMode.Open, IO.FileAccess.Read)
            bytBuf = New Byte(1023) {}
            Do
                Dim intReadSize As Integer = fs.Read(bytBuf, 0, bytBuf.Length)
                If intReadSize = 0 Then
                    Exit Do
                End If
                reqStrm.Write(bytBuf, 0, intReadSize)
            Loop
            fs.Close()
            ' Closing the request stream ends the data transfer. GetResponse below must come after
            ' it because it waits for the server's final reply to the upload.
            reqStrm.Close()
        Catch
            ' Abort closes the request stream and the connection; the error still goes to the caller.
            If fs IsNot Nothing Then fs.Close()
            ftpReq.Abort()
            Throw
        End Try
        ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
        My.Forms.frmMain.DoDispStatus(CInt(ftpRes.StatusCode) & ":" & ftpRes.StatusDescription.Replace(vbCr, "").Replace(vbLf, ""))
        ftpRes.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Lists the host's root directory in detailed form and shows each line through
    ''' frmMain.DoDisp1, then the status. Any failure throws to the caller; otherwise the function
    ''' returns 0.
    ''' </summary>
    Public Function KSPFTP_GetDir(ByVal sIPorName As String, ByVal sUSER As String, ByVal sPASS As String) As Integer
        Dim ftpReq As FtpWebRequest
        Dim ftpRes As FtpWebResponse
        Dim intLen, intLoc As Integer
        Dim sALL As String
        Dim sr As IO.StreamReader
        Dim sURL As String = "ftp://" & sIPorName & "/"
        Dim uriDir As New Uri(sURL)
        ftpReq = CType(WebRequest.Create(uriDir), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential(sUSER, sPASS)
        ftpReq.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        ftpReq.KeepAlive = False
        ftpReq.UsePassive = False
        ftpReq.Timeout = GC_FTP_TimeOut
        ftpReq.ReadWriteTimeout = GC_FTP_RdWrTimeOut
        ' UseBinary is not set here, so the listing uses the FtpWebRequest default transfer type.
        ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
        sr = New IO.StreamReader(ftpRes.GetResponseStream())
        Try
            sALL = sr.ReadToEnd()
        Catch
            ' Abort closes the response stream and the connection; the error still goes to the caller.
            ftpReq.Abort()
            Throw
        End Try
        ' intLoc is 1-based and advanced by reference inside DoGet1Line_byCRLF. For "a\r\nb\r\n"
        ' the calls return "a", "b" and finally "", because the trailing LF has no text before it.
        ' intLoc is then 99999 and the loop stops, so DoDisp1 also receives one empty string.
        intLoc = 1
        intLen = sALL.Length
        Do While intLoc <= intLen
            Dim sLine As String = ModBELDATOR.DoGet1Line_byCRLF(intLoc, sALL)
            My.Forms.frmMain.DoDisp1(sLine)
        Loop
        My.Forms.frmMain.DoDispStatus(CInt(ftpRes.StatusCode) & ":" & ftpRes.StatusDescription.Replace(vbCr, "").Replace(vbLf, ""))
        sr.Close()
        ftpRes.Close()
        ftpReq = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Renames sOldName, which is named in the URI, to sNewName through RenameTo; the status goes
    ''' to the console, not the form, and any failure throws to the caller.
    ''' </summary>
    Public Function KSPFTP_RenameFile(ByVal sIPorName As String, ByVal sNewName As String, ByVal sOldName As String) As Integer
        Dim ftpReq As FtpWebRequest
        Dim ftpRes As FtpWebResponse
        Dim uriOld As New Uri("ftp://" & sIPorName & "/" & sOldName)
        ftpReq = CType(WebRequest.Create(uriOld), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential("username", "password")
        ftpReq.Method = WebRequestMethods.Ftp.Rename
        ftpReq.RenameTo = sNewName
        ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
        Console.WriteLine("{0}: {1}", ftpRes.StatusCode, ftpRes.StatusDescription)
        ftpRes.Close()
        Return 0
    End Function

    ''' <summary>
    ''' Deletes one file; errors throw, and success returns 0 with the status printed to the
    ''' console.
    ''' </summary>
    Public Function KSPFTP_Delete(ByVal sIPorName As String, ByVal sName As String) As Integer
        Dim ftpReq As FtpWebRequest
        Dim ftpRes As FtpWebResponse
        Dim uriDel As New Uri("ftp://" & sIPorName & "/" & sName)
        ftpReq = CType(WebRequest.Create(uriDel), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential("username", "password")
        ftpReq.Method = WebRequestMethods.Ftp.DeleteFile
        ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
        Console.WriteLine("{0}: {1}", ftpRes.StatusCode, ftpRes.StatusDescription)
        ftpRes.Close()
        Return 0
    End Function

    ''' <summary>
    ''' ContentLength holds the size from the server's reply; it is only printed, and the function
    ''' still returns 0, not the size.
    ''' </summary>
    Public Function KSPFTP_GetSize(ByVal sIPorName As String, ByVal sName As String) As Integer
        Dim ftpReq As FtpWebRequest
        Dim ftpRes As FtpWebResponse
        Dim uriFile As New Uri("ftp://" & sIPorName & "/" & sName)
        ftpReq = CType(WebRequest.Create(uriFile), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential("username", "password")
        ftpReq.Method = WebRequestMethods.Ftp.GetFileSize
        ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
        Console.WriteLine(ftpRes.ContentLength)
        Console.WriteLine("{0}: {1}", ftpRes.StatusCode, ftpRes.StatusDescription)
        ftpRes.Close()
        Return 0
    End Function

    ''' <summary>
    ''' LastModified holds the timestamp from the server's reply; it is printed, not returned.
    ''' </summary>
    Public Function KSPFTP_GetFileTime(ByVal sIPorName As String, ByVal sName As String) As Integer
        Dim ftpReq As FtpWebRequest
        Dim ftpRes As FtpWebResponse
        Dim uriFile As New Uri("ftp://" & sIPorName & "/" & sName)
        ftpReq = CType(WebRequest.Create(uriFile), FtpWebRequest)
        ftpReq.Credentials = New NetworkCredential("username", "password")
        ftpReq.Method = WebRequestMethods.Ftp.GetDateTimestamp
        ftpRes = CType(ftpReq.GetResponse(), FtpWebResponse)
        Console.WriteLine(ftpRes.LastModified)
        Console.WriteLine("{0}: {1}", ftpRes.StatusCode, ftpRes.StatusDescription)
        ftpRes.Close()
        Return 0
    End Function

End Module
