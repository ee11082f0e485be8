Imports System.IO
''' <summary>
''' Basic helpers for the program folder, the INI file, the day-of-month log and the window.
''' </summary>
Module KSPBAS1

    Private sLogMainName As String = ""

    ''' <summary>
    ''' The folder the program runs from, without a trailing separator.
    ''' </summary>
    Public Function KSPMyAppDir() As String
        Return Path.GetDirectoryName(GetType(KSPBAS1).Assembly.Location)
    End Function

    ''' <summary>
    ''' The value of sKey in [sSection] of sFile; sDefault where the file, section or key is
    ''' missing. Section and key names are not case sensitive.
    ''' </summary>
    Public Function KSPDoGetIniString2(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String, ByVal sFile As String) As String
        If Not File.Exists(sFile) Then
            Return sDefault
        End If
        Dim lstLines As New List(Of String)(File.ReadAllLines(sFile))
        Dim intI As Integer = DoFindIniKey(lstLines, sSection, sKey, 0)
        If intI < 0 Then
            Return sDefault
        End If
        Return lstLines(intI).Substring(lstLines(intI).IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>
    ''' Writes sKey=sValue into [sSection] of sFile, replacing an old value and adding the section
    ''' or key where missing. The other lines stay as they were.
    ''' </summary>
    Public Sub KSPDoSetIniString(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String, ByVal sFile As String)
        Dim lstLines As New List(Of String)
        If File.Exists(sFile) Then
            lstLines.AddRange(File.ReadAllLines(sFile))
        End If
        Dim intSectionEnd As Integer
        Dim intI As Integer = DoFindIniKey(lstLines, sSection, sKey, intSectionEnd)
        If intI >= 0 Then
            lstLines(intI) = sKey & "=" & sValue
        ElseIf intSectionEnd >= 0 Then
            lstLines.Insert(intSectionEnd, sKey & "=" & sValue)
        Else
            lstLines.Add("[" & sSection & "]")
            lstLines.Add(sKey & "=" & sValue)
        End If
        File.WriteAllLines(sFile, lstLines.ToArray())
    End Sub

    ''' <summary>
    ''' The index of the key's line in the section, or -1. intSectionEnd is the index after the
    ''' section's last non-blank line, or -1 when the section is missing.
    ''' </summary>
    Private Function DoFindIniKey(ByVal lstLines As List(Of String), ByVal sSection As String, ByVal sKey As String, ByRef intSectionEnd As Integer) As Integer
        Dim bInSection As Boolean = False
        intSectionEnd = -1
        For intI As Integer = 0 To lstLines.Count - 1
            Dim sLine As String = lstLines(intI).Trim()
            Dim intEq As Integer = sLine.IndexOf("="c)
            If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                bInSection = String.Equals(sLine.Trim("["c, "]"c).Trim(), sSection, StringComparison.OrdinalIgnoreCase)
                If bInSection Then
                    intSectionEnd = intI + 1
                End If
            ElseIf bInSection AndAlso intEq > 0 AndAlso String.Equals(sLine.Substring(0, intEq).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then
                Return intI
            ElseIf bInSection AndAlso sLine <> "" Then
                intSectionEnd = intI + 1
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Sets the name that DoLog1_DayOfMonth puts in front of the day of the month.
    ''' </summary>
    Public Sub KSPLoggingInit_WithMainName(ByVal sMainName As String)
        sLogMainName = sMainName
    End Sub

    ''' <summary>
    ''' Appends the line to main name + day of the month + ".log" in the program folder. A file
    ''' last written in an earlier month is started afresh.
    ''' </summary>
    Public Sub DoLog1_DayOfMonth(ByVal sMsg As String)
        Dim dtNow As DateTime = DateTime.Now
        Dim sLogFile As String = Path.Combine(KSPMyAppDir(), sLogMainName & dtNow.ToString("dd") & ".log")
        If File.Exists(sLogFile) AndAlso File.GetLastWriteTime(sLogFile).ToString("yyyyMM") <> dtNow.ToString("yyyyMM") Then
            File.Delete(sLogFile)
        End If
        File.AppendAllText(sLogFile, sMsg & Environment.NewLine)
    End Sub

    Public Sub KSPCenterForm(ByVal frm As Form)
        Dim rect As Rectangle = Screen.PrimaryScreen.WorkingArea
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = New Point(rect.Left + (rect.Width - frm.Width) \ 2, rect.Top + (rect.Height - frm.Height) \ 2)
    End Sub

    ''' <summary>
    ''' Creates every missing folder above the file. Returns 0 when the folder stands afterwards,
    ''' and -1 when it can't be made.
    ''' </summary>
    Public Function KSPDoMakeCascadeDir2MakeFile2(ByVal sFullPath As String) As Integer
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(sFullPath))
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

End Module
