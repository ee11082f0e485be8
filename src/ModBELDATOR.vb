' Holds the program's shared settings: local download folder, remote host, user and password, and
' remote paths and file names for four log kinds. DoInit replaces the field defaults with values
' from SETTEI.INI in the application folder, so it must run before anything that relies on
' G_MyPath or the INI path. DoSetINI writes only part of those settings back. The remaining
' functions are string helpers: splitting listing text into lines, taking the name from a listing
' line, and converting between digits, hex text, bytes and fixed-width padded strings.
Imports System.Text
Imports BELDATOR.KSPBAS1
Module ModBELDATOR

    ''' <summary>
    ''' The application folder, empty until DoInit runs; both the INI path and DoRetFTPLocalFullPath
    ''' build on it.
    ''' </summary>
    Public G_MyPath As String
    ''' <summary>
    ''' Also the default for G_Interval; DoGetINI applies no lower bound, so a smaller INI value is
    ''' kept as read.
    ''' </summary>
    Public Const GC_IntervalMin As Integer = 10
    Public Const GC_MAXLine As Integer = 3000
    ''' <summary>
    ''' A relative folder name under G_MyPath; DoRetFTPLocalFullPath joins the two with backslashes.
    ''' </summary>
    Public G_LocalDLPath As String = "download"
    Public G_RemoteURLRoot As String = "192.168.1.5"
    Public G_RemoteURL As String = ""
    Public G_RemoteUSER As String = "admin"
    Public G_RemotePASS As String = "password"
    Public G_REMOTEPATH_chikuseki As String = "/SD/chikuseki/Log"
    Public G_REMOTEPATH_History As String = "/SD/History/System"
    Public G_REMOTEPATH_sabun As String = "/SD/sabun/Log"
    Public G_REMOTEPATH_syunji As String = "/SD/syunji/Log"
    Public G_REMOTEFILE_chikuseki As String = "chikuseki(-----CURRENT-----).csv"
    Public G_REMOTEFILE_History As String = "System.csv"
    Public G_REMOTEFILE_sabun As String = "sabun(-----CURRENT-----).csv"
    Public G_REMOTEFILE_syunji As String = "syunji(-----CURRENT-----).csv"
    Private encUni As Encoding = Encoding.GetEncoding("utf-16")
    ''' <summary>
    ''' Used only by DoRetHex_ByStr, to turn text into bytes before hex formatting.
    ''' </summary>
    Private encSjis As Encoding = Encoding.GetEncoding("shift-jis")
    Public G_Interval As Integer = GC_IntervalMin
    Public G_PingResult As Integer = 0
    ''' <summary>
    ''' Empty until DoInit sets it, so DoGetINI and DoSetINI must run after DoInit.
    ''' </summary>
    Private sINIFile As String = ""

    ''' <summary>
    ''' Sets G_MyPath and the INI path, then loads the settings; call it before any member that
    ''' depends on them.
    ''' </summary>
    Public Sub DoInit()
        G_MyPath = KSPBAS1.KSPMyAppDir()
        sINIFile = G_MyPath & "\SETTEI.INI"
        DoGetINI()
    End Sub

    Public Sub DoGetINI()
        Dim sSection As String = "DEFAULT"
        ' Each key is read with the current value as default, so a missing key keeps it. Val stops
        ' at the first non-numeric character, so "15min" gives 15 and text with no leading number
        ' gives 0.
        G_Interval = Convert.ToInt32(Val(KSPBAS1.KSPDoGetIniString2(sSection, "Interval", G_Interval.ToString(), sINIFile)))
        G_LocalDLPath = KSPBAS1.KSPDoGetIniString2(sSection, "LocalDLPath", G_LocalDLPath, sINIFile)
        G_RemoteURLRoot = KSPBAS1.KSPDoGetIniString2(sSection, "RemoteURLRoot", G_RemoteURLRoot, sINIFile)
        G_RemoteUSER = KSPBAS1.KSPDoGetIniString2(sSection, "RemoteUSER", G_RemoteUSER, sINIFile)
        G_RemotePASS = KSPBAS1.KSPDoGetIniString2(sSection, "RemotePASS", G_RemotePASS, sINIFile)
        G_REMOTEPATH_chikuseki = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEPATH_chikuseki", G_REMOTEPATH_chikuseki, sINIFile)
        G_REMOTEPATH_History = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEPATH_History", G_REMOTEPATH_History, sINIFile)
        G_REMOTEPATH_sabun = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEPATH_sabun", G_REMOTEPATH_sabun, sINIFile)
        G_REMOTEPATH_syunji = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEPATH_syunji", G_REMOTEPATH_syunji, sINIFile)
        G_REMOTEFILE_chikuseki = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEFILE_chikuseki", G_REMOTEFILE_chikuseki, sINIFile)
        G_REMOTEFILE_History = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEFILE_History", G_REMOTEFILE_History, sINIFile)
        G_REMOTEFILE_sabun = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEFILE_sabun", G_REMOTEFILE_sabun, sINIFile)
        G_REMOTEFILE_syunji = KSPBAS1.KSPDoGetIniString2(sSection, "REMOTEFILE_syunji", G_REMOTEFILE_syunji, sINIFile)
    End Sub

    ''' <summary>
    ''' Writes back only Interval, LocalDLPath and RemoteURLRoot; DoGetINI reads the user, password
    ''' and remote paths and file names, but nothing here saves them.
    ''' </summary>
    Public Sub DoSetINI()
        Dim sSection As String = "DEFAULT"
        KSPBAS1.KSPDoSetIniString(sSection, "Interval", G_Interval.ToString(), sINIFile)
        KSPBAS1.KSPDoSetIniString(sSection, "LocalDLPath", G_LocalDLPath, sINIFile)
        KSPBAS1.KSPDoSetIniString(sSection, "RemoteURLRoot", G_RemoteURLRoot, sINIFile)
    End Sub

    ''' <summary>
    ''' For example, G_MyPath "C:\App", G_LocalDLPath "download" and "a.csv" give
    ''' "C:\App\download\a.csv"; the folder is not created here.
    ''' </summary>
    Public Function DoRetFTPLocalFullPath(ByVal sNameOnly As String) As String
        Dim sRet As String
        sRet = G_MyPath & "\" & G_LocalDLPath & "\" & sNameOnly
        Return sRet
    End Function

    ''' <summary>
    ''' Returns the next non-empty line starting at 1-based intLoc and leaves intLoc just past its
    ''' CR or LF, so repeated calls walk the text. Leading CR and LF are skipped, so blank lines are
    ''' never returned except at the very end.
    ''' </summary>
    Public Function DoGet1Line_byCRLF(ByRef intLoc As Integer, ByVal sALL As String) As String
        Dim intFound As Integer = 0
        Dim intLen As Integer
        Dim sLine As String = ""
        intLen = sALL.Length
        Do While intLoc <= intLen
            Dim intChr As Integer = Asc(sALL.Substring(intLoc - 1, 1))
            If intChr = 13 Or intChr = 10 Then
                If sLine <> "" Then
                    intFound = 1
                    intLoc = intLoc + 1
                    Exit Do
                End If
            ElseIf intChr >= 32 Then
                sLine &= sALL.Substring(intLoc - 1, 1)
            End If
            intLoc = intLoc + 1
        Loop
        If intFound = 0 Then
            ' If no terminator followed, the text ran out; whatever was gathered is still returned
            ' ("ab" from "ab"), and intLoc is pushed to 99999, past the end, which ends the
            ' caller's loop.
            intLoc = 99999
        End If
        Return sLine
    End Function

    ''' <summary>
    ''' Reads one detailed listing line. intType becomes 0 for a leading "-", 1 for a leading "d",
    ''' and -1 otherwise or for empty input. The result is the text after the last space or control
    ''' character, so "-rw-r--r-- 1 u g 10 Jan 1 00:00 a.csv" gives "a.csv" with type 0.
    ''' </summary>
    Public Function DoRetFileNameOnly(ByRef intType As Integer, ByVal sFULLInf As String) As String
        Dim intLast As Integer
        Dim sRet As String = ""
        intType = -1
        If sFULLInf.Length < 1 Then
            Return sRet
        End If
        If sFULLInf.Substring(0, 1) = "-" Then
            intType = 0
        ElseIf sFULLInf.Substring(0, 1) = "d" Then
            intType = 1
        Else
            intType = -1
        End If
        intLast = sFULLInf.Length - 1
        sRet = sFULLInf
        For intI As Integer = intLast To 0 Step -1
            ' The intI < intLast test ignores a separator in the final position. With no separator
            ' the whole line is returned, and a name containing spaces yields only its last word.
            If sFULLInf.Substring(intI, 1) <= " " AndAlso intI < intLast Then
                sRet = sFULLInf.Substring(intI + 1, intLast - intI)
                Exit For
            End If
        Next
        Return sRet
    End Function

    ''' <summary>
    ''' Turns each pair of hex digits into a character and shows codes outside 32 to 122 as ".";
    ''' "417B" gives "A." since 0x7B is 123. An odd last digit is ignored, and non-hex text throws.
    ''' </summary>
    Public Function DoRetChrFromHex(ByVal sHex As String) As String
        Dim intCnt As Integer = sHex.Length \ 2
        Dim sRet As String = ""
        Dim intChr As Integer
        For intI As Integer = 1 To intCnt
            intChr = Convert.ToInt32(sHex.Substring((intI - 1) * 2, 2), 16)
            If intChr < 32 Or intChr > 122 Then
                sRet &= "."
            Else
                sRet &= Chr(intChr)
            End If
        Next
        Return sRet
    End Function

    ''' <summary>
    ''' In this format "/" and "ddd" follow the current culture, so the date separator and the day
    ''' name vary with system settings.
    ''' </summary>
    Public Function DoRetNowTime4LogEtc() As String
        Return DateTime.Now.ToString("yyyy/MM/dd (ddd) HH:mm:ss")
    End Function

    ''' <summary>
    ''' Builds the value digit by digit, so "1A" gives 1*16+10 = 26. Only uppercase and full-width A
    ''' to F count as letters; an unrecognised character contributes -1 as its digit value.
    ''' </summary>
    Public Function DoRetValHex(ByVal strVal As String) As Integer
        Dim intRet As Integer = 0
        Dim intI, intNum As Integer
        Try
            intNum = 0
            For intI = 1 To strVal.Length
                intNum = DoRetStrNumHex(strVal.Substring(intI - 1, 1))
                intRet = intRet * 16 + intNum
            Next
        Catch ex As Exception
        End Try
        Return intRet
    End Function

    ''' <summary>
    ''' The same accumulation in base 10, so "123" gives (1*10+2)*10+3; an empty string gives 0.
    ''' </summary>
    Public Function DoRetValDec(ByVal strVal As String) As Integer
        Dim intRet As Integer = 0
        Dim intI, intNum As Integer
        Try
            intNum = 0
            For intI = 1 To strVal.Length
                intNum = DoRetStrNum(strVal.Substring(intI - 1, 1))
                intRet = intRet * 10 + intNum
            Next
        Catch ex As Exception
        End Try
        Return intRet
    End Function

    ''' <summary>
    ''' Tries decimal digits first, then A to F in ASCII and full-width uppercase; anything else,
    ''' lowercase included, gives -1.
    ''' </summary>
    Public Function DoRetStrNumHex(ByVal sCHAR1 As String) As Integer
        Dim intRet As Integer = DoRetStrNum(sCHAR1)
        If intRet < 0 Then
            Select Case sCHAR1
                Case "A"
                    Return 10
                Case "B"
                    Return 11
                Case "C"
                    Return 12
                Case "D"
                    Return 13
                Case "E"
                    Return 14
                Case "F"
                    Return 15
                Case "Ａ"
                    Return 10
                Case "Ｂ"
                    Return 11
                Case "Ｃ"
                    Return 12
                Case "Ｄ"
                    Return 13
                Case "Ｅ"
                    Return 14
                Case "Ｆ"
                    Return 15
            End Select
            intRet = -1
        End If
        Return intRet
    End Function

    ''' <summary>
    ''' Maps one ASCII or full-width digit to its value; any other input, including a longer string,
    ''' gives -1.
    ''' </summary>
    Public Function DoRetStrNum(ByVal sCHAR1 As String) As Integer
        Select Case sCHAR1
            Case "0"
                Return 0
            Case "1"
                Return 1
            Case "2"
                Return 2
            Case "3"
                Return 3
            Case "4"
                Return 4
            Case "5"
                Return 5
            Case "6"
                Return 6
            Case "7"
                Return 7
            Case "8"
                Return 8
            Case "9"
                Return 9
            Case "０"
                Return 0
            Case "１"
                Return 1
            Case "２"
                Return 2
            Case "３"
                Return 3
            Case "４"
                Return 4
            Case "５"
                Return 5
            Case "６"
                Return 6
            Case "７"
                Return 7
            Case "８"
                Return 8
            Case "９"
                Return 9
        End Select
        Return -1
    End Function

    ''' <summary>
    ''' Encodes the text as Shift-JIS and hex-formats each byte, so "AB" gives "4142"; any exception
    ''' yields an empty string.
    ''' </summary>
    Public Function DoRetHex_ByStr(ByVal sMsg As String) As String
        Dim sRet As String
        Try
            Dim bytVal() As Byte = encSjis.GetBytes(sMsg)
            sRet = DoRetHex_ByByte(bytVal, bytVal.Length)
        Catch ex As Exception
            Return ""
        End Try
        Return sRet
    End Function

    ''' <summary>
    ''' Each value keeps only its last two hex digits through DoRetHex2, so 0x1234 contributes "34".
    ''' </summary>
    Public Function DoRetHex_ByInt(ByVal intVal() As Integer, ByVal intLen As Integer) As String
        Dim sRet As String = ""
        Dim intI As Integer
        For intI = 1 To intLen
            sRet &= DoRetHex2(intVal(intI - 1))
        Next
        Return sRet
    End Function

    Public Function DoRetHex_ByByte(ByVal bytVal() As Byte, ByVal intLen As Integer) As String
        Dim sRet As String = ""
        Dim intI As Integer
        For intI = 1 To intLen
            sRet &= DoRetHex2byByte(bytVal(intI - 1))
        Next
        Return sRet
    End Function

    ''' <summary>
    ''' Makes one character per byte through Chr, unlike DoRetStr_ByByte, which decodes multibyte
    ''' sequences together.
    ''' </summary>
    Public Function DoRetChr_ByByte(ByVal bytVal() As Byte, ByVal intLen As Integer) As String
        Dim sRet As String = ""
        Dim intI As Integer
        For intI = 1 To intLen
            sRet &= Chr(bytVal(intI - 1))
        Next
        Return sRet
    End Function

    ''' <summary>
    ''' Copies the first intLen bytes and decodes them with Encoding.Default; intLen 0 makes an
    ''' empty array and returns an empty string.
    ''' </summary>
    Public Function DoRetStr_ByByte(ByVal bytVal() As Byte, ByVal intLen As Integer) As String
        Dim bytTmp() As Byte
        Dim sRet As String = ""
        bytTmp = New Byte(intLen - 1) {}
        Dim intI As Integer
        For intI = 0 To intLen - 1
            bytTmp(intI) = bytVal(intI)
        Next
        sRet = Encoding.Default.GetString(bytTmp)
        Return sRet
    End Function

    ''' <summary>
    ''' Left-pads with zeros and keeps the last two characters: 10 gives "A", then "00A", then "0A".
    ''' </summary>
    Public Function DoRetHex2byByte(ByVal bytVal As Byte) As String
        Dim sTmp As String = "00" & Hex(bytVal)
        Return sTmp.Substring(sTmp.Length - 2, 2)
    End Function

    ''' <summary>
    ''' The same padding for an Integer; larger values are cut to their last two hex digits, so 300
    ''' (0x12C) gives "2C".
    ''' </summary>
    Public Function DoRetHex2(ByVal int2bytesVal As Integer) As String
        Dim sTmp As String = "00" & Hex(int2bytesVal)
        Return sTmp.Substring(sTmp.Length - 2, 2)
    End Function

    ''' <summary>
    ''' Four-digit form: 255 gives "00FF" and 0x12345 gives "2345".
    ''' </summary>
    Public Function DoRetHex4(ByVal int2bytesVal As Integer) As String
        Dim sTmp As String = "0000" & Hex(int2bytesVal)
        Return sTmp.Substring(sTmp.Length - 4, 4)
    End Function

    ''' <summary>
    ''' Zero-pads to intLen digits, at most 8, and returns "0" above that. 42 with 5 gives "00042";
    ''' longer numbers keep their last digits, so 123456 with 3 gives "456".
    ''' </summary>
    Public Function DoRetInt2Str(ByVal intVal As Integer, ByVal intLen As Integer) As String
        If intLen > 8 Then
            Return "0"
        End If
        Dim sTmp As String = "00000000" & intVal.ToString()
        Return sTmp.Substring(sTmp.Length - intLen, intLen)
    End Function

    ''' <summary>
    ''' Parses sVal first; text that is not an integer becomes all zeros, so "x" with 4 gives
    ''' "0000".
    ''' </summary>
    Public Function DoRetStr2Str(ByVal sVal As String, ByVal intLen As Integer) As String
        If intLen > 8 Then
            Return "0"
        End If
        Dim sTmp As String
        Try
            Dim intVal As Integer = Integer.Parse(sVal)
            sTmp = "00000000" & intVal.ToString()
        Catch ex As Exception
            sTmp = "00000000"
        End Try
        Return sTmp.Substring(sTmp.Length - intLen, intLen)
    End Function

    ''' <summary>
    ''' Fixed width, left-aligned: "abc" with 5 gives "abc  ", and "abcdef" with 3 gives "abc".
    ''' </summary>
    Public Function DoRetStr_ByStrAndLen(ByVal sVal As String, ByVal intLen As Integer) As String
        If sVal.Length = intLen Then
            Return sVal
        End If
        If sVal.Length > intLen Then
            Return sVal.Substring(0, intLen)
        End If
        Return sVal.PadRight(intLen, " "c)
    End Function

    ''' <summary>
    ''' Fixed width, right-aligned with zeros: "7" with 3 gives "007"; extra length is cut from the
    ''' left, so "12345" with 3 gives "345".
    ''' </summary>
    Public Function DoRetStr_ByStrAndLenZero(ByVal sVal As String, ByVal intLen As Integer) As String
        If sVal.Length = intLen Then
            Return sVal
        End If
        If sVal.Length > intLen Then
            Return sVal.Substring(sVal.Length - intLen, intLen)
        End If
        Return sVal.PadLeft(intLen, "0"c)
    End Function

End Module
