' Reassembles framed messages from received characters and turns each complete frame into status
' text and display values held in module-level fields. Rcv1Proc is called once per received piece
' of data and keeps its progress in Rxmode_1, Rx_Cntr and strRxData between calls, so frames may
' arrive spread over many calls. A finished frame is passed to ModQueueDisp, then dispatched on
' its four-character, two-character and one-character prefixes in that order. The "S" frame
' refreshes the power, demand and log-time fields and tracks the highest demand seen.
Option Strict Off
Option Explicit On

Module VelmeLin

    ''' <summary>
    ''' Upper bound on characters collected between the start and end markers; a longer frame is
    ''' dropped.
    ''' </summary>
    Public Const GC_MAX_RCVSTR As Integer = 1000
    '=========================================================================
    '　　 受信変数定義
    '=========================================================================
    Public strRxData As String
    ''' <summary>
    ''' Characters collected so far in the current frame.
    ''' </summary>
    Public Rx_Cntr As Long
    ''' <summary>
    ''' 0 means waiting for a start marker and 1 means collecting a frame.
    ''' </summary>
    Public Rxmode_1 As Long
    Dim strRxCmnd As String
    Dim strRx_Cmnd_2CH As String
    Dim strRx_Cmnd_4CH As String

    Dim strSTatus_DAT1 As String
    Dim strMoku_Pwr As String
    '
    '＜データー変数定義＞
    Dim StatusBar1_Panels_2 As String
    Dim StatusBar1_Panels_5 As String
    Dim StatusBar1_Panels_6 As String
    Dim Label2_Caption As String '　　使用電力量
    Dim Label4_Caption As String '　　最大デマンド
    Dim Label19_Caption As String
    Dim Label15_Caption As String '　　節約量
    Dim Label17_Caption As String '　　目標デマンド
    Dim strLan_Mode As String '　　通信モード
    Dim Yosk_Tmr As Long '　　セグメント切り替え値
    Dim Yosk_Ti As Long '　　瞬時電力算出用
    Dim strDmnd_Data As String '　デマンド時刻データ
    Dim strLog_Year As String
    Dim strLog_Month As String
    Dim strLog_Date As String
    Dim strLog_Hour As String
    Dim strLog_Minute As String
    Dim strTotal_Pwr As String '　　使用電力量
    Dim strMAX_DMN As String '　　最大デマンド
    Dim strDay_Save As String '　　節約量
    Dim strMonth_save As String '　　節約電力量
    Dim Nokori_Mn As Long
    Dim Nokori_Sc As Long
    Dim DMPW As Double
    Dim Total_Pwr As Double
    Dim Yosk_Dmn As Double
    Dim Yosk_Heikin As Double
    Dim Eco_Pwr As Double
    Dim Max_Dmn As Double
    Dim Max_Demand As Double
    Dim strMax_Data As String '　　最大デマンド値
    Dim Max_Flag As Long
    Dim strDm_Minute As String
    Dim Start_FLG As Long

    Dim strDmn_Dat As String
    Dim strYosk_Dmn As String
    ''' <summary>
    ''' The whole argument is compared with the start and end markers, so a marker is only
    ''' recognized when it arrives alone in a call. In waiting mode anything other than the start
    ''' marker is ignored.
    ''' </summary>
    Public Sub Rcv1Proc(ByVal varBuffer As String)

        Dim d1 As String
        Dim W_DT As String
        Dim W_DT1 As String
        Dim W_DT2 As String

        '受信したデーターを解析
        '受信データーは「STX」で始まり「ETX」で終了する。

        If (Rxmode_1 = 0) Then

            '----------------------------------------
            If ((varBuffer = G_STX_CHAR)) Then
                strRxData = ""
                Rxmode_1 = 1
                Rx_Cntr = 0
                GoTo Rx_Go2

            End If

        ElseIf (Not (varBuffer = G_ETX_CHAR)) Then '>場合２　ＥＴＸでない<

            '-------------------
            strRxData = strRxData + varBuffer
            Rx_Cntr = Rx_Cntr + 1

            ' A second start marker or the 1001st character discards the partial frame and returns
            ' to waiting, so the next start marker is needed before collecting resumes.
            If ((varBuffer = G_STX_CHAR)) Or (Rx_Cntr > GC_MAX_RCVSTR) Then
                strRxData = ""
                Rxmode_1 = 0
                Rx_Cntr = 0

            End If


        Else '>場合３　正常受信ＥＴＸ<
            '---------------------

            Call ModQueueDisp.DoSetQueueDisp_CheckMax(strRxData)

            ' All three prefixes are taken before dispatch so that each stage below can test the
            ' same frame.
            strRxCmnd = Left(strRxData, 1)
            strRx_Cmnd_2CH = Left(strRxData, 2)
            strRx_Cmnd_4CH = Left(strRxData, 4)

            d1 = strRx_Cmnd_4CH
            '------------------
            If (d1 = "E101") Then

            ElseIf (d1 = "HNOK") Then
                strSTatus_DAT1 = "  変更完了"
                '--
            ElseIf (d1 = "FNHN") Then
                strSTatus_DAT1 = "  読み取り完了"
                '--
            ElseIf (d1 = "HNNG") Then
                strSTatus_DAT1 = "  再設定願います"
                '--
            End If

            ' The two-character branches clear strRxCmnd, so the one-character dispatch is skipped
            ' for those frames. For example, "DK..." would otherwise also match "D".
            If (strRx_Cmnd_2CH = "") Then
            Else
                d1 = strRx_Cmnd_2CH
                '------------------
                If (d1 = "RL") Then

                ElseIf (d1 = "RK") Then

                ElseIf (d1 = "AK") Then
                    strSTatus_DAT1 = "  書き込み完了"
                    strRxCmnd = ""

                ElseIf (d1 = "EK") Then

                ElseIf (d1 = "MP") Then
                    strSTatus_DAT1 = "  読み取り完了"
                    ' Keeps the three characters after position 26 of the previous value and
                    ' appends them to the new one. The result is 23 data characters, "ON " or
                    ' "OFF", and that old tail, for 29 characters in all.
                    W_DT1 = Mid(strMoku_Pwr, 27, 3)
                    strMoku_Pwr = ""
                    strMoku_Pwr = Mid(strRxData, 3, 26)
                    W_DT2 = Mid(strMoku_Pwr, 24, 3)
                    If (Not W_DT2 = "ON ") Then W_DT2 = "OFF"
                    strMoku_Pwr = Mid(strMoku_Pwr, 1, 23) + W_DT2 + W_DT1
                    strRxCmnd = ""

                ElseIf (d1 = "MD") Then
                    strRxCmnd = ""
                ElseIf (d1 = "MX") Then
                    strRxCmnd = ""

                ElseIf (d1 = "OK") Then
                    strRxCmnd = ""

                ElseIf (d1 = "DK") Then
                    strRxCmnd = ""

                End If
            End If

            If (strRxCmnd = "") Then
            Else
                '------------------------------------------------------------
                d1 = strRxCmnd
                '------------------
                If (d1 = "F") Then

                ElseIf (d1 = "M") Then

                ElseIf (d1 = "D") Then
                    ' Adds half the demand reading to the total, in tenths. For example, Total_Pwr
                    ' 12345 and DMPW 200 give (12345+100)/10, shown as "1244.5_kwh".
                    Label2_Caption = Format((Total_Pwr + DMPW / 2) / 10, "#####0.0") + "_kwh"
                    StatusBar1_Panels_6 = "通信中"
                    If (strLan_Mode = "ON ") Then

                    End If

                ElseIf (d1 = "S") Then
                    '----------------------------------------------------------
                    Yosk_Tmr = 0
                    Yosk_Ti = 0
                    ' Fixed positions: demand at 8–13, year, month, day, hour and minute as two
                    ' characters each from 14, total at 24–31, maximum at 32–37, day saving at
                    ' 38–43 and month saving at 44–51. Val turns a non-numeric field into 0.
                    strDmnd_Data = Mid(strRxData, 8, 6)
                    strLog_Year = Mid(strRxData, 14, 2)
                    strLog_Month = Mid(strRxData, 16, 2)
                    strLog_Date = Mid(strRxData, 18, 2)
                    strLog_Hour = Mid(strRxData, 20, 2)
                    strLog_Minute = Mid(strRxData, 22, 2)
                    strTotal_Pwr = Mid(strRxData, 24, 8)
                    strMAX_DMN = Mid(strRxData, 32, 6)
                    strDay_Save = Mid(strRxData, 38, 6)
                    strMonth_save = Mid(strRxData, 44, 8)

                    '=====
                    Nokori_Mn = 0
                    Nokori_Sc = 0
                    DMPW = Val(strDmnd_Data)
                    Total_Pwr = Val(strTotal_Pwr)
                    Yosk_Dmn = Val(strYosk_Dmn)
                    Max_Dmn = Val(strMAX_DMN)
                    Label2_Caption = Format(Total_Pwr / 10, "#####0.0") + "_kwh"
                    ' Readings are in tenths. For example, a maximum of 123 shows as "12.3_kw".
                    Label4_Caption = Format(Max_Dmn / 10, "###0.0") + "_kw"
                    Label15_Caption = Format(Val(strDay_Save) / 10, "###0.0") + "_kw"
                    StatusBar1_Panels_5 = "残時間 : 30分00秒"
                    Label17_Caption = "0.0_kw"
                    Label19_Caption = "0.0_kw"
                    Eco_Pwr = Yosk_Heikin - Yosk_Dmn

                    ' Keeps the highest maximum seen and a tab-separated time stamp for it. The
                    ' stamp is not cleared when Max_Demand is reset below.
                    If (Val(strMAX_DMN) > Max_Demand) Then
                        Max_Demand = Val(strMAX_DMN)
                        strMax_Data = strLog_Year + "/" + strLog_Month + "/" + strLog_Date + vbTab
                        strMax_Data = strMax_Data + strLog_Hour + ":" + strLog_Minute + vbTab + strMAX_DMN
                    End If

                    ' At minute 30 of hour 23, Max_Demand is cleared once, and Max_Flag stops
                    ' repeated 23:30 frames from clearing it again. Minute 30 of any other hour
                    ' re-arms the flag. The comparison above runs first, so a 23:30 reading is
                    ' recorded in the stamp and then cleared from Max_Demand.
                    If (strLog_Minute = "30") Then

                        strDm_Minute = "0"
                        Start_FLG = 0

                        If (strLog_Hour = "02") Then

                        End If
                        If (strLog_Hour = "23") Then
                            If (Max_Flag = 0) Then
                                Max_Demand = 0

                                Max_Flag = 1
                            End If
                        Else
                            Max_Flag = 0
                        End If

                    End If

                ElseIf (d1 = "A") Then
                    ' Reads the three characters after "A".
                    W_DT = Mid(strRxData, 2, 3)
                    Select Case W_DT
                        Case "1ON"
                        Case "2ON"
                        Case "4ON"
                        Case "1OF"
                        Case "2OF"
                        Case "4OF"
                        Case Else
                    End Select

                ElseIf (d1 = "T") Then

                ElseIf (d1 = "P") Then

                    StatusBar1_Panels_2 = "親機電源再投入"

                ElseIf (d1 = "Y") Then

                End If
            End If

            ' Resets the collection state after every end marker, whatever the frame held, so the
            ' next call waits for a new start marker.
            strRxData = ""
            Rxmode_1 = 0
            Rx_Cntr = 0

        End If

Rx_Go2:

    End Sub
End Module
