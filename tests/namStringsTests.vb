Imports System.Text
Imports Xunit
Imports dllCommon_cj

Public Class namStringsTests
    <Fact>
    Public Sub SplitsBySeparator()
        ' The Fgf pair splits at the first separator and the LastFgf pair at the last, so "a=B=c"
        ' gives a | B=c and a=B | c.
        Assert.Equal("a", namStrings.GetFgfLeft("a=B=c", "="))
        Assert.Equal("B=c", namStrings.GetFgfRight("a=B=c", "="))
        Assert.Equal("a=B", namStrings.GetLastFgfLeft("a=B=c", "="))
        Assert.Equal("c", namStrings.GetLastFgfRight("a=B=c", "="))
        ' The separator is found whatever its case; a missing one gives "".
        Assert.Equal("a", namStrings.GetFgfLeft("aXb", "x"))
        Assert.Equal("", namStrings.GetFgfRight("ab", ";"))
        Assert.Equal("", namStrings.GetLastFgfLeft("ab", ";"))
    End Sub

    <Fact>
    Public Sub WritesTextAndReadsItBack()
        Dim cFile As String = NewDir() & "\sub\a.txt"
        ' StrToFile creates the missing "sub" folder, and False overwrites "old" rather than
        ' appending to it.
        Assert.True(namStrings.StrToFile("old", cFile, False))
        Assert.True(namStrings.StrToFile("abc中", cFile, False))
        ' Without an encoding, FileToStr reads back text written with StrToFile's default, the
        ' Chinese character included.
        Assert.Equal("abc中", namStrings.FileToStr(cFile))
        Assert.True(namStrings.StrToFile("xyz", cFile, False, Encoding.Unicode))
        Assert.Equal("xyz", namStrings.FileToStr(cFile, Encoding.Unicode))
        ' A missing file gives Nothing.
        Assert.Null(namStrings.FileToStr(cFile & ".none"))
    End Sub

    <Fact>
    Public Sub AppendWritesOneByteOrderMark()
        Dim cFile As String = NewDir() & "\a.txt"
        namStrings.StrToFile("abc中", cFile, False, Encoding.UTF8)
        namStrings.StrToFile("def", cFile, True, Encoding.UTF8)
        ' The text reads back with no U+FEFF between "中" and "def", so the appended part carries
        ' no second mark; the file starts with EF BB BF and then "a".
        Assert.Equal("abc中def", namStrings.FileToStr(cFile))
        Assert.Equal(New Byte() {&HEF, &HBB, &HBF, &H61}, IO.File.ReadAllBytes(cFile).Take(4).ToArray())
    End Sub

    <Fact>
    Public Sub GetTextEncodingReadsTheByteOrderMark()
        Dim cFile As String = NewDir() & "\a.txt"
        ' Each row pairs file bytes with the expected encoding. FE FF gives big-endian UTF-16 and
        ' FF FE 41 00 gives little-endian, but FF FE FF gives Default, as does text with no mark;
        ' a one-byte file gives Nothing.
        Dim aCases As Object(,) = {
            {New Byte() {&HFE, &HFF, 0, &H41}, Encoding.BigEndianUnicode},
            {New Byte() {&HFF, &HFE, &H41, 0}, Encoding.Unicode},
            {New Byte() {&HFF, &HFE, &HFF}, Encoding.Default},
            {New Byte() {&HEF, &HBB, &HBF, &H41}, Encoding.UTF8},
            {New Byte() {&H41, &H42}, Encoding.Default},
            {New Byte() {&H41}, Nothing}}
        For i As Integer = 0 To aCases.GetLength(0) - 1
            IO.File.WriteAllBytes(cFile, CType(aCases(i, 0), Byte()))
            Assert.Equal(aCases(i, 1), namStrings.GetTextEncoding(cFile))
        Next
        ' A missing file also gives Nothing.
        Assert.Null(namStrings.GetTextEncoding(cFile & ".none"))
    End Sub

    <Fact>
    Public Sub FileToStrCheckRefusesControlCharacters()
        Dim cFile As String = NewDir() & "\a.txt"
        IO.File.WriteAllText(cFile, "ab" & ChrW(1) & "cd")
        ' Control character 1 makes the read give Nothing, while CR LF passes.
        Assert.Null(namStrings.FileToStr_check(cFile))
        IO.File.WriteAllText(cFile, "ab" & vbCrLf & "cd")
        Assert.Equal("ab" & vbCrLf & "cd", namStrings.FileToStr_check(cFile))
    End Sub

    <Fact>
    Public Sub EditsAndMeasuresStrings()
        ' The start is zero-based: from index 1, the two characters "bc" are replaced by "XY"; a
        ' length of 0 only inserts.
        Assert.Equal("aXYdef", namStrings.Stuff("abcdef", 1, 2, "XY"))
        Assert.Equal("aXYbcdef", namStrings.Stuff("abcdef", 1, 0, "XY"))
        ' Case is ignored and the result is a zero-based index, so the second "b" in "abcabc" is
        ' at 4; RAtC counts from the right, so the second "b" from the end of "aBcabc" is the "B"
        ' at 1.
        Assert.Equal(4, namStrings.AtC("B", "abcabc", 2))
        Assert.Equal(1, namStrings.RAtC("b", "aBcabc", 2))
        Assert.Equal("ababab", namStrings.Replicate("ab", 3))
        ' ASCII counts as one byte and 中 as two, giving 3; é counts as single-byte, so HasDoubChar
        ' gives False.
        Assert.Equal(3, namStrings.GetBytLen("a中"))
        Assert.True(namStrings.HasDoubChar("a中"))
        Assert.False(namStrings.HasDoubChar("aé"))
        ' TextByteCount counts two bytes per character here, and TextCut keeps only whole
        ' characters within the limit: 5 bytes hold "ab" (4 bytes), while 8 hold all four
        ' characters.
        Assert.Equal(4, namStrings.TextByteCount("ab"))
        Assert.Equal("ab", namStrings.TextCut("abcd", 5))
        Assert.Equal("abcd", namStrings.TextCut("abcd", 8))
    End Sub

    <Fact>
    Public Sub AtCCountsOccurrencesAndGivesMinusOne()
        ' Overlapping matches count, so "aa" occurs at 0 and at 1 in "aaa" and the second is at 1.
        ' An occurrence number above the number of matches, or 0, gives -1.
        Assert.Equal(1, namStrings.AtC("aa", "aaa", 2))
        Assert.Equal(-1, namStrings.AtC("b", "abcabc", 3))
        Assert.Equal(-1, namStrings.AtC("a", "abc", 0))
        ' Counted from the right, "ab" in "abxab" is found first at 3 and then at 0.
        Assert.Equal(0, namStrings.RAtC("ab", "abxab", 2))
        Assert.Equal(-1, namStrings.RAtC("b", "abcabc", 3))
    End Sub
End Class
