' Turns files into bytes, Base64 or one-character-per-byte text and back. It also checks names,
' finds unused file and folder names, makes a fingerprint of a file and tests whether a file is
' held open. Each writer calls ConfirmDir first, so a missing parent folder is created before
' BinaryToFile opens the target. Base64ToFile and BinStrToFile decode their text and hand the
' bytes to BinaryToFile, while FileToBase64 and FileToBinStr read through FileToBinary. The
' writers report 1 for success and 0 for failure. The in-use test renames a file away and back,
' and asks the user in a message box when that fails.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Public Class namFiles

    '--判断文件所在的目录是否存在，如果不存在，则生成目录
    Public Shared Function ConfirmDir(ByVal cPFile As String) As Integer
        Dim nError As Integer = 1
        Dim l_Dir As String = System.IO.Path.GetDirectoryName(cPFile)
        ' A bare file name has no folder part and is written in the current folder.
        If l_Dir <> "" AndAlso Not System.IO.Directory.Exists(l_Dir) Then
            Dim di As System.IO.DirectoryInfo = System.IO.Directory.CreateDirectory(l_Dir)
            ' 0 is returned only when the folder still does not exist after creation; in every
            ' other case the result is 1.
            If Not di.Exists Then nError = 0
        End If
        Return nError
    End Function
    '--二进制转换为文件，可转换任何类型的数码，从数据库中还原文件等。
    Public Shared Function BinaryToFile(ByVal aBinary() As Byte, ByVal cPFile As String) As Integer
        Dim nError As Integer = namFiles.ConfirmDir(cPFile)
        ' When the folder could not be created, the write stops here with 0.
        If nError = 0 Then Return nError
        Dim l_Value As Integer = 0
        Try
            ' FileMode.Create truncates an existing file, so its old content is replaced, not
            ' appended to.
            Using stream As New IO.FileStream(cPFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Dim bw As New IO.BinaryWriter(stream)
                bw.Write(aBinary)
                bw.Flush() '刷新写入内容
                bw.Close()
            End Using
            ' Success is marked only after writing and closing finish without an exception; any
            ' exception leaves 0.
            l_Value = 1
        Catch ex As Exception
        End Try
        Return l_Value
    End Function
    '--文件转换为二进制，，可转换任何类型的文件，用于入库或传入其它计算机
    Public Shared Function FileToBinary(ByVal cPFile As String) As Byte()
        Dim l_Binary() As Byte = Nothing
        Try
            Dim stream As New IO.FileStream(cPFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim br As New BinaryReader(stream)
            ' The whole file is read into one array at once; a missing or unreadable file leaves
            ' Nothing.
            l_Binary = br.ReadBytes(CInt(stream.Length))
            br.Close()
            stream.Close()
        Catch ex As Exception
        End Try
        Return l_Binary
    End Function
    '--将base64格式字符串还原为文件
    Public Shared Function Base64ToFile( _
                    ByVal cBase64Str As String, _
                    ByVal cPFile As String) As Integer
        Dim nError As Integer = ConfirmDir(cPFile)
        If nError = 0 Then Return nError
        Dim l_Value As Integer = 0
        ' Empty text writes no file and returns 0, although ConfirmDir may already have created
        ' the folder.
        If cBase64Str.Length > 0 Then
            Try
                ' Malformed Base64 throws here and is caught, so 0 is returned and the target is
                ' not touched.
                Dim l_Binary() As Byte = Convert.FromBase64String(cBase64Str)
                l_Value = BinaryToFile(l_Binary, cPFile)
            Catch ex As Exception
            End Try
        End If
        Return l_Value
    End Function
    Public Shared Function FileToBase64(ByVal cPFile As String) As String
        Dim l_TxtStr As String = Nothing
        Dim l_Binary() As Byte = namFiles.FileToBinary(cPFile)
        Try
            ' An unreadable file gives Nothing bytes; the resulting ArgumentNullException is
            ' caught, so the result is Nothing.
            l_TxtStr = Convert.ToBase64String(l_Binary)
        Catch ex As ArgumentNullException
        End Try
        Return l_TxtStr
    End Function
    '--二进制字符串转换为文件，可转换任何类型的数码，从数据库中还原文件等。
    Public Shared Function BinStrToFile(ByVal cBinStr As String, ByVal cPFile As String) As Integer
        Dim nError As Integer = namFiles.ConfirmDir(cPFile)
        If nError = 0 Then Return nError
        Dim l_len As Integer = 0
        Dim i As Integer = 0
        Dim l_Value As Integer = 0
        l_len = cBinStr.Length
        If l_len > 0 Then
            Dim aTemp(l_len - 1) As Byte
            For i = 0 To l_len - 1
                ' Each character becomes one byte from its code, the reverse of FileToBinStr, so
                ' only characters with codes 0 to 255 convert.
                aTemp(i) = CByte(AscW(cBinStr.Chars(i)))
            Next i
            l_Value = BinaryToFile(aTemp, cPFile)
        End If
        Return l_Value
    End Function
    '--文件转换为二进制，，可转换任何类型的文件，用于入库或传入其它计算机
    Public Shared Function FileToBinStr(ByVal cPFile As String) As String
        Dim cBinStr As String = Nothing
        Dim l_Binary() As Byte = namFiles.FileToBinary(cPFile)
        Dim i As Integer
        If Not l_Binary Is Nothing Then
            Dim l_BinStr As New System.Text.StringBuilder
            For i = 0 To l_Binary.Length - 1
                ' ChrW maps each byte value 0-255 to the character with the same code, so
                ' BinStrToFile restores the exact bytes.
                l_BinStr.Append(ChrW(l_Binary(i)))
            Next
            cBinStr = l_BinStr.ToString
        End If
        Return cBinStr
    End Function

    '--判断文件夹或文件的名称是否符合命名规范--判断时将存在字符判断
    '--nFlag=0为文件夹或文件名称范围，其它为文件夹路径范围
    Public Shared Function FNameOk(ByVal cFName As String, _
                        ByVal nFlag As Integer, _
                        ByVal lErrMsg As Boolean) As Boolean
        ' An empty name is refused before any character check.
        If cFName.Length = 0 Then
            If lErrMsg Then
                MessageBox.Show("没有输入文件或路径名称！", "提示")
            End If
            Return False
        End If
        Dim cErrMsg As String = cFName + vbCrLf + _
                                "不符合命名规范：" + vbCrLf
        Dim cInValidDir As String
        ' Flag 0 checks a single file or folder name and also forbids the colon and slashes; any
        ' other flag checks a path, which may contain them.
        If nFlag = 0 Then
            cInValidDir = namEnvironment.z_GetInValidFNmae
            cErrMsg = cErrMsg + "文件夹或文件名称不能含有以下字符！" + vbCrLf + _
                                    cInValidDir
        Else
            cInValidDir = namEnvironment.z_GetInValidDir
            cErrMsg = cErrMsg + "文件夹路径不能含有以下字符！" + vbCrLf + _
        cInValidDir + ":"
        End If

        Dim i As Integer
        Dim l_Char As String
        ' Checking stops at the first forbidden character found, e.g. "a?b.txt" fails on '?'.
        For i = 0 To cInValidDir.Length - 1
            l_Char = CStr(cInValidDir.Chars(i))
            If cFName.IndexOf(l_Char) >= 0 Then
                If lErrMsg Then
                    MessageBox.Show(cErrMsg, "提示")
                End If
                Return False
            End If
        Next
        Return True
    End Function

    Public Shared Function UniqueFile(ByVal cFile As String) As String
        Dim cUniqueFile As String = cFile
        ' A free name is returned unchanged; otherwise _1, _2 and so on are inserted before the
        ' extension until no such file exists, e.g. report.txt becomes report_1.txt.
        If IO.File.Exists(cFile) Then
            Dim cFExt As String = IO.Path.GetExtension(cFile)
            ' With no extension, cFExt is empty and the number goes at the very end.
            Dim cF As String = cFile.Substring(0, cFile.Length - cFExt.Length)
            Dim k As Integer = 0
            Do
                k = k + 1
                cUniqueFile = cF + "_" + k.ToString + cFExt
            Loop While IO.File.Exists(cUniqueFile)
        End If
        Return cUniqueFile
    End Function
    Public Shared Function UniqueFName(ByVal cFName As String, ByVal aArr As Array, ByVal cFgf As String) As String
        Dim cUniqueFile As String = cFName
        If Not aArr Is Nothing AndAlso aArr.Length > 0 Then
            Dim cTemp As String
            cTemp = cUniqueFile + cFgf
            ' Each candidate is compared with the separator cFgf appended, using mode 11 of
            ' namArrays.StrInArr; a result of 0 or more means the name is taken.
            If namArrays.StrInArr(aArr, cTemp, 11) >= 0 Then
                Dim cFExt As String = IO.Path.GetExtension(cUniqueFile)
                Dim cF As String = cUniqueFile.Substring(0, cUniqueFile.Length - cFExt.Length)
                Dim k As Integer = 0
                Do
                    k = k + 1
                    cUniqueFile = cF + "_" + k.ToString + cFExt
                    cTemp = cUniqueFile + cFgf
                Loop While namArrays.StrInArr(aArr, cTemp, 11) >= 0
            End If
        End If
        Return cUniqueFile
    End Function
    Public Shared Function UniqueDir(ByVal cDir As String, _
                                     ByVal IsInclude As Boolean) As String
        Dim cUniqueDir As String = cDir
        Dim k As Integer = 0
        ' When the bare name may not be used, numbering starts at 1 even if cDir is free, with no
        ' separator: "Out" gives "Out1", then "Out2" if that exists.
        If Not IsInclude Then
            k = k + 1
            cUniqueDir = cDir + k.ToString
        End If
        Do While IO.Directory.Exists(cUniqueDir)
            k = k + 1
            cUniqueDir = cDir + k.ToString
        Loop
        Return cUniqueDir
    End Function
    '--为控制中心返回文件loading检查标识，2008-9-16
    Public Shared Function GetFileId(ByVal cFile As String) As String
        Dim oFInfo As System.IO.FileInfo
        Dim dBaseTime As DateTime
        Dim cFileID As String = ""
        oFInfo = New System.IO.FileInfo(cFile)
        If Not oFInfo Is Nothing AndAlso oFInfo.Exists Then
            ' The ID is the last-write time in 100-nanosecond units after a fixed base time, then
            ' "_" and the size in bytes, so it changes when either changes; a missing file gives
            ' an empty string.
            dBaseTime = #1/1/2000 1:01:01 AM#
            cFileID = (oFInfo.LastWriteTime.ToFileTime - dBaseTime.ToFileTime).ToString + _
                    "_" + oFInfo.Length.ToString
        End If
        Return cFileID
    End Function
    Public Shared Sub z_ChecFileFree(ByVal arrFile As String())
        '--排除arrFile中重复的文件,弃之
        If Not arrFile Is Nothing AndAlso arrFile.Length > 0 Then
            Dim i As Integer
            Dim nFlag As Integer
            For i = 0 To arrFile.Length - 1
                ' 1 means the user pressed OK after being told the file is in use, so the index is
                ' stepped back and the same file is tested again; 0 (free or missing) and -1
                ' (Cancel) move on.
                nFlag = z_ChecFileFree(arrFile(i))
                Select Case nFlag
                    Case 1
                        i = i - 1
                    Case 0
                    Case -1
                End Select
            Next i
        Else
            Return
        End If
    End Sub
    Public Shared Function z_ChecFileFree(ByVal cFile As String) As Integer
        Dim cfn, cfnNew, cfPath, cErrMsg As String
        Dim nError As Integer = 0
        ' A missing file counts as free.
        If Not File.Exists(cFile) Then
            Return nError
        End If
        cfPath = System.IO.Path.GetDirectoryName(cFile)
        cfn = System.IO.Path.GetFileName(cFile)
        cfnNew = namEnvironment.UniqueStr_1()
        cErrMsg = ""
        Try
            ' Renaming fails while another process holds the file open, so a successful rename
            ' shows the file is free, and the name is put back at once.
            My.Computer.FileSystem.RenameFile(cFile, cfnNew)
        Catch exp As Exception
            cErrMsg = exp.Message
        End Try
        If cErrMsg = "" Then
            Dim cFileNew As String = cfPath + "\" + cfnNew
            ' cfnNew is a bare name in the same folder, so this restores the original file name.
            My.Computer.FileSystem.RenameFile(cFileNew, cfn)
        Else
            Dim dli As DialogResult
            dli = MessageBox.Show(cFile + vbCrLf + "当前文件正被使用，需先关闭该文件！。" + vbCrLf + vbCrLf + _
                      "注：请查看屏幕底部状态栏，关闭该文件的编辑窗口后，再按本对话框的‘确认’键。" + vbCrLf, _
                     "提示", MessageBoxButtons.OKCancel)
            ' OK returns 1 so the caller tests again; Cancel returns -1.
            If dli = DialogResult.OK Then
                nError = 1
            Else
                nError = -1
            End If
        End If
        Return nError
    End Function
End Class
