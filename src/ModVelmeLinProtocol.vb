''' <summary>
''' Receives framed replies over a serial or TCP link, parses them, and formats demand readings for
''' display. DoAnalyzeRcv1Proc is fed one byte at a time. It collects the bytes between STX and ETX
''' in G_RxData and then hands the finished frame to a handler chosen by its first letter. The
''' handlers update the counters in G_ProtocolResult, fill global setting arrays, or queue
''' tab-separated data lines. Any frame that a handler does not accept is passed to the general
''' receive queue. DoAnalyzeCmd classifies a command string by its prefix, and for D, S and E101WS
''' strings it also refreshes the demand and power display values. DoInitVelmeLinProtocol must run
''' first, because it resets this state and loads the link and timing settings from PROTOCOL.INI.
''' </summary>
Module ModVelmeLinProtocol

    ''' <summary>
    ''' Raw fixed-width text fields cut from a D string by DoSetDemandVal4Display_D. Each field
    ''' keeps the characters exactly as received, with no parsing.
    ''' </summary>
    Structure T_DmWath
        ''' <summary>
        ''' Six characters from position 2 of the D string; DoSetDemandVal4Display_D divides this by
        ''' 10 to get DmVal.
        ''' </summary>
        Dim strVDM As String

        Dim strVYS As String
        Dim strDYY As String
        Dim strDMM As String
        Dim strDDD As String
        Dim strTHH As String
        Dim strTMM As String
        Dim strTSS As String
        Dim strWEK As String
        Dim strALM As String
        Dim strALG As String
        Dim strAL1 As String
        Dim strAL2 As String
        Dim strAL3 As String
        Dim strALF As String
        ''' <summary>
        ''' Empties every field, so the date and time builders below give just "20//" and "::" until
        ''' a D string has been parsed.
        ''' </summary>
        Public Sub Init()
            strVDM = ""

            strVYS = ""
            strDYY = ""
            strDMM = ""
            strDDD = ""
            strTHH = ""
            strTMM = ""
            strTSS = ""
            strWEK = ""
            strALM = ""
            strALG = ""
            strAL1 = ""
            strAL2 = ""
            strAL3 = ""
            strALF = ""
        End Sub
        ''' <summary>
        ''' Reads the module-level G_DMWatch, not the instance it is called on. The year gets "20"
        ''' in front and the parts are joined with slashes, with no padding or checking.
        ''' </summary>
        Public Function DoRetDmWatchYYYYMMDD() As String
            Dim s As String
            s = "20" & G_DMWatch.strDYY & "/" & G_DMWatch.strDMM & "/" & G_DMWatch.strDDD
            Return s
        End Function
        ''' <summary>
        ''' Reads G_DMWatch the same way and joins hour, minute and second with colons.
        ''' </summary>
        Public Function DoRetDmWatchHHMMSS() As String
            Dim s As String
            s = G_DMWatch.strTHH & ":" & G_DMWatch.strTMM & ":" & G_DMWatch.strTSS
            Return s
        End Function

    End Structure
    ''' <summary>
    ''' Raw fields cut from an S string by DoSetDemandVal4Display_S. strTTL is also read when a D
    ''' string is parsed, so the last S values feed into DmTotal.
    ''' </summary>
    Structure T_DmWathS
        Dim strDM1 As String
        Dim strDM2 As String
        Dim strDYY As String
        Dim strDMM As String
        Dim strDDD As String
        Dim strTHH As String
        Dim strTMM As String
        Dim strTTL As String
        Dim strMAX As String
        Dim strSVD As String
        Dim strSVM As String
        Public Sub Init()
            strDM1 = ""
            strDM2 = ""
            strDYY = ""
            strDMM = ""
            strDDD = ""
            strTHH = ""
            strTMM = ""
            strTTL = ""
            strMAX = ""
            strSVD = ""
            strSVM = ""
        End Sub
    End Structure
    '------------------------
    Structure T_DmDisp
        ''' <summary>
        ''' Display values derived from D and S strings. The numeric fields are the received digits
        ''' divided by 10, so "001234" becomes 123.4.
        ''' </summary>
        Dim DmVal As Double
        Dim YsVal As Double
        Dim dmDate As String
        ''' <summary>
        ''' The same date as dmDate but without separators. dmTime6 is hhmmss, and
        ''' DoSetDMData_ForGraphDisp compares its first two characters to detect a change of hour.
        ''' </summary>
        Dim dmDate8 As String
        Dim dmTime As String
        Dim dmTime6 As String
        Dim TimZan As String
        Dim ALMGRP As String
        Dim ALMSTS As String
        Dim DmTotal As Double

        Dim DmMax As Double
        Dim DmShoEne As Double
        ''' <summary>
        ''' Resets every field. The numbers become 0 and the strings become empty.
        ''' </summary>
        Public Sub Init()
            DmVal = 0
            YsVal = 0
            dmDate = ""
            dmDate8 = ""
            dmTime = ""
            dmTime6 = ""
            TimZan = ""
            ALMGRP = ""
            ALMSTS = ""
            DmTotal = 0
            DmMax = 0
            DmShoEne = 0
        End Sub
    End Structure
    '-------------------------------------------------------------------------------
    Structure T_ProtocolResult
        ''' <summary>
        ''' Counts the ones received since the last clear. Each DoSet method below adds one to
        ''' intAllFlag as well as to its own field, so intAllFlag is the total of all such calls.
        ''' </summary>
        Dim intAllFlag As Integer
        ''' <summary>
        ''' Raised directly by DoAnalyzeRcv1Proc for each frame starting with "E", before that frame
        ''' is checked. Rejected E frames are counted too.
        ''' </summary>
        Dim intVelmeLinSTXETXSeqCnt As Integer
        Dim intVelmeLinAKFlag As Integer
        Dim intVelmeLinDKFlag As Integer
        Dim intVelmeLinOKFlag As Integer
        Dim intVelmeLinA4ONFlag As Integer
        Dim intVelmeLinNGFlag As Integer

        Dim intVelmeLinRnFlag As Integer
        Dim intVelmeLinRnVal As Integer
        ''' <summary>
        ''' Half-hour slot number used by DoMakeJIGEN. It rises by one for each MD or M data frame
        ''' and is reset to 0 by a DK reply.
        ''' </summary>
        Dim intVelmeLinMDJIGENNo As Integer
        ''' <summary>
        ''' 0 means bytes are ignored until an STX arrives; 1 means bytes are being collected until
        ''' an ETX arrives.
        ''' </summary>
        Dim intAnalyzePhase As Integer
        ''' <summary>
        ''' Not reset by DoClear1. The M handler uses the value 1 to detect the first data frame
        ''' after DoClearAll.
        ''' </summary>
        Dim intVelmeLinMDCount As Integer
        ''' <summary>
        ''' Holds the channel number from the last Y reply. The F handler reads intVelmeLinCHNO
        ''' instead, and only DoInit zeroes that field.
        ''' </summary>
        Dim intVelmeLinCHNOFlag As Integer
        Dim intVelmeLinCHNO As Integer
        Dim sLastSentCMD As String
        ''' <summary>
        ''' Counts down through DoDecrementVelmeLinTimeOut. Zero or below is reported as a timeout.
        ''' </summary>
        Dim intVelmeLinRecvTimeoutCnt As Integer
        ''' <summary>
        ''' Year, month and day stamped on queued MD and M data lines. DoINCREMENTDD moves the day
        ''' forward after each DK reply.
        ''' </summary>
        Dim intVelmeLinCMD_Y As Integer
        Dim intVelmeLinCMD_M As Integer
        Dim intVelmeLinCMD_D As Integer
        ''' <summary>
        ''' Stores the values as given, with no range check.
        ''' </summary>
        Public Sub DoSetYYYYMMDD(ByVal intYYYY As Integer, ByVal intMM As Integer, ByVal intDD As Integer)
            intVelmeLinCMD_Y = intYYYY
            intVelmeLinCMD_M = intMM
            intVelmeLinCMD_D = intDD
        End Sub
        Public Function DoGetYYYY() As Integer
            Return intVelmeLinCMD_Y
        End Function
        Public Function DoGetMM() As Integer
            Return intVelmeLinCMD_M
        End Function

        ''' <summary>
        ''' Adds one to the day only. There is no carry into the month or year, so day 31 becomes 32
        ''' while the month stays the same.
        ''' </summary>
        Public Sub DoINCREMENTDD()
            intVelmeLinCMD_D += 1
        End Sub
        Public Function DoGetDD() As Integer
            Return intVelmeLinCMD_D
        End Function

        Public Function DoGetReceived1SeqCnt() As Integer
            Return intVelmeLinSTXETXSeqCnt
        End Function
        ''' <summary>
        ''' Also returns True before any timeout has been armed and after DoClearVelmeLinTimeOut,
        ''' because both leave the count at 0.
        ''' </summary>
        Public Function DoIsVelmeLinRecvTimeOut() As Boolean
            If intVelmeLinRecvTimeoutCnt > 0 Then
                Return False
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Arms the countdown from G_Recv_TimeOut_Cnt, which defaults to 80 and is not read from
        ''' the INI file.
        ''' </summary>
        Public Sub DoSetVelmeLinTimeOut()
            intVelmeLinRecvTimeoutCnt = G_Recv_TimeOut_Cnt
        End Sub
        ''' <summary>
        ''' Arms the countdown from G_Recv_EcoDataTimeOut_Cnt, which the INI key TIMEOUT can change.
        ''' </summary>
        Public Sub DoSetVelmeLinEcoDataTimeOut()
            intVelmeLinRecvTimeoutCnt = G_Recv_EcoDataTimeOut_Cnt
        End Sub

        Public Function DoGetVelmeLinTimeOut() As Integer
            Return intVelmeLinRecvTimeoutCnt
        End Function
        ''' <summary>
        ''' Stops at zero, so the count never goes negative.
        ''' </summary>
        Public Sub DoDecrementVelmeLinTimeOut()
            If intVelmeLinRecvTimeoutCnt > 0 Then
                intVelmeLinRecvTimeoutCnt -= 1
            End If
        End Sub
        Public Sub DoClearVelmeLinTimeOut()
            intVelmeLinRecvTimeoutCnt = 0
        End Sub
        ''' <summary>
        ''' The full reset. Unlike DoClearAll, it also clears the last sent command, the timeout
        ''' count and intVelmeLinCHNO.
        ''' </summary>
        Public Sub DoInit()
            Call DoClearAll()
            sLastSentCMD = ""
            intVelmeLinRecvTimeoutCnt = 0
            intVelmeLinCHNO = 0
        End Sub
        ''' <summary>
        ''' Keeps sLastSentCMD, the timeout count and intVelmeLinCHNO. Only DoInit clears those.
        ''' </summary>
        Public Sub DoClearAll()
            Call DoClear1()
            intVelmeLinMDCount = 0
            intVelmeLinCHNOFlag = 0
        End Sub
        ''' <summary>
        ''' Keeps intVelmeLinMDCount and intVelmeLinCHNOFlag, which only DoClearAll resets.
        ''' </summary>
        Public Sub DoClear1()
            ' Setting intAnalyzePhase to 0 drops any frame that is half received. Collection only
            ' restarts at the next STX.
            intAllFlag = 0
            intVelmeLinSTXETXSeqCnt = 0
            intVelmeLinAKFlag = 0
            intVelmeLinDKFlag = 0
            intVelmeLinOKFlag = 0
            intVelmeLinNGFlag = 0
            intVelmeLinA4ONFlag = 0
            intVelmeLinRnFlag = 0
            intVelmeLinRnVal = 0
            intVelmeLinMDJIGENNo = 0
            intAnalyzePhase = 0
        End Sub

        Public Sub DoClearAnalyzePhaseNo()
            intAnalyzePhase = 0
        End Sub

        Public Function DoGetAnalyzePhaseNo() As Integer
            Return intAnalyzePhase
        End Function

        Public Sub DoSetAnalyzePhaseNo(ByVal intPhaseNo As Integer)
            intAnalyzePhase = intPhaseNo
        End Sub


        ''' <summary>
        ''' Each of these setters counts a reply, so repeated replies add up; none of them ever
        ''' resets anything.
        ''' </summary>
        Public Sub DoSetAKFlag()
            intAllFlag += 1
            intVelmeLinAKFlag += 1
        End Sub
        Public Sub DoSetDKFlag()
            intAllFlag += 1
            intVelmeLinDKFlag += 1
        End Sub
        Public Sub DoSetOKFlag()
            intAllFlag += 1
            intVelmeLinOKFlag += 1
        End Sub
        Public Sub DoSetNGFlag()
            intAllFlag += 1
            intVelmeLinNGFlag += 1
        End Sub
        Public Sub DoSetA4ONFlag()
            intAllFlag += 1
            intVelmeLinA4ONFlag += 1
        End Sub

        ''' <summary>
        ''' Keeps only the digit from the latest R reply, while intVelmeLinRnFlag counts how many
        ''' arrived.
        ''' </summary>
        Public Sub DoSetRnFlag(ByVal intRn As Integer)
            intAllFlag += 1
            intVelmeLinRnVal = intRn
            intVelmeLinRnFlag += 1
        End Sub

        Public Sub DoSetMDCount()
            intAllFlag += 1
            intVelmeLinMDCount += 1
        End Sub

        ''' <summary>
        ''' Leaves intAllFlag unchanged, unlike the setters.
        ''' </summary>
        Public Sub DoClearMDJIGENNo()
            intVelmeLinMDJIGENNo = 0
        End Sub
        Public Sub DoSetMDJIGENNo()
            intAllFlag += 1
            intVelmeLinMDJIGENNo += 1
        End Sub
        Public Function DoGetMDJIGENNo() As Integer
            Return intVelmeLinMDJIGENNo
        End Function


        ''' <summary>
        ''' Overwrites the value instead of counting, though it still raises intAllFlag.
        ''' </summary>
        Public Sub DoSetCHNoFlag(ByVal intCHNo As Integer)
            intAllFlag += 1
            intVelmeLinCHNOFlag = intCHNo
        End Sub
        Public Sub DoSetLastSentCMD(ByVal sCMD As String)
            sLastSentCMD = sCMD
        End Sub
    End Structure


    ''' <summary>
    ''' G_DMWatch holds the last D string, G_DMWatchS the last S string, and G_DMDisp the values
    ''' derived from both.
    ''' </summary>
    Public G_DMWatch As T_DmWath
    Public G_DMWatchS As T_DmWathS
    Public G_DMDisp As T_DmDisp

    Public G_ProtocolResult As T_ProtocolResult

    ''' <summary>
    ''' Looked up in the G_MyPath folder, both when loading and when saving.
    ''' </summary>
    Public GC_PROTOCOL_INIFILE As String = "PROTOCOL.INI"
    'default  value
    Public G_ConnectRS232C_Port As String = "COM5"
    ''' <summary>
    ''' Compiled defaults. InitVelmeLinProtocolDefault passes each one to the INI reader as the
    ''' fallback, so a missing key keeps the value shown here.
    ''' </summary>
    Public G_RS232CBaudRate As Integer = 38400
    Public G_RS232CDataBits As Integer = 8
    Public G_RS232CParity As System.IO.Ports.Parity = System.IO.Ports.Parity.None
    Public G_RS232CStopBits As System.IO.Ports.StopBits = System.IO.Ports.StopBits.Two

    Public G_RS485BaudRate As Integer = 19200

    ''' <summary>
    ''' Default window from 0:00 to 7:00. The SPECIFIEDTIME section can override it.
    ''' </summary>
    Public G_TIMESPECIFIED_HOURFR As Integer = 0
    Public G_TIMESPECIFIED_MINUFR As Integer = 0
    Public G_TIMESPECIFIED_HOURTO As Integer = 7
    Public G_TIMESPECIFIED_MINUTO As Integer = 0

    Public G_AutoCollectSelectJob As Integer = 3
    Public G_AutoCollectSelectDayRange As Integer = 3

    ''' <summary>
    ''' Frame delimiters used by DoAnalyzeRcv1Proc.
    ''' </summary>
    Public G_STX As Byte = 2
    Public G_ETX As Byte = 3
    Public G_STX_CHAR As String = Chr(G_STX)
    Public G_ETX_CHAR As String = Chr(G_ETX)


    ''' <summary>
    ''' Set from the INI key COM_TCP: 0 means serial, any other number means TCP.
    ''' </summary>
    Public G_TCP As Boolean
    'Port ip-adress
    Public G_TCPOpenFlag As Integer
    Public G_SendIP As String
    Public G_SendPortNo As Integer
    ''' <summary>
    ''' Body of the frame being received, without STX or ETX. Every _Proc handler reads it directly,
    ''' so they work on the last completed frame until the next STX empties it.
    ''' </summary>
    Public G_RxData As String = ""
    ''' <summary>
    ''' Characters 9 and 10 of the last E101WS command. "ZZ" skips the power update.
    ''' </summary>
    Public G_Hanso As String = ""
    ''' <summary>
    ''' G_KoKiTotal1 is the raw sum of the weighted page powers, and G_KoKiTotal is that sum scaled
    ''' down for display.
    ''' </summary>
    Public G_KoKiTotal As Double = 0
    Public G_KoKiTotal1 As Double = 0
    Public G_strMode_Page As String = ""
    ''' <summary>
    ''' Indexes 0 to GC_KokiPageMax. Pages are numbered 1 to 8, so index 0 is cleared but never
    ''' filled.
    ''' </summary>
    Public G_Mode_DaT(GC_KokiPageMax) As String
    Public G_Koki_Pwr(GC_KokiPageMax) As Double
    ''' <summary>
    ''' Indexed by channel. DoSetKokiPower_fromCMD writes channels 1 to 80, ten per page.
    ''' </summary>
    Public G_KokiSts(GC_KOKISts_MAXCNT) As Integer
    Public G_VelmeLinConnectFlag As Integer = 0
    Public G_SendRoutineEnableFlag As Integer = 1
    Public G_Recv_TimeOut_Cnt As Integer = 80
    Public G_Recv_EcoDataTimeOut_Cnt As Integer = 80
    Public G_RecvData_RetryCntToSkip As Integer = 0
    Public G_RecvData_RetrySkipMaxCnt As Integer = 0
    Public Const GC_DBLQuot As String = """"
    Public Const GC_KokiPageMax As Integer = 8
    Public Const GC_KOKISts_MAXCNT As Integer = 90
    Public Const GC_WAITRCVORTIMEOUTCNT As Integer = 8
    Public Const GC_WAITRCVORTIMEOUTCNT2 As Integer = 80
    Public Const GC_RECV_TIMEOUT_DefaultCnt As Integer = 80
    Public Const GC_RecvData_RetryCntToSkip As Integer = 0
    Public Const GC_RecvData_RetrySkipMaxCnt As Integer = 0
    ''' <summary>
    ''' The order matters: protocol state is reset first, then the INI settings are read, then the
    ''' page and status arrays and the display buffers are cleared. The status loop starts at 1, so
    ''' G_KokiSts(0) is left as it was.
    ''' </summary>
    Public Sub DoInitVelmeLinProtocol()
        G_ProtocolResult.DoInit()
        InitVelmeLinProtocolDefault()

        Dim ip As Integer
        For ip = 0 To GC_KokiPageMax
            G_Mode_DaT(ip) = ""
            G_Koki_Pwr(ip) = 0
        Next

        For ip = 1 To GC_KOKISts_MAXCNT
            G_KokiSts(ip) = 0
        Next
        DoDMDVarInit()
        Exit Sub


    End Sub

    Public Sub DoDMDVarInit()
        G_DMWatch.Init()
        G_DMWatchS.Init()
        G_DMDisp.Init()
        DoDMDispDataInit()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clears all G_DMDataMax + 1 slots and sets the count back to 0. DoSetDMData_ForGraphDisp also
    ''' calls this when the hour changes.
    ''' </summary>
    Private Sub DoDMDispDataInit()
        Dim i As Integer
        For i = 0 To G_DMDataMax
            G_DMData(i).Init()
        Next i
        G_DMDataCount = 0
        Exit Sub
    End Sub

    ''' <summary>
    ''' Val reads the leading number of each value. A value that is not a number gives 0, not the
    ''' default.
    ''' </summary>
    Private Sub InitVelmeLinProtocolDefault()
        Dim ComTcpSt As Integer
        Dim sFileName As String = G_MyPath & "\" & GC_PROTOCOL_INIFILE
        Dim partName As String = "COMSELECT"
        ComTcpSt = Val(KSPDoGetIniString(partName, "COM_TCP", "0", sFileName))
        If ComTcpSt = 0 Then
            G_TCP = False
        Else
            G_TCP = True
        End If

        partName = "TCPIP"
        G_TCPOpenFlag = 0
        ' Built-in link defaults, used when the TCPIP section lacks the key.
        G_SendIP = "192.168.1.200"
        G_SendPortNo = 50000
        G_SendIP = KSPDoGetIniString(partName, "IPADR", G_SendIP, sFileName)
        G_SendPortNo = Val(KSPDoGetIniString(partName, "PORTNO", G_SendPortNo.ToString(), sFileName))

        partName = "RS232C"
        G_ConnectRS232C_Port = KSPDoGetIniString(partName, "COMPORT", G_ConnectRS232C_Port, sFileName)

        G_RS232CBaudRate = Val(KSPDoGetIniString(partName, "BAUDRATE", G_RS232CBaudRate.ToString(), sFileName))
        G_RS485BaudRate = Val(KSPDoGetIniString(partName, "RS485BAUD", G_RS485BaudRate.ToString(), sFileName))
        G_RS232CDataBits = Val(KSPDoGetIniString(partName, "DATABITS", G_RS232CDataBits.ToString(), sFileName))
        ' 0 gives None and 1 gives Odd. Any other number, including 2, gives Even. A missing key
        ' reads as "0", so None.
        Select Case CInt(Val(KSPDoGetIniString(partName, "PARITY", "0", sFileName)))
            Case 0
                G_RS232CParity = System.IO.Ports.Parity.None
            Case 1
                G_RS232CParity = System.IO.Ports.Parity.Odd
            Case Else
                G_RS232CParity = System.IO.Ports.Parity.Even
        End Select
        ' The fallback is CInt(StopBits.Two), which is 2, so a missing key keeps Two. Any value
        ' other than 0, 1 or 2 selects OnePointFive.
        Select Case CInt(Val(KSPDoGetIniString(partName, "STOPBITS", CInt(G_RS232CStopBits).ToString(), sFileName)))
            Case 0
                G_RS232CStopBits = System.IO.Ports.StopBits.None
            Case 1
                G_RS232CStopBits = System.IO.Ports.StopBits.One
            Case 2
                G_RS232CStopBits = System.IO.Ports.StopBits.Two
            Case Else
                G_RS232CStopBits = System.IO.Ports.StopBits.OnePointFive
        End Select

        partName = "RETRY_TIMEOUT"
        ' Only the EcoData timeout comes from the file. G_Recv_TimeOut_Cnt keeps its compiled
        ' value.
        G_Recv_EcoDataTimeOut_Cnt = Val(KSPDoGetIniString(partName, "TIMEOUT", G_Recv_EcoDataTimeOut_Cnt.ToString(), sFileName))
        G_RecvData_RetryCntToSkip = Val(KSPDoGetIniString(partName, "RETRYCNTTOSKIP", G_RecvData_RetryCntToSkip.ToString(), sFileName))
        G_RecvData_RetrySkipMaxCnt = Val(KSPDoGetIniString(partName, "RETRYSKIPMAX", G_RecvData_RetrySkipMaxCnt.ToString(), sFileName))

        partName = "SPECIFIEDTIME"
        G_AutoCollectSelectJob = Val(KSPDoGetIniString(partName, "SELECT", G_AutoCollectSelectJob.ToString(), sFileName))
        G_AutoCollectSelectDayRange = Val(KSPDoGetIniString(partName, "SELECTDAYRANGE", G_AutoCollectSelectDayRange.ToString(), sFileName))
        G_TIMESPECIFIED_HOURFR = Val(KSPDoGetIniString(partName, "HOURFR", G_TIMESPECIFIED_HOURFR.ToString(), sFileName))
        G_TIMESPECIFIED_MINUFR = Val(KSPDoGetIniString(partName, "MINUFR", G_TIMESPECIFIED_MINUFR.ToString(), sFileName))
        G_TIMESPECIFIED_HOURTO = Val(KSPDoGetIniString(partName, "HOURTO", G_TIMESPECIFIED_HOURTO.ToString(), sFileName))
        G_TIMESPECIFIED_MINUTO = Val(KSPDoGetIniString(partName, "MINUTO", G_TIMESPECIFIED_MINUTO.ToString(), sFileName))
    End Sub
    ''' <summary>
    ''' The array runs from 0 to 500. The sample count never goes past G_DMDataMax.
    ''' </summary>
    Public G_DMDataMax As Integer = 500
    Public G_DMData(G_DMDataMax) As T_DmDisp
    Public G_DMDataCount As Integer = 0
    ''' <summary>
    ''' A byte-driven state machine. In phase 0 every byte except STX is dropped. In phase 1 every
    ''' byte except ETX is appended, including any further STX. ETX ends the frame, which is then
    ''' shown, dispatched and, if its handler rejects it, queued.
    ''' </summary>
    Public Sub DoAnalyzeRcv1Proc(ByVal bytRCV1 As Byte)
        Dim ret As Integer = -1
        Dim nPhase As Integer = G_ProtocolResult.DoGetAnalyzePhaseNo()
        If nPhase = 1 Then
            If bytRCV1 <> G_ETX Then
                G_RxData += Chr(bytRCV1)
            Else
                frmMain.DoDispText("RCV:" + G_RxData)

                ' A completed frame marks the link as connected and clears the timeout count.
                ' After this DoIsVelmeLinRecvTimeOut returns True until the caller arms it again.
                G_VelmeLinConnectFlag = 1
                G_ProtocolResult.DoClearAnalyzePhaseNo()
                G_ProtocolResult.DoClearVelmeLinTimeOut()

                ' An empty frame gives "" here, falls to Case Else with ret at -1, and is queued
                ' as an empty string.
                Dim strHead1 As String = Left(G_RxData, 1)
                Select Case strHead1
                    Case "A"
                        ret = DoAnalyzeRcv1Proc_A()
                    Case "D"
                        ret = DoAnalyzeRcv1Proc_D()
                    Case "E"
                        G_ProtocolResult.intVelmeLinSTXETXSeqCnt += 1
                        ret = DoAnalyzeRcv1Proc_E101()
                    Case "F"
                        ret = DoAnalyzeRcv1Proc_F()
                    Case "M"
                        ret = DoAnalyzeRcv1Proc_M()
                    Case "R"
                        ' An R frame shorter than four characters always goes to the plain R
                        ' handler, even if it starts with "RL".
                        If G_RxData.Length > 3 Then
                            Dim theHead1_2 As String = G_RxData.Substring(0, 2)
                            If theHead1_2 = "RL" Then
                                ret = DoAnalyzeRcv1Proc_RLn()
                            Else
                                ret = DoAnalyzeRcv1Proc_R()
                            End If
                        Else
                            ret = DoAnalyzeRcv1Proc_R()
                        End If
                    Case "S"
                        ret = DoAnalyzeRcv1Proc_S()
                    Case "O"
                        ret = DoAnalyzeRcv1Proc_O()
                    Case "Y"
                        ret = DoAnalyzeRcv1Proc_Y()
                    Case Else


                End Select

                ' The handlers return 0 only for frames they accepted. Unknown first letters,
                ' rejected frames and every S frame go to the general receive queue instead.
                If ret <> 0 Then
                    Call DoSetQueueRecvVelmeLin_CheckMax(G_RxData)

                End If
            End If
        Else
            If bytRCV1 = G_STX Then
                G_RxData = ""
                G_ProtocolResult.DoSetAnalyzePhaseNo(1)
            End If
        End If
        Exit Sub
    End Sub

    'RET CODE 0 OK else NG(unwant data)
    Private Function DoAnalyzeRcv1Proc_E101() As Integer
        Dim nRet As Integer = -1
        Dim sDD As String
        Dim nPageNo As Integer
        Dim skip As Integer
        Dim i As Integer
        Dim nKokiPage As Integer
        Dim nChNo As Integer
        Dim nKisetuCH As Integer
        If G_RxData.Length < 6 Then Return nRet

        If G_RxData.Substring(0, 4) <> "E101" Then Return nRet
        sDD = G_RxData.Substring(4, 2)
        Select Case sDD
            Case "AC"
                If G_RxData.Length < 72 Then Return nRet
                ' Val of non-digits gives 0, which fails the range check below.
                nPageNo = Val(G_RxData.Substring(6, 2))
                If nPageNo < 1 Or nPageNo > GC_KEIHOUCTLPERCENT_PAGECNT Then Return nRet
                G_KEIHOUCTLPERCENT(nPageNo) = G_RxData.Substring(8, GC_KEIHOUCTLPERCENT_LENPERPAGE)
                nRet = 0

            Case "AG"
                If G_RxData.Length < 56 Then Return nRet
                nPageNo = Val(G_RxData.Substring(6, 2))
                If nPageNo < 1 Or nPageNo > GC_JUNJOCTL_PAGECNT Then Return nRet
                ' Every character in the block must be "0" or "1". One other character rejects the
                ' whole frame and leaves G_JUNJOCTL unchanged.
                For i = 1 To GC_JUNJOCTL_DANKAILEN
                    If G_RxData.Substring(8 + i - 1, 1) = "0" Or G_RxData.Substring(8 + i - 1, 1) = "1" Then
                    Else
                        Return nRet
                    End If
                Next
                G_JUNJOCTL(nPageNo) = G_RxData.Substring(8, GC_JUNJOCTL_DANKAILEN)

                nRet = 0

            Case "CN"
                If G_RxData.Length < 72 Then Return nRet
                nKisetuCH = Val(G_RxData.Substring(6, 2))
                If nKisetuCH < 1 Or nKisetuCH > GC_ALLCH_MAX Then Return nRet
                skip = G_RxData.Length
                ' CN and SN both write G_KISETUBETUCTL, taking slices of different widths.
                G_KISETUBETUCTL(nKisetuCH) = G_RxData.Substring(8, GC_KISETUBETUCTL_LENPERCH)
                nRet = 0

            Case "HC"
                If G_RxData.Length < 56 Then Return nRet
                nKokiPage = Val(G_RxData.Substring(6, 2))
                If nKokiPage < 1 Or nKokiPage > GC_YOUBICTLDATA_PAGECNT Then Return nRet
                G_YOUBICTLDATA(nKokiPage) = G_RxData.Substring(8, GC_YOUBICTLDATA_LENPERPAGE)

                ' With debugging on, logs the raw frame and the stored page.
                If G_Debug > 0 Then
                    Dim respLen As Integer = G_RxData.Length
                    KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.DebugLog, "G_RxData(E101HCnn)[" & G_RxData & "]" & "AllLen=" & respLen.ToString)
                    KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.DebugLog, "G_YOUBICTLDATA()[" & G_YOUBICTLDATA(nKokiPage) & "]" & "PageNo=" & nKokiPage.ToString)
                End If
                nRet = 0

            Case "HS"
                If G_RxData.Length < 15 Then Return nRet
                nChNo = Val(G_RxData.Substring(6, 2))
                ' This channel is limited by G_NumKOKI, not by a fixed constant.
                If nChNo < 1 Or nChNo > G_NumKOKI Then Return nRet
                G_YOUBICTLEXE(nChNo) = G_RxData.Substring(8, GC_YOUBICTLEXE_NUMPERCH)

                If G_Debug > 0 Then
                    Dim respLen As Integer = G_RxData.Length
                    KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.DebugLog, "G_RxData(E101HSnn)[" & G_RxData & "]" & "AllLen=" & respLen.ToString)
                    KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.DebugLog, "G_YOUBICTLEXE()[" & G_YOUBICTLEXE(nChNo) & "]" & "CHNo=" & nChNo.ToString)
                End If
                nRet = 0

            Case "ON"
                If G_RxData.Length < 16 Then Return nRet
                nKisetuCH = Val(G_RxData.Substring(6, 2))
                If nKisetuCH < 1 Or nKisetuCH > GC_KUUCHOUKICTL_PAGECNT Then Return nRet
                ' Uses the same "0"/"1" check as AG.
                For i = 1 To GC_KUUCHOUKICTL_LENPERPAGE
                    If G_RxData.Substring(8 + i - 1, 1) = "0" Or G_RxData.Substring(8 + i - 1, 1) = "1" Then
                    Else
                        Return nRet
                    End If
                Next
                G_KUUCHOUKICTL(nKisetuCH) = G_RxData.Substring(8, GC_KUUCHOUKICTL_LENPERPAGE)
                nRet = 0

            Case "SN"
                If G_RxData.Length < 40 Then Return nRet
                nKisetuCH = Val(G_RxData.Substring(6, 2))
                If nKisetuCH < 1 Or nKisetuCH > GC_ALLCH_MAX Then Return nRet
                G_KISETUBETUCTL(nKisetuCH) = G_RxData.Substring(8, GC_KISETUTAI_LENPERCH)
                nRet = 0

            Case "ZN"
                If G_RxData.Length < 136 Then Return nRet
                nKisetuCH = Val(G_RxData.Substring(6, 2))
                If nKisetuCH < 1 Or nKisetuCH > GC_ALLCH_MAX Then Return nRet
                G_KISETUJIKANTAI(nKisetuCH) = G_RxData.Substring(8, GC_KISETUJIKANTAI_LENPERCH)
                nRet = 0

            Case Else

        End Select
        Return nRet
    End Function
    ''' <summary>
    ''' Three shapes are handled in this order: MP carries limit settings, MDD or MDM carries dated
    ''' data, and any other M frame carries eco data. MP is tested first, so an MP frame never
    ''' reaches the later branches.
    ''' </summary>
    Private Function DoAnalyzeRcv1Proc_M() As Integer
        Dim nRet As Integer = -1
        Dim sTmp As String
        Dim nYY As Integer
        Dim strTmp As String
        If G_RxData.Length < 3 Then Return nRet
        If G_RxData.Substring(0, 2) = "MP" Then
            If G_RxData.Length < 25 Then Return nRet
            ' Field layout: three 5-digit values at indexes 2, 7 and 12, then four 2-digit values
            ' at 17, 19, 21 and 23, which makes 25 characters.
            G_CHUUIKW = Val(G_RxData.Substring(2, 5))
            G_KEIKAIKW = Val(G_RxData.Substring(7, 5))
            G_GENKAIKW = Val(G_RxData.Substring(12, 5))
            G_CHUUIEXEMM = Val(G_RxData.Substring(17, 2))
            G_KEIKAIEXEMM = Val(G_RxData.Substring(19, 2))
            G_GENKAISTOPMM = Val(G_RxData.Substring(21, 2))
            G_KEIHOUENDMM = Val(G_RxData.Substring(23, 2))
            nRet = 0
            Return nRet
        ElseIf G_RxData.Substring(0, 3) = "MDD" Or G_RxData.Substring(0, 3) = "MDM" Then
            If G_RxData.Length <> 17 Then Return nRet
            G_ProtocolResult.DoSetMDCount()
            If G_ProtocolResult.intVelmeLinMDCount = 1 Then
            End If
            G_ProtocolResult.DoSetMDJIGENNo()
            sTmp = DoMakeMDDMDMDatatoSave(G_ProtocolResult.DoGetYYYY(), G_ProtocolResult.DoGetMM(), G_ProtocolResult.DoGetDD(), G_ProtocolResult.DoGetMDJIGENNo(), G_RxData)
            Call DoSetQueueVelmeLinMDD_CheckMax(sTmp)
            nRet = 0
            Return nRet
        ElseIf G_RxData.Substring(0, 1) = "M" Then
            If G_RxData.Length <> 17 Then Return nRet
            G_ProtocolResult.DoSetMDCount()
            ' On the first M frame since DoClearAll, a yy/mm/dd header line is queued ahead of the
            ' data. A four-digit year keeps only its last two digits.
            If G_ProtocolResult.intVelmeLinMDCount = 1 Then
                nYY = G_ProtocolResult.DoGetYYYY() Mod 100
                strTmp = nYY.ToString("00") & "/" & G_ProtocolResult.DoGetMM().ToString("00") & "/" & G_ProtocolResult.DoGetDD.ToString("00")
                Call DoSetQueueVelmeLinMDD_CheckMax(strTmp)
            End If
            G_ProtocolResult.DoSetMDJIGENNo()
            ' The line carries only the day, not the month or year, since the header above
            ' supplies those.
            strTmp = DoMakeEcoDataToSave(G_ProtocolResult.DoGetDD(), G_ProtocolResult.DoGetMDJIGENNo(), G_RxData)
            Call DoSetQueueVelmeLinMDD_CheckMax(strTmp)
            nRet = 0
            Return nRet
        Else
            Return nRet
        End If
    End Function
    Private Function DoAnalyzeRcv1Proc_RLn() As Integer
        Dim nRet As Integer = -1
        Dim strTmp As String
        ' Only 15- and 19-character frames pass here. Each branch then copies from index 2, so the
        ' "RL" prefix is dropped and the digit is kept.
        If G_RxData.Length <> 19 And G_RxData.Length <> 15 Then Return nRet
        ' RL1 and RL2 queue everything after "RL". RL4 and RL5 take 15 characters from a
        ' 19-character frame, so their last two characters are not queued.
        If G_RxData.Substring(0, 3) = "RL1" Then
            If G_RxData.Length <> 15 Then Return nRet
            G_ProtocolResult.DoSetMDCount()
            If G_ProtocolResult.intVelmeLinMDCount = 1 Then
            End If
            strTmp = G_RxData.Substring(2, 13)
            Call DoSetQueueVelmeLinMDD_CheckMax(strTmp)
            nRet = 0
            Return nRet
        ElseIf G_RxData.Substring(0, 3) = "RL2" Then
            If G_RxData.Length <> 19 Then Return nRet
            G_ProtocolResult.DoSetMDCount()
            If G_ProtocolResult.intVelmeLinMDCount = 1 Then
            End If
            strTmp = G_RxData.Substring(2, 17)
            Call DoSetQueueVelmeLinMDD_CheckMax(strTmp)
            nRet = 0
            Return nRet
        ElseIf G_RxData.Substring(0, 3) = "RL4" Then
            If G_RxData.Length <> 19 Then Return nRet
            G_ProtocolResult.DoSetMDCount()
            If G_ProtocolResult.intVelmeLinMDCount = 1 Then
            End If
            strTmp = G_RxData.Substring(2, 15)
            Call DoSetQueueVelmeLinMDD_CheckMax(strTmp)
            nRet = 0
            Return nRet
        ElseIf G_RxData.Substring(0, 3) = "RL5" Then
            If G_RxData.Length <> 19 Then Return nRet
            G_ProtocolResult.DoSetMDCount()
            If G_ProtocolResult.intVelmeLinMDCount = 1 Then
            End If
            strTmp = G_RxData.Substring(2, 15)
            Call DoSetQueueVelmeLinMDD_CheckMax(strTmp)
            nRet = 0
            Return nRet
        Else
            Return nRet
        End If
    End Function
    ''' <summary>
    ''' Any A frame whose second character is K counts as AK, whatever its length. "A4ON" has "4"
    ''' there, so it sets only the A4ON counter.
    ''' </summary>
    Private Function DoAnalyzeRcv1Proc_A() As Integer
        Dim nRet As Integer = -1
        If G_RxData.Length < 2 Then Return nRet
        If G_RxData.Substring(1, 1) = "K" Then
            G_ProtocolResult.DoSetAKFlag()
            nRet = 0
        End If
        If G_RxData.Length = 4 Then
            If G_RxData = "A4ON" Then
                G_ProtocolResult.DoSetA4ONFlag()
                nRet = 0
            End If
        End If
        Return nRet
    End Function
    Private Function DoAnalyzeRcv1Proc_D() As Integer
        Dim nRet As Integer = -1
        If G_RxData.Length < 2 Then Return nRet
        ' Counts DK, resets the slot number and moves the requested day forward by one. The M
        ' frames that follow are then stamped with the next day, starting at slot "00:00".
        If G_RxData.Substring(1, 1) = "K" Then
            G_ProtocolResult.DoSetDKFlag()
            G_ProtocolResult.DoClearMDJIGENNo()
            G_ProtocolResult.DoINCREMENTDD()
            nRet = 0
        End If
        Return nRet
    End Function
    Private Function DoAnalyzeRcv1Proc_F() As Integer
        Dim nRet As Integer = -1
        Dim nCHNo As Integer
        If G_RxData.Length < 38 Then Return nRet
        ' The OK counter rises even when the channel is out of range. In that case the frame
        ' returns -1 and is queued as well.
        If G_RxData.Substring(0, 4) = "FNHN" Then
            G_ProtocolResult.DoSetOKFlag()
            ' The channel comes from intVelmeLinCHNO, not from this frame. A Y reply sets
            ' intVelmeLinCHNOFlag instead.
            nCHNo = G_ProtocolResult.intVelmeLinCHNO
            If nCHNo < 1 Or nCHNo > G_NumKOKI Then
            Else
                ' Stores GC_KOKISET_LENPERCH_CORE characters starting after "FNHN", with "00"
                ' added to the end.
                G_KOKISet(nCHNo) = G_RxData.Substring(4, GC_KOKISET_LENPERCH_CORE) & "00"
                nRet = 0

            End If
        End If
        Return nRet
    End Function
    Private Function DoAnalyzeRcv1Proc_O() As Integer
        Dim nRet As Integer = -1

        If G_RxData.Length < 2 Then Return nRet
        If G_RxData.Substring(1, 1) = "K" Then
            G_ProtocolResult.DoSetOKFlag()
            nRet = 0
        End If
        Return nRet
    End Function

    Private Function DoAnalyzeRcv1Proc_R() As Integer

        Dim nRet As Integer = -1
        Dim nRn As Integer


        If G_RxData.Length = 4 Then
            ' RKOK raises both the AK and OK counters, so intAllFlag goes up by two.
            If G_RxData = "RKOK" Then
                G_ProtocolResult.DoSetAKFlag()
                G_ProtocolResult.DoSetOKFlag()
                Return 0
            ElseIf G_RxData = "RKNG" Then
                G_ProtocolResult.DoSetNGFlag()
                Return 0
            Else
                Return nRet
            End If
        End If
        ' Only two-character frames are read as "Rn". "R3" gives 3, and a letter in place of the
        ' digit gives 0.
        If G_RxData.Length <> 2 Then Return nRet
        nRn = Val(G_RxData.Substring(1, 1))
        G_ProtocolResult.DoSetRnFlag(nRn)
        nRet = 0
        Return nRet
    End Function
    Private Function DoAnalyzeRcv1Proc_S() As Integer
        Dim nRet As Integer = -1

        ' Returns -1 for every frame, so S frames always end up in the general receive queue.
        If G_RxData.Length < 2 Then Return nRet

        Return nRet
    End Function
    Private Function DoAnalyzeRcv1Proc_Y() As Integer
        Dim nCHNo As Integer
        Dim nRet As Integer = -1

        ' Exactly three characters with two digits are required, so "Y07" gives channel 7.
        If G_RxData.Length <> 3 Then Return nRet
        If G_RxData.Substring(1, 1) < "0" Or G_RxData.Substring(1, 1) > "9" Then Return nRet
        If G_RxData.Substring(2, 1) < "0" Or G_RxData.Substring(2, 1) > "9" Then Return nRet
        nCHNo = Val(G_RxData.Substring(1, 2))
        G_ProtocolResult.DoSetCHNoFlag(nCHNo)
        nRet = 0
        Return nRet
    End Function
    'Returns str Command of strData
    Public Function DoAnalyzeCmd(ByVal strData As String) As String
        DoAnalyzeCmd = ""
        If Len(strData) < 4 Then Exit Function
        Dim strHead1 As String = Left(strData, 1)
        Dim strHead2 As String = Left(strData, 2)
        Dim strHead4 As String = Left(strData, 4)

        Select Case strHead4
            Case "E101"
                Dim strDT As String
                strDT = DoAnalyzeCmdE101(strData)
                ' An unknown E101 kind gives just "E101", since the helper returns "".
                Return strHead4 & strDT
            Case "HNOK"
                Return strHead4
            Case "FNHN"
                Return strHead4
            Case "HNNG"
                Return strHead4
            Case Else


        End Select

        Select Case strHead2
            'RLn
            Case "RL"
                Return strHead2
            Case "RK"
                Return strHead2
            Case "AK"
                Return strHead2
            Case "EK"
                Return strHead2
            Case "MP"
                Return strHead2
            Case "MD"
                Return strHead2

            Case "MX"
                Return strHead2

            Case "OK"
                Return strHead2
            Case "DK"
                Return strHead2
            Case Else


        End Select


        Select Case strHead1
            Case "F"
                Return strHead1
            Case "M"
                Return strHead1
            Case "D"
                Call DoSetDemandVal4Display_D(strData)
                Return strHead1
            Case "S"
                DoSetDemandVal4Display_S(strData)
                Return strHead1
            Case "A"
                Return strHead1
            Case "T"
                Return strHead1
            Case "P"
                Return strHead1
            Case "Y"
                Return strHead1
            Case Else

        End Select

        Return ""

    End Function

    ''' <summary>
    ''' Mid counts from 1, so characters 5 and 6 are the two-letter kind that follows "E101".
    ''' </summary>
    Private Function DoAnalyzeCmdE101(ByVal strData As String) As String
        Dim strDD As String
        If Len(strData) < 7 Then Return ""
        strDD = Mid(strData, 5, 2)
        Select Case strDD
            Case "WM"
                Return strDD
            Case "EP"
                Return strDD
            Case "HM"
                Return strDD
            Case "AG"
                Return strDD
            Case "ON"
                Return strDD
            Case "AF"
                Return strDD
            Case "AC"
                Return strDD
            Case "CN"
                Return strDD
            Case "SN"
                Return strDD
            Case "ZN"
                Return strDD
            Case "HC"
                Return strDD
            Case "WS"

                If Len(strData) < 10 Then Return ""
                ' Characters 9 and 10 come after the two-digit page at 7 and 8.
                G_Hanso = Mid(strData, 9, 2)
                If G_Hanso = "ZZ" Then
                Else

                    Call DoSetKokiPower_fromCMD(strData)
                    ' Replaces the value set inside DoSetKokiPower_fromCMD, so G_KoKiTotal ends up
                    ' as G_KoKiTotal1 / 1000.
                    G_KoKiTotal = G_KoKiTotal1 / 1000
                End If
                Return strDD
            Case "WT"
                Return strDD
            Case "CH"
                Return strDD
            Case Else

        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Characters 9 to 58 are ten 5-character blocks, one per channel. Each block is a 2-character
    ''' status followed by a 3-digit power value. A string shorter than 58 zeroes both totals and
    ''' exits.
    ''' </summary>
    Private Sub DoSetKokiPower_fromCMD(ByVal strData As String)
        Dim strW1 As String = ""
        Dim strW2 As String = ""
        Dim strW3 As String = ""
        Dim i As Integer
        Dim w1 As Double = 0
        Dim nPageNo As Integer = 0
        Dim nChNo As Integer
        Dim kPwr1 As Double
        Dim j As Integer
        Dim tpower As Double

        If strData.Length < 58 Then
            G_KoKiTotal = 0
            G_KoKiTotal1 = 0
            Exit Sub
        End If
        strW1 = Mid(strData, 9, 50)
        ' The page is taken from G_RxData, not from strData, so it only matches when the string
        ' being classified is the frame last received.
        G_strMode_Page = Mid(G_RxData, 7, 2)
        nPageNo = Val(G_strMode_Page)
        If nPageNo < 1 Or nPageNo > GC_KokiPageMax Then Exit Sub
        Dim nSts As Integer
        nSts = 0
        For i = 0 To 9
            ' Page 2 with i = 0 gives channel 11, and page 8 with i = 9 gives channel 80.
            nChNo = (nPageNo - 1) * 10 + i + 1
            strW3 = Mid(strW1, i * 5 + 1, 2)
            If strW3.Length = 2 Then
                ' A status starting with "1" maps "0" to 1, "6" to 4 and anything else to 98. A
                ' status starting with "2" gives 5. Otherwise "0E" gives 2, "**" gives 3 and
                ' anything else gives 99.
                If strW3.Substring(0, 1) = "1" Then

                    If strW3.Substring(1, 1) = "0" Then
                        nSts = 1
                    ElseIf strW3.Substring(1, 1) = "6" Then
                        nSts = 4
                    Else
                        nSts = 98
                    End If

                Else
                    If strW3.Substring(0, 1) = "2" Then
                        nSts = 5
                    Else
                        Select Case strW3
                            Case "10"
                                nSts = 1
                            Case "0E"
                                nSts = 2
                            Case "**"
                                nSts = 3
                            Case Else
                                nSts = 99
                        End Select

                    End If
                End If
            Else
                nSts = 9

            End If
            G_KokiSts(nChNo) = nSts
        Next i
        tpower = 0


        For i = 0 To 9
            ' Power is the three characters after each status. Readings above 1000 count as 0. The
            ' block "10123" adds 123 × 346 = 42558.
            strW2 = Mid(strW1, i * 5 + 3, 3)


            w1 = Val(strW2)
            If w1 > 1000 Then w1 = 0
            tpower += w1 * 346

        Next i
        G_Mode_DaT(nPageNo) = strW1

        G_Koki_Pwr(nPageNo) = tpower
        kPwr1 = 0
        ' Adds the stored totals of pages 1 to 8. With only the page above filled, G_KoKiTotal1 is
        ' 42558 and the value set below is 4.2558.
        For j = 1 To GC_KokiPageMax
            kPwr1 = kPwr1 + G_Koki_Pwr(j)
        Next j
        G_KoKiTotal1 = kPwr1
        G_KoKiTotal = G_KoKiTotal1 / 10000
    End Sub

    Private Sub DoSetKOKISts()

    End Sub

    ''' <summary>
    ''' Layout, counting from 1: the demand value is at 2-7, the forecast at 8-13, then yy, mm, dd,
    ''' hh, mi and ss in pairs from 14 to 25. After that come the weekday at 26, ALM at 27-28, then
    ''' ALG, AL1, AL2, AL3 and ALF one character each from 29 to 33.
    ''' </summary>
    Private Sub DoSetDemandVal4Display_D(ByVal strData As String)
        If Len(strData) < 33 Then Exit Sub
        G_DMWatch.strVDM = Mid(strData, 2, 6)
        G_DMWatch.strVYS = Mid(strData, 8, 6)
        G_DMWatch.strDYY = Mid(strData, 14, 2)
        G_DMWatch.strDMM = Mid(strData, 16, 2)
        G_DMWatch.strDDD = Mid(strData, 18, 2)
        G_DMWatch.strTHH = Mid(strData, 20, 2)
        G_DMWatch.strTMM = Mid(strData, 22, 2)
        G_DMWatch.strTSS = Mid(strData, 24, 2)
        G_DMWatch.strWEK = Mid(strData, 26, 1)
        G_DMWatch.strALM = Mid(strData, 27, 2)
        G_DMWatch.strALG = Mid(strData, 29, 1)
        G_DMWatch.strAL1 = Mid(strData, 30, 1)
        G_DMWatch.strAL2 = Mid(strData, 31, 1)
        G_DMWatch.strAL3 = Mid(strData, 32, 1)
        G_DMWatch.strALF = Mid(strData, 33, 1)
        G_DMDisp.DmVal = Val(G_DMWatch.strVDM) / 10
        G_DMDisp.YsVal = Val(G_DMWatch.strVYS) / 10
        ' These builders read G_DMWatch, which the lines above have just filled.
        G_DMDisp.dmDate = G_DMWatch.DoRetDmWatchYYYYMMDD()
        G_DMDisp.dmTime = G_DMWatch.DoRetDmWatchHHMMSS()
        G_DMDisp.TimZan = DoGetZanTime(G_DMWatch)
        G_DMDisp.ALMGRP = "警報グループ_" & G_DMWatch.strALG
        G_DMDisp.ALMSTS = DoGetDousa(G_DMWatch)
        ' Half of the current demand plus the total from the last S string. With a demand of 120.0
        ' and strTTL "00012345", the result is 60 + 1234.5 = 1294.5.
        G_DMDisp.DmTotal = G_DMDisp.DmVal / 2 + Val(G_DMWatchS.strTTL) / 10
        G_DMDisp.dmDate8 = "20" & G_DMWatch.strDYY
        G_DMDisp.dmDate8 = G_DMDisp.dmDate8 & G_DMWatch.strDMM
        G_DMDisp.dmDate8 = G_DMDisp.dmDate8 & G_DMWatch.strDDD
        G_DMDisp.dmTime6 = G_DMWatch.strTHH
        G_DMDisp.dmTime6 = G_DMDisp.dmTime6 & G_DMWatch.strTMM
        G_DMDisp.dmTime6 = G_DMDisp.dmTime6 & G_DMWatch.strTSS

        Exit Sub
    End Sub

    ''' <summary>
    ''' Needs at least 51 characters. The total, peak and saving values are the digits divided by
    ''' 10. This overwrites DmTotal, zeroes the live demand and forecast, and sets TimZan to a fixed
    ''' text.
    ''' </summary>
    Private Sub DoSetDemandVal4Display_S(ByVal strData As String)
        If Len(strData) < 51 Then Exit Sub

        G_DMWatchS.strDM1 = Mid(strData, 2, 6)
        G_DMWatchS.strDM2 = Mid(strData, 8, 6)
        G_DMWatchS.strDYY = Mid(strData, 14, 2)
        G_DMWatchS.strDMM = Mid(strData, 16, 2)
        G_DMWatchS.strDDD = Mid(strData, 18, 2)
        G_DMWatchS.strTHH = Mid(strData, 20, 2)
        G_DMWatchS.strTMM = Mid(strData, 22, 2)
        G_DMWatchS.strTTL = Mid(strData, 24, 8)
        G_DMWatchS.strMAX = Mid(strData, 32, 6)
        G_DMWatchS.strSVD = Mid(strData, 38, 6)
        G_DMWatchS.strSVM = Mid(strData, 44, 8)
        G_DMDisp.DmTotal = Val(G_DMWatchS.strTTL) / 10
        G_DMDisp.DmMax = Val(G_DMWatchS.strMAX) / 10
        G_DMDisp.DmShoEne = Val(G_DMWatchS.strSVD) / 10
        G_DMDisp.TimZan = "30分00秒"
        G_DMDisp.DmVal = 0
        G_DMDisp.YsVal = 0
        Exit Sub
    End Sub
    Public Function DoGetMsgForDemandDisp() As String
        Dim strW As String = ""
        strW = strW & G_DMDisp.dmDate & Space(1)
        strW = strW & G_DMDisp.dmTime & Space(1)
        strW = strW & "実デマンド"
        strW = strW & ":["
        ' The "###0.0" format always shows one decimal, so 0 prints as "0.0".
        strW = strW & G_DMDisp.DmVal.ToString("###0.0")
        strW = strW & "]_kw" & Space(1)

        strW = strW & "予測デマンド"
        strW = strW & ":["
        strW = strW & G_DMDisp.YsVal.ToString("###0.0")
        strW = strW & "]_kw" & Space(1)

        strW = strW & "警報フラグ:["
        ' The six alarm fields are joined exactly as received, with no separators.
        strW = strW & G_DMWatch.strALM
        strW = strW & G_DMWatch.strALG
        strW = strW & G_DMWatch.strAL1
        strW = strW & G_DMWatch.strAL2
        strW = strW & G_DMWatch.strAL3
        strW = strW & G_DMWatch.strALF
        strW = strW & "]"
        Return strW
    End Function
    Public Function DoGetMsgForDemandDisp2() As String
        Dim strW As String = ""
        strW = strW & "当日受電量:["
        strW = strW & G_DMDisp.DmTotal.ToString("###0.0")
        strW = strW & "]_kwh" + Space(1)

        strW = strW & "当日最大デマンド:["
        strW = strW & G_DMDisp.DmMax.ToString("###0.0")
        strW = strW & "]_kw" + Space(1)

        strW = strW & "当日省エネ:["
        strW = strW & G_DMDisp.DmShoEne.ToString("###0.0")
        strW = strW & "]_kw" + Space(1)

        Return strW
    End Function

    ''' <summary>
    ''' The result is the time left to the next :00 or :30 of the hour. At mm:ss 12:45 it gives
    ''' 47 - 30 = 17 minutes and 60 - 45 = 15 seconds, i.e. 17:15. At 45:00 the 60 seconds carry,
    ''' giving 15:00.
    ''' </summary>
    Private Function DoGetZanTime(ByVal T As T_DmWath) As String
        Dim intMM As Integer
        Dim intSS As Integer
        Dim sTiz As String = ""
        intMM = Val(T.strTMM)
        intSS = Val(T.strTSS)
        Dim nZanMM As Integer = 0
        Dim nZanSS As Integer = 0
        nZanMM = (59 - intMM)
        If nZanMM >= 30 Then nZanMM = nZanMM - 30
        nZanSS = (60 - intSS)
        If nZanSS = 60 Then
            nZanMM = nZanMM + 1
            nZanSS = 0
        End If
        ' Minutes are not padded but seconds always have two digits, so 5 minutes and 7 seconds
        ' prints as "5分07秒".
        sTiz = nZanMM.ToString + "分" & nZanSS.ToString("00") & "秒"
        Return sTiz
    End Function
    ''' <summary>
    ''' AL3 takes priority over AL2, which takes priority over AL1. Only the character "1" counts as
    ''' active.
    ''' </summary>
    Private Function DoGetDousa(ByVal T As T_DmWath) As String
        Dim sAlarm As String = ""
        If T.strAL3 = "1" Then
            sAlarm = "限界警報実行中"
        ElseIf T.strAL2 = "1" Then
            sAlarm = "警戒警報実行中"
        ElseIf T.strAL1 = "1" Then
            sAlarm = "注意警報実行中"

        Else
            sAlarm = "通常動作"
        End If
        Return sAlarm
    End Function
    ''' <summary>
    ''' Resetting the MD count means the next M data frame queues its date header again.
    ''' </summary>
    Public Sub DoClearBeforeReceive()
        G_ProtocolResult.DoClearAll()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds a tab-separated line: yy/mm/dd, the slot time, characters 3-8, characters 9-14 and
    ''' character 15. The first three characters and the last one are left out. Any length other
    ''' than 17 gives "".
    ''' </summary>
    Public Function DoMakeMDDMDMDatatoSave(ByVal intY As Integer, ByVal intM As Integer, ByVal intD As Integer, ByVal intJIGENNo As Integer, ByVal s17Chars As String) As String
        Dim nYY As Integer
        Dim strTmp As String
        If s17Chars.Length <> 17 Then Return ""
        nYY = intY Mod 100
        strTmp = nYY.ToString("00") & "/" & intM.ToString("00") & "/" & intD.ToString("00") & vbTab & DoMakeJIGEN(intJIGENNo) & vbTab & s17Chars.Substring(3, 6) & vbTab & s17Chars.Substring(9, 6) & vbTab & s17Chars.Substring(15, 1)

        Return strTmp
    End Function
    ''' <summary>
    ''' Reads four 4-digit fields at indexes 1, 5, 9 and 13. Take "M0050020001200900": 50 is below
    ''' 100 and becomes 0, while 200, 1200 and 900 stay, giving day, slot time, 0000, 0200, 1200 and
    ''' 0900. If both of the first two end up 0, the last two are forced to 0 and 1800.
    ''' </summary>
    Public Function DoMakeEcoDataToSave(ByVal intD As Integer, ByVal intJIGENNo As Integer, ByVal s17Chars As String) As String
        Dim intKokiGen As Integer
        Dim intKokiEne As Integer
        Dim intMDGen As Integer
        Dim intMDEne As Integer
        Dim strTmp As String
        If s17Chars.Length <> 17 Then Return ""
        intKokiGen = Val(s17Chars.Substring(1, 4))
        intKokiEne = Val(s17Chars.Substring(5, 4))
        intMDGen = Val(s17Chars.Substring(9, 4))
        intMDEne = Val(s17Chars.Substring(13, 4))
        If intKokiGen < 100 Then intKokiGen = 0
        If intKokiEne < 100 Then intKokiEne = 0
        If intMDGen > 1800 Then intMDGen = 1800
        If intMDEne > 1800 Then intMDEne = 1800
        If intKokiGen = 0 And intKokiEne = 0 Then
            intMDGen = 0
            intMDEne = 1800
        End If

        strTmp = intD.ToString("00") & vbTab & DoMakeJIGEN(intJIGENNo) & vbTab & intKokiGen.ToString("0000") & vbTab & intKokiEne.ToString("0000") & vbTab & intMDGen.ToString("0000") & vbTab & intMDEne.ToString("0000")

        Return strTmp
    End Function

    ''' <summary>
    ''' Slot 1 gives "00:00", 2 gives "00:30" and 48 gives "23:30". A slot outside 1 to 48 also
    ''' gives "00:00".
    ''' </summary>
    Public Function DoMakeJIGEN(ByVal intJIGENNo As Integer) As String
        Dim nHH As Integer
        Dim nMM As Integer
        Dim strTmp As String
        If intJIGENNo < 1 Or intJIGENNo > 48 Then Return "00:00"
        nHH = (intJIGENNo - 1) \ 2
        nMM = (intJIGENNo - 1) Mod 2
        strTmp = nHH.ToString("00")
        If nMM = 0 Then
            strTmp = strTmp & ":" & "00"
        Else
            strTmp = strTmp & ":" & "30"
        End If
        Return strTmp
    End Function

    ''' <summary>
    ''' Only "0" to "6" are mapped. Any other value gives "".
    ''' </summary>
    Public Function DoGetWeekName(ByVal wNO As String) As String
        DoGetWeekName = ""
        Select Case wNO
            Case "0"
                DoGetWeekName = "(月)"
            Case "1"
                DoGetWeekName = "(火)"
            Case "2"
                DoGetWeekName = "(水)"
            Case "3"
                DoGetWeekName = "(木)"
            Case "4"
                DoGetWeekName = "(金)"
            Case "5"
                DoGetWeekName = "(土)"
            Case "6"
                DoGetWeekName = "(日)"
        End Select
    End Function

    Public Sub DoSetDMData_ForGraphDisp(ByVal T As T_DmDisp)
        Try
            ' Compares the hour of the newest stored sample with the incoming one. When the buffer
            ' is empty, slot 0's dmTime6 is empty, so no clear happens.
            If Len(G_DMData(G_DMDataCount).dmTime6) = 6 And Mid(G_DMData(G_DMDataCount).dmTime6, 1, 2) <> Mid(T.dmTime6, 1, 2) Then
                DoDMDispDataInit()
            End If
            ' The count goes up before storing, so index 0 is never filled and the first sample
            ' goes to index 1. Once the buffer is full, each new sample replaces the last one.
            If G_DMDataCount < G_DMDataMax Then G_DMDataCount += 1
            G_DMData(G_DMDataCount) = T
        Catch ex As Exception
            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "ERR:ModVelmeLinProtocol.DoSetDMData_ForGraphDisp:" & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Writes back the three RETRY_TIMEOUT values that InitVelmeLinProtocolDefault reads, so they
    ''' are used on the next load.
    ''' </summary>
    Public Sub DoSaveProtocolRetryTimeoutVal()
        Dim sFileName As String = G_MyPath & "\" & GC_PROTOCOL_INIFILE
        Dim partName As String = "RETRY_TIMEOUT"
        Call KSPDoSetIniString(partName, "TIMEOUT", G_Recv_EcoDataTimeOut_Cnt.ToString, sFileName)
        Call KSPDoSetIniString(partName, "RETRYCNTTOSKIP", G_RecvData_RetryCntToSkip.ToString, sFileName)
        Call KSPDoSetIniString(partName, "RETRYSKIPMAX", G_RecvData_RetrySkipMaxCnt.ToString, sFileName)
    End Sub
End Module
