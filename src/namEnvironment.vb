' Checks that a folder can be written, lists installed font names, produces identifiers from the
' clock tick count and converts numbers to and from bases up to 36. The write check first
' validates the path. It then either creates the folder or writes and deletes a probe file named
' by UniqueStr_1, using namStrings.StrToFile. UniqueStr_1 takes its value from UniqueLong. The
' Boolean DirWriteOk overload wraps the String overload and turns its message into a result and an
' optional message box. The lists of invalid characters are also used by the name checks in
' namFiles.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.IO
Imports System.Windows.Forms

Public Class namEnvironment

    Public Shared Function DirWriteOk(ByVal cDirectory As String, _
                        ByVal lMess As Boolean) As Boolean
        Dim l_Ok As Boolean = False
        ' An empty message from the string overload means the folder is writable; any other text
        ' is the reason to show.
        Dim cErrMessa As String = DirWriteOk(cDirectory)
        If cErrMessa = "" Then
            l_Ok = True
        Else
            l_Ok = False
            If lMess Then
                MessageBox.Show(cErrMessa, "提示")
            End If
        End If
        Return l_Ok
    End Function
    Public Shared Function DirWriteOk(ByVal cDirectory As String) As String
        Dim l_ErrMsg As String = ""
        Dim l_Ok As Boolean = True
        ' One trailing backslash is removed so the full-path comparison and the probe path use the
        ' same form, e.g. "D:\Data\" becomes "D:\Data".
        If cDirectory.EndsWith("\") Then
            cDirectory = cDirectory.Substring(0, cDirectory.Length - 1)
        End If
        Dim nLen As Integer = cDirectory.Length
        ' A length of one or two, such as "C:", skips the full-path check and tries a probe file
        ' directly. An empty path fails the full-path check.
        If nLen > 0 AndAlso nLen <= 2 Then
            Try
                Dim cFile As String = cDirectory + "\" + UniqueStr_1() + ".txt"
                l_Ok = namStrings.StrToFile("a", cFile, False)
                If l_Ok Then File.Delete(cFile)
            Catch ex As Exception
                l_Ok = False
            End Try
        Else
            '--该语句对writeable盘角色的host的没发现异常，但可能系统不兼容
            Try
                ' Only a path that is already full and normalized passes; a relative path such as
                ' "Data" expands to the current folder, differs, and is refused.
                Dim cFullPath As String = Path.GetFullPath(cDirectory)
                If cFullPath <> cDirectory Then
                    l_ErrMsg = cDirectory + vbCrLf + vbCrLf + _
                                    "该路径不是完整或有效的路径！" + vbCrLf + _
                                    "需变更路径。"
                    Return l_ErrMsg
                End If
            Catch exp As Exception
                ' GetFullPath throws on illegal characters or a bad format, and that case is
                ' reported with the list of forbidden characters.
                l_ErrMsg = cDirectory + vbCrLf + vbCrLf + _
                                    "该路径包含无效字符！，需变更路径。" + vbCrLf + vbCrLf + _
                                    "注：不能包含以下字符：" + vbCrLf + _
                                    namEnvironment.z_GetInValidDir
                Return l_ErrMsg
            End Try
            Try
                ' A missing folder counts as writable once it is created; an existing one is
                ' tested by writing and then deleting a probe file.
                If Not Directory.Exists(cDirectory) Then
                    Directory.CreateDirectory(cDirectory)
                Else
                    Dim cFile As String = cDirectory + "\" + UniqueStr_1() + ".txt"
                    l_Ok = namStrings.StrToFile("a", cFile, False)
                    If l_Ok Then File.Delete(cFile)
                End If
            Catch ex As Exception
                l_Ok = False
            End Try
        End If
        ' l_Ok becomes False only when creation or the probe write failed, so this one message
        ' covers both permission and naming problems.
        If Not l_Ok Then
            l_ErrMsg = cDirectory + vbCrLf + vbCrLf + _
                        "该路径没有读写权限，或路径名称不符合规范！" + vbCrLf + _
                        "需变更路径。"
        End If
        Return l_ErrMsg
    End Function

    Public Shared Function z_GetInValidDir() As String
        ' FNameOk uses this list for folder paths, where the backslash and the drive colon are
        ' expected.
        Return "*?|><""" '-- : \ / 不可放入，否则截不了字符串
    End Function
    Public Shared Function z_GetInValidFNmae() As String
        Return "*?|><"":/\"
    End Function

    Public Shared Function GetFontNames() As String()
        Dim fonts As New InstalledFontCollection()
        Dim families() As FontFamily = fonts.Families
        ' The array is sized to the family count, so an empty collection gives an empty array.
        Dim strFA(families.Length - 1) As String
        For i As Integer = 0 To families.Length - 1
            strFA.SetValue(families(i).Name, i)
        Next i
        ' The names are copied out before the collection is released.
        fonts.Dispose()
        Return strFA
    End Function
    '--随机生成Unique标识
    Public Shared Function UniqueStr_1() As String
        ' The identifier is the hexadecimal form of the last 16 decimal digits of the current tick
        ' count, so two calls within the same clock tick return the same text.
        Dim Ticks As Long = namEnvironment.UniqueLong
        Return UniqueStr_2(Ticks)
    End Function
    Public Shared Function UniqueStr_2(ByVal nValue As Long) As String
        Return Hex(nValue)
    End Function
    Public Shared Function UniqueStr_3(ByVal nStrLen As Integer) As String
        ' Keeps the rightmost nStrLen hex digits, which change fastest; a length at or above the
        ' full hex length returns the whole string.
        Dim Ticks As String = Hex(Now.Ticks)
        If Ticks.Length > nStrLen Then
            Return Ticks.Substring(Ticks.Length - nStrLen)
        Else
            Return Ticks
        End If
    End Function

    Public Shared Function UniqueLong() As Long
        Dim Ticks As String = Now.Ticks.ToString
        ' Keeping at most 16 decimal digits guarantees the value fits in a Long.
        If Ticks.Length > 16 Then
            Return Convert.ToInt64(Ticks.Substring(Ticks.Length - 16))
        Else
            Return Convert.ToInt64(Ticks)
        End If
    End Function
    Public Shared Function UniqueInt() As Integer
        Dim Ticks As String = Now.Ticks.ToString
        ' The last 8 decimal digits always fit in an Integer, giving 0 to 99,999,999, and they
        ' repeat every 10^8 ticks, which is 10 seconds.
        Return CInt(Val(Ticks.Substring(Ticks.Length - 8)))
    End Function

    Public Shared Function Base10ToBase(ByVal nValue As Long, _
                                        ByVal nBase As Integer) As String
        Dim bNumStr As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim nEncode As Integer
        Dim cTemp As String = ""
        ' Only bases 2 through 36 are accepted; any other base gives an empty string.
        If nBase < 2 Or nBase > bNumStr.Length Then
            Return ""
        End If
        ' Digits come out lowest first and are prepended, e.g. 255 in base 16: 255 mod 16 = 15
        ' gives F, 255 \ 16 = 15, then the leading 15 gives F, so the result is "FF".
        While nValue >= nBase
            nEncode = CInt(nValue Mod nBase)
            cTemp = bNumStr.Substring(nEncode, 1) + cTemp
            nValue = nValue \ nBase
        End While
        If nValue > 0 Then
            cTemp = bNumStr.Substring(CInt(nValue), 1) + cTemp
        End If
        ' Zero and negative values produce no digits in either step, so they come back as "0".
        If String.IsNullOrEmpty(cTemp) Then cTemp = "0"
        nEncode = 0
        bNumStr = Nothing
        Return cTemp
    End Function

    Public Shared Function Base36ToDec(ByVal sVal As String) As Long
        Dim bNumStr As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Dim nEncode As Integer
        Dim nSum As Long = 0
        sVal = UCase(sVal)
        While Len(sVal) > 0
            nSum = nSum * 36
            ' InStr is 1-based, so a match at position p adds digit value p - 1; upper-casing lets
            ' lower-case letters decode the same, e.g. "1z" is 1*36 + 35 = 71, and characters
            ' outside 0-9 and A-Z add nothing but still shift the sum by a factor of 36.
            nEncode = InStr(bNumStr, Left(sVal, 1))
            If nEncode > 0 Then nSum = nSum + (nEncode - 1)
            sVal = Mid(sVal, 2)
        End While
        Return nSum
    End Function
End Class
