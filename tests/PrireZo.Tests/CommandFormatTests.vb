Imports PrireZo

''' <summary>
''' The command formats that ModMakeVelmeLinCMD builds, one test a family.
''' </summary>
Public Class CommandFormatTests

    ''' <summary>
    ''' Calls the command builders of ModMakeVelmeLinCMD directly and compares each result with a
    ''' fixed string. Year-based commands put a one-digit leap flag before the two-digit year, so
    ''' 2024 gives 124 and 2023 gives 023. JGOY is checked against a pattern because it carries the
    ''' current date and time.
    ''' </summary>
    <Fact>
    Public Sub DateCommands_FoldTheYearAndFlagLeapYears()
        Assert.Equal("DMM1240201", DoMakeCMD_DMM(2024, 2))
        Assert.Equal("DMM0231101", DoMakeCMD_DMM(2023, 11))
        Assert.Equal("DMD1080915", DoMakeCMD_DMD(8, 9, 15))
        Assert.Equal("E101TL030215BB24", DoMakeTLCommand(3, 2024, 2, 15))
        ' A month's temperatures end on its last day; centuries are leap years only every 400.
        Assert.Equal("E101TL030201AC2429", DoMakeTLCommand1M(3, 2024, 2, 1))
        ' 2100 and 1900 end on day 28 and 2000 and 2400 on day 29, and the two letters before the
        ' year differ between these cases.
        Assert.Equal("E101TL030201AA0028", DoMakeTLCommand1M(3, 2100, 2, 1))
        Assert.Equal("E101TL030201AC0029", DoMakeTLCommand1M(3, 2000, 2, 1))
        Assert.Equal("E101TL010201AC0029", DoMakeTLCommand1M(1, 2400, 2, 1))
        Assert.Equal("E101TL010201AA0028", DoMakeTLCommand1M(1, 1900, 2, 1))
    End Sub

    <Fact>
    Public Sub DayDataCommands_NameChannelMonthAndDay()
        ' DoMakeCMD_GL takes month, day and channel, but the command puts the two-digit channel
        ' first: (2, 15, 3) gives 030215.
        Assert.Equal("E101GL030215BB", DoMakeCMD_GL(2, 15, 3))
        Assert.Equal("RM0215BB", DoMakeCMD_RM(2, 15))
        Assert.Equal("E101RM00", DoMakeCMD_E101RM(0))
        Assert.Equal("E101RM00", DoMakeCMD_E101RM_New(0))
    End Sub

    <Fact>
    Public Sub ReadCommands_PadTheChannelToTwoDigits()
        Assert.Equal("E101SNR03", DoMakeCMD_SNR(3))
        Assert.Equal("E101ZNR12", DoMakeCMD_ZNR(12))
        Assert.Equal("E101CNR00", DoMakeCMD_CNR(0))
        Assert.Equal("E101AGR10", DoMakeCMD_AGR(10))
        Assert.Equal("E101ONR01", DoMakeCMD_E101ONR(1))
        Assert.Equal("E101RS01", DoMakeCMD_E101RS(1))
        Assert.Equal("E101RT07", DoMakeCMD_RT(7))
    End Sub

    <Fact>
    Public Sub WriteCommands_CarryTheirPayload()
        Assert.Equal("E101AGW01" & New String("1"c, 48), DoMakeCMD_AGW(1, New String("1"c, 48)))
        ' A payload that is not 48 characters gives an empty string, not a shortened command.
        Assert.Equal("", DoMakeCMD_AGW(1, New String("1"c, 47)))
        Assert.Equal("E101CNW02" & New String("0"c, 64) & "1010", DoMakeCMD_CNW(2, New String("0"c, 64)))
        Assert.Equal("E101SNW04ABC", DoMakeCMD_SNW(4, "ABC"))
        ' Thresholds are rounded to whole numbers.
        Assert.Equal("MPW00013003700040010151829ON", DoMakeCMD_MPW(12.6, 370, 400, 10, 15, 18, 29))
        Assert.Equal("BRTE1W0203", DoMakeCMD_BRTE1W(2, 3))
    End Sub

    <Fact>
    Public Sub HistoryCommands_MapTheJobNumberToItsHistory()
        ' Job 2 maps to AL5, job 3 to AL4, job 4 to AL1 and job 1 to AL2, followed by the second
        ' argument as two digits.
        Assert.Equal("AL501", DoMakeCMD_GETRIREKI(2, 1))
        Assert.Equal("AL402", DoMakeCMD_GETRIREKI(3, 2))
        Assert.Equal("AL101", DoMakeCMD_GETRIREKI(4, 1))
        Assert.Equal("AL201", DoMakeCMD_GETRIREKI(1, 1))
        Assert.Equal("AL201", DoMakeCMD_GETRIREKI(0, 1))
        Assert.Equal("AL1CL", DoMakeCMD_CLRRIREKI(4, 1))
        Assert.Equal("AL2CL", DoMakeCMD_CLRRIREKI(9, 1))
    End Sub

    <Fact>
    Public Sub JGOY_CarriesTodayNowAndTheWeekdayFromMonday()
        Dim sCmd As String = DoMakeCMD_JGOY()
        ' DayOfWeek counts Sunday as 0, and (x + 6) Mod 7 makes Monday 0 and Sunday 6; for
        ' example, Wednesday 3 gives 2.
        Dim intWeek As Integer = (CInt(Today.DayOfWeek) + 6) Mod 7
        Assert.Matches("^JGOY" & Today.ToString("yyMMdd") & "\d{6}" & intWeek.ToString() & "$", sCmd)
    End Sub

End Class
