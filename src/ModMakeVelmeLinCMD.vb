' Builds the text command strings for a device protocol and keeps a shared lookup table for one of
' its settings. Each builder joins a fixed prefix with zero-padded numbers and caller-supplied
' strings and returns the result without sending it; no terminator is added. The date-based
' builders (DMM, DMD, GL, GL_New) also store a year, month and day in
' ModVelmeLinProtocol.G_ProtocolResult before returning. The G_CNTbl arrays are parallel tables
' that map numeric codes to display labels. DoMakeCNTable must fill them before DoMakeCNTable2
' copies them, and both must run before the conversion functions read them.
Option Strict Off
Option Explicit On
Module ModMakeVelmeLinCMD

    ''' <summary>
    ''' GL prefix used by DoMakeCMD_GL and DoMakeCMD_GL_New; the TL prefix below is shared by
    ''' DoMakeCMD_TL, DoMakeTLCommand1M and DoMakeTLCommand.
    ''' </summary>
    Public Const GC_CMD_GL_KOKIDATAGET As String = "E101GL"
    Public Const GC_CMD_TL_KOKITEMPERATUREGET As String = "E101TL"
    ''' <summary>
    ''' NEW1 is used by both DoMakeCMD_E101RM_New and DoMakeCMD_E101RM, which build the same string;
    ''' NEW2 is the bare prefix used only by DoMakeCMD_RM.
    ''' </summary>
    Public Const GC_CMD_RM_KOKIDATGETNEW1 As String = "E101RM"
    Public Const GC_CMD_RM_KOKIDATGETNEW2 As String = "RM"

    ''' <summary>
    ''' Three parallel arrays share one index: G_CNTbl_VAL holds the numeric code, G_CNTbl_DSP its
    ''' label, and G_CNTbl_DSP2 a second label set. Slot 0 is never filled; entries run from 1 to
    ''' G_CNTbl_ItemCnt.
    ''' </summary>
    Public G_CNTbl_DSP(GC_CNTABL_CNTMAX) As String
    Public G_CNTbl_DSP2(GC_CNTABL_CNTMAX) As String
    Public G_CNTbl_VAL(GC_CNTABL_CNTMAX) As Integer
    ''' <summary>
    ''' Number of filled table entries. It stays 0 until DoMakeCNTable runs, and every lookup loop
    ''' uses it as its upper bound.
    ''' </summary>
    Public G_CNTbl_ItemCnt As Integer = 0
    ''' <summary>
    ''' Used as the upper bound of the arrays above, so each has 101 slots (0 to 100). DoMakeCNTable
    ''' uses 95 of them.
    ''' </summary>
    Public Const GC_CNTABL_CNTMAX As Integer = 100

    ''' <summary>
    ''' Page number is padded to two digits, so 7 gives "E101RT07". Values of 100 or more produce
    ''' three digits, and negatives produce a sign, e.g. "-01". DoMakeCMD_RT builds the same string.
    ''' </summary>
    Public Function DoMakeCMD_E101RT(ByVal intPageNo As Integer) As String
        Dim sCMD As String
        'E101RTO1!
        sCMD = "E101RT" & intPageNo.ToString("00")
        DoMakeCMD_E101RT = sCMD
    End Function
    ''' <summary>
    ''' Delegates to DoMakeCMD_RS, so both names return identical text.
    ''' </summary>
    Public Function DoMakeCMD_E101RS(ByVal intPageNo As Integer) As String
        DoMakeCMD_E101RS = DoMakeCMD_RS(intPageNo)
    End Function
    Public Function DoMakeCMD_RS(ByVal intPageNo As Integer) As String
        Dim sCMD As String
        'E101RSO1!
        sCMD = "E101RS" & intPageNo.ToString("00")
        DoMakeCMD_RS = sCMD
    End Function
    Public Function DoMakeCMD_GTDM() As String
        Dim sCMD As String
        sCMD = "GTDM"
        DoMakeCMD_GTDM = sCMD
    End Function
    Public Function DoMakeCMD_HMR() As String
        Dim sCMD As String
        sCMD = "E101HMR"
        DoMakeCMD_HMR = sCMD
    End Function
    ''' <summary>
    ''' Only the prefix and the two-digit number are built; page 3 gives "E101RM03".
    ''' </summary>
    Public Function DoMakeCMD_E101RM_New(ByVal intPageNo As Integer) As String
        'E101RMxxPPPPYYMMDD!
        Dim sCMD As String
        sCMD = GC_CMD_RM_KOKIDATGETNEW1 & intPageNo.ToString("00")
        DoMakeCMD_E101RM_New = sCMD
    End Function

    ''' <summary>
    ''' Builds "DMM" + a flag digit + a two-digit year + month + "01". The flag digit is 1 when
    ''' KSPIsLeapYear is true for the normalized four-digit year and 0 otherwise. The day is always
    ''' 1 regardless of input.
    ''' </summary>
    Public Function DoMakeCMD_DMM(ByVal intYear As Integer, ByVal intMonth As Integer) As String
        '年から閏年を取得する
        'DMM0080901
        '閏年
        'DMM1080901

        'CTL:D5 
        'S2	0:0111 1111
        'S2	0:0111 1111

        Dim intTmp As Integer = 0
        Dim intDD As Integer
        Dim intYY As Integer
        Dim intYYYY As Integer
        Dim bRet As Boolean
        Dim sCMD As String

        ' Years above 2000 are taken as full years. Anything else is reduced mod 100 and placed in
        ' the 2000s, so 24 and 1924 both become 2024. 2000 itself goes through the second branch
        ' and gives year digits "00". A year of 2100 or later yields a three-digit year field.
        If intYear > 2000 Then
            intYY = (intYear - 2000)
            intYYYY = intYear
        Else
            intYY = intYear Mod 100
            intYYYY = 2000 + intYY
        End If

        bRet = KSPIsLeapYear(intYYYY)
        If bRet = True Then
            intTmp = 1
        Else
            intTmp = 0
        End If

        intDD = 1

        ' The stored date uses the caller's intYear unchanged rather than the normalized intYYYY,
        ' and it is stored before the string is built.
        ModVelmeLinProtocol.G_ProtocolResult.DoSetYYYYMMDD(intYear, intMonth, intDD)
        ' Example: year 2024, month 2 (2024 flagged as leap) gives "DMM1240201"; year 2023, month
        ' 11 gives "DMM0231101".
        sCMD = "DMM" & intTmp.ToString("0") & intYY.ToString("00") _
                     & intMonth.ToString("00") & "01"

        'CMDの生成
        DoMakeCMD_DMM = sCMD
    End Function
    ''' <summary>
    ''' Same year normalization and flag digit as DoMakeCMD_DMM, but the caller's day is used both
    ''' in the stored date and in the last two digits.
    ''' </summary>
    Public Function DoMakeCMD_DMD(ByVal intYear As Integer, ByVal intMonth As Integer, ByVal intDay As Integer) As String
        Dim intTmp As Integer = 0
        Dim intYY As Integer
        Dim intYYYY As Integer
        Dim bRet As Boolean
        Dim sCMD As String

        If intYear > 2000 Then
            intYY = (intYear - 2000)
            intYYYY = intYear

        Else
            intYY = intYear Mod 100
            intYYYY = 2000 + intYY

        End If

        bRet = KSPIsLeapYear(intYYYY)
        If bRet = True Then
            intTmp = 1
        Else
            intTmp = 0
        End If

        ModVelmeLinProtocol.G_ProtocolResult.DoSetYYYYMMDD(intYear, intMonth, intDay)
        ' Example: 2025, 3, 14 (not flagged as leap) gives "DMD0250314".
        sCMD = "DMD" & intTmp.ToString("0") & intYY.ToString("00") _
                     & intMonth.ToString("00") & intDay.ToString("00")

        'CMDの生成
        DoMakeCMD_DMD = sCMD

    End Function
    ''' <summary>
    ''' Chooses the list-read builder by job number: 2 gives AL5, 3 gives AL4, 4 gives AL1, and any
    ''' other value gives AL2. The page number is passed through.
    ''' </summary>
    Public Function DoMakeCMD_GETRIREKI(ByVal intJobNo As Integer, ByVal intPageNo As Integer) As String
        'JOBNOから起動要因を取得
        Dim sCMD As String = ""
        Select Case intJobNo
            Case 2 'イベント履歴
                'CTLコード
                '    TUKI:10の位
                '   TUKI:00000000000000000000000000000000 
                '   NICHIJI:00000000000000000000000000000000 
                sCMD = DoMakeCMD_AL5nn(intPageNo)
            Case 3 '動力集中,電量,給水, 履歴
                sCMD = DoMakeCMD_AL4nn(intPageNo)
            Case 4 '警報履歴
                sCMD = DoMakeCMD_AL1nn(intPageNo)
            ' Catches every job number other than 2, 3 and 4, including 0, 1 and negatives.
            Case Else '操作履歴
                sCMD = DoMakeCMD_AL2nn(intPageNo)
        End Select
        DoMakeCMD_GETRIREKI = sCMD
        Exit Function

    End Function
    ''' <summary>
    ''' Uses the same job-number mapping as DoMakeCMD_GETRIREKI, but returns the fixed clear string
    ''' for that list; the page number is ignored.
    ''' </summary>
    Public Function DoMakeCMD_CLRRIREKI(ByVal intJobNo As Integer, ByVal intPageNo As Integer) As String
        'JOBNOから起動要因を取得
        Dim sCMD As String = ""
        Select Case intJobNo
            Case 2 'イベント履歴
                sCMD = DoMakeCMD_AL5CL()
            Case 3 '動力集中,電量,給水, 履歴
                sCMD = DoMakeCMD_AL4CL()
            Case 4 '警報履歴
                sCMD = DoMakeCMD_AL1CL()
            Case Else '操作履歴
                sCMD = DoMakeCMD_AL2CL()
        End Select
        DoMakeCMD_CLRRIREKI = sCMD
        Exit Function

    End Function

    ''' <summary>
    ''' The AL builders below all follow one pattern: list digit plus a two-digit page for reads
    ''' (page 5 of list 1 gives "AL105"), and list digit plus "CL" for clears.
    ''' </summary>
    Private Function DoMakeCMD_AL1nn(ByVal intPageNo As Integer) As String
        Dim sCMD As String
        sCMD = "AL1" & intPageNo.ToString("00") 'AL1yynn!
        DoMakeCMD_AL1nn = sCMD
    End Function
    Private Function DoMakeCMD_AL1CL() As String
        Dim sCMD As String
        sCMD = "AL1CL" 'AL1CL!
        DoMakeCMD_AL1CL = sCMD
    End Function

    Private Function DoMakeCMD_AL2nn(ByVal intPageNo As Integer) As String
        Dim sCMD As String
        sCMD = "AL2" & intPageNo.ToString("00") 'AL2yynn!
        DoMakeCMD_AL2nn = sCMD
    End Function
    Private Function DoMakeCMD_AL2CL() As String
        Dim sCMD As String
        sCMD = "AL2CL" 'AL2CL!
        DoMakeCMD_AL2CL = sCMD
    End Function

    Private Function DoMakeCMD_AL4nn(ByVal intPageNo As Integer) As String
        Dim sCMD As String
        sCMD = "AL4" & intPageNo.ToString("00") 'AL4yynn!
        DoMakeCMD_AL4nn = sCMD
    End Function
    Private Function DoMakeCMD_AL4CL() As String
        Dim sCMD As String
        sCMD = "AL4CL" 'AL4CL!
        DoMakeCMD_AL4CL = sCMD
    End Function

    Private Function DoMakeCMD_AL5nn(ByVal intPageNo As Integer) As String
        Dim sCMD As String
        sCMD = "AL5" & intPageNo.ToString("00") 'AL5yynn!
        DoMakeCMD_AL5nn = sCMD
    End Function
    Private Function DoMakeCMD_AL5CL() As String
        Dim sCMD As String
        sCMD = "AL5CL" 'AL5CL!
        DoMakeCMD_AL5CL = sCMD
    End Function
    ''' <summary>
    ''' Produces the current clock as "JGOY" plus YY MM DD hh mm ss plus a weekday digit. Years are
    ''' counted from 2000.
    ''' </summary>
    Public Function DoMakeCMD_JGOY() As String
        Dim iDayOfWeek As Integer
        Dim dtCur As Date
        Dim sCMD As String
        Dim intyy As Integer

        dtCur = Now
        intyy = dtCur.Year - 2000
        iDayOfWeek = dtCur.DayOfWeek
        ' .NET numbers Sunday as 0. Moving it to 7 and then subtracting one gives Monday 0 through
        ' Sunday 6.
        If iDayOfWeek = 0 Then
            iDayOfWeek = 7
        End If
        iDayOfWeek = iDayOfWeek - 1
        ' Date and time come from one read of Now. The result is "JGOY" plus
        ' 13 digits. For example, Wednesday 2025-03-05 at 14:07:09 gives "JGOY2503051407092".
        sCMD = "JGOY" _
               & intyy.ToString("00") _
               & dtCur.Month.ToString("00") _
               & dtCur.Day.ToString("00") _
               & dtCur.Hour.ToString("00") _
               & dtCur.Minute.ToString("00") _
               & dtCur.Second.ToString("00") _
               & iDayOfWeek.ToString("0")
        DoMakeCMD_JGOY = sCMD
    End Function


    Public Function DoMakeCMD_MPR() As String
        Dim sCMD As String
        '       MPR!	
        sCMD = "MPR"
        DoMakeCMD_MPR = sCMD
    End Function


    ''' <summary>
    ''' The three Double values become five-digit fields each, and the four Integer values become
    ''' two-digit fields each, followed by "ON".
    ''' </summary>
    Public Function DoMakeCMD_MPW(ByVal intCHUUIVAl As Double, _
                                  ByVal intKEIKAIVal As Double, _
                                  ByVal intGENKAIVal As Double, _
                                  ByVal intCHUUIst As Integer, _
                                  ByVal intKEIKAIst As Integer, _
                                  ByVal intGENKAIst As Integer, _
                                  ByVal intKEIHOUst As Integer) As String
        'MPWnnnnnnnnnnnnnnnnnnnnnnnON［cr］	
        Dim sCMD As String

        sCMD = "MPW"
        ' Custom numeric format rounds Doubles to whole numbers, so 12.6 becomes "00013". Values
        ' above 99999 widen the field and shift every later field.
        sCMD = sCMD & intCHUUIVAl.ToString("00000")
        sCMD = sCMD & intKEIKAIVal.ToString("00000")
        sCMD = sCMD & intGENKAIVal.ToString("00000")
        sCMD = sCMD & intCHUUIst.ToString("00")
        sCMD = sCMD & intKEIKAIst.ToString("00")
        sCMD = sCMD & intGENKAIst.ToString("00")
        sCMD = sCMD & intKEIHOUst.ToString("00")
        ' With in-range inputs the result is 28 characters: 3 prefix, 15 value digits, 8 status
        ' digits and "ON".
        sCMD = sCMD & "ON"

        'CMDの生成
        DoMakeCMD_MPW = sCMD
    End Function

    '----------------------------------------------------
    '予約処理 E101AGR nn!
    '----------------------------------------------------
    Public Function DoMakeCMD_AGR(ByVal intPageNo As Integer) As String
        ' Reads one page: page 1 gives "E101AGR01".
        Dim sCMD As String
        ' E101AGR01!	
        sCMD = "E101AGR"
        sCMD = sCMD & intPageNo.ToString("00")
        DoMakeCMD_AGR = sCMD
    End Function
    '----------------------------------------------------
    '予約処理 E101AGW nn OFFONの組み合わせ48個!
    '----------------------------------------------------
    Public Function DoMakeCMD_AGW(ByVal intPageNo As Integer, ByVal sJUNJOONOF As String) As String
        ' E101AGW01ON!	
        Dim sCMD As String

        ' The ON/OFF string must be exactly 48 characters. Any other length returns an empty
        ' string, so callers should check for "" before sending.
        If sJUNJOONOF.Length <> 48 Then
            Return ""
        End If
        sCMD = "E101AGW"
        sCMD = sCMD & intPageNo.ToString("00")
        sCMD = sCMD & sJUNJOONOF
        DoMakeCMD_AGW = sCMD
    End Function

    ''' <summary>
    ''' Builds "E101GL" + channel + month + day + "BB". The year is not in the command; it is only
    ''' worked out for the stored date. Example: channel 3, month 11, day 5 gives "E101GL031105BB".
    ''' </summary>
    Public Function DoMakeCMD_GL(ByVal intMonth As Integer, ByVal intDay As Integer, ByVal intCHNo As Integer) As String
        'E101GL100101BB!
        Dim sCMD As String 'E101GL0100BB
        Dim intYY As Integer
        Dim intMM As Integer
        Dim intYear As Integer

        intYear = Today.Year
        intMM = Today.Month
        intYY = intYear
        ' A month later than the current month is taken as last year. Called in March 2025 with
        ' month 11, the stored year is 2024; with month 3 or earlier it stays 2025.
        If intMonth > intMM Then
            'その前の月は前の年のデータ
            intYY = intYY - 1
        End If
        ModVelmeLinProtocol.G_ProtocolResult.DoSetYYYYMMDD(intYY, intMonth, intDay)

        sCMD = GC_CMD_GL_KOKIDATAGET & _
                intCHNo.ToString("00") & _
                intMonth.ToString("00") & _
                intDay.ToString("00") & _
                "BB"

        'CMDの生成
        DoMakeCMD_GL = sCMD
    End Function
    Public Function DoMakeCMD_GL_New(ByVal intYear As Integer, _
                                     ByVal intMonth As Integer, _
                                     ByVal intDay As Integer, _
                                     ByVal intCHNo As Integer) As String
        'E101GLxxMMDDBBYYYY!
        Dim sCMD As String 'E101GL0100BB200
        ' Unlike DoMakeCMD_GL, the caller supplies the year, and it is stored as given.
        ModVelmeLinProtocol.G_ProtocolResult.DoSetYYYYMMDD(intYear, intMonth, intDay)

        ' Same layout as DoMakeCMD_GL with a four-digit year appended after "BB": channel 3,
        ' 2024-11-05 gives "E101GL031105BB2024".
        sCMD = GC_CMD_GL_KOKIDATAGET & _
                intCHNo.ToString("00") & _
                intMonth.ToString("00") & _
                intDay.ToString("00") & _
                "BB" & _
                intYear.ToString("0000")

        'CMDの生成
        DoMakeCMD_GL_New = sCMD
    End Function

    ''' <summary>
    ''' Channel, month and day with "BB", like DoMakeCMD_GL, but no date is stored in
    ''' G_ProtocolResult. Channel 1, month 2, day 9 gives "E101TL010209BB".
    ''' </summary>
    Public Function DoMakeCMD_TL(ByVal intMonth As Integer, ByVal intDay As Integer, ByVal intCHNo As Integer) As String
        'E101TL01MMDDBB!
        Dim sCMD As String

        sCMD = GC_CMD_TL_KOKITEMPERATUREGET & _
                intCHNo.ToString("00") & _
                intMonth.ToString("00") & _
                intDay.ToString("00") & "BB"

        'CMDの生成
        DoMakeCMD_TL = sCMD
    End Function

    Public Function DoMakeCMD_E101RM(ByVal intJIGENNo As Integer) As String
        'E101RMxxPPPPYYMMDD!
        Dim sCMD As String
        ' Output is identical to DoMakeCMD_E101RM_New for the same number.
        sCMD = GC_CMD_RM_KOKIDATGETNEW1 & intJIGENNo.ToString("00")
        DoMakeCMD_E101RM = sCMD
    End Function
    Public Function DoMakeCMD_RM(ByVal intMonth As Integer, ByVal intDay As Integer) As String
        'RMMMDDBB!
        Dim sCMD As String
        ' No "E101" prefix here: month 4, day 7 gives "RM0407BB".
        sCMD = GC_CMD_RM_KOKIDATGETNEW2 & intMonth.ToString("00") & intDay.ToString("00") & "BB"
        DoMakeCMD_RM = sCMD
    End Function

    Public Function DoMakeCMD_E101HSR(ByVal intCHNo As Integer) As String
        'E101HSRxxyymmddwhhmmssǜ!  
        'xx = 0～32 yy=EXセンサーチャネル
        Dim sCMD As String
        ' Two-digit channel only; channel 5 gives "E101HSR05".
        sCMD = "E101HSR" & intCHNo.ToString("00")
        DoMakeCMD_E101HSR = sCMD
    End Function

    Public Function DoMakeCMD_E101HSW(ByVal intCHNo As Integer, ByVal sInf As String) As String
        'E101HSWxxyymmddwhhmmssǜ!  
        'xx = 0～32 yy=EXセンサーチャネル
        Dim sCMD As String

        ' Any string that is not exactly 7 characters is replaced by seven "0" characters rather
        ' than rejected, so the command is always sent with a 7-character block.
        If sInf.Length <> 7 Then
            sInf = StrDup(7, "0"c)
        End If

        sCMD = "E101HSW" & intCHNo.ToString("00") & sInf
        DoMakeCMD_E101HSW = sCMD
    End Function

    Public Function DoMakeCMD_E101HCR(ByVal intPageNo As Integer) As String
        'E101HCR01!    
        Dim sCMD As String

        sCMD = "E101HCR" & intPageNo.ToString("00")
        DoMakeCMD_E101HCR = sCMD
    End Function

    Public Function DoMakeCMD_E101HCW(ByVal intPageNo As Integer, ByVal sInf As String) As String
        'E101HCWxxCTLstr 48!   CTL:H2 
        'S    0:0101 0110

        Dim sCMD As String

        ' Same replace-with-zeros rule as DoMakeCMD_E101HSW, but with a 48-character block.
        If sInf.Length <> 48 Then
            sInf = StrDup(48, "0"c)
        End If

        sCMD = "E101HCW" & intPageNo.ToString("00") & sInf
        DoMakeCMD_E101HCW = sCMD
    End Function

    Public Function DoMakeCMD_BRTE1R() As String
        Dim sCMD As String
        sCMD = "BRTE1R"
        DoMakeCMD_BRTE1R = sCMD
    End Function

    Public Function DoMakeCMD_BRTE1W(ByVal intKOKIBRT As Integer, _
                                 ByVal intOYABRT As Integer) As String
        Dim sCMD As String
        ' Two two-digit values with no separator: 3 and 12 give "BRTE1W0312".
        sCMD = "BRTE1W" & intKOKIBRT.ToString("00") & _
                          intOYABRT.ToString("00")
        DoMakeCMD_BRTE1W = sCMD
    End Function

    Public Function DoMakeCMD_E101ACR(ByVal intPageNo As Integer) As String
        'E101ACR01!    
        Dim sCMD As String
        sCMD = "E101ACR" & intPageNo.ToString("00")
        DoMakeCMD_E101ACR = sCMD
    End Function

    Public Function DoMakeCMD_E101ACW(ByVal intPageNo As Integer, ByVal sValue64 As String) As String
        'E101ACW01,0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1,
        '          0or1,0or1,0or1,0or1,0or1,0or1,0or1,0or1!
        Dim sCMD As String
        ' Requires exactly 64 characters and returns an empty string otherwise. Unlike the HSW and
        ' HCW writers, no zero padding is applied.
        If sValue64.Length <> 64 Then
            Return ""
        End If
        sCMD = "E101ACW" & intPageNo.ToString("00") & sValue64
        DoMakeCMD_E101ACW = sCMD
    End Function

    Public Function DoMakeCMD_E101ONR(ByVal intPageNo As Integer) As String
        'E101ONR01!    
        Dim sCMD As String
        sCMD = "E101ONR" & intPageNo.ToString("00")
        DoMakeCMD_E101ONR = sCMD
    End Function

    Public Function DoMakeCMD_E101ONW(ByVal intPageNo As Integer, ByVal sONOFF8 As String) As String
        'E101ONW01ONOFFONOFFONOFFONOFFONOFFONOFFONOFFONOFF!
        Dim sCMD As String
        ' No length check: the ON/OFF text is appended as given, so its length decides the command
        ' length.
        sCMD = "E101ONW" & intPageNo.ToString("00") & sONOFF8
        DoMakeCMD_E101ONW = sCMD
    End Function

    Public Function DoMakeCMD_E101AFR(ByVal intPageNo As Integer) As String
        'E101AFR01!    
        Dim sCMD As String
        sCMD = "E101AFR" & intPageNo.ToString("00")
        DoMakeCMD_E101AFR = sCMD
    End Function

    Public Function DoMakeCMD_E101AFW(ByVal intPageNo As Integer, _
                                      ByVal sONOFFCHUUI8 As String, _
                                      ByVal sONOFFKEKAI8 As String, _
                                      ByVal sONOFFGNKAI8 As String) As String
        'E101AFW01ONOFFONOFFONOFFONOFFONOFFONOFFONOFFONOFF!
        Dim sCMD As String
        ' The three strings are appended in the order given with no separators or length checks.
        ' DoMakeCMD_E101AFW2 gives the same result when passed their concatenation.
        sCMD = "E101AFW" & _
                intPageNo.ToString("00") & _
                sONOFFCHUUI8 & _
                sONOFFKEKAI8 & _
                sONOFFGNKAI8
        DoMakeCMD_E101AFW = sCMD
    End Function

    Public Function DoMakeCMD_E101AFW2(ByVal intPageNo As Integer, _
                                       ByVal sONOFFAll24 As String) As String
        'E101AFW01ONOFFONOFFONOFFONOFFONOFFONOFFONOFFONOFF!
        Dim sCMD As String
        ' Single-string form of DoMakeCMD_E101AFW; the caller supplies all three groups already
        ' joined.
        sCMD = "E101AFW" & intPageNo.ToString("00") & sONOFFAll24
        DoMakeCMD_E101AFW2 = sCMD
    End Function

    Public Function DoMakeCMD_SNR(ByVal intCHNo As Integer) As String
        'E101SNRCHNo   CHNo: 00～31!    
        Dim sCMD As String
        sCMD = "E101SNR" & intCHNo.ToString("00")
        DoMakeCMD_SNR = sCMD
    End Function

    Public Function DoMakeCMD_SNW(ByVal intCHNo As Integer, ByVal sKISETUTAI32 As String) As String
        'E101SNWCHNo,0000000000 32!  
        'CHNo: 00～31	0:設定しない
        '                      1:設定する
        Dim sCMD As String
        ' The channel field is two digits and is followed directly by the caller's string, with no
        ' comma even though the sample shows one.
        sCMD = "E101SNW" & intCHNo.ToString("00")
        sCMD = sCMD & sKISETUTAI32
        DoMakeCMD_SNW = sCMD
    End Function

    Public Function DoMakeCMD_ZNR(ByVal intCHNo As Integer) As String
        'E101ZNRxx!    
        'xx:	00～98
        Dim sCMD As String
        sCMD = "E101ZNR" & intCHNo.ToString("00")
        DoMakeCMD_ZNR = sCMD
    End Function

    Public Function DoMakeCMD_ZNW(ByVal intCHNo As Integer, ByVal sKISETUJIKANTAI As String) As String
        'E101ZNWCHNoCTL:D0 82!    '設定時間帯 S2 

        'CHNo:	00～98
        Dim sCMD As String
        ' Channel plus caller text, unchecked and appended as given.
        sCMD = "E101ZNW" & intCHNo.ToString("00")
        sCMD = sCMD & sKISETUJIKANTAI
        DoMakeCMD_ZNW = sCMD
    End Function

    Public Function DoMakeCMD_CNR(ByVal intCHNo As Integer) As String
        'E101CNRxx!    
        'xx:	00～98
        Dim sCMD As String
        sCMD = "E101CNR" & intCHNo.ToString("00")
        DoMakeCMD_CNR = sCMD
    End Function

    Public Function DoMakeCMD_CNW(ByVal intCHNo As Integer, ByVal sCTL64 As String) As String
        'E101CNWCHNoCTL64CTL:Y3 88!
        'CHNo:	00～98
        Dim sCMD As String
        ' The caller's string is followed by the fixed suffix "1010" on every call.
        sCMD = "E101CNW" & intCHNo.ToString("00")
        sCMD = sCMD & sCTL64
        sCMD = sCMD & "1010"
        DoMakeCMD_CNW = sCMD
    End Function

    Public Function DoMakeCMD_E101XA7(ByVal intCHNo As Integer) As String
        'E101XA711, 12, 13!
        Dim sCMD As String
        ' Two-digit channel after the fixed "XA7"; channel 11 gives "E101XA711".
        sCMD = "E101XA7" & intCHNo.ToString("00")
        DoMakeCMD_E101XA7 = sCMD
    End Function

    Public Function DoMakeCMD_E101XAn(ByVal intCHNo As Integer, _
                                      ByVal intItemNo As Integer, _
                                      ByVal intVal As Integer) As String
        'E101XAn, 11, 9999
        'E101XAn, 12, 9999
        'E101XAn, 13,  1

        'CHNo:	00～98
        Dim sCMD As String
        ' The item number is written in hexadecimal, so 10 becomes "A" and 14 becomes "E". Items
        ' of 16 or more produce two characters and shift the channel field.
        sCMD = "E101XA" & intItemNo.ToString("X1") & intCHNo.ToString("00")

        ' Items 1 and 2 and the default branch all use the same four-digit format; only item 14
        ' differs. Item 1, channel 2, value 25 gives "E101XA1020025".
        Select Case intItemNo
            Case 1, 2 '小数点
                sCMD = sCMD & intVal.ToString("0000")
            Case 14   ' CO2 CO2排気
                ' Item 14 takes a single digit: any nonzero value is sent as 1, so channel 5,
                ' value 3 gives "E101XAE051".
                If intVal <> 0 Then
                    intVal = 1
                End If
                sCMD = sCMD & intVal.ToString("0")
            Case Else
                sCMD = sCMD & intVal.ToString("0000")
        End Select
        DoMakeCMD_E101XAn = sCMD
    End Function

    '----------------------------------------------------------
    'E101TLnn0901KKKK EREGT Tempeture 
    '  E101TLCHNo + MM01 + AA/AC + YY + 月末日
    '----------------------------------------------------------
    Public Function DoMakeTLCommand1M(ByVal intCHNo As Integer, _
                                      ByVal intYYYY As Integer, _
                                      ByVal intMM As Integer, _
                                      ByVal intDD As Integer) As String
        Dim sCMD As String
        Dim sSICode As String
        Dim sYY As String
        Dim intEndDay As Integer
        ' The code is "AC" when KSPIsLeapYear is true for the year and "AA" otherwise. The intDD
        ' argument does not affect the result.
        sSICode = "AA"
        If KSPIsLeapYear(intYYYY) Then
            sSICode = "AC"
        End If

        ' The last two digits come from KSPRetNumberOfDate for the given year and month. For
        ' channel 1, 2024, month 2, a return of 29 gives "E101TL010201AC2429".
        intEndDay = KSPRetNumberOfDate(intYYYY, intMM)
        ' Two-digit year from the four-digit text: 2025 gives "25", 987 gives "87".
        sYY = Right(intYYYY.ToString("0000"), 2)

        sCMD = GC_CMD_TL_KOKITEMPERATUREGET & _
                intCHNo.ToString("00") & _
                intMM.ToString("00") & "01" & _
                sSICode & sYY & intEndDay.ToString("00")

        'CMDの生成
        DoMakeTLCommand1M = sCMD
    End Function

    Public Function DoMakeTLCommand(ByVal intCHNo As Integer, _
                                    ByVal intYYYY As Integer, _
                                    ByVal intMM As Integer, _
                                     ByVal intDD As Integer) As String
        Dim sCMD As String
        Dim sSICode As String
        Dim sYY As String
        sSICode = "BB"
        ' Example: channel 2, 2025, month 3, day 14 gives "E101TL020314BB25"; the year follows
        ' "BB".
        sYY = Right(intYYYY.ToString("0000"), 2)

        sCMD = GC_CMD_TL_KOKITEMPERATUREGET & _
                intCHNo.ToString("00") & _
                 intMM.ToString("00") & _
                  intDD.ToString("00") & _
                  sSICode & sYY
        DoMakeTLCommand = sCMD
    End Function

    Public Function DoMakeCMD_CB00() As String
        'CB00!     'Reset COMMAND.
        Dim sCMD As String
        ' The CB builders below return fixed four-character strings and take no input.
        sCMD = "CB00"

        DoMakeCMD_CB00 = sCMD
    End Function

    Public Function DoMakeCMD_CB10() As String
        'CB10!
        Dim sCMD As String
        sCMD = "CB10"
        DoMakeCMD_CB10 = sCMD
    End Function

    Public Function DoMakeCMD_CB30() As String
        'CB30!
        Dim sCMD As String
        sCMD = "CB30"
        DoMakeCMD_CB30 = sCMD
    End Function
    Public Function DoMakeCMD_CB99() As String
        'CB99!
        Dim sCMD As String
        sCMD = "CB99"
        DoMakeCMD_CB99 = sCMD
    End Function
    Public Function DoMakeCMD_RT(ByVal intCHNo As Integer) As String
        'E101RT00[CR]
        Dim sCMD As String = "E101RT" & intCHNo.ToString("00")
        DoMakeCMD_RT = sCMD
    End Function

    ''' <summary>
    ''' Converts a table index to its stored code. The index is clamped to 1 through
    ''' G_CNTbl_ItemCnt, so 0 becomes 1 (code 0) and 200 becomes 95 (code 93).
    ''' </summary>
    Public Function DoConvIndex2CNNo(ByVal intIx As Integer) As Integer
        If intIx < 1 Then
            intIx = 1
        End If
        ' When the table has not been built, G_CNTbl_ItemCnt is 0: the index drops below 1 and 0
        ' is returned instead of reading an unfilled slot.
        If intIx > G_CNTbl_ItemCnt Then
            intIx = G_CNTbl_ItemCnt
            If intIx < 1 Then
                Return 0
            End If
        End If
        Return G_CNTbl_VAL(intIx)
    End Function
    ''' <summary>
    ''' Clamps the code to 0 through 99, then returns the first index whose stored code matches.
    ''' Code 25 gives index 18, and -3 is treated as 0 and gives index 1.
    ''' </summary>
    Public Function DoConvCNNo2Index(ByVal intCNNo As Integer) As Integer
        Dim i As Integer
        If intCNNo < 0 Then
            intCNNo = 0
        End If
        If intCNNo > 99 Then
            intCNNo = 99
        End If

        For i = 1 To G_CNTbl_ItemCnt
            If intCNNo = G_CNTbl_VAL(i) Then
                Return i
            End If
        Next i
        ' Codes not in the table (94 to 98), or any code before the table is built, fall back to
        ' index 1.
        Return 1
    End Function

    ''' <summary>
    ''' Exact, case-sensitive match against the second label set. After DoMakeCNTable2, "00%" gives
    ''' 1, "25%" gives 18, and "休止" no longer matches anything.
    ''' </summary>
    Public Function DoConvCNDSP2Ix2(ByVal sDSPVal As String) As Integer
        Dim intIx As Integer = -1
        Dim i As Integer

        For i = 1 To G_CNTbl_ItemCnt
            If sDSPVal = G_CNTbl_DSP2(i) Then
                intIx = i
                Exit For
            End If
        Next

        ' A label that is not found falls back to index 1, the same as the first entry, so the
        ' caller cannot tell a miss from a real match.
        If intIx < 1 Then
            intIx = 1
        End If
        Return intIx
    End Function

    ''' <summary>
    ''' Label to code in two steps. "25%" gives index 18 and then code 25; an unknown label gives
    ''' index 1 and then code 0.
    ''' </summary>
    Public Function DoConvCNDSP2Val2(ByVal sDSPVal As String) As Integer
        Dim intRtn As Integer = -1
        Dim intIx As Integer
        intIx = DoConvCNDSP2Ix2(sDSPVal)
        intRtn = DoConvIndex2CNNo(intIx)
        Return intRtn
    End Function

    ''' <summary>
    ''' Reverse of DoConvCNDSP2Val2: code 61 gives "15秒". Unknown codes return the label at index 1.
    ''' Before DoMakeCNTable2 has run, that label slot may still be empty.
    ''' </summary>
    Public Function DoConvVal2CNDSP2(ByVal sCTLVal As Integer) As String
        Dim intIx As Integer = -1
        Dim i As Integer

        For i = 1 To G_CNTbl_ItemCnt
            If sCTLVal = G_CNTbl_VAL(i) Then
                intIx = i
                Exit For
            End If
        Next

        If intIx < 1 Then
            intIx = 1
        End If
        Return G_CNTbl_DSP2(intIx)
    End Function

    ''' <summary>
    ''' Copies every label into the second set, then overwrites entries 1 and 2 with percent-style
    ''' labels for codes 0 and 99. Must run after DoMakeCNTable, because the copy loop uses
    ''' G_CNTbl_ItemCnt.
    ''' </summary>
    Public Sub DoMakeCNTable2()
        Dim i As Integer
        For i = 1 To G_CNTbl_ItemCnt
            G_CNTbl_DSP2(i) = G_CNTbl_DSP(i)
        Next i

        ' Restarting the counter at 0 makes the next two writes hit indices 1 and 2.
        i = 0
        i = i + 1
        G_CNTbl_DSP2(i) = "00%"
        i = i + 1
        G_CNTbl_DSP2(i) = "99%"

    End Sub

    ''' <summary>
    ''' Fills the table in display order: codes 0 and 99 first, then 10 to 59 as percentages, then 1
    ''' to 9 as seconds, then codes 60 to 93 as 10 to 175 seconds in 5-second steps. Calling it
    ''' again rewrites the same entries but leaves the second label set alone.
    ''' </summary>
    Public Sub DoMakeCNTable()
        Dim i As Integer
        '休止 １００％ 
        G_CNTbl_ItemCnt = 0
        i = 0
        i = i + 1
        G_CNTbl_VAL(i) = 0
        G_CNTbl_DSP(i) = "休止"
        i = i + 1
        G_CNTbl_VAL(i) = 99
        G_CNTbl_DSP(i) = "連続"
        i = i + 1
        G_CNTbl_VAL(i) = 10
        G_CNTbl_DSP(i) = "10%"
        i = i + 1
        G_CNTbl_VAL(i) = 11
        G_CNTbl_DSP(i) = "11%"
        i = i + 1
        G_CNTbl_VAL(i) = 12
        G_CNTbl_DSP(i) = "12%"
        i = i + 1
        G_CNTbl_VAL(i) = 13
        G_CNTbl_DSP(i) = "13%"
        i = i + 1
        G_CNTbl_VAL(i) = 14
        G_CNTbl_DSP(i) = "14%"
        i = i + 1
        G_CNTbl_VAL(i) = 15
        G_CNTbl_DSP(i) = "15%"
        i = i + 1
        G_CNTbl_VAL(i) = 16
        G_CNTbl_DSP(i) = "16%"
        i = i + 1
        G_CNTbl_VAL(i) = 17
        G_CNTbl_DSP(i) = "17%"
        i = i + 1
        G_CNTbl_VAL(i) = 18
        G_CNTbl_DSP(i) = "18%"
        i = i + 1
        G_CNTbl_VAL(i) = 19
        G_CNTbl_DSP(i) = "19%"
        '20
        i = i + 1
        G_CNTbl_VAL(i) = 20
        G_CNTbl_DSP(i) = "20%"
        i = i + 1
        G_CNTbl_VAL(i) = 21
        G_CNTbl_DSP(i) = "21%"
        i = i + 1
        G_CNTbl_VAL(i) = 22
        G_CNTbl_DSP(i) = "22%"
        i = i + 1
        G_CNTbl_VAL(i) = 23
        G_CNTbl_DSP(i) = "23%"
        i = i + 1
        G_CNTbl_VAL(i) = 24
        G_CNTbl_DSP(i) = "24%"
        i = i + 1
        G_CNTbl_VAL(i) = 25
        G_CNTbl_DSP(i) = "25%"
        i = i + 1
        G_CNTbl_VAL(i) = 26
        G_CNTbl_DSP(i) = "26%"
        i = i + 1
        G_CNTbl_VAL(i) = 27
        G_CNTbl_DSP(i) = "27%"
        i = i + 1
        G_CNTbl_VAL(i) = 28
        G_CNTbl_DSP(i) = "28%"
        i = i + 1
        G_CNTbl_VAL(i) = 29
        G_CNTbl_DSP(i) = "29%"
        '30
        i = i + 1
        G_CNTbl_VAL(i) = 30
        G_CNTbl_DSP(i) = "30%"
        i = i + 1
        G_CNTbl_VAL(i) = 31
        G_CNTbl_DSP(i) = "31%"
        i = i + 1
        G_CNTbl_VAL(i) = 32
        G_CNTbl_DSP(i) = "32%"
        i = i + 1
        G_CNTbl_VAL(i) = 33
        G_CNTbl_DSP(i) = "33%"
        i = i + 1
        G_CNTbl_VAL(i) = 34
        G_CNTbl_DSP(i) = "34%"
        i = i + 1
        G_CNTbl_VAL(i) = 35
        G_CNTbl_DSP(i) = "35%"
        i = i + 1
        G_CNTbl_VAL(i) = 36
        G_CNTbl_DSP(i) = "36%"
        i = i + 1
        G_CNTbl_VAL(i) = 37
        G_CNTbl_DSP(i) = "37%"
        i = i + 1
        G_CNTbl_VAL(i) = 38
        G_CNTbl_DSP(i) = "38%"
        i = i + 1
        G_CNTbl_VAL(i) = 39
        G_CNTbl_DSP(i) = "39%"
        '40
        i = i + 1
        G_CNTbl_VAL(i) = 40
        G_CNTbl_DSP(i) = "40%"
        i = i + 1
        G_CNTbl_VAL(i) = 41
        G_CNTbl_DSP(i) = "41%"
        i = i + 1
        G_CNTbl_VAL(i) = 42
        G_CNTbl_DSP(i) = "42%"
        i = i + 1
        G_CNTbl_VAL(i) = 43
        G_CNTbl_DSP(i) = "43%"
        i = i + 1
        G_CNTbl_VAL(i) = 44
        G_CNTbl_DSP(i) = "44%"
        i = i + 1
        G_CNTbl_VAL(i) = 45
        G_CNTbl_DSP(i) = "45%"
        i = i + 1
        G_CNTbl_VAL(i) = 46
        G_CNTbl_DSP(i) = "46%"
        i = i + 1
        G_CNTbl_VAL(i) = 47
        G_CNTbl_DSP(i) = "47%"
        i = i + 1
        G_CNTbl_VAL(i) = 48
        G_CNTbl_DSP(i) = "48%"
        i = i + 1
        G_CNTbl_VAL(i) = 49
        G_CNTbl_DSP(i) = "49%"
        '50
        i = i + 1
        G_CNTbl_VAL(i) = 50
        G_CNTbl_DSP(i) = "50%"
        i = i + 1
        G_CNTbl_VAL(i) = 51
        G_CNTbl_DSP(i) = "51%"
        i = i + 1
        G_CNTbl_VAL(i) = 52
        G_CNTbl_DSP(i) = "52%"
        i = i + 1
        G_CNTbl_VAL(i) = 53
        G_CNTbl_DSP(i) = "53%"
        i = i + 1
        G_CNTbl_VAL(i) = 54
        G_CNTbl_DSP(i) = "54%"
        i = i + 1
        G_CNTbl_VAL(i) = 55
        G_CNTbl_DSP(i) = "55%"
        i = i + 1
        G_CNTbl_VAL(i) = 56
        G_CNTbl_DSP(i) = "56%"
        i = i + 1
        G_CNTbl_VAL(i) = 57
        G_CNTbl_DSP(i) = "57%"
        i = i + 1
        G_CNTbl_VAL(i) = 58
        G_CNTbl_DSP(i) = "58%"
        i = i + 1
        G_CNTbl_VAL(i) = 59
        G_CNTbl_DSP(i) = "59%"
        '60
        i = i + 1
        ' Codes 1 to 9 sit at indices 53 to 61, after the percentages, so list order does not
        ' follow code order.
        G_CNTbl_VAL(i) = 1
        G_CNTbl_DSP(i) = "1秒"
        i = i + 1
        G_CNTbl_VAL(i) = 2
        G_CNTbl_DSP(i) = "2秒"
        i = i + 1
        G_CNTbl_VAL(i) = 3
        G_CNTbl_DSP(i) = "3秒"
        i = i + 1
        G_CNTbl_VAL(i) = 4
        G_CNTbl_DSP(i) = "4秒"
        i = i + 1
        G_CNTbl_VAL(i) = 5
        G_CNTbl_DSP(i) = "5秒"
        i = i + 1
        G_CNTbl_VAL(i) = 6
        G_CNTbl_DSP(i) = "6秒"
        i = i + 1
        G_CNTbl_VAL(i) = 7
        G_CNTbl_DSP(i) = "7秒"
        i = i + 1
        G_CNTbl_VAL(i) = 8
        G_CNTbl_DSP(i) = "8秒"
        i = i + 1
        G_CNTbl_VAL(i) = 9
        G_CNTbl_DSP(i) = "9秒"
        '70
        i = i + 1
        ' From here each code stands for five more seconds than the one before: code 60 is "10秒"
        ' and code 93 is "175秒", following 10 + (code - 60) * 5.
        G_CNTbl_VAL(i) = 60
        G_CNTbl_DSP(i) = "10秒"
        i = i + 1
        G_CNTbl_VAL(i) = 61
        G_CNTbl_DSP(i) = "15秒"
        i = i + 1
        G_CNTbl_VAL(i) = 62
        G_CNTbl_DSP(i) = "20秒"
        i = i + 1
        G_CNTbl_VAL(i) = 63
        G_CNTbl_DSP(i) = "25秒"
        i = i + 1
        G_CNTbl_VAL(i) = 64
        G_CNTbl_DSP(i) = "30秒"
        i = i + 1
        G_CNTbl_VAL(i) = 65
        G_CNTbl_DSP(i) = "35秒"
        i = i + 1
        G_CNTbl_VAL(i) = 66
        G_CNTbl_DSP(i) = "40秒"
        i = i + 1
        G_CNTbl_VAL(i) = 67
        G_CNTbl_DSP(i) = "45秒"
        i = i + 1
        G_CNTbl_VAL(i) = 68
        G_CNTbl_DSP(i) = "50秒"
        i = i + 1
        G_CNTbl_VAL(i) = 69
        G_CNTbl_DSP(i) = "55秒"
        '80
        i = i + 1
        G_CNTbl_VAL(i) = 70
        G_CNTbl_DSP(i) = "60秒"
        i = i + 1
        G_CNTbl_VAL(i) = 71
        G_CNTbl_DSP(i) = "65秒"
        i = i + 1
        G_CNTbl_VAL(i) = 72
        G_CNTbl_DSP(i) = "70秒"
        i = i + 1
        G_CNTbl_VAL(i) = 73
        G_CNTbl_DSP(i) = "75秒"
        i = i + 1
        G_CNTbl_VAL(i) = 74
        G_CNTbl_DSP(i) = "80秒"
        i = i + 1
        G_CNTbl_VAL(i) = 75
        G_CNTbl_DSP(i) = "85秒"
        i = i + 1
        G_CNTbl_VAL(i) = 76
        G_CNTbl_DSP(i) = "90秒"
        i = i + 1
        G_CNTbl_VAL(i) = 77
        G_CNTbl_DSP(i) = "95秒"
        '90
        i = i + 1
        G_CNTbl_VAL(i) = 78
        G_CNTbl_DSP(i) = "100秒"
        i = i + 1
        G_CNTbl_VAL(i) = 79
        G_CNTbl_DSP(i) = "105秒"
        i = i + 1
        G_CNTbl_VAL(i) = 80
        G_CNTbl_DSP(i) = "110秒"
        i = i + 1
        G_CNTbl_VAL(i) = 81
        G_CNTbl_DSP(i) = "115秒"
        i = i + 1
        G_CNTbl_VAL(i) = 82
        G_CNTbl_DSP(i) = "120秒"
        i = i + 1
        G_CNTbl_VAL(i) = 83
        G_CNTbl_DSP(i) = "125秒"
        i = i + 1
        G_CNTbl_VAL(i) = 84
        G_CNTbl_DSP(i) = "130秒"
        i = i + 1
        G_CNTbl_VAL(i) = 85
        G_CNTbl_DSP(i) = "135秒"
        i = i + 1
        G_CNTbl_VAL(i) = 86
        G_CNTbl_DSP(i) = "140秒"
        i = i + 1
        G_CNTbl_VAL(i) = 87
        G_CNTbl_DSP(i) = "145秒"
        '100
        i = i + 1
        G_CNTbl_VAL(i) = 88
        G_CNTbl_DSP(i) = "150秒"
        i = i + 1
        G_CNTbl_VAL(i) = 89
        G_CNTbl_DSP(i) = "155秒"
        i = i + 1
        G_CNTbl_VAL(i) = 90
        G_CNTbl_DSP(i) = "160秒"
        i = i + 1
        G_CNTbl_VAL(i) = 91
        G_CNTbl_DSP(i) = "165秒"
        i = i + 1
        G_CNTbl_VAL(i) = 92
        G_CNTbl_DSP(i) = "170秒"
        i = i + 1
        G_CNTbl_VAL(i) = 93
        G_CNTbl_DSP(i) = "175秒"
        ' i is now 95, the number of entries written. This becomes the bound every lookup loop
        ' uses.
        G_CNTbl_ItemCnt = i
    End Sub

End Module
