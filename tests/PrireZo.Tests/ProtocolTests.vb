Imports System.IO
Imports PrireZo

''' <summary>
''' ModVelmeLinProtocol: its settings from PROTOCOL.INI, its frame assembler and the demand
''' samples kept for the graph.
''' </summary>
Public Class ProtocolTests

    Private Sub Analyze(ByVal sData As String)
        For Each c As Char In sData
            DoAnalyzeRcv1Proc(CByte(AscW(c)))
        Next
    End Sub

    <Fact>
    Public Sub Init_KeepsTwoStopBitsWhenTheIniHasNone()
        G_MyPath = AppDir()
        File.Delete(Path.Combine(AppDir(), GC_PROTOCOL_INIFILE))
        DoInitVelmeLinProtocol()
        Assert.Equal(System.IO.Ports.StopBits.Two, ModVelmeLinProtocol.G_RS232CStopBits)
    End Sub

    <Fact>
    Public Sub AnalyzeRcv1Proc_QueuesRL1RecordsAndSurvivesAnEmptyFrame()
        G_ProtocolResult.DoInit()
        DoClearQueueVelmeLinMDD()
        Analyze(STX & ETX)
        DoClearQueueRecvVelmeLin()
        Analyze(STX & "RL1" & "1215103000AB" & ETX)
        Assert.Equal(1, DoRetQueueCntVelmeLinMDD())
        Assert.Equal("1" & "1215103000AB", DoGetQueueVelmeLinMDD())
        ' A length that is neither 15 nor 19 goes to the receive queue unchanged.
        Analyze(STX & "RL1" & "12151030" & ETX)
        Assert.Equal(0, DoRetQueueCntVelmeLinMDD())
        Assert.Equal("RL112151030", DoGetQueueRecvVelmeLin())
    End Sub

    <Fact>
    Public Sub DemandSamples_KeepOneHourAndStartAgainPastAFullBuffer()
        DoDMDVarInit()
        Dim t As New T_DmDisp
        t.Init()
        t.dmTime6 = "100000"
        For i As Integer = 1 To G_DMDataMax + 1
            t.DmVal = i
            DoSetDMData_ForGraphDisp(t)
        Next
        Assert.Equal(G_DMDataMax, G_DMDataCount)
        Assert.Equal(CDbl(G_DMDataMax + 1), G_DMData(G_DMDataMax).DmVal)

        ' The next hour clears the buffer.
        t.dmTime6 = "110000"
        DoSetDMData_ForGraphDisp(t)
        Assert.Equal(1, G_DMDataCount)
        Assert.Equal("110000", G_DMData(1).dmTime6)
    End Sub

End Class
