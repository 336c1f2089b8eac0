Imports Xunit
Imports dllCommon_cj

Public Class namArraysTests
    <Fact>
    Public Sub SplitsAndJoinsBySeparator()
        ' Each part is trimmed, so the spaces around a, b and c are dropped.
        Dim aParts As String() = namArrays.StriToArra(" a, b ,c ", ",")
        Assert.Equal({"a", "b", "c"}, aParts)
        Assert.Equal("a;b;c", namArrays.ArraToStri(aParts, ";"))
        ' Empty fields between separators are kept, while text made only of spaces gives Nothing
        ' rather than an empty array.
        Assert.Equal({"a", "", "b"}, namArrays.StriToArra("a,,b", ","))
        Assert.Null(namArrays.StriToArra("  ", ","))
        Assert.Equal("", namArrays.ArraToStri(Nothing, ";"))
    End Sub

    <Fact>
    Public Sub LinesToArraysAndFilesAndBack()
        Dim cText As String = "a" & vbCrLf & vbCrLf & " b " & vbCrLf
        ' With False, blank lines are dropped and the rest trimmed; with True, lines stay as
        ' written. The final CRLF adds no empty element either way.
        Assert.Equal({"a", "b"}, namArrays.StrToArr(cText, False))
        Assert.Equal({"a", "", " b "}, namArrays.StrToArr(cText, True))
        ' True skips the empty entry and trims " b "; every line, the last included, ends with
        ' CRLF.
        Assert.Equal("a" & vbCrLf & "b" & vbCrLf, namArrays.ArrToStr(New String() {"a", "", " b "}, True))
        Assert.Equal("a" & vbCrLf & vbCrLf, namArrays.ArrToStr(New String() {"a", ""}, False))

        Dim cFile As String = NewDir() & "\lines.txt"
        Assert.True(namArrays.ArrToFile(New String() {"x", "y"}, cFile, False))
        ' True appends to the lines already in the file rather than replacing them.
        Assert.True(namArrays.ArrToFile(New String() {"z"}, cFile, True))
        Assert.Equal({"x", "y", "z"}, namArrays.FileToArr(cFile, False))
        ' An empty array writes nothing and gives False.
        Assert.False(namArrays.ArrToFile(New String() {}, cFile, False))
    End Sub

    <Fact>
    Public Sub StrInArrFlags()
        Dim aArr As String() = {"Apple", "banana"}
        ' Flag 0 needs an exact, case-sensitive match and 1 ignores case; 11 also ignores case but
        ' matches part of an element, so "NAN" is found inside "banana" at index 1.
        Assert.Equal(0, namArrays.StrInArr(aArr, "Apple", 0))
        Assert.Equal(-1, namArrays.StrInArr(aArr, "apple", 0))
        Assert.Equal(0, namArrays.StrInArr(aArr, "APPLE", 1))
        Assert.Equal(-1, namArrays.StrInArr(aArr, "NAN", 1))
        Assert.Equal(1, namArrays.StrInArr(aArr, "NAN", 11))
        Assert.Equal(-1, namArrays.StrInArr(aArr, "kiwi", 11))
        Assert.Equal(-1, namArrays.StrInArr(New String() {}, "a", 0))
    End Sub
End Class
