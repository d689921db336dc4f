Imports System.IO
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' The jobs of the form, each run through frmMain as the program starts it, against a peer of
''' the test's own on 127.0.0.1.
''' </summary>
Public Class FormJobTests

    <Fact>
    Public Sub Start_ShowsTodayAndCreatesLoggingIni()
        ' Deleting the file first means the check below can pass only if starting the form creates
        ' Logging.ini again.
        File.Delete(Path.Combine(AppDir(), "Logging.ini"))
        Using f As PrireZo.frmMain = OpenForm()
            Assert.Equal(Today.ToString("yyyy"), f.txtYear.Text)
            Assert.Equal(Today.ToString("MM"), f.txtMonth.Text)
            Assert.Equal(Today.ToString("dd"), f.txtDate.Text)
            Assert.True(File.Exists(Path.Combine(AppDir(), "Logging.ini")))
            Assert.True(f.btnGTDM.Enabled)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Start_TestMode11_DisablesAndBlanksCommandButtons()
        Dim sIni As String = Path.Combine(AppDir(), "SYSTEM.INI")
        Dim sSaved As String = File.ReadAllText(sIni)
        ' Leaving only MODE=11 in SYSTEM.INI makes the form start disabled; the saved text is
        ' written back in Finally even if an assert fails.
        File.WriteAllText(sIni, "[TESTMODE]" & vbLf & "MODE=11" & vbLf)
        Try
            Using f As PrireZo.frmMain = OpenForm()
                Assert.False(f.btnGTDM.Enabled)
                Assert.Equal("", f.btnGTDM.Text)
                Assert.False(f.btnSIMULATION.Enabled)
                f.Close()
            End Using
        Finally
            File.WriteAllText(sIni, sSaved)
        End Try
    End Sub

    <Fact>
    Public Sub CommandButtons_SendTheirCommandsFramedOverTcp()
        ' The peer listens on a port the system chose, and the form is pointed at that port before
        ' anything is sent.
        Using peer As New TestPeer(), f As PrireZo.frmMain = OpenForm(peer.Port)
            f.txtYear.Text = "2024"
            f.txtMonth.Text = "02"
            f.txtDate.Text = "15"
            f.txtCHNO.Text = "03"
            Dim zone As String = ""
            For i As Integer = 1 To 4
                ' Four blocks of 00002359 and 24 zeros give the 128 characters the ZNW command is
                ' expected to carry after the channel.
                zone &= "00002359" & New String("0"c, 24)
            Next
            ' Each button and the command it sends.
            Dim expected As New List(Of KeyValuePair(Of Button, String)) From {
                New KeyValuePair(Of Button, String)(f.cmdDMM, "DMM1240201"),
                New KeyValuePair(Of Button, String)(f.cmdDMD, "DMD1240215"),
                New KeyValuePair(Of Button, String)(f.btnGet1DayData, "E101GL030215BB"),
                New KeyValuePair(Of Button, String)(f.btnGet1JIGENData, "E101RM00"),
                New KeyValuePair(Of Button, String)(f.btnE101RS, "E101RS01"),
                New KeyValuePair(Of Button, String)(f.btnE101RM00, "E101RM00"),
                New KeyValuePair(Of Button, String)(f.CmdRT, "E101RT03"),
                New KeyValuePair(Of Button, String)(f.btnGet1DayTemperature, "E101TL030215BB24"),
                New KeyValuePair(Of Button, String)(f.btnGet1MonthTemperature, "E101TL030201AC2429"),
                New KeyValuePair(Of Button, String)(f.cmdHMR, "E101HMR"),
                New KeyValuePair(Of Button, String)(f.btnGTDM, "GTDM"),
                New KeyValuePair(Of Button, String)(f.btnBRT1R, "BRTE1R"),
                New KeyValuePair(Of Button, String)(f.btnBRTE1W, "BRTE1W0203"),
                New KeyValuePair(Of Button, String)(f.btnE101ONR, "E101ONR01"),
                New KeyValuePair(Of Button, String)(f.btnE101ONW, "E101ONW0100000000"),
                New KeyValuePair(Of Button, String)(f.btnDMDAlarmRireki, "AL201"),
                New KeyValuePair(Of Button, String)(f.btnDMDAlarmRirekiClr, "AL2CL"),
                New KeyValuePair(Of Button, String)(f.cmdSNR, "E101SNR03"),
                New KeyValuePair(Of Button, String)(f.cmdZNR, "E101ZNR03"),
                New KeyValuePair(Of Button, String)(f.cmdCNR, "E101CNR03"),
                New KeyValuePair(Of Button, String)(f.cmdSNW, "E101SNW0301011231" & New String("0"c, 24)),
                New KeyValuePair(Of Button, String)(f.cmdZNW, "E101ZNW03" & zone),
                New KeyValuePair(Of Button, String)(f.cmdCNW, "E101CNW03" & New String("0"c, 64) & "1010"),
                New KeyValuePair(Of Button, String)(f.cmdMPR, "MPR"),
                New KeyValuePair(Of Button, String)(f.cmdMPW, "MPW00350003700040010151829ON"),
                New KeyValuePair(Of Button, String)(f.cmdAGR, "E101AGR03"),
                New KeyValuePair(Of Button, String)(f.cmdAGW, "E101AGW03" & New String("0"c, 48)),
                New KeyValuePair(Of Button, String)(f.btnCB00, "CB00"),
                New KeyValuePair(Of Button, String)(f.btnCB10, "CB10"),
                New KeyValuePair(Of Button, String)(f.btnCB30, "CB30"),
                New KeyValuePair(Of Button, String)(f.btnCB99, "CB99")}
            ' sAll collects every command framed with STX and ETX in click order, which is the
            ' byte stream the peer should receive apart from the GL prefix byte.
            Dim sAll As String = ""
            For Each kv As KeyValuePair(Of Button, String) In expected
                kv.Key.PerformClick()
                sAll &= STX & kv.Value & ETX
                ' The list shows STX and ETX as <2> and <3>, so each send line must end with the
                ' framed command and a closing bracket.
                Dim sShown As String = "<2>" & kv.Value & "<3>]"
                Assert.Contains(ListLines(f), Function(s) s.StartsWith("Send:[") And s.EndsWith(sShown))
            Next
            ' JGOY is pressed last and kept out of sAll because its frames carry the current time.
            f.btnJGOY.PerformClick()
            ' The target length is sAll, plus one prefix byte, plus three JGOY frames of 19
            ' characters each (STX, JGOY, 13 digits, ETX).
            Assert.True(PumpUntil(Function() peer.Text().Length >= sAll.Length + 3 * 19 + 1, 5000))

            ' GL goes out with one byte ahead of STX: 0xFF where the system code page has it.
            Dim sFF As String = ChrW(System.Text.Encoding.Default.GetBytes(Chr(255))(0))
            Dim sGot As String = peer.Text()
            ' The prefix is inserted before the GL frame's STX, so the first sAll.Length + 1
            ' characters must match exactly.
            Assert.Equal(sAll.Replace(STX & "E101GL", sFF & STX & "E101GL"), sGot.Substring(0, sAll.Length + 1))
            Assert.Matches("^(" & STX & "JGOY\d{13}" & ETX & "){3}$", sGot.Substring(sAll.Length + 1))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Replies_AreShownInTheListAndWrittenToTheCommLog()
        ' Deleting the log makes its first three lines belong to this test.
        Dim sLog As String = Path.Combine(AppDir(), "_CommLog-1.log")
        File.Delete(sLog)
        Using peer As New TestPeer(), f As PrireZo.frmMain = OpenForm(peer.Port)
            f.btnGTDM.PerformClick()
            ' The test waits for GTDM to arrive so the replies are logged after the send.
            Assert.True(PumpUntil(Function() peer.Text() = STX & "GTDM" & ETX, 3000))
            ' The bytes before the first STX are dropped, and the tab inside the AK frame is shown
            ' as <9>.
            peer.Send("junk" & STX & "D00123400150026121510300010010000" & ETX & STX & "AK" & vbTab & ETX)
            ' AK is the later frame, so once it is shown the earlier D frame should already be in
            ' the list.
            Assert.True(PumpUntil(Function() ListHas(f, "AK<9>"), 5000))
            Assert.True(ListHas(f, "D00123400150026121510300010010000"))
            ' 切断 pressed while a receive is under way: the reply read before it is still shown,
            ' and no error box comes up (the test's timer closes one if it does).
            Dim bBox As Boolean = False
            ' The timer ticks on the form's thread while the message loop is pumped, and any open
            ' form other than f counts as an error box.
            Using boxCloser As New Timer With {.Interval = 200}
                AddHandler boxCloser.Tick, Sub()
                                               For Each o As Form In Application.OpenForms
                                                   If o IsNot f Then bBox = True : o.Close() : Exit For
                                               Next
                                           End Sub
                boxCloser.Start()
                peer.Send(STX & "DK" & ETX)
                ' The pause gives DK time to reach the form's socket before the disconnect is
                ' queued.
                Threading.Thread.Sleep(200)
                ' BeginInvoke only queues the click, so it runs the next time a message loop is
                ' pumped, which is inside the receive started below.
                f.BeginInvoke(New MethodInvoker(AddressOf f.btnDisConnect.PerformClick))
                ' What tmrTCP's tick does; the receive pumps messages, and the queued 切断 runs there.
                f.txtEventTCP.Text = "#TCPEVENT#"
            End Using
            Assert.False(bBox)
            Assert.True(PumpUntil(Function() ListHas(f, "DK"), 3000))
            ' The peer's Serve loop ends, and sets Closed, when the form closes its end of the
            ' connection.
            Assert.True(PumpUntil(Function() peer.Closed, 3000))
            f.Close()
        End Using
        Dim lines As String() = File.ReadAllLines(sLog)
        ' Each log line is the date as yyyy/MM/dd, an unpadded hour, minutes and seconds, a number
        ' in parentheses, then the text as shown in the list.
        Assert.Matches("^\d{4}/\d\d/\d\d \d+:\d\d:\d\d\(\d+\) Send:\[<2>GTDM<3>\]$", lines(0))
        Assert.EndsWith(" D00123400150026121510300010010000", lines(1))
        Assert.EndsWith(" AK<9>", lines(2))
    End Sub

    <Fact>
    Public Sub Send1_SendsTheTypedTextFramed()
        Using peer As New TestPeer(), f As PrireZo.frmMain = OpenForm(peer.Port)
            ' The surrounding spaces are trimmed before framing.
            f.txtSendData1.Text = " E101WS01 "
            f.btnSend1.PerformClick()
            Assert.True(PumpUntil(Function() peer.Text() = STX & "E101WS01" & ETX, 3000))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AutoGTDM_SendsGtdmOnceAMinute()
        Using peer As New TestPeer(), f As PrireZo.frmMain = OpenForm(peer.Port)
            f.BtnAutoGTDM.PerformClick()
            ' Nothing is sent for 55 seconds after the press, then exactly one GTDM within the
            ' next 10 seconds.
            Assert.False(PumpUntil(Function() peer.Text() <> "", 55000))
            Assert.True(PumpUntil(Function() peer.Text() = STX & "GTDM" & ETX, 10000))
            ' A second press stops it.
            Assert.True(PumpUntil(Function() f.BtnAutoGTDM.Enabled, 5000))
            f.BtnAutoGTDM.PerformClick()
            Assert.False(f.tmrAuto.Enabled)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RS232C_AnOpenThatFailsIsShownInTheList()
        Using f As PrireZo.frmMain = OpenForm()
            ' Index 1 selects RS-232C, and the port name given does not exist, so every open
            ' fails.
            f.cmbTCPSelect.SelectedIndex = 1
            f.txtComm.Text = "/dev/ttyPrireZoNone"
            ' A baud rate that is no number is shown as well.
            f.txtBaudRate.Text = ""
            ' The failed open and the empty baud rate are reported as a list line starting with
            ' DoRSOpen:.
            f.btnConnect.PerformClick()
            Assert.StartsWith("DoRSOpen:", ListLines(f).Last())
            f.btnDisConnect.PerformClick()
            f.txtBaudRate.Text = "38400"
            f.btnConnect.PerformClick()
            ' Even after a failed open, Connect locks the connection choice until Disconnect.
            Assert.False(f.cmbTCPSelect.Enabled)
            ' The second attempt has a valid baud rate but still fails on the missing port, so two
            ' DoRSOpen lines are expected.
            Assert.Equal(2, ListLines(f).FindAll(Function(s) s.StartsWith("DoRSOpen:")).Count)
            f.btnGTDM.PerformClick()
            Assert.Contains(ListLines(f), Function(s) s.StartsWith("DoSendRS232C:"))
            f.btnDisConnect.PerformClick()
            Assert.True(f.cmbTCPSelect.Enabled)
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub End_ClosesTheWindowAndTheConnection()
        Using peer As New TestPeer(), f As PrireZo.frmMain = OpenForm(peer.Port)
            f.btnGTDM.PerformClick()
            ' The test waits for the first bytes so the connection is surely open before End is
            ' pressed.
            Assert.True(PumpUntil(Function() peer.Text() <> "", 3000))
            f.btnEnd.PerformClick()
            Assert.True(PumpUntil(Function() peer.Closed, 3000))
            Assert.False(f.Visible)
        End Using
    End Sub

End Class
