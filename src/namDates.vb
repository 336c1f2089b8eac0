' Converts between dates and text and measures the gap between two dates. Parsing goes through
' StrToDate, which falls back to a date the caller gives and can warn in a message box. ConvToD_s
' round-trips a value through default date text. DateToStr_s and DateToStr_d build year-month-day
' text without zero-padding. TimesMinus counts elapsed units from calendar fields. No state is
' shared, so the methods may be called in any order.
Imports System.Windows.Forms

Public Class namDates

    '--由一个字符串获得一个日期型值
    Public Shared Function StrToDate(ByVal cText As String) As Date
        Dim dTime As Date = #1/1/1900#
        ' The one-argument form passes flag 1, so a failed parse is silent and returns 1900-01-01.
        Return namDates.StrToDate(cText, dTime, 1)
    End Function
    Public Shared Function StrToDate(ByVal cText As String, ByVal dTime As Date, _
                                     ByVal nFlag As Integer) As Date
        '--由一个字符串获得一个日期型值
        Dim D_StrToDate As Date
        If Not Date.TryParse(cText, D_StrToDate) Then
            ' Only flag 0 shows the warning, and only for non-empty text; empty text falls back
            ' quietly to dTime.
            If nFlag = 0 AndAlso cText.Length > 0 _
                Then MessageBox.Show(cText + vbCrLf + "该值不能转换成有效的日期格式，该值无效！", "StrToDate --提示")
            D_StrToDate = dTime
        End If
        Return D_StrToDate
    End Function
    Public Shared Function ConvToD_s(ByVal dTime As Date) As Date
        '--将一个日期中的毫秒部分抛弃
        '-- i.toString获得字符串，由于系统设置的DateTime.toString是长型的，因此保留秒部分。

        Try
            ' If either the formatting or the parsing step throws, Nothing is returned, which as a
            ' Date is the minimum value 0001-01-01 00:00:00.
            Return CType(dTime.ToString, Date)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Function ConvToD_s(ByVal cTime As String) As Date
        '--将一个日期中的毫秒部分抛弃
        '-- i.toString获得字符串，由于系统设置的DateTime.toString是长型的，因此保留秒部分。

        Try
            ' Text that cannot be read as a date gives Nothing, the minimum Date value, rather
            ' than an exception.
            Return CType(cTime, Date)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Public Shared Function DateToStr_s(ByVal dTime As Date) As String
        Try
            ' Fields are not zero-padded: 2009-03-02 09:05:07 gives "2009-3-2 9:5:7".
            Dim timeStr As String = dTime.Year.ToString + "-" + _
                dTime.Month.ToString + "-" + _
                dTime.Day.ToString + " " + _
                dTime.Hour.ToString + ":" + _
                dTime.Minute.ToString + ":" + _
                dTime.Second.ToString
            Return timeStr
        Catch ex As Exception
            Return dTime.ToString
        End Try
    End Function
    Public Shared Function DateToStr_d(ByVal dTime As Date) As String
        '--from 2009-3-2 9:30:55  to 2009-3-2
        Dim DateStr As String = "1961-11-12"
        Try
            ' Builds the same unpadded layout without the time; the preset text is kept only if
            ' building the string throws.
            DateStr = dTime.Year.ToString + "-" + _
                dTime.Month.ToString + "-" + _
                dTime.Day.ToString
        Catch ex As Exception
        End Try
        Return DateStr
    End Function
    ''' <summary>
    ''' Each part is subtracted field by field, and the years count their real days. For example,
    ''' 2009-3-2 9:30 minus 2009-3-1 8:00 with nFlag 3 gives (0+1)*24+1 = 25. Any nFlag outside
    ''' 1 to 5 returns 0.
    ''' </summary>
    Public Shared Function TimesMinus(ByVal tTimeEnd As Date, _
                                ByVal tTimeStart As Date, _
                                ByVal nFlag As Integer) As Integer
        Dim nTemp As Integer = 0
        Try
            Dim Y1, Y2, D1, D2, H1, H2, Mi1, Mi2, S1, S2 As Integer
            Y1 = tTimeStart.Year
            D1 = tTimeStart.DayOfYear
            H1 = tTimeStart.Hour
            Mi1 = tTimeStart.Minute
            S1 = tTimeStart.Second
            Y2 = tTimeEnd.Year
            D2 = tTimeEnd.DayOfYear
            H2 = tTimeEnd.Hour
            Mi2 = tTimeEnd.Minute
            S2 = tTimeEnd.Second
            ' The days between the two January firsts take leap years into account, so adding the
            ' day-of-year difference gives the exact calendar-day gap, e.g. 2008-12-31 to 2009-1-1
            ' is 366 + (1 - 366) = 1.
            Dim nYearDays As Integer = (New Date(Y2, 1, 1) - New Date(Y1, 1, 1)).Days
            Select Case nFlag
                Case 1 '年
                    ' Years are a plain field difference, so 2008-12-31 to 2009-1-1 counts as one
                    ' year.
                    nTemp = Y2 - Y1
                Case 2 '日
                    nTemp = nYearDays + (D2 - D1)
                Case 3 '小时
                    ' Lower fields may go negative, so each unit counts from the exact fields:
                    ' 8:50 to 9:10 on the same day gives 1 with flag 3 and 20 with flag 4.
                    nTemp = (nYearDays + (D2 - D1)) * 24 + (H2 - H1)
                Case 4 '分钟
                    nTemp = ((nYearDays + (D2 - D1)) * 24 + (H2 - H1)) * 60 + (Mi2 - Mi1)
                Case 5 '秒
                    nTemp = (((nYearDays + (D2 - D1)) * 24 + (H2 - H1)) * 60 + (Mi2 - Mi1)) * 60 + _
                        (S2 - S1)
            End Select
        Catch ex As Exception
        End Try
        ' An exception leaves nTemp at 0, the same result as an unknown flag.
        Return nTemp
    End Function
End Class
