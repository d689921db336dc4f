Imports System.IO
Imports PrireZo

''' <summary>
''' What the jobs rest on: the receive framing, the display queue, the list's conversion, the log
''' file and the simulation's command analysis.
''' </summary>
Public Class ReceiveAndLogTests

    Private Sub Receive(ByVal sData As String)
        For Each c As Char In sData
            VelmeLin.Rcv1Proc(c)
        Next
    End Sub

    Private Function Drain() As List(Of String)
        Dim lines As New List(Of String)
        Do While DoRetQueueCntDisp() > 0
            lines.Add(DoGetQueueDisp())
        Loop
        Return lines
    End Function

    <Fact>
    Public Sub Rcv1Proc_QueuesWholeFramesOnly()
        VelmeLin.Rxmode_1 = 0
        Drain()
        Receive("x" & STX & "AK" & ETX)
        Assert.Equal(New List(Of String) From {"AK"}, Drain())

        ' A stray STX drops the frame; what follows waits for the next STX.
        Receive(STX & "AB" & STX & "CD" & ETX & STX & "EF" & ETX)
        Assert.Equal(New List(Of String) From {"EF"}, Drain())

        ' GC_MAX_RCVSTR characters pass, one more drops the frame.
        Receive(STX & New String("1"c, GC_MAX_RCVSTR) & ETX)
        Receive(STX & New String("2"c, GC_MAX_RCVSTR + 1) & ETX)
        Assert.Equal(New List(Of String) From {New String("1"c, GC_MAX_RCVSTR)}, Drain())
    End Sub

    <Fact>
    Public Sub Rcv1Proc_AddsHalfTheSFramesDemandToTheDCaption()
        VelmeLin.Rxmode_1 = 0
        ' Demand 000200 from column 8, total 00012340 from column 24.
        Receive(STX & "S000000" & "000200" & "2612151015" & "00012340" & "000300" & "000100" & "00001000" & ETX)
        Receive(STX & "D" & ETX)
        Drain()
        Dim caption As Reflection.FieldInfo = GetType(VelmeLin).GetField("Label2_Caption", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Assert.Equal("1244.0_kwh", caption.GetValue(Nothing))
    End Sub

    <Fact>
    Public Sub DisplayQueue_ClearsWhenOverItsLimit()
        Drain()
        For i As Integer = 1 To 101
            DoSetQueueDisp_CheckMax(i.ToString())
        Next
        Assert.Equal(101, DoRetQueueCntDisp())
        DoSetQueueDisp_CheckMax("new")
        Assert.Equal(New List(Of String) From {"new"}, Drain())
        Assert.Equal("", DoGetQueueDisp())
    End Sub

    <Fact>
    Public Sub DispData_ShowsControlAndHighCharactersAsHex()
        Using f As frmMain = FormHelper.OpenForm()
            f.DoDispData(STX & "A|z{" & ETX)
            f.DoDispSendRecvText(STX & "B" & ETX)
            Assert.Equal(New List(Of String) From {"<2>A<7C>z<7B><3>", "<2>B<3>"}, ListLines(f))
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Logging_WritesTimedLinesAndRotatesAsLoggingIniSays()
        Dim sIni As String = Path.Combine(AppDir(), "Logging.ini")
        Dim sLog1 As String = Path.Combine(AppDir(), "_CommLog-1.log")
        Dim sLog2 As String = Path.Combine(AppDir(), "_CommLog-2.log")
        File.Delete(sLog1)
        File.Delete(sLog2)
        File.WriteAllText(sIni, "[LogFilesInfo]" & vbLf & "LogFiles=3" & vbLf &
                          "[LogIDName]" & vbLf & "Log1=MainLog" & vbLf & "Log2=ErrLog" & vbLf & "Log3=CommLog" & vbLf &
                          "[CommLog]" & vbLf & "FileName=CommLog" & vbLf & "LogUnit=B" & vbLf & "LogSize=100" & vbLf &
                          "LogGeneration=2" & vbLf & "NowGeneration=1" & vbLf)
        Try
            KSPLoggingInit()
            KSPWrite_Logging(G_MyLOGLEVELLimit + 1, 3, "dropped")
            KSPWrite_Logging(G_MyLOGLevelNow, 3, "first")
            Dim lines As String() = File.ReadAllLines(sLog1)
            Assert.Single(lines)
            Assert.Matches("^\d{4}/\d\d/\d\d \d+:\d\d:\d\d\(\d{1,3}\) first$", lines(0))

            ' Past 100 bytes the next generation starts empty and the ini remembers it.
            For i As Integer = 1 To 2
                KSPWrite_Logging(G_MyLOGLevelNow, 3, New String("x"c, 30))
            Next
            Assert.True(File.Exists(sLog2))
            Assert.Equal(0L, New FileInfo(sLog2).Length)
            Assert.Equal("2", KSPDoGetIniString2("CommLog", "NowGeneration", "", sIni))
            KSPWrite_Logging(G_MyLOGLevelNow, 3, "second")
            Assert.EndsWith(" second", File.ReadAllLines(sLog2)(0))
        Finally
            File.Delete(sIni)
            KSPLoggingInit()
        End Try

        ' The default ini: the event log is Log5, and its name is the file its writers use.
        KSPWrite_Logging(G_MyLOGLevelNow, 5, "event")
        Assert.EndsWith("_EventLog-1.log", DoGetEventLogFName())
        Assert.EndsWith(" event", File.ReadAllLines(DoGetEventLogFName()).Last())

        ' An error log that does not exist yet is created and written.
        Dim sErrLog As String = Path.Combine(AppDir(), "_ErrLog-1.log")
        File.Delete(sErrLog)
        KSPWrite_Err_Log("DoTest", 10061, 3)
        Assert.EndsWith(";DoTest;ErrNumber=10061;;SockState=3", File.ReadAllLines(sErrLog).Last())
    End Sub

    Private Function Feed(ByVal bytes As Byte()) As List(Of Integer)
        Dim results As New List(Of Integer)
        For Each b As Byte In bytes
            results.Add(DoAnalyze4Sim(b))
        Next
        Return results
    End Function

    <Fact>
    Public Sub Analyze4Sim_SkipsBytesBeforeStxAndTakesTheLongestSection()
        Dim bytes As New List(Of Byte) From {&HFF, Asc("A"), 2}
        bytes.AddRange(System.Text.Encoding.ASCII.GetBytes("AL2CL"))
        bytes.Add(3)
        Assert.Equal(New List(Of Integer) From {0, 0, 0, 0, 0, 0, 0, 0, 1}, Feed(bytes.ToArray()))
        Assert.Equal("AK", G_SIMSend(1))

        ' [AL2] answers AL201: its keys in order.
        Assert.Equal(2, Feed(System.Text.Encoding.ASCII.GetBytes(STX & "AL201" & ETX)).Last())
        Assert.Equal("AL2012612151030001", G_SIMSend(1))
        Assert.Equal("DK", G_SIMSend(2))

        ' An ETX with no command open, and a command no section names, give 0.
        Assert.Equal(0, Feed(System.Text.Encoding.ASCII.GetBytes(ETX & STX & "QQ" & ETX)).Last())
    End Sub

End Class
