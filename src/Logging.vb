''' <summary>
''' Writes timestamped text lines to rotating log files in the application directory, using settings
''' from an ini file that may first be rewritten from built-in defaults depending on KSPFileIsExist.
''' Initialization clears the AdmLogs table, picks the ini name, then reads each LogN entry into
''' slot N with its file name, byte size limit and generation count. Each write that passes its
''' checks opens the current generation file for append, adds one line and closes it.
''' KSPLogManagement then checks the file length and, past the limit, moves to the next generation,
''' records it back into the ini and empties that file. Init must run before writing, because a slot
''' with an empty FileName makes KSPWrite_Logging do nothing.
''' </summary>
Module Logging

    ''' <summary>
    ''' Inclusive upper bound of AdmLogs, so there are 41 slots; KSPReadLoggingIni fills from slot 1
    ''' and never fills slot 0.
    ''' </summary>
    Public Const GC_LogFiles_MAX As Integer = 40

    ''' <summary>
    ''' Fallback ini name, used when KSPLoggingInit_WithMainName has not set one.
    ''' </summary>
    Private Const LoggingIniName_def As String = "Logging.ini"

    ''' <summary>
    ''' Values match the LogN order of the default ini, so each one names an AdmLogs slot; in this
    ''' module only EventLog is referenced, by DoGetEventLogFName.
    ''' </summary>
    Public Enum GT_wLog As Integer
        Mainlog = 1
        ErrLog = 2
        ComLog = 3
        DebugLog = 4
        EventLog = 5
    End Enum

    ''' <summary>
    ''' One configured log: IDName is its ini section, FileName the base of the file name, Filesize
    ''' the limit in bytes, FileGeneration how many numbered files rotate, and NowGeneration the one
    ''' being written.
    ''' </summary>
    Private Structure T_AdmLogs
        Dim IDName As String
        Dim FileName As String
        Dim Filesize As Integer
        Dim FileGeneration As Integer
        Dim NowGeneration As Integer
    End Structure

    ''' <summary>
    ''' Slot written by KSPLogging and KSPWrite_Master_Log, while slot 2 below is written by
    ''' KSPWrite_Err_Log; with the default ini these are MainLog and ErrLog.
    ''' </summary>
    Private Const C_MasterLogID As Integer = 1
    Private Const C_FatalLogID As Integer = 2

    ''' <summary>
    ''' KSPWrite_Logging drops messages whose level is above this limit. With both values at 5,
    ''' KSPLogging passes the filter until the limit is lowered.
    ''' </summary>
    Public G_MyLOGLEVELLimit As Integer = 5
    Public G_MyLOGLevelNow As Integer = 5
    Public G_MyLOGLevelAlways As Integer = 0

    ''' <summary>
    ''' Ini file name relative to the application directory; it stays blank until
    ''' KSPLoggingInfoInicial or KSPLoggingInit_WithMainName sets it.
    ''' </summary>
    Private Loc_LoggingININame As String = ""
    Private Loc_LogCounter As Integer = 1

    Private AdmLogs(GC_LogFiles_MAX) As T_AdmLogs
    ''' <summary>
    ''' Prefix of every log file name, followed by an underscore; it stays empty when KSPLoggingInit
    ''' is called directly, giving names like _MainLog-1.log.
    ''' </summary>
    Private Loc_MyName As String = ""

    ''' <summary>
    ''' Default ini text: five logs, each with unit M and size 1, so 1,048,576 bytes per file,
    ''' rotating over five generations and starting at generation 1.
    ''' </summary>
    Private sLogIni() As String = _
           {"[LogFilesInfo]", _
            "LogFiles = 5", _
            "", _
            "[LogIDName]", _
            "Log1 = MainLog", _
            "Log2 = ErrLog", _
            "Log3 = CommLog", _
            "Log4 = DebugLog", _
            "Log5 = EventLog", _
            "", _
            "[MainLog]", _
            "FileName = MainLog", _
            "LogUnit = M", _
            "LogSize = 1", _
            "LogGeneration =5", _
            "NowGeneration =1", _
            "", _
            "[DebugLog]", _
            "FileName = DebugLog", _
            "LogUnit = M", _
            "LogSize = 1", _
            "LogGeneration = 5", _
            "NowGeneration =1", _
            "", _
            "[ErrLog]", _
            "FileName = ErrLog", _
            "LogUnit = M", _
            "LogSize = 1", _
            "LogGeneration = 5", _
            "NowGeneration =1", _
            "", _
            "[CommLog]", _
            "FileName = CommLog", _
            "LogUnit = M", _
            "LogSize = 1", _
            "LogGeneration = 5", _
            "NowGeneration =1", _
            "", _
            "[EventLog]", _
            "FileName = EventLog", _
            "LogUnit = M", _
            "LogSize = 1", _
            "LogGeneration = 5", _
            "NowGeneration =1"}

    'Sets the status information returned by the Win32 GetSystemTime function.
    '<Remarks>
    'The system time is expressed in Coordinated Universal Time (UTC).
    '</Remarks>
    ' c.f:kernel32
    Private Structure T_SystemTime
        'As integer representing year.
        Dim wYear As Short
        'As integer representing month.
        Dim wMonth As Short
        'As integer representing day of week.
        Dim wDayOfWeek As Short
        'As integer representing day of month.
        Dim wDay As Short
        'As integer representing hour.
        Dim wHour As Short
        'As integer representing minute.
        Dim wMinute As Short
        'As integer representing second.
        Dim wSecond As Short
        'As integer representing millisecond.
        Dim wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' Shared buffer that GetSystemTime fills on each timestamp call.
    ''' </summary>
    Private SystemTime As T_SystemTime

    Private Declare Sub GetSystemTime Lib "kernel32" _
        (ByRef lpSystemTime As T_SystemTime)

    Private Declare Sub Sleep Lib "kernel32" _
        (ByVal dwMilliseconds As Integer)

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, _
                                                                          ByVal lpKeyName As String, _
                                                                          ByVal lpDefault As String, _
                                                                          ByVal lpReturnedString As Text.StringBuilder, _
                                                                          ByVal nSize As UInteger, _
                                                                          ByVal lpFileName As String) As Integer

    Private Declare Auto Function GetPrivateProfileInt Lib "kernel32" (ByVal lpApplicationName As String, _
                                                                       ByVal lpKeyName As String, _
                                                                       ByVal nDefault As Integer, _
                                                                       ByVal lpFileName As String) As Integer

    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, _
                                                                            ByVal lpKeyName As String, _
                                                                            ByVal lpString As String, _
                                                                            ByVal lpFileName As String) As Integer

    '<Summary>
    'DoPrepareLoggingIni
    '</Summary>
    '<Remarks>
    'Read LoggingIni and make sure it exists 
    '</Remarks>
    Private Sub DoPrepareLoggingIni(ByVal sLogIniFullPath As String)
        ' Returns without touching the file when KSPFileIsExist gives 0; any other result rewrites
        ' the file from sLogIni.
        If 0 = KSPFileIsExist(sLogIniFullPath) Then
            Exit Sub
        End If

        ' Append is False, so an existing file is replaced; lines are encoded as Shift_JIS.
        Dim wwrite As New IO.StreamWriter(sLogIniFullPath, False, System.Text.Encoding.GetEncoding("shift_jis"))

        Dim wcnt As Integer
        For wcnt = 0 To sLogIni.Length - 1
            wwrite.WriteLine(sLogIni(wcnt))
        Next
        wwrite.Close()
    End Sub
    '<Summary>
    'LoggingInit 
    '</Summary>
    '<Remarks>
    'LoggingInit
    '</Remarks>
    Public Sub KSPLoggingInit()

        ' Order matters: clearing also picks the default ini name, which the reader needs to build
        ' its path.
        KSPLoggingInfoInicial()
        KSPReadLoggingIni()
    End Sub

    '<Summary>
    'LoggingInit 
    '</Summary>
    '<Remarks>
    'LoggingInit
    '</Remarks>
    Public Sub KSPLoggingInit_WithMainName(ByVal strMainName As String)
        ' Must be set before KSPLoggingInit so that KSPLoggingInfoInicial keeps this name; for App
        ' the ini is App_Logging.ini and the logs are App_MainLog-1.log and so on.
        Loc_MyName = strMainName
        Loc_LoggingININame = strMainName & "_Logging.ini"
        KSPLoggingInit()
    End Sub

    '<Summary>
    'LOG Write
    '</Summary>
    '<Remarks>
    'LOG Write
    '</Remarks>
    Public Sub KSPLogging(ByVal MsgString As String)

        ' Uses the current level G_MyLOGLevelNow, so the message passes the filter only while that
        ' level does not exceed G_MyLOGLEVELLimit.
        KSPWrite_Logging(G_MyLOGLevelNow, C_MasterLogID, MsgString)

    End Sub

    '<Summary>
    'LoggingInfo First Init
    '</Summary>
    '<Remarks>
    'LoggingInfo,Conf files get bit length at improper first time then initilize LoggingInfo
    '</Remarks>
    Public Sub KSPLoggingInfoInicial()
        Dim Index As Integer
        ' Covers all 41 slots, so any slot that the ini does not fill again ends with an empty
        ' FileName and KSPWrite_Logging skips it.
        For Index = 0 To GC_LogFiles_MAX
            AdmLogs(Index).IDName = ""
            AdmLogs(Index).FileName = ""
            AdmLogs(Index).Filesize = 0
            AdmLogs(Index).FileGeneration = 0
            AdmLogs(Index).NowGeneration = 0
        Next
        ' Keeps a name set earlier by KSPLoggingInit_WithMainName.
        If Trim(Loc_LoggingININame) = "" Then
            Loc_LoggingININame = LoggingIniName_def
        End If
    End Sub

    '<Summary>
    'LoggingInfo Get from the ini file
    '</Summary>
    '<Remarks>
    'LoggingInfo Get LoggingInfo for logging files from Ini of loggings
    '</Remarks>
    Public Sub KSPReadLoggingIni()
        Dim i As Integer
        Dim ret_len As Integer
        Dim tmplng As Integer
        Dim LogFiles As Integer
        Dim ReturnBuf As New System.Text.StringBuilder(256)
        ' Same base path as KSPWrite_ini_LogGene, so generation updates land in the file read
        ' here.
        Dim IniFilePath As String = My.Application.Info.DirectoryPath & "\" & Loc_LoggingININame

        'Create loggingIni in case of no file and directory
        DoPrepareLoggingIni(IniFilePath)

        ' A missing file or key gives 0, so no slot is filled and KSPWrite_Logging writes nothing.
        LogFiles = GetPrivateProfileInt("LogFilesInfo", "LogFiles", 0, IniFilePath)

        For i = 1 To LogFiles
            ' ReturnBuf is reused for every read, and its capacity of 256 bounds each returned
            ' value.
            ret_len = GetPrivateProfileString("LogIDName", "Log" & i, "", ReturnBuf, Convert.ToUInt32(ReturnBuf.Capacity), IniFilePath)
            AdmLogs(i).IDName = ReturnBuf.ToString
            Dim Unit As String
            ' A missing LogN entry leaves this slot with an empty FileName.
            If AdmLogs(i).IDName <> "" Then
                ret_len = GetPrivateProfileString(AdmLogs(i).IDName, "FileName", "", ReturnBuf, Convert.ToUInt32(ReturnBuf.Capacity), IniFilePath)
                AdmLogs(i).FileName = ReturnBuf.ToString
                ' A missing LogUnit defaults to K.
                ret_len = GetPrivateProfileString(AdmLogs(i).IDName, "LogUnit", "K", ReturnBuf, Convert.ToUInt32(ReturnBuf.Capacity), IniFilePath)
                Unit = ReturnBuf.ToString
                tmplng = KSPUnitToNum(Unit)
                ' Size in bytes is the unit multiplier times LogSize; for example, unit K with
                ' LogSize 512 gives 524,288.
                AdmLogs(i).Filesize = tmplng * GetPrivateProfileInt(AdmLogs(i).IDName, "LogSize", 1, IniFilePath)
                AdmLogs(i).FileGeneration = GetPrivateProfileInt(AdmLogs(i).IDName, "LogGeneration", 1, IniFilePath)
                AdmLogs(i).NowGeneration = GetPrivateProfileInt(AdmLogs(i).IDName, "NowGeneration", 1, IniFilePath)
                ' Keeps NowGeneration within 1..FileGeneration; for example, LogGeneration 3 with
                ' a stored NowGeneration of 7, or of 0, restarts at 1.
                If AdmLogs(i).FileGeneration < AdmLogs(i).NowGeneration Or AdmLogs(i).NowGeneration < 1 Then
                    AdmLogs(i).NowGeneration = 1
                End If
            End If
        Next i
    End Sub

    '<Summary>
    'LOG Write
    '</Summary>
    '<Remarks>
    'LOG Write
    '</Remarks>
    Public Sub KSPWrite_Master_Log(ByVal intLogLevel As Integer, ByVal MsgString As String)
        KSPWrite_Logging(intLogLevel, C_MasterLogID, MsgString)
    End Sub

    '<Summary>
    'LOG Write
    '</Summary>
    '<Remarks>
    'LOG Write
    '</Remarks>
    Public Sub KSPWrite_Logging(ByVal intLogLevel As Integer, ByVal Index As Integer, ByVal MsgString As String)
        Dim FreeFileNo As Integer
        Dim Filename As String
        Dim msg As String

        ' The level filter comes first: with a limit of 5, level 6 is dropped and level 5 is
        ' written.
        If intLogLevel > G_MyLOGLEVELLimit Then
            Exit Sub
        End If

        If AdmLogs(Index).FileName = "" Then
            Exit Sub
        End If

        ' The path is directory\Name_FileName-NowGeneration.log, for example App_MainLog-2.log
        ' during generation 2.
        Filename = My.Application.Info.DirectoryPath & "\" & Loc_MyName & "_" & AdmLogs(Index).FileName & "-" & AdmLogs(Index).NowGeneration & ".log"

        ' From here on, any error resumes at the next statement, so a failed open or print is not
        ' reported to the caller and the rotation check still runs.
        On Error GoTo err1
        FreeFileNo = FreeFile()
        FileOpen(FreeFileNo, Filename, OpenMode.Append)

        ' The line holds local date and time, then the UTC millisecond field in parentheses, then
        ' a space and the message.
        msg = Today & " " & TimeOfDay & KSPGet_SystemTimeForLOG() & " " & MsgString
        PrintLine(FreeFileNo, msg)

        FileClose(FreeFileNo)

        KSPLogManagement(Index)
        Exit Sub
err1:
        Resume Next
    End Sub

    '<Summary>
    'KSPWrite_Err_Log
    '</Summary>
    '<Remarks>
    'KSPWrite_Err_Log
    '</Remarks>
    Public Sub KSPWrite_Err_Log(ByRef strFnctionName As String, _
                                ByRef errNumber As Integer, _
                                ByRef SockState As Integer, _
                                Optional ByRef Index As String = "")
        Dim FreeFileNo As Integer
        Dim Filename As String
        Dim msg As String

        ' Always targets slot 2 and applies no level filter.
        Filename = My.Application.Info.DirectoryPath & "\" & Loc_MyName & "_" & AdmLogs(C_FatalLogID).FileName & "-" & AdmLogs(C_FatalLogID).NowGeneration & ".log"
        On Error GoTo err1
        ' KSPFileCreate runs whenever KSPFileIsExist gives a nonzero result.
        If KSPFileIsExist(Filename) <> 0 Then
            KSPFileCreate(Filename)
        End If
        FreeFileNo = FreeFile()
        FileOpen(FreeFileNo, Filename, OpenMode.Append)

        ' Fields are separated by semicolons, with an empty field between ErrNumber and SockState,
        ' and Index comes last.
        msg = Today & " " & TimeOfDay & " " & KSPGet_SystemTimeForLOG() & _
            ";" & strFnctionName & ";ErrNumber=" & CStr(errNumber) & ";;SockState=" & CStr(SockState) & ";" & Index
        ' Without Index the trailing semicolon is cut, so ...;SockState=3; becomes
        ' ...;SockState=3.
        If Index <> "" Then
            PrintLine(FreeFileNo, msg)
        Else
            PrintLine(FreeFileNo, Left(msg, Len(msg) - 1))
        End If
        FileClose(FreeFileNo)
        KSPLogManagement(C_FatalLogID)
        Exit Sub
err1:
        Resume Next
    End Sub

    '<Summary>
    'KSPLogManagement
    '</Summary>
    '<Remarks>
    'KSPLogManagement Change NowGeneration and create new file for logging
    '</Remarks>
    Private Sub KSPLogManagement(ByRef LogID As Integer)
        Dim FreeFileNo As Integer
        Dim Filename As String
        Dim nouse As Integer

        Filename = My.Application.Info.DirectoryPath & "\" & Loc_MyName & "_" & AdmLogs(LogID).FileName & "-" & AdmLogs(LogID).NowGeneration & ".log"
        On Error GoTo err1
        ' Rotation happens only after a write pushes the file past Filesize; the file that first
        ' exceeds the limit is kept as it is, and later writes go to the next generation.
        If FileLen(Filename) > AdmLogs(LogID).Filesize Then
            AdmLogs(LogID).NowGeneration = AdmLogs(LogID).NowGeneration + 1
            ' Wraps after the last generation: with 5 generations, generation 5 is followed by 1,
            ' which reuses the oldest file.
            If AdmLogs(LogID).NowGeneration > AdmLogs(LogID).FileGeneration Then
                AdmLogs(LogID).NowGeneration = 1
            End If
            ' Stores the new generation so that a restart continues in the same file; the return
            ' value is not checked.
            nouse = KSPWrite_ini_LogGene(Loc_LoggingININame, LogID)
            FreeFileNo = FreeFile()
            Filename = My.Application.Info.DirectoryPath & "\" & Loc_MyName & "_" & AdmLogs(LogID).FileName & "-" & AdmLogs(LogID).NowGeneration & ".log"
            ' Opening for Output truncates the next generation file, so content from the previous
            ' cycle is discarded before new lines are appended.
            FileOpen(FreeFileNo, Filename, OpenMode.Output)
            FileClose(FreeFileNo)
        End If
        Exit Sub
err1:
        Resume Next
    End Sub

    '<Summary>
    'KSPWrite_ini_LogGene
    '</Summary>
    '<Remarks>
    'KSPWrite_ini_LogGene
    '</Remarks>
    Private Function KSPWrite_ini_LogGene(ByRef FileName As String, ByRef log_no As Integer) As Integer
        Dim inifile As String
        Dim Ret As Integer

        Ret = 0

        inifile = My.Application.Info.DirectoryPath & "\" & FileName

        On Error GoTo err1
        ' The Integer NowGeneration is converted to text for the ini value and written under the
        ' log's IDName section.
        Ret = WritePrivateProfileString(AdmLogs(log_no).IDName, "NowGeneration", AdmLogs(log_no).NowGeneration, inifile)
        ' Returns the Win32 result, which is nonzero on success; after an error, Ret stays 0.
        KSPWrite_ini_LogGene = Ret
        Exit Function
err1:
        Resume Next
    End Function

    '<Summary>
    'KSPUnitToNum
    '</Summary>
    '<Remarks>
    'KSPUnitToNum transfer Unit to number 
    '</Remarks>
    Private Function KSPUnitToNum(ByRef Unit As String) As Integer
        ' Text that is not exactly one character long, including an empty value, means K, which is
        ' 1024.
        If Len(Unit) <> 1 Then
            KSPUnitToNum = 1024
            GoTo exJmp
        End If
        If Unit = "B" Then
            KSPUnitToNum = 1
            GoTo exJmp
        End If
        If Unit = "K" Then
            KSPUnitToNum = 1024
            GoTo exJmp
        End If
        If Unit = "M" Then
            KSPUnitToNum = 1024 * 1024
            GoTo exJmp
        End If
        If Unit = "G" Then
            KSPUnitToNum = 1024 * 1024 * 1024
            GoTo exJmp
        End If
' Any other single character reaches this point without an assignment, so the function returns 0
' and that log's Filesize becomes 0.
exJmp:
    End Function

    '<Summary>
    'KSPGet_SystemTimeForLOG
    '</Summary>
    '<Remarks>
    ' Get milliseconds to tell apart entries within one second.
    '</Remarks>
    Public Function KSPGet_SystemTimeForLOG() As String

        ' Fills the shared SystemTime structure; the result ranges from (0) to (999).
        GetSystemTime(SystemTime)
        KSPGet_SystemTimeForLOG = "(" & SystemTime.wMilliseconds & ")"

    End Function

    '<Summary>
    'DoGetEventLogFName
    '</Summary>
    Public Function DoGetEventLogFName() As String
        Dim EventLogFName As String = ""
        ' An empty string is returned when slot 5 has no FileName.
        Const C_MyID As Integer = GT_wLog.EventLog

        If AdmLogs(C_MyID).FileName = "" Then
            Return EventLogFName
        End If
        ' Built the same way as the write path, so it names the current generation file and
        ' changes after each rotation.
        EventLogFName = My.Application.Info.DirectoryPath & "\" & Loc_MyName & "_" & AdmLogs(C_MyID).FileName & "-" & AdmLogs(C_MyID).NowGeneration & ".log"
        Return EventLogFName
    End Function

End Module
