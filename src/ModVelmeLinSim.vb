''' <summary>
''' The parent unit as frmMain's VelmeLinシミュレーション plays it. Commands arrive one byte at a
''' time; at ETX the replies set for the command in SIMULATION.INI are put in G_SIMSend.
''' </summary>
Module ModVelmeLinSim

    Public Const GC_SIMSEND_MAX As Integer = 20
    ''' <summary>
    ''' Replies to the last command, from index 1. An entry "###name" stands for the lines of the
    ''' file name in the application folder.
    ''' </summary>
    Public G_SIMSend(GC_SIMSEND_MAX) As String
    Public GC_SIMULATION_INIFILE As String = "SIMULATION.INI"

    ''' <summary>
    ''' 0 while waiting for STX, 1 while collecting a command.
    ''' </summary>
    Dim Loc_SimRxMode As Integer = 0
    Dim Loc_SimRxData As String = ""

    '------------------------------------------------------------------------
    '	関数名	: DoAnalyze4Sim(ByVal b As Byte) As Integer
    '	機能	: 受信1バイトを解析し、ETXで返信数を返す
    '------------------------------------------------------------------------
    Public Function DoAnalyze4Sim(ByVal b As Byte) As Integer
        If b = G_STX Then
            Loc_SimRxData = ""
            Loc_SimRxMode = 1
            Return 0
        End If
        ' Bytes before STX, such as the 0xFF ahead of GL and RM, are skipped.
        If Loc_SimRxMode = 0 Then Return 0
        If b <> G_ETX Then
            Loc_SimRxData += Chr(b)
            Return 0
        End If

        Loc_SimRxMode = 0
        Return DoSetSimReplies(Loc_SimRxData)
    End Function

    ''' <summary>
    ''' The section is the longest leading part of the command that has replies, so [DMD] answers
    ''' DMD1261215. Its keys SEND1, SEND2, … are read in order up to the first that is missing.
    ''' Returns the number of replies, 0 when no section fits.
    ''' </summary>
    Private Function DoSetSimReplies(ByVal sCmd As String) As Integer
        Dim sFileName As String = KSPMyAppDir() & "\" & GC_SIMULATION_INIFILE
        Dim nLen As Integer
        Dim n As Integer
        Dim sSend As String

        For nLen = sCmd.Length To 1 Step -1
            n = 0
            Do While n < GC_SIMSEND_MAX
                sSend = KSPDoGetIniString2(Left(sCmd, nLen), "SEND" & (n + 1).ToString(), "", sFileName)
                If sSend = "" Then Exit Do
                n += 1
                G_SIMSend(n) = sSend
            Loop
            If n > 0 Then Return n
        Next
        Return 0
    End Function

End Module
