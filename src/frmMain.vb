' Drives a command console for a device link. Most buttons read values from the text boxes, get a
' command string from ModMakeVelmeLinCMD and pass it to DoSendBeOneCommandCommon. That method
' chooses TCP or RS232C from the combo box and opens the connection on first use. Replies are
' polled: tmrTCP reads the client stream and SerialPort1 raises DataReceived, and both pass the
' received text on to Rcv1Proc. A separate listener on Loc_ListenPortNo1 plays the other side of
' the link, answering each received byte with canned entries from G_SIMSend. GC_TCP, G_TCPOpenFlag
' and the Loc_*1 flags are the shared state that these paths check before they touch a socket or
' the port.
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Main form. Commands are built by ModMakeVelmeLinCMD, framed with STX/ETX, and sent over TCP or
''' the serial port. All traffic is logged through DoDispData. The hidden text boxes txtEventTCP and
''' txtEventTCPListen act as triggers: their TextChanged handlers do the receive work for the
''' timers.
''' </summary>
Public Class frmMain
    Inherits System.Windows.Forms.Form

    'RS232C間のときのみ
    Dim encUni As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16")
    ''' <summary>
    ''' Shift-JIS is used for serial writes and for the listener's text replies. On the serial
    ''' receive side it is converted to UTF-16 through encUni. The TCP client path uses
    ''' Encoding.Default instead.
    ''' </summary>
    Dim encSjis As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
    ''' <summary>
    ''' DoSendTCP replaces this with GetStream on every send, and DoTCP_DataReceive reads from
    ''' whatever stream the last send left here.
    ''' </summary>
    Dim objNetStream As NetworkStream
    Dim objTcpClient As TcpClient

    'TCPかRS232Cかを設定する　TCPの場合オープン側(客)
    Public GC_TCP As Boolean = True

    '旧コード　まだ
    Dim Loc_FirstTime As Long
    Dim Loc_Timer_Cnt As Long

    '/*--------------------------------------------------------------*/
    Public G_ConnectRS232C_Port As String
    Public G_RS232CBaudRate As Long
    Public G_RS232CDataBits As Long
    Public G_RS232CParity As Long
    Public G_RS232CStopBits As Long

    ''' <summary>
    ''' 1 after DoTCPOpen has connected and 0 after DoTCPClose. DoSendTCP opens the connection when
    ''' this is 0, and DoTCP_DataReceive does nothing when it is 0.
    ''' </summary>
    Dim G_TCPOpenFlag As Integer
    Dim G_SendIP As String
    Dim G_SendPortNo As Long

    ''' <summary>
    ''' Holds only the text of the last decoded serial character group. It is overwritten for each
    ''' group and cleared before each serial send.
    ''' </summary>
    Dim Loc_Rcv As String

    '改行区切りのため、
    Dim Loc_lByte As New List(Of Byte)
    ''' <summary>
    ''' Framing characters for outgoing commands: DoSendBeOneCommand wraps "ABC" as Chr(2) &amp;
    ''' "ABC" &amp; Chr(3), which the log shows as "&lt;2&gt;ABC&lt;3&gt;".
    ''' </summary>
    Dim STX As String = Chr(2)
    Dim ETX As String = Chr(3)

    ''' <summary>
    ''' Filled from Today in Load and sliced by character position into the year, month and day
    ''' boxes.
    ''' </summary>
    Dim G_strToday As String

    ''' <summary>
    ''' Marker that the tmrTCP tick writes into txtEventTCP. Only this exact text makes the
    ''' TextChanged handler run a receive.
    ''' </summary>
    Const C_TCP_EVENT As String = "#TCPEVENT#"

    ''' <summary>
    ''' Counts tmrAuto ticks. It is reset to 0 whenever the timer is toggled and after each
    ''' automatic GTDM send.
    ''' </summary>
    Dim Loc_TMRAUTO_Cnt As Integer = 0


    'TESTMODE１→Control無効
    Dim C_TESTMODE_1 As Integer = 11
    ''' <summary>
    ''' Starts at C_TESTMODE_1 (11) and is overwritten from SYSTEM.INI. If it still equals 11 at
    ''' Load, every command button is disabled and its caption blanked.
    ''' </summary>
    Dim Loc_TestMode As Integer = C_TESTMODE_1

    Const C_Me As String = "VelmeLinCom"


    '/*--------------------------------------------------------------*/
    '/*OTHER(ANOTHER)　調光卓や、DEM Pro等を信号を受信するモード*/
    Dim Loc_TcpListenerOpenFlag1 As Integer = 0
    ''' <summary>
    ''' 1 while an accepted client is held in Loc_objTcpListenClient1. Both close methods reset it.
    ''' </summary>
    Dim Loc_TcpListenConnnectFlag1 As Integer = 0
    Dim Loc_objTcpListener1 As TcpListener = Nothing
    Dim Loc_objTcpListenClient1 As TcpClient = Nothing
    ''' <summary>
    ''' Created from the accepted client on the first processing tick, and set to Nothing whenever
    ''' that client is closed.
    ''' </summary>
    Dim Loc_objNetworkStream1 As NetworkStream = Nothing
    Const C_EVENT1 As String = "#EVENT1#"
    ''' <summary>
    ''' Counts runs of txtEventTCPListen_TextChanged; every 10th run adds one to
    ''' Loc_TMRLISTEN_SecCnt.
    ''' </summary>
    Dim Loc_TMRLISTEN_100mSecCnt As Integer = 0
    Dim Loc_TMRLISTEN_SecCnt As Integer = 0
    ''' <summary>
    ''' Port the responder listens on, on all local addresses.
    ''' </summary>
    Dim Loc_ListenPortNo1 As Integer = 50000

    Private Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' Sets the serial defaults that DoRSOpen later gives to SerialPort1: 8 data bits, Parity 0
    ''' (None) and StopBits 1 (One). Only the port name and baud rate come from the form. G_MyPath
    ''' must be set before DoInitDefault runs, because it builds the SYSTEM.INI path from it.
    ''' </summary>
    Public Sub DoInit()


        G_MyPath = My.Application.Info.DirectoryPath & "\"

        '初期値
        G_RS232CDataBits = 8
        G_RS232CParity = 0
        G_RS232CStopBits = 1

        Loc_Rcv = ""
        Rxmode_1 = 0

        '/*SYSTEM.INI テストモード*/
        DoInitDefault()


    End Sub

    ''' <summary>
    ''' Reads MODE from section TESTMODE of SYSTEM.INI and passes the current value, 11, as the
    ''' default argument. Val turns empty or non-numeric text into 0, and 0 leaves the controls
    ''' enabled at Load.
    ''' </summary>
    Private Sub DoInitDefault()
        Dim strIniFile As String = G_MyPath & "SYSTEM.INI"
        Dim strDoapp As String = "TESTMODE"

        Loc_TestMode = Val(KSPDoGetIniString2(strDoapp, "MODE", Loc_TestMode.ToString(), strIniFile))

    End Sub

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        G_MyPath = KSPMyAppDir()

        Me.cmbTCPSelect.Items.Clear()
        Me.cmbTCPSelect.Items.Add("TCP/IP")
        Me.cmbTCPSelect.Items.Add("RS232C")
        Me.cmbTCPSelect.SelectedIndex = 0
        ' The combo box shows TCP/IP while GC_TCP starts False. Because the box stays enabled,
        ' DoSelectTcpRs232C reads index 0 on the first send and switches GC_TCP to True, unless
        ' the user picks RS232C first.
        GC_TCP = False  'RS

        DoInit()

        G_TCPOpenFlag = 0

        G_strToday = Today

        ' These slices expect the short date string to hold a four-digit year first, the month at
        ' characters 6-7 and the day at 9-10, as a yyyy/MM/dd form does. Any other regional format
        ' fills the boxes with other parts.
        Me.txtYear.Text = Mid(G_strToday, 1, 4)
        Me.txtMonth.Text = Mid(G_strToday, 6, 2)
        Me.txtDate.Text = Mid(G_strToday, 9, 2)


        ListBox1.Items.Clear()
        ListBox1.HorizontalScrollbar = True


        tmrDisp.Interval = 500
        tmrDisp.Enabled = True

        KSPLoggingInit()


        ' This check runs after DoInit, so Loc_TestMode already holds the SYSTEM.INI value.
        If (Loc_TestMode = C_TESTMODE_1) Then
            DoControlEnableDisable(False)
        End If

    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' The TCP client is closed only when G_TCPOpenFlag shows an open connection. The serial
        ' branch relies on DoRSClose, which checks IsOpen itself.
        If (GC_TCP) Then
            If (G_TCPOpenFlag <> 0) Then
                DoTCPClose()
            End If
        Else
            DoRSClose()
        End If

    End Sub

    Private Sub btnSIMULATION_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSIMULATION.Click
        ' Starts the responder on port 50000; pressed again, stops it.
        If (Loc_TcpListenerOpenFlag1 = 0) Then
            TCPListen_Open1()
        Else
            TCPListen_Close1()
        End If
    End Sub


    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        ' Close raises FormClosed, which shuts whichever link is in use.
        Close()

    End Sub


    Private Sub btnSend1_Click(sender As System.Object, e As System.EventArgs) Handles btnSend1.Click
        Dim strCmd As String
        ' The text is trimmed and sent as typed. DoSendBeOneCommand adds STX and ETX, so the box
        ' must hold only the inner command.
        strCmd = Trim(Me.txtSendData1.Text)
        If strCmd = "" Then
            MsgBox("送信データ(STX,ETX抜き)を入れてください。", MsgBoxStyle.Critical, "コマンド送信処理")
            Return
        End If

        DoSendBeOneCommand(strCmd)


    End Sub

    ''' <summary>
    ''' Toggles a once-a-minute GTDM poll: tmrAuto ticks every 1000 ms, and tmrAuto_Tick clicks
    ''' btnGTDM after 60 ticks. The button is disabled while the toggle runs.
    ''' </summary>
    Private Sub BtnAutoGTDM_Click(sender As System.Object, e As System.EventArgs) Handles BtnAutoGTDM.Click
        Me.BtnAutoGTDM.Enabled = False

        If (Me.tmrAuto.Enabled = True) Then
            Me.tmrAuto.Enabled = False
            Loc_TMRAUTO_Cnt = 0

        Else
            Loc_TMRAUTO_Cnt = 0
            Me.tmrAuto.Interval = 1000
            Me.tmrAuto.Enabled = True

        End If
        Me.BtnAutoGTDM.Enabled = True

    End Sub


    ''' <summary>
    ''' Acts only while the combo box is enabled. Choosing TCP only sets GC_TCP; the socket opens
    ''' later inside DoSendTCP on the first send. Choosing RS232C opens the port at once and locks
    ''' the choice by disabling the combo box.
    ''' </summary>
    Private Sub btnConnect_Click(sender As System.Object, e As System.EventArgs) Handles btnConnect.Click


        'Connectのとき
        If (Me.cmbTCPSelect.Enabled) Then

            If (Me.cmbTCPSelect.SelectedIndex = 0) Then
                GC_TCP = True
            Else
                Me.cmbTCPSelect.SelectedIndex = 1  'RS232C
                GC_TCP = False
                DoRSOpen()
                Me.cmbTCPSelect.Enabled = False

            End If
        End If

    End Sub

    ''' <summary>
    ''' Unlocks the combo box so that the next send or Connect reads the selection again. It then
    ''' closes the link chosen by the current selection, not the one in GC_TCP.
    ''' </summary>
    Private Sub btnDisConnect_Click(sender As System.Object, e As System.EventArgs) Handles btnDisConnect.Click
        'TCPかRS232Cかを選ぶ
        Me.cmbTCPSelect.Enabled = True
        If (Me.cmbTCPSelect.SelectedIndex = 0) Then
            DoTCPClose()
        Else
            DoRSClose()
        End If
    End Sub

    Private Sub cmdDMM_Click(sender As System.Object, e As System.EventArgs) Handles cmdDMM.Click
        Dim intYear As Integer
        Dim intMonth As Integer

        Dim strCmd As String

        ' Val reads leading digits and gives 0 for empty or non-numeric text: "12a" gives 12 and
        ' "" gives 0 before the builder sees them.
        intYear = Val(Me.txtYear.Text.Trim())
        intMonth = Val(Me.txtMonth.Text.Trim())

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_DMM(intYear, intMonth)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdDMD_Click(sender As System.Object, e As System.EventArgs) Handles cmdDMD.Click
        Dim intYear As Integer
        Dim intMonth As Integer
        Dim intDate As Integer

        Dim strCmd As String

        intYear = Val(Me.txtYear.Text.Trim())
        intMonth = Val(Me.txtMonth.Text.Trim())
        intDate = Val(Me.txtDate.Text.Trim())

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_DMD(intYear, intMonth, intDate)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub btnDMDAlarmRireki_Click(sender As System.Object, e As System.EventArgs) Handles btnDMDAlarmRireki.Click
        Dim strCmd As String

        ' The parent and child channel numbers are fixed at 1 rather than read from txtCHNO.
        Dim intChnoOya As Integer = 1
        Dim intChnoCI As Integer = 1
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_GETRIREKI(intChnoOya, intChnoCI)
        DoSendBeOneCommand(strCmd)

    End Sub
    Private Sub btnDMDAlarmRirekiClr_Click(sender As System.Object, e As System.EventArgs) Handles btnDMDAlarmRirekiClr.Click
        Dim strCmd As String
        Dim intChnoOya As Integer = 1
        Dim intChnoCI As Integer = 1
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CLRRIREKI(intChnoOya, intChnoCI)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub btnGet1DayData_Click(sender As System.Object, e As System.EventArgs) Handles btnGet1DayData.Click
        Dim intMonth As Integer
        Dim intDate As Integer
        Dim intChno As Integer
        Dim strCmd As String

        intMonth = Val(Me.txtMonth.Text)
        intDate = Val(Me.txtDate.Text)
        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_GL(intMonth, intDate, intChno)
        ' Unlike most commands, this one goes out through DoSendBeOneCommandFF, with a Chr(255)
        ' before STX.
        DoSendBeOneCommandFF(strCmd)


    End Sub

    Private Sub btnGet1DayDataKOKI_Click(sender As System.Object, e As System.EventArgs) Handles btnGet1DayDataKOKI.Click
        Dim intMonth As Integer
        Dim intDate As Integer
        Dim strCmd As String

        intMonth = Val(Me.txtMonth.Text)
        intDate = Val(Me.txtDate.Text)

        ' The command is built before the confirmation is asked. Cancel discards it without
        ' sending.
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_RM(intMonth, intDate)
        Dim intRes As Integer
        intRes = MsgBox("子機直接接続によるデータ取得です。よろしいですか。", MsgBoxStyle.OkCancel, "データ取得")
        If intRes = MsgBoxResult.Ok Then
            DoSendBeOneCommandFF(strCmd)
        End If

    End Sub
    Private Sub btnGet1DayTemperature_Click(sender As System.Object, e As System.EventArgs) Handles btnGet1DayTemperature.Click
        'データをもらう時刻は規制時刻として、データが0時から１時間刻みでもらう場合時刻はその規制時刻
        Dim intMonth As Integer
        Dim intDate As Integer
        Dim intChno As Integer
        Dim intYear As Integer
        Dim strCmd As String

        intYear = Val(Me.txtYear.Text)
        intMonth = Val(Me.txtMonth.Text)
        intDate = Val(Me.txtDate.Text)
        intChno = Val(Me.txtCHNO.Text)
        strCmd = ModMakeVelmeLinCMD.DoMakeTLCommand(intChno, intYear, intMonth, intDate)
        DoSendBeOneCommand(strCmd)
    End Sub
    Private Sub btnGet1MonthTemperature_Click(sender As System.Object, e As System.EventArgs) Handles btnGet1MonthTemperature.Click
        'SET Yearは無視して良い
        Dim intMonth As Integer
        Dim intDate As Integer
        Dim intChno As Integer
        Dim intYear As Integer
        Dim strCmd As String

        intYear = Val(Me.txtYear.Text)
        intMonth = Val(Me.txtMonth.Text)
        intDate = Val(Me.txtDate.Text)
        intChno = Val(Me.txtCHNO.Text)
        strCmd = ModMakeVelmeLinCMD.DoMakeTLCommand1M(intChno, intYear, intMonth, intDate)
        DoSendBeOneCommand(strCmd)
    End Sub

    Private Sub btnGet1JIGENData_Click(sender As System.Object, e As System.EventArgs) Handles btnGet1JIGENData.Click
        Dim strCmd As String

        Dim intChnoOya As Integer = 0
        Dim intRes As Integer
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_E101RM(intChnoOya)

        intRes = 1
        If intRes = 1 Then
            DoSendBeOneCommand(strCmd)
        End If

    End Sub

    Private Sub cmdHMR_Click(sender As System.Object, e As System.EventArgs) Handles cmdHMR.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_HMR()
        DoSendBeOneCommand(strCmd)
    End Sub

    Private Sub btnE101RS_Click(sender As System.Object, e As System.EventArgs) Handles btnE101RS.Click
        Dim strCmd As String
        Dim intChnoOya As Integer = 1

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_E101RS(intChnoOya)
        DoSendBeOneCommand(strCmd)
    End Sub

    Private Sub btnE101RM00_Click(sender As System.Object, e As System.EventArgs) Handles btnE101RM00.Click
        Dim strCmd As String
        Dim intChnoOya As Integer = 0
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_E101RM_New(intChnoOya)
        DoSendBeOneCommand(strCmd)
    End Sub

    Private Sub btnGTDM_Click(sender As System.Object, e As System.EventArgs) Handles btnGTDM.Click
        Dim strCmd As String
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_GTDM
        DoSendBeOneCommand(strCmd)
    End Sub

    Private Sub btnJGOY_Click(sender As System.Object, e As System.EventArgs) Handles btnJGOY.Click
        Dim strCmd As String
        ' The same framed command goes out three times with KSPSleep(100) between sends. Each send
        ' runs the full TCP retry path in DoSendBeOneCommandCommon.
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_JGOY
        DoSendBeOneCommand(strCmd)
        KSPSleep(100)
        DoSendBeOneCommand(strCmd)
        KSPSleep(100)
        DoSendBeOneCommand(strCmd)

    End Sub


    Private Sub cmdAGR_Click(sender As System.Object, e As System.EventArgs) Handles cmdAGR.Click
        Dim intChno As Integer
        Dim strCmd As String
        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_AGR(intChno)
        DoSendBeOneCommand(strCmd)
    End Sub

    Private Sub cmdMPR_Click(sender As System.Object, e As System.EventArgs) Handles cmdMPR.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_MPR()
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdAGW_Click(sender As System.Object, e As System.EventArgs) Handles cmdAGW.Click
        Dim intChno As Integer
        Dim strCmd As String
        Dim strData As String

        intChno = Val(Me.txtCHNO.Text)


        '6か月分　２時間刻み
        Dim i As Integer
        Dim k As Integer

        ' The nested loops give 6 × 8 = 48 "0" characters as the data field.
        strData = ""
        For i = 1 To 6 Step 1
            For k = 1 To 8 Step 1
                strData = strData & "0"
            Next
        Next

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_AGW(intChno, strData)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdMPW_Click(sender As System.Object, e As System.EventArgs) Handles cmdMPW.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_MPW(350, 370, 400, 10, 15, 18, 29)

        DoSendBeOneCommand(strCmd)

    End Sub


    Private Sub btnBRT1R_Click(sender As System.Object, e As System.EventArgs) Handles btnBRT1R.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_BRTE1R()
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub btnBRTE1W_Click(sender As System.Object, e As System.EventArgs) Handles btnBRTE1W.Click
        Dim strCmd As String
        Dim intChnoCI As Integer
        Dim intBrt As Integer

        intBrt = 3
        intChnoCI = 2

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_BRTE1W(intChnoCI, intBrt)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdSNR_Click(sender As System.Object, e As System.EventArgs) Handles cmdSNR.Click
        Dim intChno As Integer
        Dim strCmd As String

        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_SNR(intChno)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdZNR_Click(sender As System.Object, e As System.EventArgs) Handles cmdZNR.Click
        Dim intChno As Integer
        Dim strCmd As String

        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_ZNR(intChno)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdCNR_Click(sender As System.Object, e As System.EventArgs) Handles cmdCNR.Click
        Dim intChno As Integer
        Dim strCmd As String

        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CNR(intChno)
        DoSendBeOneCommand(strCmd)

    End Sub


    Private Sub cmdSNW_Click(sender As System.Object, e As System.EventArgs) Handles cmdSNW.Click
        Dim intChno As Integer
        Dim strCmd As String
        Dim strData As String

        intChno = Val(Me.txtCHNO.Text)
        strData = ""
        ' The data field is four 8-character groups, 32 characters in total.
        strData += "01011231"
        strData += "00000000"
        strData += "00000000"
        strData += "00000000"
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_SNW(intChno, strData)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdZNW_Click(sender As System.Object, e As System.EventArgs) Handles cmdZNW.Click
        Dim intChno As Integer
        Dim strCmd As String
        Dim strData As String

        intChno = Val(Me.txtCHNO.Text)
        strData = ""
        Dim i As Integer
        ' Four passes of four 8-character groups give 128 characters.
        For i = 1 To 4
            strData += "00002359"
            strData += "00000000"
            strData += "00000000"
            strData += "00000000"
        Next

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_ZNW(intChno, strData)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub cmdCNW_Click(sender As System.Object, e As System.EventArgs) Handles cmdCNW.Click
        Dim intChno As Integer
        Dim strCmd As String

        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CNW(intChno, "0000000000000000000000000000000000000000000000000000000000000000")
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub CmdRT_Click(sender As System.Object, e As System.EventArgs) Handles CmdRT.Click
        Dim intChno As Integer
        Dim strCmd As String

        intChno = Val(Me.txtCHNO.Text)

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_RT(intChno)
        DoSendBeOneCommand(strCmd)


    End Sub

    Private Sub btnE101ONR_Click(sender As System.Object, e As System.EventArgs) Handles btnE101ONR.Click
        Dim strCmd As String
        Dim intChnoOya As Integer = 1

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_E101ONR(intChnoOya)
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub btnE101ONW_Click(sender As System.Object, e As System.EventArgs) Handles btnE101ONW.Click
        Dim strCmd As String
        Dim intChnoOya As Integer = 1
        Dim strData As String = "00000000"
        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_E101ONW(intChnoOya, strData)
        DoSendBeOneCommand(strCmd)
    End Sub


    Private Sub btnCB00_Click(sender As System.Object, e As System.EventArgs) Handles btnCB00.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CB00()
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub btnCB10_Click(sender As System.Object, e As System.EventArgs) Handles btnCB10.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CB10()
        DoSendBeOneCommand(strCmd)

    End Sub

    Private Sub btnCB30_Click(sender As System.Object, e As System.EventArgs) Handles btnCB30.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CB30()
        DoSendBeOneCommand(strCmd)

    End Sub
    Private Sub btnCB99_Click(sender As System.Object, e As System.EventArgs) Handles btnCB99.Click
        Dim strCmd As String

        strCmd = ModMakeVelmeLinCMD.DoMakeCMD_CB99()
        DoSendBeOneCommand(strCmd)

    End Sub

    '１００ｍｓｅｃ

    Private Sub tmrTCP_Tick(sender As System.Object, e As System.EventArgs) Handles tmrTCP.Tick
        ' The marker is written only when the box is empty. While DoTCP_DataReceive runs, the box
        ' still holds C_TCP_EVENT, so ticks handled during its DoEvents calls change nothing and
        ' no second receive starts.
        If (txtEventTCP.Text <> "") Then

        Else
            txtEventTCP.Text = C_TCP_EVENT
        End If
    End Sub

    Private Sub txtEventTCP_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEventTCP.TextChanged

        ' Clearing the box at the end raises this handler again with empty text, which returns at
        ' once. Any text other than the marker is wiped without a receive.
        If (txtEventTCP.Text = "") Then
            Return
        End If
        If (txtEventTCP.Text <> C_TCP_EVENT) Then
            txtEventTCP.Text = ""
            Return
        End If
        '/*TCP受信処理*/
        DoTCP_DataReceive()
        txtEventTCP.Text = ""

    End Sub

    Private Sub tmrAuto_Tick(sender As System.Object, e As System.EventArgs) Handles tmrAuto.Tick
        ' With the 1000 ms interval set by BtnAutoGTDM, ticks 1 to 59 only count. The 60th tick
        ' resets the count and clicks btnGTDM, so GTDM goes out about every 60 seconds.
        ' BtnAutoGTDM is disabled around the click so it cannot be toggled while the send runs.
        Loc_TMRAUTO_Cnt = Loc_TMRAUTO_Cnt + 1
        If (Loc_TMRAUTO_Cnt < 60) Then Return

        Me.BtnAutoGTDM.Enabled = False
        Loc_TMRAUTO_Cnt = 0
        Me.btnGTDM.PerformClick()
        Me.BtnAutoGTDM.Enabled = True

    End Sub

    Private Sub tmrDisp_Tick(sender As System.Object, e As System.EventArgs) Handles tmrDisp.Tick
        Dim strLine1 As String
        ' Moves ModQueueDisp entries into the list every 500 ms. An empty string from the queue
        ' ends this pass and leaves any remaining entries for the next tick.
        Do While (ModQueueDisp.DoRetQueueCntDisp() > 0)
            strLine1 = ModQueueDisp.DoGetQueueDisp()
            If (strLine1 = "") Then Exit Do
            DoDispData(strLine1)
        Loop

    End Sub

    ''' <summary>
    ''' Runs every 100 ms once TCPListen_Open1 has started the timer. Each received byte goes to
    ''' DoAnalyze4Sim, and a positive result is the number of G_SIMSend entries that DoSendResponse
    ''' sends back. The box is cleared at the end, but the TextChanged handler puts C_EVENT1 back
    ''' while a client is held, so each later tick processes the stream again until the client goes.
    ''' </summary>
    Private Sub tmrTCPListen_Tick(sender As System.Object, e As System.EventArgs) Handles tmrTCPListen.Tick
        '///////////////////////////////////////////////////////////////////
        '// TpmRES : タイマ(TimerRESponse)
        '// -内容  : 受信処理する
        '//（運用）:broadcastはタイマーを動かさない
        '//（運用）:テスト版は、毎回、ステップ実行を狙っているので、時間も0.5sec
        '// 
        '///////////////////////////////////////////////////////////////////

        Dim byteData(2048) As Byte
        Dim intStat As Integer
        Dim i As Integer
        Dim IntRes As Integer

        ' With no client yet, this tick lets the handler look for a waiting one.
        If (txtEventTCPListen.Text = "") Then txtEventTCPListen_TextChanged(sender, e)
        ' After that call the text is still empty when no client is held, so the tick ends here.
        If (txtEventTCPListen.Text = "") Then Return
        If (txtEventTCPListen.Text <> C_EVENT1) Then
            txtEventTCPListen.Text = ""
            Return
        End If

        '/*A.未接続　と　
        '/* B.接続中だが、無事信堂状態なら*/

        If (Loc_objTcpListenClient1.Connected = False) Then

            ' Closing the client resets the connect flag, which lets the handler accept the next
            ' client that connects.
            TCPListenClient_Close1()
            txtEventTCPListen.Text = ""
            Return

        End If

        Try
            '/*データを受信する場合*/
            '/*TCP　LISTENからの信号を受信*/

            If (Loc_objNetworkStream1 Is Nothing) Then
                Loc_objNetworkStream1 = Loc_objTcpListenClient1.GetStream()
            End If

            ' Everything already waiting is read in chunks of up to 2049 bytes, since
            ' byteData(2048) has 2049 elements, and analysed byte by byte. When ReadTimeout is
            ' nonzero, the loop ends the first time nothing is waiting.
            Do While True

                If (Loc_objNetworkStream1.DataAvailable = True) Then

                    intStat = Loc_objNetworkStream1.Read(byteData, 0, byteData.Length)
                    If (intStat > 0) Then
                        For i = 0 To intStat - 1
                            '	   'OKは返信するもの
                            IntRes = DoAnalyze4Sim(byteData(i))
                            If (IntRes > 0) Then
                                DoSendResponse(IntRes)

                            End If
                        Next
                    End If

                Else
                    If (Loc_objNetworkStream1.ReadTimeout <> 0) Then
                        Exit Do
                    End If
                End If
            Loop
        Catch ex As Exception

            ' Any exception lands here, including a missing reply file from
            ' DoSendResponse(String). The rest of that chunk is not analysed.
            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "frmVelmeLinCom:txtEvent1_TextChanged:例外エラー:" & ex.Message)

            DoDispData("ERR[" & ex.Message & "]")
        End Try
        txtEventTCPListen.Text = ""

    End Sub

    ''' <summary>
    ''' Sends G_SIMSend(1) through G_SIMSend(intResCnt) in order. An entry longer than three
    ''' characters that starts with "###" names a file: "###abc.txt" sends every line of abc.txt
    ''' from the application folder. Any other entry, including exactly "###", goes out as one
    ''' STX/ETX frame.
    ''' </summary>
    Private Sub DoSendResponse(intResCnt As Integer)
        Dim i As Integer
        Dim k As Integer
        Dim strHeader As String
        For i = 1 To intResCnt
            k = 0
            If (G_SIMSend(i).Length > 3) Then
                strHeader = G_SIMSend(i).Substring(0, 3)
                If (strHeader = "###") Then
                    k = 1
                End If
            End If
            If (k > 0) Then
                DoSendResponse(G_SIMSend(i).Substring(3, G_SIMSend(i).Length - 3))
            Else
                TCPListen_Send1(Chr(ModVelmeLinProtocol.G_STX) & G_SIMSend(i) & Chr(ModVelmeLinProtocol.G_ETX))

            End If
        Next

    End Sub
    Private Sub DoSendResponse(sFile As String)
        Dim objReader As System.IO.StreamReader
        Dim strIniFile As String
        Dim strLine As String
        ' The file is looked up in the application folder and read with the system default
        ' encoding. Each line, empty ones included, is sent framed by STX and ETX.
        strIniFile = KSPMyAppDir() & "\" & sFile

        ' There is no Try here, so a missing file or a read error propagates to the Catch in
        ' tmrTCPListen_Tick.
        objReader = New System.IO.StreamReader(strIniFile, System.Text.Encoding.Default)
        Do While (objReader.Peek() >= 0)
            strLine = objReader.ReadLine()
            TCPListen_Send1(Chr(ModVelmeLinProtocol.G_STX) & strLine & Chr(ModVelmeLinProtocol.G_ETX))
        Loop
        objReader.Close()

    End Sub


    ''' <summary>
    ''' Runs on every text change, and also directly from tmrTCPListen_Tick when the box is empty.
    ''' It accepts a waiting client and first drops any client already held, so only the newest
    ''' connection is served. While a client is held it sets the box to C_EVENT1, which raises this
    ''' handler once more; with no further client pending, that run changes nothing.
    ''' </summary>
    Private Sub txtEventTCPListen_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEventTCPListen.TextChanged

        Loc_TMRLISTEN_100mSecCnt = Loc_TMRLISTEN_100mSecCnt + 1

        '/*秒*/
        If (Loc_TMRLISTEN_100mSecCnt >= 10) Then
            Loc_TMRLISTEN_100mSecCnt = 0
            Loc_TMRLISTEN_SecCnt = Loc_TMRLISTEN_SecCnt + 1
            If (Loc_TMRLISTEN_SecCnt > 30000) Then
                Loc_TMRLISTEN_SecCnt = 0
            End If
        End If

        Try
            'まだオープンしていない
            If (Loc_TcpListenerOpenFlag1 = 0) Then Return

            '/*TCP　LISTENからの信号を受信*/

            If (Loc_objTcpListener1.Pending = False) Then
                '/*今回待っている信号がない場合*/
                If (Loc_TcpListenConnnectFlag1 = 0) Then Return
            Else
                If (Loc_TcpListenConnnectFlag1 = 1) Then
                    TCPListenClient_Close1()
                End If
                Loc_objTcpListenClient1 = Loc_objTcpListener1.AcceptTcpClient()
                Loc_TcpListenConnnectFlag1 = 1
            End If

            If (Loc_TcpListenConnnectFlag1 = 1) Then
                If (txtEventTCPListen.Text = "") Then
                    txtEventTCPListen.Text = C_EVENT1
                End If
            End If

        Catch ex As Exception

            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "frmMain:tmrTCP_Tick:例外エラー:" & Err.Description)
            DoDispData("ERR[" & Err.Description & "]")

        End Try


    End Sub


    ''' <summary>
    ''' Converts each pair of hex digits to one byte, so "0203FF" writes the 3 bytes 2, 3 and 255.
    ''' The pair count is CInt(length / 2), which rounds half to even, so a 5-digit string gives 2
    ''' pairs. The buffer holds 257 bytes; a longer message throws before anything is written and is
    ''' reported through the Catch.
    ''' </summary>
    Private Sub TCPListen_Send1_ByteByHex(ByVal sHexMsg As String)

        Dim byteData(256) As Byte
        Dim intSendDataNum As Integer


        Try

            Dim k As Integer
            intSendDataNum = 0
            For k = 1 To CInt(sHexMsg.Length / 2)
                byteData(k - 1) = CByte(Val("&H" + Mid(sHexMsg, (k - 1) * 2 + 1, 2)))
                intSendDataNum = intSendDataNum + 1
            Next

            Loc_objNetworkStream1.Write(byteData, 0, intSendDataNum)

            Me.DoDispData("Send:[" & intSendDataNum.ToString() & "][" & sHexMsg & "]")

        Catch ex As Exception

            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "frmMain:TCPListen_Send1_ByteByHex):例外エラー:" & Err.Description)
            DoDispData("ERR[" & Err.Description & "]")

        End Try

    End Sub


    '//////////////////////////////////////////////////////////////////////
    Private Sub TCPListen_Send1(ByVal sMsg As String)

        Dim byteData() As Byte

        Try
            ' The logged count is sMsg.Length in characters, so a message with double-byte
            ' characters writes more bytes than the log shows. With no client held,
            ' Loc_objNetworkStream1 is Nothing and the write ends in the Catch.
            byteData = encSjis.GetBytes(sMsg)

            Loc_objNetworkStream1.Write(byteData, 0, byteData.Length)

            Me.DoDispData("Send:[" & sMsg.Length.ToString() & "][" & sMsg & "]")


        Catch ex As Exception

            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "TCPListen_Send1:例外エラー:" & Err.Description)
            DoDispData("ERR[" & Err.Description & "]")

        End Try

        '//////////////////////////////////////////////////////////////////////
    End Sub

    '/*
    '    返答用トリガー/*
    '*/
    Private Sub TCPListen_Open1()

        Try
            ' Listens on every local address. Clients are accepted later by
            ' txtEventTCPListen_TextChanged, not here. If Start fails, for example because the
            ' port is already in use, the flag is set to 0 and the timer is not started, so the
            ' next btnSIMULATION click tries to open again.
            Loc_objTcpListener1 = New TcpListener(System.Net.IPAddress.Any, Loc_ListenPortNo1)
            Loc_objTcpListener1.Start()
            Loc_objTcpListenClient1 = Nothing
            Loc_TcpListenerOpenFlag1 = 1

            tmrTCPListen.Interval = 100
            tmrTCPListen.Start()

        Catch ex As Exception

            Loc_TcpListenerOpenFlag1 = 0
            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "frmMain:TCPListen_Open1:例外エラー:" & Err.Description)
            DoDispData("ERR[" & Err.Description & "]")

        End Try


    End Sub

    '//////////////////////////////////////////////////////////////////////
    Private Sub TCPListen_Close1()
        '//////////////////////////////////////////////////////////////////////
        '// TCPClose : CloseToTCP(TCPClose)
        '// 
        '//   機能 : TCPクローズ
        '//   目的 : CloseToTCPを行う
        '//////////////////////////////////////////////////////////////////////


        If (Loc_TcpListenConnnectFlag1 = 1) Then

            Try
                Loc_objTcpListenClient1.Close()
                Loc_objTcpListenClient1 = Nothing
                Loc_objNetworkStream1 = Nothing
            Catch ex As Exception

            End Try

            Loc_TcpListenConnnectFlag1 = 0
        End If

        If (Loc_TcpListenerOpenFlag1 <> 0) Then
            Try
                Loc_objTcpListener1.Stop()
                Loc_objTcpListener1 = Nothing

            Catch ex As Exception

            End Try
            tmrTCPListen.Stop()
            Loc_TcpListenerOpenFlag1 = 0
        End If

        '//////////////////////////////////////////////////////////////////////
    End Sub

    Private Sub TCPListenClient_Close1()
        '//////////////////////////////////////////////////////////////////////
        '// TCPClose : CloseToTCP(TCPClose)
        '// 
        '//   機能 : TCPクローズ
        '//   目的 : CloseToTCPを行う
        '//////////////////////////////////////////////////////////////////////

        'listen側だけ閉じ・閉じだが、listenは残す

        Try
            ' Only the accepted client and its stream are dropped. The listener keeps running, so
            ' the next pending client is accepted by txtEventTCPListen_TextChanged.
            Loc_objTcpListenClient1.Close()
            Loc_objTcpListenClient1 = Nothing
            Loc_objNetworkStream1 = Nothing
        Catch ex As Exception

        End Try

        Loc_TcpListenConnnectFlag1 = 0

        '//////////////////////////////////////////////////////////////////////
    End Sub

    ''' <summary>
    ''' Called before every command send. While the combo box is enabled it copies the selection
    ''' into GC_TCP, then it always disables the box. The first send therefore fixes the transport
    ''' until btnDisConnect enables the box again.
    ''' </summary>
    Private Sub DoSelectTcpRs232C()

        If (Me.cmbTCPSelect.Enabled) Then

            If (Me.cmbTCPSelect.SelectedIndex = 0) Then
                GC_TCP = True
            Else
                GC_TCP = False

            End If
        End If

        Me.cmbTCPSelect.Enabled = False

    End Sub

    '==========================================================================================
    '===========================　R S 2 3 2 C ===================================================
    '==========================================================================================


    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        'シリアルポートからデータを読み込む
        Dim intDataLen As Integer = SerialPort1.BytesToRead
        ' Reads whatever BytesToRead reports; a count of zero gives an empty array and nothing is
        ' processed. Loc_lByte lives across events, so a lead byte at the end of one chunk is
        ' joined with the trail byte at the start of the next.
        Dim readData(intDataLen - 1) As Byte
        SerialPort1.Read(readData, 0, intDataLen)

        '読み込んだデータを表示する（バイト配列を１バイトずつ処理）

        Dim i As Integer
        For i = 0 To readData.Length - 1

            ' A Shift-JIS lead byte waits in Loc_lByte for its trail byte, so a double-byte
            ' character is converted whole. Every other byte is passed to Rcv1Proc on its own.
            Loc_lByte.Add(readData(i))
            ' The lead-byte test applies only when Loc_lByte was empty, so the byte after a lead
            ' byte always completes the pair, even if it lies in the lead range itself.
            If (Loc_lByte.Count = 1) And ((readData(i) >= &H81 And readData(i) <= &H9F) Or (readData(i) >= &HE0 And readData(i) <= &HFC)) Then Continue For

            Dim readData2(Loc_lByte.Count - 1) As Byte
            Dim k As Integer
            For k = 0 To Loc_lByte.Count - 1
                readData2(k) = Loc_lByte.Item(k)
            Next

            Loc_lByte.Clear()

            'リスバイトをＳＪＩＳとして受信
            Dim cnvData As Byte() = System.Text.Encoding.Convert(encSjis, encUni, readData2)

            'Unicodeの文字列に変換
            Loc_Rcv = encUni.GetString(cnvData)
            'T RcvProc はマルチバイト処理をしているのでStringで処理すべき
            VelmeLin.Rcv1Proc(Loc_Rcv)

        Next i

    End Sub


    Private Sub DoRSOpen()

        ' The port name and baud rate come from txtComm and txtBaudRate. A non-numeric baud rate
        ' makes CInt throw, which is only shown in the list and leaves the port closed. Setting
        ' PortName on a port that is already open also throws, so a repeated open ends in the same
        ' Catch.
        G_ConnectRS232C_Port = Me.txtComm.Text

        Try
            G_RS232CBaudRate = CInt(Me.txtBaudRate.Text)
            SerialPort1.PortName = G_ConnectRS232C_Port
            SerialPort1.BaudRate = G_RS232CBaudRate
            SerialPort1.DataBits = G_RS232CDataBits
            SerialPort1.Parity = G_RS232CParity
            SerialPort1.StopBits = G_RS232CStopBits
            If (SerialPort1.IsOpen) Then
            End If

            SerialPort1.Open()

        Catch ex As Exception
            DoDispData("DoRSOpen:" & ex.Message)

        End Try

    End Sub

    Private Sub DoRSClose()

        If (SerialPort1.IsOpen) Then
            SerialPort1.Close()
        End If
    End Sub

    Private Sub DoSendRS232C(buff As String)

        ' Opens the port on demand; if that fails, Write throws and the error is shown in the
        ' list. The text is encoded as Shift-JIS, so STX and ETX go out as the single bytes 2 and
        ' 3.
        If (SerialPort1.IsOpen = False) Then
            DoRSOpen()
        End If

        Loc_Rcv = ""

        '送信データをリッチデータ-・Ｓｊｉｓバイト･Unicodeバイトの改行コード付データに通常は3つをもって送る
        Try
            Dim byteData As Byte() = encSjis.GetBytes(buff)
            SerialPort1.Write(byteData, 0, byteData.Length)

        Catch ex As Exception
            DoDispData("DoSendRS232C:" & ex.Message)

        End Try
    End Sub

    '==========================================================================================
    '===========================　R S 2 3 2 C = ここで終わり ================================
    '==========================================================================================

    '//////////////////////////////////////////////////////////////////////
    '==========================================================================================
    '===========================　T C P= 通常は当該機に送る場合  ============================
    '==========================================================================================

    Private Sub DoTCPOpen()


        ' The host and port come from txtIP and txtPortNo, and Val gives 0 for non-numeric port
        ' text. Connect failures are swallowed and leave G_TCPOpenFlag at 0, so DoSendTCP then
        ' fails on GetStream and reports the error there. On success tmrTCP starts polling for
        ' replies.
        G_SendIP = Me.txtIP.Text
        G_SendPortNo = Convert.ToInt32(Val(Me.txtPortNo.Text))


        Try
            objTcpClient = New TcpClient()
            objTcpClient.Connect(G_SendIP, G_SendPortNo)
            objNetStream = Nothing
            G_TCPOpenFlag = 1
            tmrTCP.Enabled = True

        Catch ex As Exception

        End Try


    End Sub

    Private Sub DoTCPClose()
        ' Polling stops first, so no receive runs on a closing socket. A Nothing client throws
        ' inside the Try and is ignored, and the flag is cleared in every case.
        tmrTCP.Enabled = False
        Try
            objTcpClient.Close()
            objNetStream = Nothing
        Catch ex As Exception

        End Try

        G_TCPOpenFlag = 0

    End Sub


    ''' <summary>
    ''' Collects all text waiting on objNetStream, decoding each chunk with Encoding.Default.
    ''' Afterwards it hands the text to Rcv1Proc one character at a time. The DoEvents call between
    ''' reads lets timers and buttons run while it waits.
    ''' </summary>
    Private Sub DoTCP_DataReceive()
        '/******************************************************************************
        '/* Timerによる終端チェック
        '/*****************************************************************************/
        Dim byteData(255) As Byte
        Dim RetCnt As Integer
        Dim strRetData As String
        Dim k As Integer

        If (G_TCPOpenFlag = 0) Then Exit Sub

        strRetData = Nothing
        Try

            'サーバーからのデータが重複しているので、
            Do While True

                '/*読み込めるデータがあるか調べ、あるのであればデータを取得する*/
                If (objNetStream.DataAvailable = True) Then

                    RetCnt = objNetStream.Read(byteData, 0, byteData.Length)
                    ' byteData is reused between reads, so only the RetCnt bytes just read are
                    ' decoded.
                    strRetData = strRetData & System.Text.Encoding.Default.GetString(byteData, 0, RetCnt)

                Else
                    '/*読み込めるべきデータなし*/
                    If (objNetStream.ReadTimeout <> 0) Then
                        ' With a nonzero ReadTimeout, the first empty poll ends the loop and the
                        ' text is passed on without a Recv log line. Only with ReadTimeout 0 does
                        ' the loop wait until at least one chunk has arrived, and then log it.
                        Exit Do
                    Else
                        'ないものの１回以上読み込み行った結果もうない
                        If (strRetData Is Nothing = False) Then
                            DoDispData("Recv:[" & strRetData & "]")
                            Exit Do
                        End If
                    End If
                End If

                My.Application.DoEvents()
                ' A 切断 or 終了 run by DoEvents has closed the connection; what was read is kept.
                If (G_TCPOpenFlag = 0) Then Exit Do

            Loop

        Catch ex As Exception

            ' A failed read closes the connection, so the next send reopens it. Text read before
            ' the failure is still passed to Rcv1Proc below.
            Call DoTCPClose()

            MsgBox(ex.Message)

            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "ERR:frmVelmeLinCom.DoTCP_DataReceive:" & ex.Message)

        End Try

        ' In Visual Basic, Nothing compares equal to "", so Rcv1Proc is not called when nothing
        ' was read.
        If (strRetData <> "") Then

            For k = 1 To strRetData.Length
                Rcv1Proc(Mid(strRetData, k, 1))
            Next

        End If

    End Sub


    ''' <summary>
    ''' Returns 0 on success and -1 on failure. A failure closes the client, so the caller's next
    ''' attempt goes through DoTCPOpen again with a new TcpClient. GetStream is taken on every send,
    ''' which replaces the stream that DoTCP_DataReceive reads.
    ''' </summary>
    Private Function DoSendTCP(buff As String) As Integer
        '/**TCPオープンしたかの確認***/
        Dim byteData As Byte()
        Dim intRet As Integer

        If (G_TCPOpenFlag = 0) Then
            DoTCPOpen()
            My.Application.DoEvents()
        End If
        intRet = 0

        Try

            objNetStream = objTcpClient.GetStream()

            byteData = System.Text.Encoding.Default.GetBytes(buff)


            ' The log line is written before the write, so a failed send still appears as Send in
            ' the list.
            DoDispData("Send:[" & buff & "]")

            objNetStream.Write(byteData, 0, byteData.Length)

        Catch ex As Exception
            DoTCPClose()
            MsgBox(ex.Message)

            KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "ERR:frmVelmeLinCom.DoSendTCP:" & ex.Message)

            intRet = -1

        End Try

        DoSendTCP = intRet

    End Function

    'TCPならの処理-------------------------START

    '２回送信するなど
    '//////////////////////////////////////////////////////////////////////
    Private Sub DoSendBeOneCommand(strCmd As String)
        DoSendBeOneCommandCommon(STX & strCmd & ETX)

    End Sub
    'FFをつけて送る
    Private Sub DoSendBeOneCommandFF(strCmd As String)
        ' For example, "ABC" goes out as Chr(255), Chr(2), "ABC", Chr(3).
        DoSendBeOneCommandCommon(Chr(255) & STX & strCmd & ETX)

    End Sub

    ''' <summary>
    ''' On TCP intRetryCnt starts at 2. If the first DoSendTCP returns -1 the count drops to 1 and
    ''' the command is tried once more; a second failure ends the loop with the command unsent. A
    ''' first-try success stops after one send. KSPDelay(3) runs after every attempt, whether it
    ''' succeeded or failed. RS232C gets a single attempt.
    ''' </summary>
    Private Sub DoSendBeOneCommandCommon(strCmd As String)
        Dim intSendRet As Integer
        Dim intRetryCnt As Integer
        '/*TCP/RSで使い分け*/
        DoSelectTcpRs232C()

        'TCPならば送る
        If (GC_TCP = True) Then
            intRetryCnt = 2
            intSendRet = -1
            Do While (intSendRet <> 0) And (intRetryCnt > 0)
                intSendRet = DoSendTCP(strCmd)
                intRetryCnt = intRetryCnt - 1
                KSPDelay(3)

            Loop
        Else
            DoSendRS232C(strCmd)
        End If

    End Sub
    'TCPならの処理-------------------------FIN


    Public Sub DoDispData(sMsg1 As String)
        Dim strMsg As String

        ' Every entry is converted by DoCnvData2Disp and written to the communication log before
        ' it reaches the list.
        strMsg = DoCnvData2Disp(sMsg1)

        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ComLog, strMsg)

        '5000件でクリア
        If (ListBox1.Items.Count > 5000) Then
            ListBox1.Items.Clear()
        End If

        ListBox1.Items.Add(strMsg)

        ' Selecting the newest item scrolls the list down to it.
        ListBox1.SetSelected((ListBox1.Items.Count - 1), True)

    End Sub

    Public Sub DoDispText(sMsg As String)

    End Sub

    Public Sub DoDispSendRecvText(sMsg1 As String)
        Dim strMsg As String

        ' Text is converted here and again inside DoDispData. Because "<", ">" and the hex digits
        ' all lie within 32 to 122, the second pass leaves "<2>ABC<3>" unchanged.
        strMsg = DoCnvData2Disp(sMsg1)

        DoDispData(strMsg)

    End Sub

    ''' <summary>
    ''' Characters with codes below 32 or above 122 become their hex code in angle brackets: Chr(2)
    ''' &amp; "A{" gives "&lt;2&gt;A&lt;7B&gt;", because "{" is 123. Lower-case letters up to "z"
    ''' (122) pass through unchanged.
    ''' </summary>
    Private Function DoCnvData2Disp(sMsg1 As String) As String

        Dim intChr As Integer
        Dim i As Integer
        Dim strRetMsg As String

        strRetMsg = ""

        For i = 1 To sMsg1.Length
            intChr = Asc(Mid$(sMsg1, i, 1))
            If (intChr < 32 Or intChr > 122) Then
                '/* コントロールコードの場合*/
                strRetMsg = strRetMsg + "<" + Hex(intChr) + ">"
            Else
                '/* その他の場合*/
                strRetMsg = strRetMsg + Mid$(sMsg1, i, 1)
            End If
        Next

        DoCnvData2Disp = strRetMsg

    End Function

    Private Sub DoControlEnableDisable(bOnOff As Boolean)
        ' Disabling also blanks every caption through DoControlBlankCaption; enabling does not
        ' touch the captions.
        If (bOnOff = False) Then
            DoControlBlankCaption()
        End If
        Me.cmdDMM.Enabled = bOnOff
        Me.cmdDMD.Enabled = bOnOff

        Me.btnGet1DayData.Enabled = bOnOff     'Dozero
        Me.btnGet1DayDataKOKI.Enabled = bOnOff  'ALL
        Me.btnGet1JIGENData.Enabled = bOnOff  'ALL
        Me.btnBRT1R.Enabled = bOnOff  '参照
        Me.btnBRTE1W.Enabled = bOnOff    '設定
        Me.btnJGOY.Enabled = bOnOff    '電灯再表示指令
        Me.btnE101RS.Enabled = bOnOff
        Me.btnGTDM.Enabled = bOnOff
        Me.btnE101RM00.Enabled = bOnOff    '24時間２０分データ取得
        Me.CmdRT.Enabled = bOnOff
        Me.cmdHMR.Enabled = bOnOff      'Ok
        Me.btnDMDAlarmRireki.Enabled = bOnOff   'Test指令履歴取得
        Me.btnDMDAlarmRirekiClr.Enabled = bOnOff  'Test指令履歴clear
        Me.btnE101ONR.Enabled = bOnOff  '参照(1/3)
        Me.btnE101ONW.Enabled = bOnOff    '設定(2/3)

        Me.cmdSNR.Enabled = bOnOff
        Me.cmdZNR.Enabled = bOnOff
        Me.cmdCNR.Enabled = bOnOff

        Me.cmdSNW.Enabled = bOnOff
        Me.cmdZNW.Enabled = bOnOff
        Me.cmdCNW.Enabled = bOnOff
        Me.cmdAGR.Enabled = bOnOff
        Me.cmdMPW.Enabled = bOnOff
        Me.cmdAGW.Enabled = bOnOff

        Me.btnCB00.Enabled = bOnOff
        Me.btnCB10.Enabled = bOnOff
        Me.btnCB30.Enabled = bOnOff
        Me.btnCB99.Enabled = bOnOff
        Me.BtnAutoGTDM.Enabled = bOnOff
        Me.btnSIMULATION.Enabled = bOnOff

        Me.btnSend1.Enabled = bOnOff
    End Sub
    ''' <summary>
    ''' Clears the captions of the same controls that DoControlEnableDisable switches.
    ''' </summary>
    Private Sub DoControlBlankCaption()
        Me.cmdDMM.Text = ""
        Me.cmdDMD.Text = ""

        Me.btnGet1DayData.Text = ""     'Dozero
        Me.btnGet1DayDataKOKI.Text = ""  'ALL
        Me.btnGet1JIGENData.Text = ""  'ALL
        Me.btnBRT1R.Text = ""  '参照
        Me.btnBRTE1W.Text = ""    '設定
        Me.btnJGOY.Text = ""    '電灯再表示指令
        Me.btnE101RS.Text = ""
        Me.btnGTDM.Text = ""
        Me.btnE101RM00.Text = ""    '24時間２０分データ取得
        Me.CmdRT.Text = ""
        Me.cmdHMR.Text = ""      'Ok
        Me.btnDMDAlarmRireki.Text = ""   'Test指令履歴取得
        Me.btnDMDAlarmRirekiClr.Text = ""  'Test指令履歴clear
        Me.btnE101ONR.Text = ""  '参照(1/3)
        Me.btnE101ONW.Text = ""    '設定(2/3)

        Me.cmdSNR.Text = ""
        Me.cmdZNR.Text = ""
        Me.cmdCNR.Text = ""

        Me.cmdSNW.Text = ""
        Me.cmdZNW.Text = ""
        Me.cmdCNW.Text = ""
        Me.cmdAGR.Text = ""
        Me.cmdMPW.Text = ""
        Me.cmdAGW.Text = ""

        Me.btnCB00.Text = ""
        Me.btnCB10.Text = ""
        Me.btnCB30.Text = ""
        Me.btnCB99.Text = ""
        Me.BtnAutoGTDM.Text = ""
        Me.btnSIMULATION.Text = ""

        Me.btnSend1.Text = ""
    End Sub
End Class
