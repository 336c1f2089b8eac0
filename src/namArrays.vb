''' <summary>
''' Converts between arrays, line- or separator-delimited strings and text files, and searches
''' arrays for strings. The file functions are built on the string ones: FileToArr reads text
''' through namStrings and splits it into lines with StrToArr. ArrToFile joins elements with CrLf
''' and passes the result to namStrings.StrToFile. Each function is shared and keeps no state.
''' </summary>
Public Class namArrays
    Public Shared Function ArrToFile(ByVal aExpression As System.Array, ByVal cFileName As String, ByVal lAdditive As Boolean) As Boolean
        ' A Nothing or empty array returns False without touching the file.
        If aExpression Is Nothing OrElse aExpression.Length <= 0 Then Return False

        Dim cContent As String = ""

        ' Only the first dimension is walked, so a multi-dimensional array throws when it is
        ' indexed with a single subscript.
        For i As Integer = 0 To aExpression.GetLength(0) - 1
            cContent = cContent & aExpression(i) & vbCrLf
        Next

        Return namStrings.StrToFile(cContent, cFileName, lAdditive)
    End Function
    Public Shared Function FileToArr(ByVal cFileName As String, ByVal lSpace As Boolean) As System.Array

        Dim cStri As String = namStrings.FileToStr(cFileName)
        Return StrToArr(cStri, lSpace)

    End Function
    Public Shared Function StriToArra(ByVal cStri As String, ByVal cFgf As String) As String()
        Dim arrstring() As String = Nothing
        Try


            ' Nothing or whitespace-only input gives Nothing, not an empty array.
            If cStri Is Nothing OrElse cStri.Trim = "" Then
                Return Nothing
            End If

            Dim cTemp As String
            Dim cTemp2 As String = cStri.Trim, N1 As Integer = -1
            While True

                cTemp = namStrings.GetFgfLeft(cTemp2, cFgf).Trim
                ' With no separator left, the rest is the last element; an empty part before one stays.
                If cFgf = "" OrElse cTemp2.IndexOf(cFgf, StringComparison.CurrentCultureIgnoreCase) < 0 Then
                    cTemp = cTemp2.Trim
                    cTemp2 = ""
                End If
                N1 += 1
                ReDim Preserve arrstring(N1)
                arrstring(N1) = cTemp
                cTemp2 = namStrings.GetFgfRight(cTemp2, cFgf).Trim
                ' The loop stops once the trimmed remainder is empty.
                If (cTemp2 Is Nothing) OrElse cTemp2 = "" Then
                    Exit While
                End If

            End While


        Catch ex As Exception
            arrstring = Nothing

        End Try
        Return arrstring
    End Function
    Public Shared Function ArraToStri(ByVal Arr1() As String, ByVal cFgf As String) As String

        Dim cStri As String = ""
        If Arr1 Is Nothing OrElse Arr1.Length <= 0 Then Return cStri

        For i As Integer = 0 To Arr1.Length - 1
            cStri = cStri & Arr1(i) & cFgf
        Next
        ' The trailing separator is cut off. For example, {"a","b"} with ";" builds "a;b;" and
        ' returns "a;b", and {""} with "," returns "".
        If cStri <> "" Then cStri = cStri.Substring(0, cStri.Length - cFgf.Length)
        Return cStri
    End Function

    Public Shared Function StrToArr(ByVal cStri As String, ByVal lSpace As Boolean) As System.Array
        Dim arrstring() As String = Nothing
        Try


            If cStri Is Nothing Then
                Return Nothing
            End If

            Dim cTemp As String
            Dim oStrReader As IO.StringReader = New IO.StringReader(cStri)
            ' For "" the first ReadLine already returns Nothing, so the result is Nothing rather
            ' than an empty array.
            cTemp = oStrReader.ReadLine
            Dim N As Integer = -1
            While Not (cTemp Is Nothing)

                ' With lSpace True, every line is kept as read; with lSpace False, blank lines are
                ' dropped and the rest are trimmed. For example, "a" CrLf CrLf " b" gives
                ' {"a",""," b"} or {"a","b"}.
                If lSpace OrElse cTemp.Trim.Length > 0 Then
                    If Not lSpace Then cTemp = cTemp.Trim
                    N += 1
                    ReDim Preserve arrstring(N)
                    arrstring(N) = cTemp
                End If
                cTemp = oStrReader.ReadLine
            End While
        Catch ex As Exception
            arrstring = Nothing
        End Try
        Return arrstring

    End Function
    Public Shared Function ArrToStr(ByVal aArra As System.Array, ByVal lSpace As Boolean) As String
        ' Starting from Nothing, a Nothing or empty array returns Nothing. Otherwise each kept
        ' element ends with CrLf, including the last one.
        Dim cStri As String = Nothing
        Try
            If aArra IsNot Nothing Then
                For i As Integer = 0 To aArra.Length - 1
                    ' Here lSpace True skips empty elements and trims the others, the reverse of
                    ' the flag's effect in StrToArr.
                    If lSpace Then
                        If Convert.ToString(aArra(i)).Length > 0 Then
                            cStri = cStri & aArra(i).ToString.Trim & vbCrLf
                        End If
                    Else

                        cStri = cStri & aArra(i) & vbCrLf
                    End If
                Next
            End If
        Catch ex As Exception
            cStri = Nothing
        End Try
        Return cStri
    End Function
    Public Shared Function StrInArr(ByVal aArra As System.Array, ByVal cStri As String, ByVal nFlag As Integer) As Integer
        'nFlag=0, or any flag but 1 and 11-the index of an exact match. Not found gives -1.
        'nFlag=1-the index of an element equal to cStri, ignoring case.
        'nFlag=11-the index of an element that contains cStri, ignoring case.

        StrInArr = -1
        If aArra Is Nothing OrElse aArra.Length = 0 Then Exit Function


        Try


            Select Case nFlag
                Case 1
                    For i As Integer = 0 To aArra.Length - 1
                        ' ToUpper uses the current culture. A Nothing cStri throws, and the Catch
                        ' returns -1.
                        If cStri.ToUpper = Convert.ToString(aArra(i)).ToUpper Then
                            Return i
                        End If
                    Next

                Case 11
                    For i As Integer = 0 To aArra.Length - 1
                        If Convert.ToString(aArra(i)).IndexOf(cStri, System.StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                            Return i
                        End If
                    Next
                Case Else
                    ' Array.IndexOf uses Equals, so the match is exact and case-sensitive, and
                    ' non-string elements never match. A multi-dimensional array throws, which
                    ' also gives -1.
                    Return Array.IndexOf(aArra, cStri)
            End Select
        Catch ex As Exception

        End Try
        Return StrInArr
    End Function
End Class
