' Shared helper routines: reading and writing INI settings through the Win32 profile API,
' validating text, converting between seconds and clock strings, inspecting and formatting drives,
' copying files, launching external processes, and building random names and Japanese-era dates.
' Most routines use the same On Error pattern: a failure records the routine's name in
' G_MyFunction, is logged through KSPWrite_Logging, and resumes at Exit_Header, so callers get
' whatever value was assigned before the failure instead of an exception. Drive-space reporting
' runs from DoGetMediaZanryou to DoGetDriveInfo, which calls the four DoGetDriveInfo* getters, and
' then through DoConvByteToTime to DoGetTimeFormatForSec. Copying a file to media can first format
' the drive through DoFormatMedia, which runs the format command via DoProcessSet and waits for it
' to finish.
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Diagnostics
Imports System.Globalization

Module ModSub

    ''' <summary>
    ''' Each error handler overwrites G_MyFunction and G_MyClass just before logging, so they hold
    ''' the routine that failed most recently; in this module G_MyClass is always set to "".
    ''' </summary>
    Public G_MyFunction As String
    Public G_MyClass As String

    ''' <summary>
    ''' One Random instance is shared by every call of DoMakeRandomFileName, so calls made close
    ''' together continue one sequence instead of each starting from a fresh time-based seed.
    ''' </summary>
    Dim MyRand As New Random()

    Public Const GC_SYSTEMINI As String = "system.ini"
    ''' <summary>
    ''' Multiplier applied to a drive's free bytes in DoGetMediaZanryou before they become seconds
    ''' and a percentage; while it is 0, both results are zero.
    ''' </summary>
    Public G_DriveExtVal As Double

    Public G_MessageTitle As String
    Public G_MessageText As String
    Public G_MessageCmd As Long
    Public G_MediaFlag As T_MediaFlag

    '------------------------------------------------------
    '　INI操作
    '------------------------------------------------------
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function GetPrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> _
        ByVal lpApplicationName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As StringBuilder, _
        ByVal nSize As UInt32, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function GetPrivateProfileInt(<MarshalAs(UnmanagedType.LPTStr)> _
        ByVal lpApplicationName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
        ByVal nDefault As Integer, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function

    ''' <summary>
    ''' The profile API creates the file, section or key as needed; here it serves both for explicit
    ''' writes and for storing a default back when a read finds nothing.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function WritePrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> _
        ByVal lpApplicationName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, _
        <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer
    End Function


    '------------------------------------------------------
    '　プロファイル（Excel.ini）入力
    '------------------------------------------------------
    Public Function DoGetIniString(ByVal iSec As String, ByVal iKey As String, ByVal iDef As String, ByVal iniFllPath As String) As String
        Dim sRet As Integer
        Dim str As System.Text.StringBuilder
        str = New System.Text.StringBuilder(256)
        ' Reads with an empty default into a 256-character buffer, so longer values come back cut
        ' to fit, and an absent key and a key with an empty value both yield "".
        sRet = GetPrivateProfileString(iSec, iKey, "", str, CUInt(str.Capacity), iniFllPath)
        Dim retStr As String = str.ToString()
        ' A missing or empty value is written back as iDef, so afterwards the file holds the
        ' default; e.g. reading key Port with iDef "8080" from a file lacking it adds Port=8080
        ' and returns "8080".
        If (retStr = "") Then
            sRet = WritePrivateProfileString(iSec, iKey, iDef, iniFllPath)
            retStr = iDef
        End If
        ' Trim strips surrounding spaces from the stored value and the default alike.
        DoGetIniString = Trim(retStr)

    End Function
    '数値(long)
    Public Function DoGetIniStringLng(ByVal iSec As String, ByVal iKey As String, ByVal iDef As Long, ByVal iniFllPath As String) As Long

        ' iDef becomes text for the lookup and the returned text is converted back to Long by
        ' Visual Basic's implicit conversion, so a stored value that is not numeric raises a
        ' conversion error that this function does not handle.
        DoGetIniStringLng = DoGetIniString(iSec, iKey, iDef, iniFllPath)

    End Function

    '------------------------------------------------------
    '　プロファイル（Excel.ini）出力
    '------------------------------------------------------
    Public Sub DoSetIniString(ByVal iSec As String, ByVal iKey As String, ByVal iStr As String, ByVal iniFllPath As String)
        Dim sRet As Integer
        ' Passing Nothing as iStr makes the profile API delete the key instead of writing it.
        sRet = WritePrivateProfileString(iSec, iKey, iStr, iniFllPath)
    End Sub

    '数値(long)
    Public Sub DoSetIniStringLng(ByVal iSec As String, ByVal iKey As String, ByVal iStr As Long, ByVal iniFllPath As String)
        Dim sRet As Integer
        ' Stored as decimal text, the form DoGetIniStringLng converts back to a number.
        sRet = WritePrivateProfileString(iSec, iKey, CStr(iStr), iniFllPath)
    End Sub

    '----------------------------------------------------------------
    '   文字チェック関数
    '   【復帰値】 　０：NORMAL　-1:ERROR
    '----------------------------------------------------------------
    Public Function DoTextCheck(ByVal sText As String) As Long
        On Error GoTo Err_Header
        ' The return value is set to 0 before matching, so if the match throws, for example on
        ' Nothing, the handler resumes and the function returns 0.
        DoTextCheck = 0

        '入力が英数字のみであることをチェックする正規表現
        Dim r As Regex = New Regex("^[a-zA-Z0-9]+$")
        ' The pattern requires one or more ASCII letters or digits and nothing else: "Ab12" gives
        ' 0, while "", "a b" and "é" give -1.
        If Not r.IsMatch(sText) Then
            DoTextCheck = -1
        Else
            DoTextCheck = 0
        End If

Exit_Header:
        Exit Function
Err_Header:
        ' Error handler: records the routine name, logs at the current level, then Resume
        ' Exit_Header clears the error and leaves with whatever return value was already assigned.
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   数値チェック関数
    '   【復帰値】 　０：NORMAL　-1:ERROR
    '----------------------------------------------------------------
    Public Function DoNumCheck(ByVal sText As String) As Long
        On Error GoTo Err_Header
        DoNumCheck = 0

        '入力が数値であることをチェック（マイナスも含む）
        Dim r As Regex = New Regex("^[-]?[0-9]+(\.[0-9]+)?$")
        ' Accepts an optional leading minus, digits, and an optional fraction with at least one
        ' digit: "-12.5" and "7" give 0; "+3", "1.", ".5" and "1e3" give -1.
        If Not r.IsMatch(sText) Then
            DoNumCheck = -1
        Else
            DoNumCheck = 0
        End If

Exit_Header:
        Exit Function
Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Function

    '----------------------------------------------------------------
    '   時間フォーマット取得
    '       ０：ファイル名称用
    '       １：時
    '       ２：分
    '       ３：秒
    '   【復帰値】 　時間
    '----------------------------------------------------------------
    Public Function DoGetTimeFormatForSec(ByVal iResType As Long, ByVal iSec As Long) As String
        On Error GoTo Err_Header

        Dim iHour As Long
        Dim iMin As Long
        Dim iSec2 As Long
        Dim iSecW As Long
        Dim strH As String
        Dim strM As String
        Dim strS As String

        iSecW = iSec
        iHour = 0
        iMin = 0
        ' Seconds, minutes and hours are peeled off in turn; subtracting the remainder before each
        ' division by 60 keeps the quotient whole, so the Double from / converts to Long exactly.
        iSec2 = iSecW Mod 60
        iSecW = iSecW - iSec2
        iSecW = iSecW / 60
        iMin = iSecW Mod 60
        iSecW = iSecW - iMin
        ' Hours are not wrapped at 24: 3725 gives 5 seconds, then 62 minutes whose remainder is 2,
        ' then 1 hour; 90000 gives 25 hours.
        iHour = iSecW / 60

        ' Types 1, 2 and 3 return a single two-digit field; 0 and any other value return
        ' "hh:mm:ss", e.g. 3725 gives "01:02:05".
        Select Case iResType
            Case 1
                strH = Format(iHour, "00")
                Return strH
            Case 2
                strM = Format(iMin, "00")
                Return strM
            Case 3
                strS = Format(iSec2, "00")
                Return strS
            Case Else
                Return Format(iHour, "00") & ":" & Format(iMin, "00") & ":" & Format(iSec2, "00")
        End Select

' Every case returns directly, so this point is reached only from the error handler, and the
' function then returns Nothing.
Exit_Header:
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   時間フォーマット取得(ミリ秒)
    '       ０：ファイル名称用
    '       １：時
    '       ２：分
    '       ３：秒
    '   【復帰値】 　時間
    '----------------------------------------------------------------
    Public Function DoGetTimeFormatForMSec(ByVal iResType As Long, ByVal imSec As Long) As String
        On Error GoTo Err_Header

        Dim iSec As Long

        ' / yields a Double, and assigning it to Long rounds to the nearest whole number with ties
        ' going to even, so 1499 ms gives 1 s, 1500 gives 2 s and 2500 also gives 2 s.
        iSec = imSec / 1000
        DoGetTimeFormatForMSec = DoGetTimeFormatForSec(iResType, iSec)

Exit_Header:
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   時間→秒
    '   【復帰値】 　秒
    '----------------------------------------------------------------
    Public Function DoGetTimeToSec(ByVal iHur As Long, ByVal iMin As Long, ByVal iSec As Long) As Long
        On Error GoTo Err_Header

        Dim lRet As Long
        lRet = 0

        ' Example: 1 h, 2 min, 5 s gives 3600 + 120 + 5 = 3725; inputs are not range-checked, so 0
        ' h 90 min gives 5400.
        lRet = lRet + (iHur * 60) * 60
        lRet = lRet + (iMin * 60)
        lRet = lRet + iSec
        DoGetTimeToSec = lRet

Exit_Header:
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   秒→ラベル
    '   【復帰値】 　labal
    '----------------------------------------------------------------
    Public Function DoGetSecToLabel(ByVal iSec1 As Long, ByVal iSec2 As Long) As String
        On Error GoTo Err_Header

        Dim st1$, st1_2$, st2$, st2_2$, sRet$

        ' Only the minute and second fields are taken, so whole hours are dropped: 3725 s shows as
        ' "2:05".
        st1 = DoGetTimeFormatForSec(2, iSec1)
        st1_2 = DoGetTimeFormatForSec(3, iSec1)
        st2 = DoGetTimeFormatForSec(2, iSec2)
        st2_2 = DoGetTimeFormatForSec(3, iSec2)

        ' Val and the "0" format strip the minute's leading zero while seconds keep two digits,
        ' e.g. 65 and 200 give "1:05/3:20".
        sRet = Format(Val(st1), "0") & ":" & st1_2 & "/" & Format(Val(st2), "0") & ":" & st2_2
        DoGetSecToLabel = sRet

Exit_Header:
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   時間→秒(ミリ秒)
    '   【復帰値】 　秒
    '----------------------------------------------------------------
    Public Function DoGetTimeToMSec(ByVal iHur As Long, ByVal iMin As Long, ByVal iSec As Long) As Long
        On Error GoTo Err_Header

        Dim lRet As Long
        lRet = DoGetTimeToSec(iHur, iMin, iSec)

        ' Example: 3725 s gives 3,725,000.
        DoGetTimeToMSec = lRet * 1000


Exit_Header:
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   日付け-時間コントロールパネル呼び出し
    '----------------------------------------------------------------
    Public Sub DoCallTimePrg()
        On Error GoTo Err_Header

        Dim lRet As Long
        ' The control-panel file is looked up in the Windows system folder rather than at a fixed
        ' drive path.
        Dim seg As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Dim sPrgPass As String = seg & "\Timedate.cpl"

        ' Starts the .cpl file and returns at once without waiting for the dialog to close.
        Process.Start(sPrgPass)

Exit_Header:
        Exit Sub

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Sub

    '----------------------------------------------------------------
    '   メディアコピー
    '   【備】全体コピー
    '---------------------------------------------------------------- 
    Public Sub DoCopyMedia(ByVal sDrive As String, ByVal dDrive As String)
        On Error GoTo Err_Header

Exit_Header:
        Exit Sub

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Sub

    '----------------------------------------------------------------
    '   ファイルコピー1
    '   【備】ファイル→ファイル
    '         元ファイルがない場合、ERRはおこらない
    '---------------------------------------------------------------- 
    Public Sub DoCopyWavFile(ByVal sFile As String, ByVal dFile As String)
        On Error GoTo Err_Header


        ' CopyFile without an overwrite argument fails when dFile already exists or sFile is
        ' missing; either failure is logged by the handler and the caller sees no exception.
        My.Computer.FileSystem.CopyFile(sFile, dFile)


Exit_Header:
        Exit Sub

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Sub

    '----------------------------------------------------------------
    '   ファイルコピー2
    '   【備】ファイル→メディア
    '         元ファイルがない場合、ERRはおこらない
    '---------------------------------------------------------------- 
    Public Sub DoCopyWavFile(ByVal sFile As String, ByVal dDrive As String, ByVal lFlag As Long)
        On Error GoTo Err_Header

        '強制上書きFLG（初期化の有無）
        If (lFlag = 0) Then
            ' lFlag 0 formats the whole target drive first and blocks until the format command
            ' exits; any other value copies onto the media as it stands.
            DoFormatMedia(dDrive)
        End If

        'ファイルコピー
        Dim fNam As String
        Dim dFile As String
        fNam = System.IO.Path.GetFileName(sFile)
        ' Plain concatenation, so dDrive must end with a separator: "E:\" and "C:\rec\a.wav" give
        ' "E:\a.wav", while "E:" would give "E:a.wav".
        dFile = dDrive & fNam

        ' As in the two-argument overload, an existing file with the same name makes the copy
        ' fail, and the failure is only logged.
        My.Computer.FileSystem.CopyFile(sFile, dFile)


Exit_Header:
        Exit Sub

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Sub

    '----------------------------------------------------------------
    '   メディア残量
    '   【復帰値】 　０．メディア残量(hh:mm:ss)
    '                １．メディア残量(%)
    '---------------------------------------------------------------- 
    Public Sub DoGetMediaZanryou(ByVal sDrv As String, ByRef ret1 As String, ByRef ret2 As String)
        On Error GoTo Err_Header

        Dim objDrv As T_DriveInfo
        Dim youryo As Long
        Dim zanryo As Long
        Dim youritsu As Long

        ' Both results start at zero, so a missing drive, or a failure before they are set, still
        ' reports "00:00:00" and "0%".
        youryo = 0
        youritsu = 0

        ' Directory.Exists on a drive root such as "E:\" is false when no media is present, which
        ' skips the lookup.
        If System.IO.Directory.Exists(sDrv) = True Then
            objDrv = DoGetDriveInfo(sDrv)

            ' Free bytes are scaled by G_DriveExtVal before conversion, so the factor changes both
            ' the time and the percentage.
            zanryo = objDrv.ZanRyo * G_DriveExtVal
            youryo = DoConvByteToTime(zanryo)

            youritsu = 0
            If objDrv.Youryo <> 0 Then
                ' Scaled free space over unscaled total size; e.g. 64,000,000 free of 128,000,000
                ' with a factor of 1 gives 2000 s and 50.
                youritsu = zanryo / objDrv.Youryo * 100
            End If

        End If

Exit_Header:
        ' The outputs are written after Exit_Header so the handler's Resume also fills them; 2000
        ' s becomes "00:33:20" and 50 becomes "50%".
        ret1 = DoGetTimeFormatForSec(0, youryo)
        ret2 = Format(youritsu, "0") & "%"

        Exit Sub

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Sub

    '----------------------------------------------------------------
    '   指定ドライブの情報取得
    '   【復帰値】 ドライブ情報（Parms.vb GetDriveInfo T_DriveInfo）
    '---------------------------------------------------------------- 
    Public Function DoGetDriveInfo(ByVal sDrive As String) As T_DriveInfo
        On Error GoTo Err_Header
        Dim objDrv As T_DriveInfo
        Dim reader As System.IO.DriveInfo
        ' Blank values are set and assigned as the return value first, so if GetDriveInfo fails
        ' the caller still receives empty strings and zero sizes.
        With objDrv
            .Name = ""
            .Format = ""
            .DriveType = ""
            .Youryo = 0
            .ZanRyo = 0
        End With

        DoGetDriveInfo = objDrv

        ' An invalid drive name throws here and jumps to the handler, leaving the blank values in
        ' place.
        reader = My.Computer.FileSystem.GetDriveInfo(sDrive)

        ' Each getter has its own handler, so a drive that exists but is not ready still yields
        ' its name and type, while its format becomes "" and both sizes 0.
        With objDrv
            .Name = reader.Name
            .DriveType = DoGetDriveInfoType(reader)
            .Format = DoGetDriveInfoFormat(reader)
            .Youryo = DoGetDriveInfoYouryo(reader)
            .ZanRyo = DoGetDriveInfoZanryo(reader)
        End With

Exit_Header:
        ' Assigning again here returns the fields filled so far on both the normal and the error
        ' path.
        DoGetDriveInfo = objDrv
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)

        Resume Exit_Header
        Exit Function


    End Function

    '----------------------------------------------------------------
    '   憂慮時間計算
    '   【復帰値】 秒
    '---------------------------------------------------------------- 
    Public Function DoConvByteToTime(ByVal lVal As Long) As Long
        On Error GoTo Err_Header
        Dim lRet As Long
        lRet = 0
        ' Bytes are divided by 32000 and rounded to the nearest whole second: 64,000,000 gives
        ' 2000, and 48,000 gives 1.5, which rounds to 2.
        lRet = lVal / 32000

Exit_Header:
        DoConvByteToTime = lRet
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   指定ドライブのタイプ取得
    '   【復帰値】 ドライブのタイプ
    '---------------------------------------------------------------- 
    Public Function DoGetDriveInfoType(ByVal sDrive As System.IO.DriveInfo) As String
        On Error GoTo Err_Header
        Dim sRet As String
        sRet = ""

        ' The DriveType enum name, such as "Fixed", "Removable" or "CDRom".
        sRet = sDrive.DriveType.ToString()

Exit_Header:
        DoGetDriveInfoType = sRet
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
    End Function

    '----------------------------------------------------------------
    '   指定ドライブのフォーマット形式取得
    '   【復帰値】 ドライブのフォーマット形式
    '---------------------------------------------------------------- 
    Public Function DoGetDriveInfoFormat(ByVal sDrive As System.IO.DriveInfo) As String
        On Error GoTo Err_Header
        Dim sRet As String
        sRet = ""

        ' File-system name such as "NTFS" or "FAT32"; reading it on a drive that is not ready
        ' throws, and the handler returns "".
        sRet = sDrive.DriveFormat

Exit_Header:
        DoGetDriveInfoFormat = sRet
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)

        Resume Exit_Header
        Exit Function
    End Function

    '----------------------------------------------------------------
    '   指定ドライブの容量取得
    '   【復帰値】 ドライブの全容量
    '---------------------------------------------------------------- 
    Public Function DoGetDriveInfoYouryo(ByVal sDrive As System.IO.DriveInfo) As Long
        On Error GoTo Err_Header
        Dim lRet As Long
        lRet = 0

        ' Total size of the volume in bytes; it throws if the drive is not ready, which leaves 0.
        lRet = sDrive.TotalSize

Exit_Header:
        DoGetDriveInfoYouryo = lRet
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
        Exit Function
    End Function

    '----------------------------------------------------------------
    '   指定ドライブの残量取得
    '   【復帰値】 空き容量
    '---------------------------------------------------------------- 
    Public Function DoGetDriveInfoZanryo(ByVal sDrive As System.IO.DriveInfo) As Long
        On Error GoTo Err_Header
        Dim lRet As Long
        lRet = 0

        ' TotalFreeSpace counts all free bytes on the volume and ignores per-user quotas.
        lRet = sDrive.TotalFreeSpace

Exit_Header:
        DoGetDriveInfoZanryo = lRet
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header
        Exit Function
    End Function

    '----------------------------------------------------------------
    '   メディア初期化
    '   【備】DOSコマンドformatで実行する
    '----------------------------------------------------------------
    Public Sub DoFormatMedia(ByVal sDrive As String)
        On Error GoTo Err_Header

        Dim iMyFile As String
        Dim lRet As String
        iMyFile = "format"
        ' Runs the format command hidden, with the drive as its only argument, and waits for it to
        ' exit; the exit code it returns is not examined.
        lRet = DoProcessSet(iMyFile, True, sDrive)

Exit_Header:
        Exit Sub

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Sub

    '----------------------------------------------------------------
    '　残量チェック
    '   【備】2つのメディアの差異が一定以内で１
    '         　　　　　　1MB以内
    '否なら０
    '----------------------------------------------------------------
    Public Function DoCheckZanryo12(ByVal iDrive1 As String, ByVal iDrive2 As String) As Long
        ' There is no handler here, but DoGetDriveInfo has one, so an unreadable drive counts as 0
        ' free bytes, and two unreadable drives compare as equal and give 1.
        Dim lRet As Long
        lRet = 0
        Dim objDrv1 As T_DriveInfo
        Dim objDrv2 As T_DriveInfo
        Dim lSab As Long
        Const gc_Sabun As Long = 1000000
        objDrv1 = DoGetDriveInfo(iDrive1)
        objDrv2 = DoGetDriveInfo(iDrive2)

        lSab = objDrv1.ZanRyo - objDrv2.ZanRyo
        ' An absolute difference up to 1,000,000 bytes inclusive gives 1: 5,000,000 against
        ' 4,200,000 differs by 800,000 and gives 1; 5,000,000 against 3,900,000 differs by
        ' 1,100,000 and gives 0.
        If (Math.Abs(lSab) > gc_Sabun) Then
            lRet = 0
        Else
            lRet = 1
        End If

Exit_Header:
        DoCheckZanryo12 = lRet
        Exit Function

    End Function

    '----------------------------------------------------------------
    '   外部プログラム呼び出し
    '   ExePath：フルパス
    '   HideFlag：True 隠し／False 通常
    '   戻り：戻り値(.exeの場合Exit側で)
    '         起動できない場合は99
    '----------------------------------------------------------------
    Public Function DoProcessSet(ByVal ExePath As String, ByVal HideFlag As Boolean, Optional ByVal arg1 As String = "") As String
        On Error GoTo Err_Header

        Dim p As New Process
        Dim sRet As String
        sRet = ""

        ' ExePath may be a bare command name such as "format", which the system resolves through
        ' its search path.
        p.StartInfo.FileName = ExePath
        p.StartInfo.Arguments = arg1

        If HideFlag Then
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        End If
        p.Start()

        ' WaitForExit has no time limit, so a child that waits for input it never gets stalls the
        ' caller.
        p.WaitForExit()
        ' The exit code is returned as text, e.g. "0"; if the process cannot be started, the
        ' handler leaves sRet as "".
        sRet = Format(p.ExitCode)

        p.Close()
        p.Dispose()

Exit_Header:
        DoProcessSet = sRet
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Function


    '----------------------------------------------------------------
    '   外部プログラム呼び出し2
    '   ExePath：フルパス
    '   HideFlag：True 隠し／False 通常
    '   rFile：ファイルパス上書き
    '   戻り：戻り値(.exeの場合Exit側で)
    '         起動できない場合は99
    '----------------------------------------------------------------
    Public Function DoProcessSet2(ByVal ExePath As String, ByVal HideFlag As Boolean, Optional ByVal arg1 As String = "", Optional ByVal rFile As String = "") As String
        On Error GoTo Err_Header

        Dim p As New Process
        Dim sRet As String
        Dim gOutput As String = ""
        Dim fData As String = ""
        sRet = ""

        p.StartInfo.FileName = ExePath
        p.StartInfo.Arguments = arg1

        If HideFlag Then
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        End If
        ' Redirecting streams requires UseShellExecute False, so ExePath must be an executable
        ' rather than a document opened by file association.
        p.StartInfo.UseShellExecute = False

        ' 入力ファイルがあればリダイレクト
        If Not rFile = "" And File.Exists(rFile) Then
            ' Input is piped only when rFile names an existing file; the child's output then goes
            ' line by line to OutputHandler. The redirection settings must be made before Start.
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.RedirectStandardInput = True
            p.StartInfo.RedirectStandardOutput = True
            AddHandler p.OutputDataReceived, AddressOf OutputHandler
            ' ここでcp932で読み込むと動作した
            fData = File.ReadAllText(rFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
        End If

        p.Start()

        If Not rFile = "" And File.Exists(rFile) Then
            ' Asynchronous output reading begins before any input is written, so the child cannot
            ' block on a full output pipe while this thread is still writing.
            p.BeginOutputReadLine()

            ' データの書き込み
            Using sw As StreamWriter = p.StandardInput
                ' The whole file is written as one string; leaving the Using block closes standard
                ' input, which tells the child there is no more input so it can finish.
                sw.Write(fData)
            End Using
            gOutput = gOutput.Replace(vbCr & vbCrLf, vbLf)
            Debug.Write(gOutput)
        End If

        ' This wait comes only after standard input has been closed; the exit code is then
        ' returned as text, as in DoProcessSet.
        p.WaitForExit()
        sRet = Format(p.ExitCode)

        p.Close()
        p.Dispose()

Exit_Header:
        DoProcessSet2 = sRet
        Exit Function

Err_Header:
        ' Failures are logged, and the function returns "".
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Function

    ' 出力ハンドラ
    Private Sub OutputHandler(ByVal o As Object, ByVal args As DataReceivedEventArgs)
        ' Runs on a worker thread once per output line; args.Data is Nothing when the stream ends.
        ' Debug.Print writes only when the DEBUG constant is defined.
        Debug.Print(args.Data)
    End Sub

    '----------------------------------------------------------------
    '   ランダムファイル名取得
    '----------------------------------------------------------------
    Public Function DoMakeRandomFileName() As String
        On Error GoTo Err_Header

        Dim txt As String
        Dim i As Long
        Dim sRet As String
        Dim tmp As Long
        txt = "1234567890ABCDEFGHIJKLMNOPQRSTUVWXYZ_"
        sRet = ""

        ' 32 characters are appended, so every name is exactly 32 characters long with no
        ' extension.
        For i = 1 To 32
            ' Next(37) gives 0 to 36, and adding 1 shifts this to 1 to 37, matching Mid's 1-based
            ' positions over the 37-character alphabet.
            tmp = (MyRand.Next(37) + 1)

            sRet = sRet & Mid(txt, tmp, 1)
        Next i

        DoMakeRandomFileName = sRet

Exit_Header:
        Exit Function

Err_Header:
        G_MyFunction = System.Reflection.MethodInfo.GetCurrentMethod.Name
        G_MyClass = ""
        KSPWrite_Logging(G_MyLOGLevelNow, GT_wLog.ErrLog, "Error:" & G_MyClass & "_" & G_MyFunction & ":" & Err.Description)
        Resume Exit_Header

    End Function

    Function LenB(ByVal str As String) As Integer
        ' Counts UTF-8 bytes, so "A" is 1 and "あ" is 3; a Shift_JIS count would give 2 for "あ".
        Return System.Text.Encoding.UTF8.GetByteCount(str)
    End Function

    ' ダイアログ用
    Function JpnFormat(ByVal tday As Date) As String
        ' A fresh ja-JP culture is built on each call, so changing its calendar leaves the
        ' thread's own culture untouched.
        Dim jpCul As New CultureInfo("ja-JP")
        ' With JapaneseCalendar, "yy" is the year within the era, not the Gregorian year. The
        ' leading letter is the era's: M, T, S, H or R.
        jpCul.DateTimeFormat.Calendar = New JapaneseCalendar()
        ' GetEra numbers the eras from 1 for Meiji to 5 for Reiwa, which Mid uses as a position in
        ' "MTSHR": 2019-05-01 gives "R01/05/01" and 2019-04-30 gives "H31/04/30". Dates before the
        ' Meiji era fall outside the calendar and throw.
        Return (Mid("MTSHR", jpCul.DateTimeFormat.Calendar.GetEra(tday), 1) & tday.ToString("yy/MM/dd", jpCul))
    End Function

    ' ファイル名用
    Function JpnFormat2(ByVal tday As Date) As String
        Dim jpCul As New CultureInfo("ja-JP")
        jpCul.DateTimeFormat.Calendar = New JapaneseCalendar()
        ' Same era logic with kanji separators, e.g. 2019-05-01 gives "R01年05月01日".
        Return (Mid("MTSHR", jpCul.DateTimeFormat.Calendar.GetEra(tday), 1) & tday.ToString("yy年MM月dd日", jpCul))
    End Function

End Module
