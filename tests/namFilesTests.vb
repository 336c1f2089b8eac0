Imports Xunit
Imports dllCommon_cj

Public Class namFilesTests
    <Fact>
    Public Sub FilesToBytesBase64AndBinaryStringsAndBack()
        Dim cDir As String = NewDir()
        Dim aBytes As Byte() = {0, 1, 127, 128, 255}
        ' ConfirmDir creates the folder part of a file path, "made" here, and returns 1.
        Assert.Equal(1, namFiles.ConfirmDir(cDir & "\made\x.bin"))
        Assert.True(IO.Directory.Exists(cDir & "\made"))
        ' BinaryToFile creates the missing "sub" folder before writing; the bytes include 0, 127,
        ' 128 and 255 to cover both ends of a byte and the boundary between 127 and 128.
        Assert.Equal(1, namFiles.BinaryToFile(aBytes, cDir & "\sub\a.bin"))
        Assert.Equal(aBytes, namFiles.FileToBinary(cDir & "\sub\a.bin"))

        Dim cBase64 As String = namFiles.FileToBase64(cDir & "\sub\a.bin")
        ' This is the standard Base64 of the five bytes 00 01 7F 80 FF.
        Assert.Equal("AAF/gP8=", cBase64)
        Assert.Equal(1, namFiles.Base64ToFile(cBase64, cDir & "\b.bin"))
        Assert.Equal(aBytes, IO.File.ReadAllBytes(cDir & "\b.bin"))

        Dim cBinStr As String = namFiles.FileToBinStr(cDir & "\b.bin")
        ' The string holds one character per byte, so five bytes give five characters, and 128 and
        ' 255 come back unchanged.
        Assert.Equal(5, cBinStr.Length)
        Assert.Equal(1, namFiles.BinStrToFile(cBinStr, cDir & "\c.bin"))
        Assert.Equal(aBytes, IO.File.ReadAllBytes(cDir & "\c.bin"))

        ' A bare file name is written in the current folder.
        Dim cBare As String = "dllCommoncj_" & Guid.NewGuid().ToString("N") & ".bin"
        Assert.Equal(1, namFiles.BinaryToFile(aBytes, cBare))
        IO.File.Delete(cBare)
    End Sub

    <Fact>
    Public Sub MissingFileOrEmptyTextGivesNothingOrZero()
        Dim cDir As String = NewDir()
        Assert.Null(namFiles.FileToBinary(cDir & "\none.dat"))
        Assert.Null(namFiles.FileToBase64(cDir & "\none.dat"))
        Assert.Null(namFiles.FileToBinStr(cDir & "\none.dat"))
        ' Empty or invalid Base64 returns 0 and writes no file.
        Assert.Equal(0, namFiles.Base64ToFile("", cDir & "\a.bin"))
        Assert.Equal(0, namFiles.Base64ToFile("not base64!", cDir & "\a.bin"))
        Assert.False(IO.File.Exists(cDir & "\a.bin"))
    End Sub

    <Fact>
    Public Sub FNameOkChecksANameOrAPath()
        ' Mode 0 checks a bare name, refusing ":" and "\"; mode 1 checks a full path, where "\"
        ' and a drive colon pass but "?" does not.
        Assert.True(namFiles.FNameOk("a.txt", 0, False))
        Assert.False(namFiles.FNameOk("a:b.txt", 0, False))
        Assert.False(namFiles.FNameOk("a\b.txt", 0, False))
        Assert.True(namFiles.FNameOk("C:\a\b.txt", 1, False))
        Assert.False(namFiles.FNameOk("C:\a?\b.txt", 1, False))
        Assert.False(namFiles.FNameOk("", 0, False))
        ' The invalid-character set for folders lacks "\", while the set for file names contains
        ' it.
        Assert.DoesNotContain("\", namEnvironment.z_GetInValidDir())
        Assert.Contains("\", namEnvironment.z_GetInValidFNmae())
    End Sub

    <Fact>
    Public Sub PicksAFreeFileFolderOrListName()
        Dim cDir As String = NewDir()
        ' A free path comes back unchanged; once a path is taken, the next number is tried before
        ' the extension, _1 and then _2.
        Assert.Equal(cDir & "\r.txt", namFiles.UniqueFile(cDir & "\r.txt"))
        IO.File.WriteAllText(cDir & "\r.txt", "")
        Assert.Equal(cDir & "\r_1.txt", namFiles.UniqueFile(cDir & "\r.txt"))
        IO.File.WriteAllText(cDir & "\r_1.txt", "")
        Assert.Equal(cDir & "\r_2.txt", namFiles.UniqueFile(cDir & "\r.txt"))

        ' With True, a free folder name is returned as it is; with False, a number starting at 1
        ' is appended even though the bare name is free.
        Assert.Equal(cDir & "\Backup", namFiles.UniqueDir(cDir & "\Backup", True))
        Assert.Equal(cDir & "\Backup1", namFiles.UniqueDir(cDir & "\Backup", False))
        IO.Directory.CreateDirectory(cDir & "\Backup1")
        Assert.Equal(cDir & "\Backup2", namFiles.UniqueDir(cDir & "\Backup", False))

        ' Only the text before "|" in each entry is compared, ignoring case, so "A.TXT" takes
        ' a.txt; a_1.txt is taken as well, which gives a_2.txt.
        Assert.Equal("a_2.txt", namFiles.UniqueFName("a.txt", New String() {"A.TXT|1", "a_1.txt|2"}, "|"))
        Assert.Equal("b.txt", namFiles.UniqueFName("b.txt", New String() {"a.txt|1"}, "|"))
    End Sub

    <Fact>
    Public Sub GetFileIdChangesWithTheFile()
        Dim cFile As String = NewDir() & "\a.txt"
        ' A missing file gives "". The id of the one-byte file ends in "_1", stays the same across
        ' calls and changes when the content changes.
        Assert.Equal("", namFiles.GetFileId(cFile))
        IO.File.WriteAllText(cFile, "a")
        Dim cId As String = namFiles.GetFileId(cFile)
        Assert.EndsWith("_1", cId)
        Assert.Equal(cId, namFiles.GetFileId(cFile))
        IO.File.WriteAllText(cFile, "ab")
        Assert.NotEqual(cId, namFiles.GetFileId(cFile))
    End Sub

    <Fact>
    Public Sub ChecFileFreeLeavesAFreeFileAsItWas()
        Dim cDir As String = NewDir()
        IO.File.WriteAllText(cDir & "\a.txt", "a")
        ' Both a free file and a missing one give 0.
        Assert.Equal(0, namFiles.z_ChecFileFree(cDir & "\a.txt"))
        Assert.Equal(0, namFiles.z_ChecFileFree(cDir & "\none.txt"))
        namFiles.z_ChecFileFree(New String() {cDir & "\a.txt", cDir & "\none.txt"})
        ' The array overload creates no file for the missing path and leaves the content of the
        ' existing file as it was.
        Assert.Equal({"a.txt"}, IO.Directory.GetFiles(cDir).Select(AddressOf IO.Path.GetFileName))
        Assert.Equal("a", IO.File.ReadAllText(cDir & "\a.txt"))
    End Sub
End Class
