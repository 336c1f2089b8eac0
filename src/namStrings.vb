' Shared helpers for splitting text around a delimiter, case-insensitive nth-occurrence search,
' width and byte counting, and reading or writing whole text files. FileToStr without an encoding
' asks GetTextEncoding to sniff a byte order mark and falls back to Encoding.Default;
' FileToStr_check adds size, byte-count and control-character tests on top of that and uses
' TextByteCount, as TextCut also does. No state is kept between calls. File errors are caught and
' reported as False or Nothing rather than thrown.
Option Strict On
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Imports System.Text

Public Class namStrings

    ''取str中分隔符cFgf左边的字符
    ''没有分隔符cFgf本函数会返回空串
    Public Shared Function GetFgfLeft(ByVal FgfStr As String, ByVal cFgf As String) As String
        Dim d As String
        Dim i As Integer
        d = ""
        ' The search is case-insensitive under the current culture; for "Key=Value" with "=" the
        ' index is 3, so "Key" is returned, and an empty delimiter matches at 0 and yields "".
        i = FgfStr.IndexOf(cFgf, StringComparison.CurrentCultureIgnoreCase)
        If i >= 0 Then
            d = FgfStr.Substring(0, i)
        End If
        Return d
    End Function

    ''取str中分隔符cFgf右边的字符,cFgf如是空串,取所有字符
    ''没有分隔符cFgf本函数会返回空串
    Public Shared Function GetFgfRight(ByVal FgfStr As String, ByVal cFgf As String) As String
        Dim d As String
        Dim i As Integer
        d = ""
        i = FgfStr.IndexOf(cFgf, StringComparison.CurrentCultureIgnoreCase)
        If i >= 0 Then
            ' The delimiter's own length is skipped, so "Key=Value" gives "Value"; an empty
            ' delimiter returns the whole string.
            d = FgfStr.Substring(i + cFgf.Length)
        End If
        Return d
    End Function

    ''取str中分隔符cFgf站左边的字符
    ''没有分隔符cFgf本函数会返回空串
    Public Shared Function GetLastFgfLeft(ByVal FgfStr As String, ByVal cFgf As String) As String
        Dim d As String
        Dim i As Integer
        d = ""
        ' The split is at the last match: "a.b.c" with "." finds 3, giving "a.b" here and "c" from
        ' GetLastFgfRight.
        i = FgfStr.LastIndexOf(cFgf, StringComparison.CurrentCultureIgnoreCase)
        If i >= 0 Then
            d = FgfStr.Substring(0, i)
        End If
        Return d
    End Function

    ''取str中分隔符cFgf栈右边的字符
    ''没有分隔符cFgf本函数会返回空串
    Public Shared Function GetLastFgfRight(ByVal FgfStr As String, ByVal cFgf As String) As String
        Dim d As String
        Dim i As Integer
        d = ""
        i = FgfStr.LastIndexOf(cFgf, StringComparison.CurrentCultureIgnoreCase)
        If i >= 0 Then
            d = FgfStr.Substring(i + cFgf.Length)
        End If
        Return d
    End Function

    ''//调用另一个重载过的此函数
    Public Shared Function StrToFile(ByVal cExpression As String, ByVal cFile As String, ByVal lAdditive As Boolean) As Boolean
        Return StrToFile(cExpression, cFile, lAdditive, Encoding.Default)
    End Function

    ''//将字符串写入文件,可定义是否追加模式
    Public Shared Function StrToFile(ByVal cExpression As String, ByVal cFile As String, ByVal lAdditive As Boolean, ByVal oEncode As Encoding) As Boolean
        Dim l As Boolean
        l = True

        Try
            ' Overwrite mode deletes the old file first, because the stream below always appends
            ' at the end.
            If Not lAdditive And System.IO.File.Exists(cFile) Then System.IO.File.Delete(cFile)

            Dim fp As Integer
            ' The directory part is taken up to the last backslash only; a path with no backslash,
            ' or one starting with it, creates no directory.
            fp = cFile.LastIndexOf("\")
            If fp > 0 Then
                Dim Dir As String
                Dir = cFile.Substring(0, fp)
                If Not System.IO.Directory.Exists(Dir) Then System.IO.Directory.CreateDirectory(Dir)
            End If

            Dim oFSt As New System.IO.FileStream(cFile, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite)
            ' The stream is always positioned at its end before the writer is made, so an append
            ' writes no second byte order mark, and overwrite mode depends on the file having been
            ' deleted above; without that delete, old content would stay in front of the new text.
            oFSt.Seek(0, System.IO.SeekOrigin.End) ''//定位到文件尾,一直追加
            Dim oWt As New System.IO.StreamWriter(oFSt, oEncode)

            oWt.Write(cExpression)
            oWt.Flush()
            oWt.Close()
            oFSt.Close()
        Catch ex As Exception
            l = False
        End Try

        Return l
    End Function

    ''//文件转为字符串,可自动检测编码转换
    Public Shared Function FileToStr(ByVal cFile As String) As String
        Dim oEncode As Encoding
        ' Nothing comes back for a missing, unreadable or under-two-byte file, so Default is used
        ' then.
        oEncode = GetTextEncoding(cFile)
        If oEncode Is Nothing Then oEncode = Encoding.Default

        Return FileToStr(cFile, oEncode)
    End Function
    ''//FileToStr重载函数,自定义字符编码
    Public Shared Function FileToStr(ByVal cFile As String, ByVal oEncode As Encoding) As String
        Dim s As String = Nothing
        If Not System.IO.File.Exists(cFile) Then Return s

        Dim oRd As System.IO.StreamReader

        Try

            ' Nothing is returned when the file is missing or opening or reading throws.
            oRd = New System.IO.StreamReader(cFile, oEncode)
            s = oRd.ReadToEnd()
            oRd.Close()
        Catch ex As Exception
        End Try

        Return s
    End Function
    ''//安全检查的文件转字符串
    Public Shared Function FileToStr_check(ByVal cFile As String) As String
        Dim cText As String
        Dim oFi As New System.IO.FileInfo(cFile)
        Dim nTextByteCount As Integer
        If Not oFi.Exists Then Return Nothing
        ' The file length is compared with the UTF-16 byte count of the decoded text, two bytes
        ' per character.
        nTextByteCount = CInt(oFi.Length) ''//纯文本文件不会超出2G大小

        ''//超出1M的文件不做安全转换
        If nTextByteCount > 1000000 Then Return Nothing

        cText = FileToStr(cFile)
        ''//文件字长与字符串字节长一样,表示为纯ANSI字符组成文本
        If Not cText Is Nothing AndAlso (nTextByteCount - TextByteCount(cText)) > 0 Then
            Return Nothing
        End If

        If Not (cText Is Nothing) Then
            ''//如文件前30字节中有ANSI控制字符,说明此文件不是文本文件
            Dim nCheck As Integer = 30
            If cText.Length < nCheck Then nCheck = cText.Length
            Dim nCode As Integer
            For i As Integer = 0 To nCheck - 1
                nCode = AscW(cText.Substring(i, 1))
                ' Only the first 30 characters are checked; CR and LF are allowed, but tab and
                ' other codes below 32 reject the file.
                If nCode < 32 AndAlso nCode <> 13 AndAlso nCode <> 10 Then Return Nothing
            Next
        End If

        Return cText

    End Function
    ''//探测文本编码类型
    Public Shared Function GetTextEncoding(ByVal cFile As String) As Encoding
        Dim oFsrd As System.IO.FileStream
        Dim aBytes() As Byte = Nothing
        Dim b1, b2, b3 As Byte

        Try
            oFsrd = New System.IO.FileStream(cFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim nChkCount As Integer
            nChkCount = 4
            ' At most the first 4 bytes are read; a file shorter than 2 bytes, or one that cannot
            ' be opened, leaves no bytes and yields Nothing.
            If oFsrd.Length < nChkCount Then nChkCount = CInt(oFsrd.Length)
            If nChkCount < 2 Then
                oFsrd.Close()
                Return Nothing
            End If
            ReDim aBytes(nChkCount - 1)
            oFsrd.Read(aBytes, 0, nChkCount)
            oFsrd.Close()
        Catch ex As Exception

        End Try

        If aBytes Is Nothing OrElse aBytes.Length < 2 Then Return Nothing
        b1 = aBytes(0)
        b2 = aBytes(1)

        If b1 = &HFE AndAlso b2 = &HFF Then Return Encoding.BigEndianUnicode
        If aBytes.Length >= 3 Then
            b3 = aBytes(2)
            ' Little-endian UTF-16 needs at least 3 bytes, so a file of just FF FE falls through
            ' to Default.
            If b1 = &HFF AndAlso b2 = &HFE AndAlso b3 <> &HFF Then Return Encoding.Unicode
            If b1 = &HEF AndAlso b2 = &HBB AndAlso b3 = &HBF Then Return Encoding.UTF8
        End If

        ' Anything without a recognised mark, including UTF-8 without one, is read as
        ' Encoding.Default.
        Return Encoding.Default

    End Function

    ''//替换字符串中的部分字符
    Public Shared Function Stuff(ByVal cExpression As String, ByVal nStartReplacement As Integer, ByVal nCharactersReplaced As Integer, ByVal cReplacement As String) As String
        Dim oSb As StringBuilder
        oSb = New StringBuilder(cExpression)
        ' Positions are zero-based: Stuff("abcdef", 2, 3, "XY") removes "cde" to give "abf", then
        ' inserts to give "abXYf"; a count of 0 is a pure insertion.
        If nCharactersReplaced <> 0 Then oSb.Remove(nStartReplacement, nCharactersReplaced)
        oSb.Insert(nStartReplacement, cReplacement)
        Return oSb.ToString()
    End Function

    ''//传入 nMode 1, 执行atc, 0, 执行 ratc
    Private Shared Function AtOrRAt(ByVal cSearchFor As String, ByVal cSearchIn As String,
                                 ByVal nOccurence As Integer, ByVal nMode As Integer) As Integer

        Dim i, occ, npos As Integer
        npos = 0
        occ = 0

        If nMode = 1 Then
            npos = 0
        Else
            npos = cSearchIn.Length
        End If

        ' A count of 0 or less skips the loop and returns -1, as does finding fewer matches than
        ' asked for.
        For i = 1 To nOccurence
            If nMode = 1 Then
                ''//从左到右
                npos = cSearchIn.IndexOf(cSearchFor, npos, StringComparison.CurrentCultureIgnoreCase)
            Else
                ''//从右到左
                npos = cSearchIn.LastIndexOf(cSearchFor, npos, StringComparison.CurrentCultureIgnoreCase)
            End If

            If npos < 0 Then Exit For ''//搜索不到匹配,立即退出for

            ''//搜索到匹配,计数器加一
            occ = occ + 1

            ''//已搜索到指定数量匹配,退出for
            If occ = nOccurence Then
                AtOrRAt = npos
                Exit Function
            End If

            ' Moving by one character lets matches overlap: "aa" in "aaaa" is found at 0, then at
            ' 1, so the second occurrence is 1.
            If nMode = 1 Then
                ''//从左到右再次搜索,增加一个字符
                npos = npos + 1
            Else
                ''//从右到左再次搜索,减少一个字符
                npos = npos - 1
                If npos < 0 Then Exit For
            End If

        Next i

        Return -1

    End Function

    ''//不区分大小写取搜索特定字符串的位置
    Public Shared Function AtC(ByVal cSearchFor As String, ByVal cSearchIn As String, ByVal nOccurence As Integer) As Integer
        ' Forward search: AtC("B", "abcb", 2) finds 1, resumes at 2, finds 3 and returns 3.
        Return AtOrRAt(cSearchFor.ToLower(), cSearchIn.ToLower(), nOccurence, 1)
    End Function

    ''//不区分大小写取搜索特定字符串的位置
    Public Shared Function RAtC(ByVal cSearchFor As String, ByVal cSearchIn As String, ByVal nOccurence As Integer) As Integer
        ' Searches from the right, so an occurrence of 1 gives the last match, e.g. 3 for "b" in
        ' "abcb"; the result is still an index from the left.
        Return AtOrRAt(cSearchFor.ToLower(), cSearchIn.ToLower(), nOccurence, 0)
    End Function


    ''//获取半高宽字符串的字符长度,汉字双倍字长计算
    Public Shared Function GetBytLen(ByVal cStri As String) As Integer
        If cStri Is Nothing OrElse cStri = "" Then Return 0

        Dim b() As Char = cStri.ToCharArray

        Dim nCnt As Integer = 0
        For i As Integer = 0 To b.Length - 1
            ' Each character above U+00FF counts as two, so "ab中" gives 3 + 1 = 4; Nothing or ""
            ' gives 0.
            If AscW(b(i)) > &HFF Then nCnt += 1
        Next

        Return cStri.Length + nCnt
    End Function

    Public Shared Function Replicate(ByVal cExpression As String, ByVal nTimes As Integer) As String
        ''//复制此字符串指定次数,返回合并后的新字符串
        Dim sBuild As New StringBuilder
        ' Insert repeats the text nTimes, so ("ab", 3) gives "ababab" and 0 gives ""; a negative
        ' count makes StringBuilder throw.
        sBuild.Insert(0, cExpression, nTimes)
        Return sBuild.ToString()
    End Function

    Public Shared Function HasDoubChar(ByVal cStri As String) As Boolean
        ''//检测字符串中是否有双倍宽的字符

        Dim l As Boolean = False
        If cStri Is Nothing OrElse cStri = "" Then Return l

        For Each c As Char In cStri
            ''//16位UNICODE字符
            If AscW(c) > &HFF Then
                l = True
                Exit For
            End If
        Next

        Return l

    End Function

    ''' <summary>
    ''' Counts UTF-16 bytes, two per character, so "ab中" is 6; this is not the size the text takes
    ''' in a file written with another encoding.
    ''' </summary>
    Public Shared Function TextByteCount(ByVal cText As String) As Integer
        ''//计算文本字符串的字节数
        Return Encoding.Unicode.GetByteCount(cText)
    End Function
    Public Shared Function TextCut(ByVal cText As String, ByVal nByteCount As Integer) As String
        ''//按字节数截取文本
        Dim s As String = cText
        If TextByteCount(s) <= nByteCount Then Return s

        ' Drops one character at a time from the end; since each character is two bytes, "abcde"
        ' with 7 keeps "abc" (6 bytes), and a limit of 0 or 1 gives "".
        Do
            s = s.Substring(0, s.Length - 1)
        Loop While TextByteCount(s) > nByteCount

        Return s
    End Function

End Class
