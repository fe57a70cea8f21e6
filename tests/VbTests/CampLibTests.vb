Imports DorveTo
Imports Xunit

''' <summary>CampLib: campaign codes to text and back, and campaign time (milliseconds) as text.</summary>
Public Class CampLibTests
    Private ReadOnly L As New CampLib

    <Fact>
    Public Sub CodesSurviveTheTripThroughText()
        ' Each code is turned to text and parsed back and must come out as the same number over
        ' the whole listed range; domains start at 1 and actions at -1.
        For i = 1 To 7 : Assert.Equal(i, L.DomainToInteger(L.DomainToString(i))) : Next
        For i = 0 To 13 : Assert.Equal(i, L.ClassToInteger(L.ClassToString(i))) : Next
        For i = 0 To 4 : Assert.Equal(i, L.ModeToInteger(L.ModeToString(i))) : Next
        For i = -1 To 26 : Assert.Equal(i, L.ActionInteger(L.ActionString(i))) : Next
        For i = 0 To 14 : Assert.Equal(i, L.FormationInteger(L.FormationString(i))) : Next
        For i = 0 To 12 : Assert.Equal(i, L.OrdersInteger(L.OrdersString(i))) : Next
        For i = 0 To 26 : Assert.Equal(i, L.WpActionInteger(L.WpActionString(i))) : Next
        Assert.Equal(1, L.TypeToInteger(3, 3, L.TypeToString(3, 3, 1))) ' the land domain's manager
        ' Mission names come from MissionTypeEnum: 0 to 50 in newer versions (41 is AMIS_RELOCATE), 0 to 41 before.
        For i = 0 To 50 : Assert.Equal(i, L.AmisInteger(L.AmisString(i, 36, 21000), 36, 21000)) : Next
        For i = 0 To 41 : Assert.Equal(i, L.AmisInteger(L.AmisString(i, 30, 16000), 30, 16000)) : Next
        Assert.Equal("RAMPPT", L.PointTypesToString(14))
        ' Point type 15 has no name and comes back as its digits, while 14 is named.
        Assert.Equal("15", L.PointTypesToString(15))
        Assert.Equal("Weapon", L.FtypeToString(6))
    End Sub

    <Fact>
    Public Sub CampaignTimeReadsAsTextAndBack()
        ' Days count from 1: 97650250 ms is 86400000 (one full day) plus 10800000 (3 h), 420000 (7
        ' min), 30000 (30 s) and 250 ms, so it reads as day 2, 03:07:30.250.
        Dim t As UInteger = 97650250UI ' day 2, 03:07:30.250
        Assert.Equal("2, 03:07:30", L.GetTimeDay(t))
        Assert.Equal("2, 03:07", L.GetTimeDayNoSec(t))
        Assert.Equal("03:07:30", L.GetTime(t))
        Assert.Equal({"2", "03", "07", "30", "250"}, {L.GetDay(t), L.GetHour(t), L.GetMin(t), L.GetSec(t), L.GetSolderaSec(t)})
        ' Parsing drops the milliseconds, so day 2 gives 97650000, and text without a day part
        ' counts as day 1, giving 11250000 for 03:07:30.
        Assert.Equal(97650000UI, L.TimeToInteger("2, 03:07:30"))
        Assert.Equal(11250000UI, L.TimeToInteger("03:07:30"))
        ' Text that does not parse returns the given default, here 5.
        Assert.Equal(5UI, L.TimeToInteger("03-07", 5))
        Assert.Equal(t, L.TimesToInteger("2", "3", "7", "30", "250"))
        ' Whole seconds and minutes are not cut short by floating-point error.
        Assert.Equal({"1, 00:00:13:000", "00:13", "13", "000", "01"}, {L.GetTimeDaySolderaSec(13000UI), L.GetTimeNoHour(13000UI), L.GetSec(13000UI), L.GetSolderaSec(13000UI), L.GetMin(3660000UI)})
        ' Every whole second of the first two hours, 7201 values, must survive formatting and
        ' parsing both with and without the day.
        For s As UInteger = 0UI To 7200000UI Step 1000UI
            Assert.Equal(s, L.TimeToInteger(L.GetTimeDay(s)))
            Assert.Equal(s, L.TimeToInteger(L.GetTime(s)))
        Next
    End Sub
End Class
