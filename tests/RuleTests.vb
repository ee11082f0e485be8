''' <summary>
''' Checks the module helpers without the window. The INI tests trace reading, replacing, inserting
''' and appending lines, including a file created from scratch. The folder test covers nested
''' creation, an existing folder and a path that runs through a file. The remaining tests fix the
''' expected results of the conversion, padding and listing-parsing helpers.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub IniReadReplaceAndAdd()
        Dim sFile As String = Path.GetTempFileName()
        ' The lowercase [default] header and the spaces in "interval = 15" must still match
        ' DEFAULT and Interval, because names are compared case-insensitively after trimming.
        File.WriteAllLines(sFile, {"; logger", "[OTHER]", "Interval=99", "", "[default]", "interval = 15", "RemoteUSER=admin", "", "[LAST]", "X=1"})
        Assert.Equal("15", KSPBAS1.KSPDoGetIniString2("DEFAULT", "Interval", "10", sFile))
        Assert.Equal("10", KSPBAS1.KSPDoGetIniString2("DEFAULT", "LocalDLPath", "10", sFile))
        Assert.Equal("10", KSPBAS1.KSPDoGetIniString2("NONE", "Interval", "10", sFile))
        Assert.Equal("10", KSPBAS1.KSPDoGetIniString2("DEFAULT", "Interval", "10", sFile & ".missing"))

        ' The replaced line is rewritten as Interval=20 without the spaces. LocalDLPath goes in at
        ' index 7, just after RemoteUSER (the section's last non-blank line) and before the blank
        ' line. [NEW] is appended at the end.
        KSPBAS1.KSPDoSetIniString("DEFAULT", "Interval", "20", sFile)
        KSPBAS1.KSPDoSetIniString("DEFAULT", "LocalDLPath", "dl", sFile)
        KSPBAS1.KSPDoSetIniString("NEW", "Key", "v", sFile)
        Assert.Equal({"; logger", "[OTHER]", "Interval=99", "", "[default]", "Interval=20", "RemoteUSER=admin", "LocalDLPath=dl", "", "[LAST]", "X=1", "[NEW]", "Key=v"}, File.ReadAllLines(sFile))

        File.Delete(sFile)
        ' Without a file, the first call writes the section and its key. The second finds
        ' intSectionEnd 2 and inserts its key there, which is the end of the list.
        KSPBAS1.KSPDoSetIniString("DEFAULT", "Interval", "30", sFile)
        KSPBAS1.KSPDoSetIniString("DEFAULT", "RemoteURLRoot", "127.0.0.1", sFile)
        Assert.Equal({"[DEFAULT]", "Interval=30", "RemoteURLRoot=127.0.0.1"}, File.ReadAllLines(sFile))
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub CascadeDirsAndFailureCode()
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        ' Creating b inside an existing a, then reusing b, both return 0.
        Assert.Equal(0, KSPBAS1.KSPDoMakeCascadeDir2MakeFile2(sRoot & "\a\b\x.csv"))
        Assert.True(Directory.Exists(Path.Combine(sRoot, "a", "b")))
        Assert.Equal(0, KSPBAS1.KSPDoMakeCascadeDir2MakeFile2(sRoot & "\a\b\y.csv"))
        File.WriteAllText(Path.Combine(sRoot, "file"), "")
        ' Creation fails when a file stands where a folder is needed.
        Assert.NotEqual(0, KSPBAS1.KSPDoMakeCascadeDir2MakeFile2(sRoot & "\file\c\x.csv"))
        Directory.Delete(sRoot, True)
    End Sub

    <Fact>
    Public Sub ConversionHelpers()
        ' Full-width characters are expected to read like their ASCII forms, and over-long numbers
        ' keep their rightmost digits.
        Assert.Equal("A0.", DoRetChrFromHex("41307B0"))
        Assert.Equal(255, DoRetValHex("FF"))
        Assert.Equal(15, DoRetValHex("1G"))
        Assert.Equal(-1, DoRetStrNumHex("a"))
        Assert.Equal(12, DoRetValHex("Ｃ"))
        Assert.Equal(129, DoRetValDec("１29"))
        Assert.Equal("41", DoRetHex_ByStr("A"))
        Assert.Equal("8260", DoRetHex_ByStr("Ａ"))
        Assert.Equal("FF0A", DoRetHex_ByInt({&H1FF, 10}, 2))
        Assert.Equal("2345", DoRetHex4(&H12345))
        Assert.Equal("3456", DoRetInt2Str(123456, 4))
        Assert.Equal("0", DoRetInt2Str(1, 9))
        Assert.Equal("007", DoRetStr2Str("7", 3))
        Assert.Equal("000", DoRetStr2Str("abc", 3))
        ' Strings are padded on the right with spaces and cut on the right, while the Zero variant
        ' pads with zeros on the left and keeps the rightmost characters.
        Assert.Equal("ab ", DoRetStr_ByStrAndLen("ab", 3))
        Assert.Equal("abc", DoRetStr_ByStrAndLen("abcd", 3))
        Assert.Equal("345", DoRetStr_ByStrAndLenZero("12345", 3))
        Assert.Equal("012", DoRetStr_ByStrAndLenZero("12", 3))
        Assert.Equal("ab", DoRetStr_ByByte({97, 98, 99}, 2))
    End Sub

    <Fact>
    Public Sub ListingLinesAndNames()
        Dim sALL As String = "ab" & vbCrLf & vbCrLf & "c" & ChrW(9) & "d"
        ' Positions are 1-based. The second call is expected to drop the tab and to set the
        ' position to 99999 once the text is used up.
        Dim intLoc As Integer = 1
        Assert.Equal("ab", DoGet1Line_byCRLF(intLoc, sALL))
        Assert.Equal(4, intLoc)
        Assert.Equal("cd", DoGet1Line_byCRLF(intLoc, sALL))
        Assert.Equal(99999, intLoc)

        Dim intType As Integer
        ' The name is the last field. The type is 0 for a line starting with -, 1 for d, and -1
        ' for anything else, including empty text.
        Assert.Equal("x.csv", DoRetFileNameOnly(intType, "-rw-r--r-- 1 u g 120 x.csv"))
        Assert.Equal(0, intType)
        Assert.Equal("SD", DoRetFileNameOnly(intType, "drwxr-xr-x 2 u g 4096 Dec 15 10:00 SD"))
        Assert.Equal(1, intType)
        Assert.Equal("b.csv", DoRetFileNameOnly(intType, "lrwx a b.csv"))
        Assert.Equal(-1, intType)
        Assert.Equal("", DoRetFileNameOnly(intType, ""))
        Assert.Equal(-1, intType)
    End Sub

End Class
