<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.btnGet1DayData = New System.Windows.Forms.Button()
        Me.tmrDisp = New System.Windows.Forms.Timer(Me.components)
        Me.cmdDMD = New System.Windows.Forms.Button()
        Me.cmdHMR = New System.Windows.Forms.Button()
        Me.cmdDMM = New System.Windows.Forms.Button()
        Me.txtEventTCP = New System.Windows.Forms.TextBox()
        Me.tmrTCP = New System.Windows.Forms.Timer(Me.components)
        Me.btnGet1DayTemperature = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.cmdMPR = New System.Windows.Forms.Button()
        Me.cmdSNR = New System.Windows.Forms.Button()
        Me.cmdZNR = New System.Windows.Forms.Button()
        Me.cmdCNR = New System.Windows.Forms.Button()
        Me.cmdCNW = New System.Windows.Forms.Button()
        Me.cmdZNW = New System.Windows.Forms.Button()
        Me.cmdSNW = New System.Windows.Forms.Button()
        Me.grpKOKIControl = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdAGR = New System.Windows.Forms.Button()
        Me.cmdAGW = New System.Windows.Forms.Button()
        Me.cmdMPW = New System.Windows.Forms.Button()
        Me.grpOYAKIControl = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CmdRT = New System.Windows.Forms.Button()
        Me.btnGet1DayDataKOKI = New System.Windows.Forms.Button()
        Me.btnGet1JIGENData = New System.Windows.Forms.Button()
        Me.btnE101RS = New System.Windows.Forms.Button()
        Me.btnGTDM = New System.Windows.Forms.Button()
        Me.btnE101RM00 = New System.Windows.Forms.Button()
        Me.tmrAuto = New System.Windows.Forms.Timer(Me.components)
        Me.pnlToolBar = New System.Windows.Forms.Panel()
        Me.btnDisConnect = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.txtBaudRate = New System.Windows.Forms.TextBox()
        Me.txtComm = New System.Windows.Forms.TextBox()
        Me.lblTitle4 = New System.Windows.Forms.Label()
        Me.lblTitle3 = New System.Windows.Forms.Label()
        Me.cmbTCPSelect = New System.Windows.Forms.ComboBox()
        Me.txtPortNo = New System.Windows.Forms.TextBox()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.lblTitle2 = New System.Windows.Forms.Label()
        Me.lblTitle1 = New System.Windows.Forms.Label()
        Me.txtYear = New System.Windows.Forms.TextBox()
        Me.lblTitle02 = New System.Windows.Forms.Label()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.txtCHNO = New System.Windows.Forms.TextBox()
        Me.lblTitle01 = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.txtMonth = New System.Windows.Forms.TextBox()
        Me.lblTitle04 = New System.Windows.Forms.Label()
        Me.lblTitle03 = New System.Windows.Forms.Label()
        Me.pnlExtra = New System.Windows.Forms.Panel()
        Me.btnSIMULATION = New System.Windows.Forms.Button()
        Me.BtnAutoGTDM = New System.Windows.Forms.Button()
        Me.txtSendData1 = New System.Windows.Forms.TextBox()
        Me.btnSend1 = New System.Windows.Forms.Button()
        Me.grpBEMSControlSpecial = New System.Windows.Forms.GroupBox()
        Me.btnCB99 = New System.Windows.Forms.Button()
        Me.btnCB30 = New System.Windows.Forms.Button()
        Me.btnCB10 = New System.Windows.Forms.Button()
        Me.btnCB00 = New System.Windows.Forms.Button()
        Me.tmrTCPListen = New System.Windows.Forms.Timer(Me.components)
        Me.txtEventTCPListen = New System.Windows.Forms.TextBox()
        Me.btnJGOY = New System.Windows.Forms.Button()
        Me.btnBRT1R = New System.Windows.Forms.Button()
        Me.btnBRTE1W = New System.Windows.Forms.Button()
        Me.btnE101ONR = New System.Windows.Forms.Button()
        Me.btnE101ONW = New System.Windows.Forms.Button()
        Me.btnDMDAlarmRireki = New System.Windows.Forms.Button()
        Me.btnDMDAlarmRirekiClr = New System.Windows.Forms.Button()
        Me.btnGet1MonthTemperature = New System.Windows.Forms.Button()
        Me.grpKOKIControl.SuspendLayout()
        Me.grpOYAKIControl.SuspendLayout()
        Me.pnlToolBar.SuspendLayout()
        Me.pnlExtra.SuspendLayout()
        Me.grpBEMSControlSpecial.SuspendLayout()
        Me.SuspendLayout()
        '
        'SerialPort1
        '
        '
        'btnGet1DayData
        '
        Me.btnGet1DayData.BackColor = System.Drawing.Color.Yellow
        Me.btnGet1DayData.Location = New System.Drawing.Point(118, 37)
        Me.btnGet1DayData.Name = "btnGet1DayData"
        Me.btnGet1DayData.Size = New System.Drawing.Size(86, 25)
        Me.btnGet1DayData.TabIndex = 11
        Me.btnGet1DayData.Text = "GLデータ取得"
        Me.btnGet1DayData.UseVisualStyleBackColor = False
        '
        'tmrDisp
        '
        Me.tmrDisp.Interval = 500
        '
        'cmdDMD
        '
        Me.cmdDMD.BackColor = System.Drawing.Color.Navy
        Me.cmdDMD.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdDMD.ForeColor = System.Drawing.Color.White
        Me.cmdDMD.Location = New System.Drawing.Point(11, 64)
        Me.cmdDMD.Name = "cmdDMD"
        Me.cmdDMD.Size = New System.Drawing.Size(106, 26)
        Me.cmdDMD.TabIndex = 9
        Me.cmdDMD.Text = "DMDﾃﾞｰﾀ取得"
        Me.cmdDMD.UseVisualStyleBackColor = False
        '
        'cmdHMR
        '
        Me.cmdHMR.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdHMR.ForeColor = System.Drawing.Color.White
        Me.cmdHMR.Location = New System.Drawing.Point(510, 92)
        Me.cmdHMR.Name = "cmdHMR"
        Me.cmdHMR.Size = New System.Drawing.Size(83, 26)
        Me.cmdHMR.TabIndex = 15
        Me.cmdHMR.Text = "HMRコマンド"
        Me.cmdHMR.UseVisualStyleBackColor = False
        '
        'cmdDMM
        '
        Me.cmdDMM.BackColor = System.Drawing.Color.Navy
        Me.cmdDMM.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmdDMM.ForeColor = System.Drawing.Color.White
        Me.cmdDMM.Location = New System.Drawing.Point(11, 37)
        Me.cmdDMM.Name = "cmdDMM"
        Me.cmdDMM.Size = New System.Drawing.Size(106, 25)
        Me.cmdDMM.TabIndex = 10
        Me.cmdDMM.Text = "DMMデータ取得"
        Me.cmdDMM.UseVisualStyleBackColor = False
        '
        'txtEventTCP
        '
        Me.txtEventTCP.Location = New System.Drawing.Point(-1, 31)
        Me.txtEventTCP.Name = "txtEventTCP"
        Me.txtEventTCP.Size = New System.Drawing.Size(24, 19)
        Me.txtEventTCP.TabIndex = 20
        Me.txtEventTCP.Visible = False
        '
        'tmrTCP
        '
        '
        'btnGet1DayTemperature
        '
        Me.btnGet1DayTemperature.BackColor = System.Drawing.Color.Yellow
        Me.btnGet1DayTemperature.Location = New System.Drawing.Point(209, 37)
        Me.btnGet1DayTemperature.Name = "btnGet1DayTemperature"
        Me.btnGet1DayTemperature.Size = New System.Drawing.Size(126, 25)
        Me.btnGet1DayTemperature.TabIndex = 12
        Me.btnGet1DayTemperature.Text = "温度データ取得(D)"
        Me.btnGet1DayTemperature.UseVisualStyleBackColor = False
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.Color.Black
        Me.ListBox1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(1, 122)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(589, 303)
        Me.ListBox1.TabIndex = 27
        '
        'cmdMPR
        '
        Me.cmdMPR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdMPR.Location = New System.Drawing.Point(65, 39)
        Me.cmdMPR.Name = "cmdMPR"
        Me.cmdMPR.Size = New System.Drawing.Size(87, 25)
        Me.cmdMPR.TabIndex = 19
        Me.cmdMPR.Text = "MPR"
        Me.cmdMPR.UseVisualStyleBackColor = False
        '
        'cmdSNR
        '
        Me.cmdSNR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdSNR.Location = New System.Drawing.Point(65, 37)
        Me.cmdSNR.Name = "cmdSNR"
        Me.cmdSNR.Size = New System.Drawing.Size(87, 25)
        Me.cmdSNR.TabIndex = 16
        Me.cmdSNR.Text = "SNR"
        Me.cmdSNR.UseVisualStyleBackColor = False
        '
        'cmdZNR
        '
        Me.cmdZNR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdZNR.Location = New System.Drawing.Point(65, 68)
        Me.cmdZNR.Name = "cmdZNR"
        Me.cmdZNR.Size = New System.Drawing.Size(87, 25)
        Me.cmdZNR.TabIndex = 17
        Me.cmdZNR.Text = "ZNR"
        Me.cmdZNR.UseVisualStyleBackColor = False
        '
        'cmdCNR
        '
        Me.cmdCNR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdCNR.Location = New System.Drawing.Point(65, 99)
        Me.cmdCNR.Name = "cmdCNR"
        Me.cmdCNR.Size = New System.Drawing.Size(87, 25)
        Me.cmdCNR.TabIndex = 18
        Me.cmdCNR.Text = "CNR"
        Me.cmdCNR.UseVisualStyleBackColor = False
        '
        'cmdCNW
        '
        Me.cmdCNW.BackColor = System.Drawing.Color.Red
        Me.cmdCNW.Location = New System.Drawing.Point(158, 99)
        Me.cmdCNW.Name = "cmdCNW"
        Me.cmdCNW.Size = New System.Drawing.Size(87, 25)
        Me.cmdCNW.TabIndex = 23
        Me.cmdCNW.Text = "CNW"
        Me.cmdCNW.UseVisualStyleBackColor = False
        '
        'cmdZNW
        '
        Me.cmdZNW.BackColor = System.Drawing.Color.Red
        Me.cmdZNW.Location = New System.Drawing.Point(158, 68)
        Me.cmdZNW.Name = "cmdZNW"
        Me.cmdZNW.Size = New System.Drawing.Size(87, 25)
        Me.cmdZNW.TabIndex = 22
        Me.cmdZNW.Text = "ZNW"
        Me.cmdZNW.UseVisualStyleBackColor = False
        '
        'cmdSNW
        '
        Me.cmdSNW.BackColor = System.Drawing.Color.Red
        Me.cmdSNW.Location = New System.Drawing.Point(158, 37)
        Me.cmdSNW.Name = "cmdSNW"
        Me.cmdSNW.Size = New System.Drawing.Size(87, 25)
        Me.cmdSNW.TabIndex = 21
        Me.cmdSNW.Text = "SNW"
        Me.cmdSNW.UseVisualStyleBackColor = False
        '
        'grpKOKIControl
        '
        Me.grpKOKIControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.grpKOKIControl.Controls.Add(Me.Label7)
        Me.grpKOKIControl.Controls.Add(Me.Label6)
        Me.grpKOKIControl.Controls.Add(Me.Label5)
        Me.grpKOKIControl.Controls.Add(Me.Label4)
        Me.grpKOKIControl.Controls.Add(Me.Label3)
        Me.grpKOKIControl.Controls.Add(Me.cmdCNW)
        Me.grpKOKIControl.Controls.Add(Me.cmdSNR)
        Me.grpKOKIControl.Controls.Add(Me.cmdZNW)
        Me.grpKOKIControl.Controls.Add(Me.cmdZNR)
        Me.grpKOKIControl.Controls.Add(Me.cmdSNW)
        Me.grpKOKIControl.Controls.Add(Me.cmdCNR)
        Me.grpKOKIControl.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpKOKIControl.Location = New System.Drawing.Point(593, 125)
        Me.grpKOKIControl.Name = "grpKOKIControl"
        Me.grpKOKIControl.Size = New System.Drawing.Size(255, 132)
        Me.grpKOKIControl.TabIndex = 30
        Me.grpKOKIControl.TabStop = False
        Me.grpKOKIControl.Text = "子機制御"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(18, 105)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(52, 13)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "制御率"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 74)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "時間帯"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(18, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "季節帯"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(194, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(22, 13)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "書"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(99, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "読"
        '
        'cmdAGR
        '
        Me.cmdAGR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.cmdAGR.Location = New System.Drawing.Point(65, 70)
        Me.cmdAGR.Name = "cmdAGR"
        Me.cmdAGR.Size = New System.Drawing.Size(87, 25)
        Me.cmdAGR.TabIndex = 20
        Me.cmdAGR.Text = "AGR"
        Me.cmdAGR.UseVisualStyleBackColor = False
        '
        'cmdAGW
        '
        Me.cmdAGW.BackColor = System.Drawing.Color.Red
        Me.cmdAGW.Location = New System.Drawing.Point(158, 70)
        Me.cmdAGW.Name = "cmdAGW"
        Me.cmdAGW.Size = New System.Drawing.Size(87, 25)
        Me.cmdAGW.TabIndex = 25
        Me.cmdAGW.Text = "AGW"
        Me.cmdAGW.UseVisualStyleBackColor = False
        '
        'cmdMPW
        '
        Me.cmdMPW.BackColor = System.Drawing.Color.Red
        Me.cmdMPW.Location = New System.Drawing.Point(158, 39)
        Me.cmdMPW.Name = "cmdMPW"
        Me.cmdMPW.Size = New System.Drawing.Size(87, 25)
        Me.cmdMPW.TabIndex = 24
        Me.cmdMPW.Text = "MPW"
        Me.cmdMPW.UseVisualStyleBackColor = False
        '
        'grpOYAKIControl
        '
        Me.grpOYAKIControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.grpOYAKIControl.Controls.Add(Me.Label10)
        Me.grpOYAKIControl.Controls.Add(Me.Label8)
        Me.grpOYAKIControl.Controls.Add(Me.Label11)
        Me.grpOYAKIControl.Controls.Add(Me.Label9)
        Me.grpOYAKIControl.Controls.Add(Me.cmdMPW)
        Me.grpOYAKIControl.Controls.Add(Me.cmdAGR)
        Me.grpOYAKIControl.Controls.Add(Me.cmdMPR)
        Me.grpOYAKIControl.Controls.Add(Me.cmdAGW)
        Me.grpOYAKIControl.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpOYAKIControl.Location = New System.Drawing.Point(593, 260)
        Me.grpOYAKIControl.Name = "grpOYAKIControl"
        Me.grpOYAKIControl.Size = New System.Drawing.Size(255, 109)
        Me.grpOYAKIControl.TabIndex = 34
        Me.grpOYAKIControl.TabStop = False
        Me.grpOYAKIControl.Text = "親機制御"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 76)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 13)
        Me.Label10.TabIndex = 36
        Me.Label10.Text = "順序設定"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(194, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(22, 13)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "書"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 45)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(67, 13)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "警戒設定"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(99, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(22, 13)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "読"
        '
        'CmdRT
        '
        Me.CmdRT.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.CmdRT.ForeColor = System.Drawing.Color.White
        Me.CmdRT.Location = New System.Drawing.Point(510, 64)
        Me.CmdRT.Name = "CmdRT"
        Me.CmdRT.Size = New System.Drawing.Size(84, 25)
        Me.CmdRT.TabIndex = 14
        Me.CmdRT.Text = "RTコマンド"
        Me.CmdRT.UseVisualStyleBackColor = False
        '
        'btnGet1DayDataKOKI
        '
        Me.btnGet1DayDataKOKI.BackColor = System.Drawing.Color.Yellow
        Me.btnGet1DayDataKOKI.Location = New System.Drawing.Point(118, 64)
        Me.btnGet1DayDataKOKI.Name = "btnGet1DayDataKOKI"
        Me.btnGet1DayDataKOKI.Size = New System.Drawing.Size(87, 25)
        Me.btnGet1DayDataKOKI.TabIndex = 36
        Me.btnGet1DayDataKOKI.Text = "RMデータ取得"
        Me.btnGet1DayDataKOKI.UseVisualStyleBackColor = False
        '
        'btnGet1JIGENData
        '
        Me.btnGet1JIGENData.BackColor = System.Drawing.Color.Tomato
        Me.btnGet1JIGENData.Location = New System.Drawing.Point(118, 92)
        Me.btnGet1JIGENData.Name = "btnGet1JIGENData"
        Me.btnGet1JIGENData.Size = New System.Drawing.Size(87, 25)
        Me.btnGet1JIGENData.TabIndex = 41
        Me.btnGet1JIGENData.Text = "EMデータ取得"
        Me.btnGet1JIGENData.UseVisualStyleBackColor = False
        '
        'btnE101RS
        '
        Me.btnE101RS.BackColor = System.Drawing.Color.Gray
        Me.btnE101RS.ForeColor = System.Drawing.Color.Yellow
        Me.btnE101RS.Location = New System.Drawing.Point(425, 64)
        Me.btnE101RS.Name = "btnE101RS"
        Me.btnE101RS.Size = New System.Drawing.Size(83, 25)
        Me.btnE101RS.TabIndex = 43
        Me.btnE101RS.Text = "E101RS"
        Me.btnE101RS.UseVisualStyleBackColor = False
        '
        'btnGTDM
        '
        Me.btnGTDM.BackColor = System.Drawing.Color.Gray
        Me.btnGTDM.ForeColor = System.Drawing.Color.Yellow
        Me.btnGTDM.Location = New System.Drawing.Point(425, 92)
        Me.btnGTDM.Name = "btnGTDM"
        Me.btnGTDM.Size = New System.Drawing.Size(84, 27)
        Me.btnGTDM.TabIndex = 44
        Me.btnGTDM.Text = "GTDM"
        Me.btnGTDM.UseVisualStyleBackColor = False
        '
        'btnE101RM00
        '
        Me.btnE101RM00.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnE101RM00.ForeColor = System.Drawing.Color.Gray
        Me.btnE101RM00.Location = New System.Drawing.Point(510, 37)
        Me.btnE101RM00.Name = "btnE101RM00"
        Me.btnE101RM00.Size = New System.Drawing.Size(83, 25)
        Me.btnE101RM00.TabIndex = 49
        Me.btnE101RM00.Text = "E101RM00"
        Me.btnE101RM00.UseVisualStyleBackColor = False
        '
        'tmrAuto
        '
        '
        'pnlToolBar
        '
        Me.pnlToolBar.AutoSize = True
        Me.pnlToolBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlToolBar.Controls.Add(Me.btnDisConnect)
        Me.pnlToolBar.Controls.Add(Me.btnEnd)
        Me.pnlToolBar.Controls.Add(Me.txtBaudRate)
        Me.pnlToolBar.Controls.Add(Me.txtComm)
        Me.pnlToolBar.Controls.Add(Me.lblTitle4)
        Me.pnlToolBar.Controls.Add(Me.lblTitle3)
        Me.pnlToolBar.Controls.Add(Me.cmbTCPSelect)
        Me.pnlToolBar.Controls.Add(Me.txtPortNo)
        Me.pnlToolBar.Controls.Add(Me.txtIP)
        Me.pnlToolBar.Controls.Add(Me.lblTitle2)
        Me.pnlToolBar.Controls.Add(Me.lblTitle1)
        Me.pnlToolBar.Controls.Add(Me.txtYear)
        Me.pnlToolBar.Controls.Add(Me.lblTitle02)
        Me.pnlToolBar.Controls.Add(Me.btnConnect)
        Me.pnlToolBar.Controls.Add(Me.txtCHNO)
        Me.pnlToolBar.Controls.Add(Me.lblTitle01)
        Me.pnlToolBar.Controls.Add(Me.txtDate)
        Me.pnlToolBar.Controls.Add(Me.txtMonth)
        Me.pnlToolBar.Controls.Add(Me.lblTitle04)
        Me.pnlToolBar.Controls.Add(Me.lblTitle03)
        Me.pnlToolBar.Location = New System.Drawing.Point(1, 0)
        Me.pnlToolBar.Name = "pnlToolBar"
        Me.pnlToolBar.Size = New System.Drawing.Size(850, 32)
        Me.pnlToolBar.TabIndex = 51
        '
        'btnDisConnect
        '
        Me.btnDisConnect.BackColor = System.Drawing.Color.Red
        Me.btnDisConnect.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDisConnect.ForeColor = System.Drawing.Color.White
        Me.btnDisConnect.Location = New System.Drawing.Point(735, 4)
        Me.btnDisConnect.Name = "btnDisConnect"
        Me.btnDisConnect.Size = New System.Drawing.Size(55, 23)
        Me.btnDisConnect.TabIndex = 60
        Me.btnDisConnect.Text = "切断"
        Me.btnDisConnect.UseVisualStyleBackColor = False
        '
        'btnEnd
        '
        Me.btnEnd.BackColor = System.Drawing.Color.Maroon
        Me.btnEnd.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnEnd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnEnd.Location = New System.Drawing.Point(789, 3)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(58, 25)
        Me.btnEnd.TabIndex = 59
        Me.btnEnd.Text = "終了"
        Me.btnEnd.UseVisualStyleBackColor = False
        '
        'txtBaudRate
        '
        Me.txtBaudRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtBaudRate.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtBaudRate.Location = New System.Drawing.Point(628, 6)
        Me.txtBaudRate.Name = "txtBaudRate"
        Me.txtBaudRate.Size = New System.Drawing.Size(52, 20)
        Me.txtBaudRate.TabIndex = 58
        Me.txtBaudRate.Text = "38400"
        Me.txtBaudRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtComm
        '
        Me.txtComm.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtComm.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtComm.Location = New System.Drawing.Point(546, 7)
        Me.txtComm.Name = "txtComm"
        Me.txtComm.Size = New System.Drawing.Size(49, 20)
        Me.txtComm.TabIndex = 57
        Me.txtComm.Text = "COM1"
        '
        'lblTitle4
        '
        Me.lblTitle4.AutoSize = True
        Me.lblTitle4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle4.Location = New System.Drawing.Point(596, 11)
        Me.lblTitle4.Name = "lblTitle4"
        Me.lblTitle4.Size = New System.Drawing.Size(33, 12)
        Me.lblTitle4.TabIndex = 56
        Me.lblTitle4.Text = "Baud"
        '
        'lblTitle3
        '
        Me.lblTitle3.AutoSize = True
        Me.lblTitle3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle3.Location = New System.Drawing.Point(519, 11)
        Me.lblTitle3.Name = "lblTitle3"
        Me.lblTitle3.Size = New System.Drawing.Size(26, 12)
        Me.lblTitle3.TabIndex = 55
        Me.lblTitle3.Text = "COM"
        '
        'cmbTCPSelect
        '
        Me.cmbTCPSelect.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmbTCPSelect.FormattingEnabled = True
        Me.cmbTCPSelect.Location = New System.Drawing.Point(431, 5)
        Me.cmbTCPSelect.Name = "cmbTCPSelect"
        Me.cmbTCPSelect.Size = New System.Drawing.Size(82, 20)
        Me.cmbTCPSelect.TabIndex = 49
        '
        'txtPortNo
        '
        Me.txtPortNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtPortNo.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPortNo.Location = New System.Drawing.Point(381, 5)
        Me.txtPortNo.Name = "txtPortNo"
        Me.txtPortNo.Size = New System.Drawing.Size(49, 20)
        Me.txtPortNo.TabIndex = 48
        Me.txtPortNo.Text = "50000"
        Me.txtPortNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIP
        '
        Me.txtIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtIP.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtIP.Location = New System.Drawing.Point(226, 6)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(114, 20)
        Me.txtIP.TabIndex = 47
        Me.txtIP.Text = "192.168.1.200"
        '
        'lblTitle2
        '
        Me.lblTitle2.AutoSize = True
        Me.lblTitle2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle2.Location = New System.Drawing.Point(343, 10)
        Me.lblTitle2.Name = "lblTitle2"
        Me.lblTitle2.Size = New System.Drawing.Size(40, 12)
        Me.lblTitle2.TabIndex = 53
        Me.lblTitle2.Text = "Port#"
        '
        'lblTitle1
        '
        Me.lblTitle1.AutoSize = True
        Me.lblTitle1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle1.Location = New System.Drawing.Point(209, 10)
        Me.lblTitle1.Name = "lblTitle1"
        Me.lblTitle1.Size = New System.Drawing.Size(19, 12)
        Me.lblTitle1.TabIndex = 52
        Me.lblTitle1.Text = "IP"
        '
        'txtYear
        '
        Me.txtYear.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtYear.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYear.Location = New System.Drawing.Point(60, 6)
        Me.txtYear.Name = "txtYear"
        Me.txtYear.Size = New System.Drawing.Size(41, 20)
        Me.txtYear.TabIndex = 42
        Me.txtYear.Text = "2017"
        '
        'lblTitle02
        '
        Me.lblTitle02.AutoSize = True
        Me.lblTitle02.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle02.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle02.Location = New System.Drawing.Point(102, 10)
        Me.lblTitle02.Name = "lblTitle02"
        Me.lblTitle02.Size = New System.Drawing.Size(18, 12)
        Me.lblTitle02.TabIndex = 51
        Me.lblTitle02.Text = "年"
        '
        'btnConnect
        '
        Me.btnConnect.BackColor = System.Drawing.Color.Blue
        Me.btnConnect.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnConnect.ForeColor = System.Drawing.Color.White
        Me.btnConnect.Location = New System.Drawing.Point(681, 4)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(55, 23)
        Me.btnConnect.TabIndex = 54
        Me.btnConnect.Text = "接続"
        Me.btnConnect.UseVisualStyleBackColor = False
        '
        'txtCHNO
        '
        Me.txtCHNO.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtCHNO.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCHNO.Location = New System.Drawing.Point(25, 6)
        Me.txtCHNO.Name = "txtCHNO"
        Me.txtCHNO.Size = New System.Drawing.Size(27, 20)
        Me.txtCHNO.TabIndex = 41
        Me.txtCHNO.Text = "01"
        '
        'lblTitle01
        '
        Me.lblTitle01.AutoSize = True
        Me.lblTitle01.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle01.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle01.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle01.Location = New System.Drawing.Point(4, 10)
        Me.lblTitle01.Name = "lblTitle01"
        Me.lblTitle01.Size = New System.Drawing.Size(19, 12)
        Me.lblTitle01.TabIndex = 50
        Me.lblTitle01.Text = "CH"
        '
        'txtDate
        '
        Me.txtDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtDate.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtDate.Location = New System.Drawing.Point(164, 6)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(25, 20)
        Me.txtDate.TabIndex = 46
        Me.txtDate.Text = "99"
        Me.txtDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMonth
        '
        Me.txtMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtMonth.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMonth.Location = New System.Drawing.Point(119, 6)
        Me.txtMonth.Name = "txtMonth"
        Me.txtMonth.Size = New System.Drawing.Size(25, 20)
        Me.txtMonth.TabIndex = 44
        Me.txtMonth.Text = "99"
        Me.txtMonth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTitle04
        '
        Me.lblTitle04.AutoSize = True
        Me.lblTitle04.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle04.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle04.Location = New System.Drawing.Point(191, 10)
        Me.lblTitle04.Name = "lblTitle04"
        Me.lblTitle04.Size = New System.Drawing.Size(18, 12)
        Me.lblTitle04.TabIndex = 45
        Me.lblTitle04.Text = "日"
        '
        'lblTitle03
        '
        Me.lblTitle03.AutoSize = True
        Me.lblTitle03.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle03.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblTitle03.Location = New System.Drawing.Point(146, 10)
        Me.lblTitle03.Name = "lblTitle03"
        Me.lblTitle03.Size = New System.Drawing.Size(18, 12)
        Me.lblTitle03.TabIndex = 43
        Me.lblTitle03.Text = "月"
        '
        'pnlExtra
        '
        Me.pnlExtra.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlExtra.Controls.Add(Me.btnSIMULATION)
        Me.pnlExtra.Controls.Add(Me.BtnAutoGTDM)
        Me.pnlExtra.Controls.Add(Me.txtSendData1)
        Me.pnlExtra.Controls.Add(Me.btnSend1)
        Me.pnlExtra.Location = New System.Drawing.Point(3, 426)
        Me.pnlExtra.Name = "pnlExtra"
        Me.pnlExtra.Size = New System.Drawing.Size(586, 37)
        Me.pnlExtra.TabIndex = 52
        '
        'btnSIMULATION
        '
        Me.btnSIMULATION.BackColor = System.Drawing.Color.Navy
        Me.btnSIMULATION.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSIMULATION.ForeColor = System.Drawing.Color.White
        Me.btnSIMULATION.Location = New System.Drawing.Point(382, -1)
        Me.btnSIMULATION.Name = "btnSIMULATION"
        Me.btnSIMULATION.Size = New System.Drawing.Size(196, 32)
        Me.btnSIMULATION.TabIndex = 54
        Me.btnSIMULATION.Text = "VelmeLinシミュレーション"
        Me.btnSIMULATION.UseVisualStyleBackColor = False
        '
        'BtnAutoGTDM
        '
        Me.BtnAutoGTDM.BackColor = System.Drawing.Color.Red
        Me.BtnAutoGTDM.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnAutoGTDM.Location = New System.Drawing.Point(284, 0)
        Me.BtnAutoGTDM.Name = "BtnAutoGTDM"
        Me.BtnAutoGTDM.Size = New System.Drawing.Size(92, 32)
        Me.BtnAutoGTDM.TabIndex = 53
        Me.BtnAutoGTDM.Text = "Auto GTDM"
        Me.BtnAutoGTDM.UseVisualStyleBackColor = False
        '
        'txtSendData1
        '
        Me.txtSendData1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtSendData1.Location = New System.Drawing.Point(1, 6)
        Me.txtSendData1.Name = "txtSendData1"
        Me.txtSendData1.Size = New System.Drawing.Size(229, 19)
        Me.txtSendData1.TabIndex = 51
        '
        'btnSend1
        '
        Me.btnSend1.BackColor = System.Drawing.Color.Blue
        Me.btnSend1.ForeColor = System.Drawing.Color.Silver
        Me.btnSend1.Location = New System.Drawing.Point(229, 2)
        Me.btnSend1.Name = "btnSend1"
        Me.btnSend1.Size = New System.Drawing.Size(47, 27)
        Me.btnSend1.TabIndex = 52
        Me.btnSend1.Text = "送信1"
        Me.btnSend1.UseVisualStyleBackColor = False
        '
        'grpBEMSControlSpecial
        '
        Me.grpBEMSControlSpecial.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.grpBEMSControlSpecial.Controls.Add(Me.btnCB99)
        Me.grpBEMSControlSpecial.Controls.Add(Me.btnCB30)
        Me.grpBEMSControlSpecial.Controls.Add(Me.btnCB10)
        Me.grpBEMSControlSpecial.Controls.Add(Me.btnCB00)
        Me.grpBEMSControlSpecial.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpBEMSControlSpecial.Location = New System.Drawing.Point(593, 372)
        Me.grpBEMSControlSpecial.Name = "grpBEMSControlSpecial"
        Me.grpBEMSControlSpecial.Size = New System.Drawing.Size(254, 51)
        Me.grpBEMSControlSpecial.TabIndex = 54
        Me.grpBEMSControlSpecial.TabStop = False
        Me.grpBEMSControlSpecial.Text = "BEMS制御(Special)"
        '
        'btnCB99
        '
        Me.btnCB99.BackColor = System.Drawing.Color.Gray
        Me.btnCB99.ForeColor = System.Drawing.Color.Yellow
        Me.btnCB99.Location = New System.Drawing.Point(177, 19)
        Me.btnCB99.Name = "btnCB99"
        Me.btnCB99.Size = New System.Drawing.Size(54, 25)
        Me.btnCB99.TabIndex = 52
        Me.btnCB99.Text = "CB99"
        Me.btnCB99.UseVisualStyleBackColor = False
        '
        'btnCB30
        '
        Me.btnCB30.BackColor = System.Drawing.Color.Gray
        Me.btnCB30.ForeColor = System.Drawing.Color.Yellow
        Me.btnCB30.Location = New System.Drawing.Point(127, 19)
        Me.btnCB30.Name = "btnCB30"
        Me.btnCB30.Size = New System.Drawing.Size(50, 25)
        Me.btnCB30.TabIndex = 51
        Me.btnCB30.Text = "CB30"
        Me.btnCB30.UseVisualStyleBackColor = False
        '
        'btnCB10
        '
        Me.btnCB10.BackColor = System.Drawing.Color.Gray
        Me.btnCB10.ForeColor = System.Drawing.Color.Yellow
        Me.btnCB10.Location = New System.Drawing.Point(74, 19)
        Me.btnCB10.Name = "btnCB10"
        Me.btnCB10.Size = New System.Drawing.Size(54, 25)
        Me.btnCB10.TabIndex = 50
        Me.btnCB10.Text = "CB10"
        Me.btnCB10.UseVisualStyleBackColor = False
        '
        'btnCB00
        '
        Me.btnCB00.BackColor = System.Drawing.Color.Gray
        Me.btnCB00.ForeColor = System.Drawing.Color.Yellow
        Me.btnCB00.Location = New System.Drawing.Point(22, 19)
        Me.btnCB00.Name = "btnCB00"
        Me.btnCB00.Size = New System.Drawing.Size(54, 25)
        Me.btnCB00.TabIndex = 49
        Me.btnCB00.Text = "CB00"
        Me.btnCB00.UseVisualStyleBackColor = False
        '
        'tmrTCPListen
        '
        '
        'txtEventTCPListen
        '
        Me.txtEventTCPListen.Location = New System.Drawing.Point(0, 53)
        Me.txtEventTCPListen.Name = "txtEventTCPListen"
        Me.txtEventTCPListen.Size = New System.Drawing.Size(24, 19)
        Me.txtEventTCPListen.TabIndex = 55
        Me.txtEventTCPListen.Visible = False
        '
        'btnJGOY
        '
        Me.btnJGOY.BackColor = System.Drawing.Color.Gray
        Me.btnJGOY.ForeColor = System.Drawing.Color.Yellow
        Me.btnJGOY.Location = New System.Drawing.Point(425, 37)
        Me.btnJGOY.Name = "btnJGOY"
        Me.btnJGOY.Size = New System.Drawing.Size(83, 25)
        Me.btnJGOY.TabIndex = 56
        Me.btnJGOY.Text = "JGOY"
        Me.btnJGOY.UseVisualStyleBackColor = False
        '
        'btnBRT1R
        '
        Me.btnBRT1R.BackColor = System.Drawing.Color.Gray
        Me.btnBRT1R.ForeColor = System.Drawing.Color.Yellow
        Me.btnBRT1R.Location = New System.Drawing.Point(340, 37)
        Me.btnBRT1R.Name = "btnBRT1R"
        Me.btnBRT1R.Size = New System.Drawing.Size(84, 27)
        Me.btnBRT1R.TabIndex = 57
        Me.btnBRT1R.Text = "BRTE1R"
        Me.btnBRT1R.UseVisualStyleBackColor = False
        '
        'btnBRTE1W
        '
        Me.btnBRTE1W.BackColor = System.Drawing.Color.Gray
        Me.btnBRTE1W.ForeColor = System.Drawing.Color.Yellow
        Me.btnBRTE1W.Location = New System.Drawing.Point(340, 64)
        Me.btnBRTE1W.Name = "btnBRTE1W"
        Me.btnBRTE1W.Size = New System.Drawing.Size(84, 27)
        Me.btnBRTE1W.TabIndex = 58
        Me.btnBRTE1W.Text = "BRTE1W"
        Me.btnBRTE1W.UseVisualStyleBackColor = False
        '
        'btnE101ONR
        '
        Me.btnE101ONR.BackColor = System.Drawing.Color.Gray
        Me.btnE101ONR.ForeColor = System.Drawing.Color.Yellow
        Me.btnE101ONR.Location = New System.Drawing.Point(758, 37)
        Me.btnE101ONR.Name = "btnE101ONR"
        Me.btnE101ONR.Size = New System.Drawing.Size(89, 27)
        Me.btnE101ONR.TabIndex = 59
        Me.btnE101ONR.Text = "E101ONR"
        Me.btnE101ONR.UseVisualStyleBackColor = False
        '
        'btnE101ONW
        '
        Me.btnE101ONW.BackColor = System.Drawing.Color.Gray
        Me.btnE101ONW.ForeColor = System.Drawing.Color.Yellow
        Me.btnE101ONW.Location = New System.Drawing.Point(758, 64)
        Me.btnE101ONW.Name = "btnE101ONW"
        Me.btnE101ONW.Size = New System.Drawing.Size(89, 27)
        Me.btnE101ONW.TabIndex = 60
        Me.btnE101ONW.Text = "E101ONW"
        Me.btnE101ONW.UseVisualStyleBackColor = False
        '
        'btnDMDAlarmRireki
        '
        Me.btnDMDAlarmRireki.BackColor = System.Drawing.Color.Navy
        Me.btnDMDAlarmRireki.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDMDAlarmRireki.ForeColor = System.Drawing.Color.White
        Me.btnDMDAlarmRireki.Location = New System.Drawing.Point(599, 37)
        Me.btnDMDAlarmRireki.Name = "btnDMDAlarmRireki"
        Me.btnDMDAlarmRireki.Size = New System.Drawing.Size(154, 27)
        Me.btnDMDAlarmRireki.TabIndex = 61
        Me.btnDMDAlarmRireki.Text = "DMD警報履歴取得"
        Me.btnDMDAlarmRireki.UseVisualStyleBackColor = False
        '
        'btnDMDAlarmRirekiClr
        '
        Me.btnDMDAlarmRirekiClr.BackColor = System.Drawing.Color.Navy
        Me.btnDMDAlarmRirekiClr.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDMDAlarmRirekiClr.ForeColor = System.Drawing.Color.White
        Me.btnDMDAlarmRirekiClr.Location = New System.Drawing.Point(599, 64)
        Me.btnDMDAlarmRirekiClr.Name = "btnDMDAlarmRirekiClr"
        Me.btnDMDAlarmRirekiClr.Size = New System.Drawing.Size(154, 27)
        Me.btnDMDAlarmRirekiClr.TabIndex = 62
        Me.btnDMDAlarmRirekiClr.Text = "DMD警報履歴削除"
        Me.btnDMDAlarmRirekiClr.UseVisualStyleBackColor = False
        '
        'btnGet1MonthTemperature
        '
        Me.btnGet1MonthTemperature.BackColor = System.Drawing.Color.Yellow
        Me.btnGet1MonthTemperature.Location = New System.Drawing.Point(209, 64)
        Me.btnGet1MonthTemperature.Name = "btnGet1MonthTemperature"
        Me.btnGet1MonthTemperature.Size = New System.Drawing.Size(126, 25)
        Me.btnGet1MonthTemperature.TabIndex = 63
        Me.btnGet1MonthTemperature.Text = "温度データ取得(M)"
        Me.btnGet1MonthTemperature.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(852, 467)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnGet1MonthTemperature)
        Me.Controls.Add(Me.btnDMDAlarmRirekiClr)
        Me.Controls.Add(Me.btnDMDAlarmRireki)
        Me.Controls.Add(Me.btnE101ONW)
        Me.Controls.Add(Me.btnE101ONR)
        Me.Controls.Add(Me.btnBRTE1W)
        Me.Controls.Add(Me.btnBRT1R)
        Me.Controls.Add(Me.btnJGOY)
        Me.Controls.Add(Me.txtEventTCPListen)
        Me.Controls.Add(Me.grpBEMSControlSpecial)
        Me.Controls.Add(Me.pnlExtra)
        Me.Controls.Add(Me.pnlToolBar)
        Me.Controls.Add(Me.btnE101RM00)
        Me.Controls.Add(Me.btnGTDM)
        Me.Controls.Add(Me.btnE101RS)
        Me.Controls.Add(Me.btnGet1JIGENData)
        Me.Controls.Add(Me.btnGet1DayDataKOKI)
        Me.Controls.Add(Me.CmdRT)
        Me.Controls.Add(Me.grpOYAKIControl)
        Me.Controls.Add(Me.grpKOKIControl)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.btnGet1DayTemperature)
        Me.Controls.Add(Me.cmdDMM)
        Me.Controls.Add(Me.cmdHMR)
        Me.Controls.Add(Me.cmdDMD)
        Me.Controls.Add(Me.btnGet1DayData)
        Me.Controls.Add(Me.txtEventTCP)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "親機通信"
        Me.grpKOKIControl.ResumeLayout(False)
        Me.grpKOKIControl.PerformLayout()
        Me.grpOYAKIControl.ResumeLayout(False)
        Me.grpOYAKIControl.PerformLayout()
        Me.pnlToolBar.ResumeLayout(False)
        Me.pnlToolBar.PerformLayout()
        Me.pnlExtra.ResumeLayout(False)
        Me.pnlExtra.PerformLayout()
        Me.grpBEMSControlSpecial.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents btnGet1DayData As System.Windows.Forms.Button
    Friend WithEvents tmrDisp As System.Windows.Forms.Timer
    Friend WithEvents cmdDMD As System.Windows.Forms.Button
    Friend WithEvents cmdHMR As System.Windows.Forms.Button
    Friend WithEvents cmdDMM As System.Windows.Forms.Button
    Friend WithEvents txtEventTCP As System.Windows.Forms.TextBox
    Friend WithEvents tmrTCP As System.Windows.Forms.Timer
    Friend WithEvents btnGet1DayTemperature As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents cmdMPR As System.Windows.Forms.Button
    Friend WithEvents cmdSNR As System.Windows.Forms.Button
    Friend WithEvents cmdZNR As System.Windows.Forms.Button
    Friend WithEvents cmdCNR As System.Windows.Forms.Button
    Friend WithEvents cmdCNW As System.Windows.Forms.Button
    Friend WithEvents cmdZNW As System.Windows.Forms.Button
    Friend WithEvents cmdSNW As System.Windows.Forms.Button
    Friend WithEvents grpKOKIControl As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdAGR As System.Windows.Forms.Button
    Friend WithEvents cmdAGW As System.Windows.Forms.Button
    Friend WithEvents cmdMPW As System.Windows.Forms.Button
    Friend WithEvents grpOYAKIControl As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CmdRT As System.Windows.Forms.Button
    Friend WithEvents btnGet1DayDataKOKI As System.Windows.Forms.Button
    Friend WithEvents btnGet1JIGENData As System.Windows.Forms.Button
    Friend WithEvents btnE101RS As System.Windows.Forms.Button
    Friend WithEvents btnGTDM As System.Windows.Forms.Button
    Friend WithEvents btnE101RM00 As System.Windows.Forms.Button
    Friend WithEvents tmrAuto As System.Windows.Forms.Timer
    Friend WithEvents pnlToolBar As System.Windows.Forms.Panel
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents txtBaudRate As System.Windows.Forms.TextBox
    Friend WithEvents txtComm As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle4 As System.Windows.Forms.Label
    Friend WithEvents lblTitle3 As System.Windows.Forms.Label
    Friend WithEvents cmbTCPSelect As System.Windows.Forms.ComboBox
    Friend WithEvents txtPortNo As System.Windows.Forms.TextBox
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle2 As System.Windows.Forms.Label
    Friend WithEvents lblTitle1 As System.Windows.Forms.Label
    Friend WithEvents txtYear As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle02 As System.Windows.Forms.Label
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents txtCHNO As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle01 As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtMonth As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle04 As System.Windows.Forms.Label
    Friend WithEvents lblTitle03 As System.Windows.Forms.Label
    Friend WithEvents pnlExtra As System.Windows.Forms.Panel
    Friend WithEvents BtnAutoGTDM As System.Windows.Forms.Button
    Friend WithEvents txtSendData1 As System.Windows.Forms.TextBox
    Friend WithEvents btnSend1 As System.Windows.Forms.Button
    Friend WithEvents grpBEMSControlSpecial As System.Windows.Forms.GroupBox
    Friend WithEvents btnCB99 As System.Windows.Forms.Button
    Friend WithEvents btnCB30 As System.Windows.Forms.Button
    Friend WithEvents btnCB10 As System.Windows.Forms.Button
    Friend WithEvents btnCB00 As System.Windows.Forms.Button
    Friend WithEvents btnDisConnect As System.Windows.Forms.Button
    Friend WithEvents btnSIMULATION As System.Windows.Forms.Button
    Friend WithEvents tmrTCPListen As System.Windows.Forms.Timer
    Friend WithEvents txtEventTCPListen As System.Windows.Forms.TextBox
    Friend WithEvents btnJGOY As System.Windows.Forms.Button
    Friend WithEvents btnBRT1R As System.Windows.Forms.Button
    Friend WithEvents btnBRTE1W As System.Windows.Forms.Button
    Friend WithEvents btnE101ONR As System.Windows.Forms.Button
    Friend WithEvents btnE101ONW As System.Windows.Forms.Button
    Friend WithEvents btnDMDAlarmRireki As System.Windows.Forms.Button
    Friend WithEvents btnDMDAlarmRirekiClr As System.Windows.Forms.Button
    Friend WithEvents btnGet1MonthTemperature As System.Windows.Forms.Button

End Class
