Imports Xunit
Imports dllCommon_cj

Public Class namDatesTests
    <Fact>
    Public Sub ParsesAndFormatsDates()
        Dim dTime As Date = namDates.StrToDate("2009-03-02 09:05:07")
        Assert.Equal(New Date(2009, 3, 2, 9, 5, 7), dTime)
        ' Parts are not zero-padded, so 09:05:07 comes out as 9:5:7.
        Assert.Equal("2009-3-2 9:5:7", namDates.DateToStr_s(dTime))
        Assert.Equal("2009-3-2", namDates.DateToStr_d(dTime))
        ' The 250 milliseconds are dropped, and unpadded text parses to the same second.
        Assert.Equal(dTime, namDates.ConvToD_s(dTime.AddMilliseconds(250)))
        Assert.Equal(dTime, namDates.ConvToD_s("2009-3-2 9:05:07"))
    End Sub

    <Fact>
    Public Sub BadTextGivesTheFallbackDate()
        Assert.Equal(#1/1/1900#, namDates.StrToDate("no date"))
        ' Given a fallback date and flag 1, unreadable text yields that fallback instead of
        ' 1900-01-01.
        Assert.Equal(#5/6/2001#, namDates.StrToDate("no date", #5/6/2001#, 1))
        Assert.Equal(Date.MinValue, namDates.ConvToD_s("no date"))
    End Sub

    <Fact>
    Public Sub TimesMinusFlags()
        Dim dEnd As Date = #3/2/2009 9:30:15 AM#, dStart As Date = #3/1/2009 8:00:00 AM#
        ' The gap is 1 day 1 h 30 min 15 s; flags 3 to 5 give whole hours 25, minutes
        ' 1440+60+30=1530 and seconds 86400+3600+1800+15=91815.
        Assert.Equal(0, namDates.TimesMinus(dEnd, dStart, 1))
        Assert.Equal(1, namDates.TimesMinus(dEnd, dStart, 2))
        Assert.Equal(25, namDates.TimesMinus(dEnd, dStart, 3))
        Assert.Equal(1530, namDates.TimesMinus(dEnd, dStart, 4))
        Assert.Equal(91815, namDates.TimesMinus(dEnd, dStart, 5))
        ' Flag 1 counts calendar years, so a single day across New Year gives 1, while the 25-hour
        ' gap inside 2009 gives 0; flag 2 gives 1 for both gaps.
        Assert.Equal(1, namDates.TimesMinus(#1/1/2010#, #12/31/2009#, 1))
        Assert.Equal(1, namDates.TimesMinus(#1/1/2009#, #12/31/2008#, 2))
        ' Flags outside 1 to 5 give 0.
        Assert.Equal(0, namDates.TimesMinus(dEnd, dStart, 0))
        Assert.Equal(0, namDates.TimesMinus(dEnd, dStart, 6))
    End Sub
End Class
