Imports Xunit
Imports dllCommon_cj

Public Class namEnvironmentTests
    <Fact>
    Public Sub DirWriteOkChecksAFolder()
        ' A full path must equal Path.GetFullPath, which gives "/" under Mono.
        Dim cDir As String = NewDir()
        ' The string form creates the missing folder and returns "" on success.
        Assert.Equal("", namEnvironment.DirWriteOk(cDir & "/new"))
        Assert.True(IO.Directory.Exists(cDir & "/new"))
        ' The Boolean overload gives True, and afterwards the folder holds only "new", so neither
        ' check leaves files of its own behind.
        Assert.True(namEnvironment.DirWriteOk(cDir, False))
        Assert.Equal({"new"}, IO.Directory.GetFileSystemEntries(cDir).Select(AddressOf IO.Path.GetFileName))
    End Sub

    <Fact>
    Public Sub DirWriteOkRefusesARelativeOrEmptyPath()
        ' Relative and empty paths are refused with a message, or with False from the Boolean
        ' form.
        Assert.NotEqual("", namEnvironment.DirWriteOk("data\x"))
        Assert.NotEqual("", namEnvironment.DirWriteOk(""))
        Assert.False(namEnvironment.DirWriteOk("data\x", False))
    End Sub

    <Fact>
    Public Sub UniqueIds()
        ' The number is written as upper-case hex, so 255 becomes FF.
        Assert.Equal("FF", namEnvironment.UniqueStr_2(255))
        Assert.True(Convert.ToInt64(namEnvironment.UniqueStr_1(), 16) > 0)
        Assert.Matches("^[0-9A-F]{5}$", namEnvironment.UniqueStr_3(5))
        ' UniqueLong fits in 16 decimal digits and UniqueInt in 8, and neither is negative.
        Assert.InRange(namEnvironment.UniqueLong(), 0L, 9999999999999999L)
        Assert.InRange(namEnvironment.UniqueInt(), 0, 99999999)
    End Sub

    <Fact>
    Public Sub ConvertsNumberBases()
        Assert.Equal("FF", namEnvironment.Base10ToBase(255, 16))
        Assert.Equal("0", namEnvironment.Base10ToBase(0, 2))
        ' Long.MaxValue converts without overflow, and 0 gives "0" rather than an empty string.
        Assert.Equal("7FFFFFFFFFFFFFFF", namEnvironment.Base10ToBase(Long.MaxValue, 16))
        ' Lower-case digits are accepted: "1z" is 1*36+35 = 71.
        Assert.Equal(71, namEnvironment.Base36ToDec("1z"))
        Assert.Equal(123456789, namEnvironment.Base36ToDec(namEnvironment.Base10ToBase(123456789, 36)))
    End Sub

    <Fact>
    Public Sub Base10ToBaseRefusesBasesOutside2To36()
        ' Bases outside 2 to 36 give "" rather than throwing.
        Assert.Equal("", namEnvironment.Base10ToBase(5, 1))
        Assert.Equal("", namEnvironment.Base10ToBase(5, 37))
    End Sub

    <Fact>
    Public Sub ListsTheInstalledFonts()
        ' The result depends on the fonts installed on the machine running the test.
        Dim aNames As String() = namEnvironment.GetFontNames()
        Assert.NotEmpty(aNames)
        Assert.All(aNames, Sub(c) Assert.False(String.IsNullOrEmpty(c)))
    End Sub
End Class
