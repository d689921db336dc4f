' Helpers for date and time strings, path normalising and splitting, folder and file operations
' that report failure as integer codes, INI access through kernel32, field parsing of delimited
' lines, form and panel placement, progress bars and timed waits. Most file routines catch
' exceptions and return 0 on success and a negative code on failure; the ones that create a file
' first build its parent folders through KSPDoMakeCascadeDir2MakeFile. That routine depends on
' shared state: KSPDoSplitDir fills G_KSPSTRWRK and G_KSPSTRWRK_Cnt, and the caller reads them
' straight after. Because of this, two splits running at once would overwrite each other's
' results.
Imports System.Threading
Imports System.Runtime.InteropServices


Friend Module KSPBAS1

    ''' <summary>
    ''' Upper bound of G_KSPSTRWRK and the most components KSPDoSplitDir will store. Slots 1 to 20
    ''' are used and slot 0 is never written.
    ''' </summary>
    Public Const GC_KSPSTRWRK_MAXCNT As Integer = 20
    ''' <summary>
    ''' Path components in reverse order. Slot 1 holds the last component (the file name) and slot
    ''' G_KSPSTRWRK_Cnt holds the first (the drive). Each KSPDoSplitDir call overwrites it, and
    ''' slots above the count keep stale text.
    ''' </summary>
    Public G_KSPSTRWRK(GC_KSPSTRWRK_MAXCNT) As String
    ''' <summary>
    ''' Number of filled slots in G_KSPSTRWRK. KSPDoSplitDir resets it to 0 on entry.
    ''' </summary>
    Public G_KSPSTRWRK_Cnt As Integer = 0
    ''' <summary>
    ''' Command word that KSPMakeFullpath_Check1 returns unchanged instead of treating it as a file
    ''' name. The input is upper-cased before the comparison, so any letter case matches.
    ''' </summary>
    Public Const KSDC_SHUTDOWN As String = "SHUTDOWN"
    Public Const KSDC_REBOOT As String = "REBOOT"
    ''' <summary>
    ''' Copies an INI value into the StringBuilder, writing at most nSize characters including the
    ''' terminator. KSPDoGetIniString and KSPDoGetIniString2 read through it.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function GetPrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
                                            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As UInt32, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer

    End Function

    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function GetPrivateProfileInt(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
                                            ByVal nDefault As Integer, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer

    End Function
    ''' <summary>
    ''' Writes one INI key. KSPDoGetIniString uses it to store defaults and KSPDoSetIniString to set
    ''' values.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Function WritePrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
                                             <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As Integer

    End Function
    ''' <summary>
    ''' Prints, for each adapter whose status is Up, its name, description, every unicast address,
    ''' every gateway address and the MAC address, one value per console line. Adapters in any other
    ''' state are skipped entirely.
    ''' </summary>
    Public Sub KSPNetworkINF()
        Dim adapters As System.Net.NetworkInformation.NetworkInterface() = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        Dim adapter As System.Net.NetworkInformation.NetworkInterface
        Dim addresses As System.Net.NetworkInformation.UnicastIPAddressInformationCollection
        Dim gateways As System.Net.NetworkInformation.GatewayIPAddressInformationCollection
        Dim ipprop As System.Net.NetworkInformation.IPInterfaceProperties
        Dim mac As System.Net.NetworkInformation.PhysicalAddress
        Dim anyadr As System.Net.NetworkInformation.UnicastIPAddressInformation
        Dim gateway As System.Net.NetworkInformation.GatewayIPAddressInformation
        For Each adapter In adapters
            If adapter.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then
                Console.WriteLine(adapter.Name)
                Console.WriteLine(adapter.Description)
                ' The IP properties are fetched once per adapter, and both the unicast list and
                ' the gateway list come from that one object.
                ipprop = adapter.GetIPProperties()
                addresses = ipprop.UnicastAddresses
                For Each anyadr In addresses
                    Console.WriteLine(anyadr.Address.ToString())
                Next
                gateways = ipprop.GatewayAddresses
                For Each gateway In gateways
                    Console.WriteLine(gateway.Address.ToString())
                Next
                mac = adapter.GetPhysicalAddress()
                ' PhysicalAddress.ToString gives the hex digits with no separators, for example
                ' "001122AABBCC".
                Console.WriteLine(mac.ToString())
            End If
        Next

    End Sub
    Public Function DoRetSystemHostName() As String
        Dim sHostName As String
        sHostName = System.Net.Dns.GetHostName()
        Return sHostName
    End Function
    Public Function KSPGetCurrentMyApp() As String

        ' Full path of the running executable, including its file name. KSPMyAppDir returns only
        ' the folder.
        Return Application.ExecutablePath
    End Function
    Public Function KSPGetCurrentMyMachineName() As String
        ' Environment.MachineName is the NetBIOS name, which can differ from the DNS name that
        ' DoRetSystemHostName returns.
        Return Environment.MachineName
    End Function

    Public Function KSPGetCurrentDir() As String
        Dim sGetCurrentDirectory As String
        sGetCurrentDirectory = System.IO.Directory.GetCurrentDirectory()

        Return sGetCurrentDirectory
    End Function

    ''' <summary>
    ''' After this call, relative paths used by the process resolve against the executable's folder.
    ''' </summary>
    Public Sub KSPSetCurrentDirToMyAppDir()

        KSpSetCurrentDir(KSPMyAppDir())

    End Sub


    Public Sub KSpSetCurrentDir(ByVal sDir As String)
        ' Both calls set the same process-wide current directory. Either one throws if sDir does
        ' not exist, and nothing here catches the exception.
        System.Environment.CurrentDirectory = sDir
        System.IO.Directory.SetCurrentDirectory(sDir)
    End Sub
    Public Function KSPMyAppDir() As String
        ' Folder of the executable with no trailing backslash. KSPMakeFullpath_Check1 appends the
        ' "\" itself.
        Return My.Application.Info.DirectoryPath
    End Function
    Public Function KSPLastDay() As String
        Dim dt As DateTime = DateTime.Now
        ' AddDays moves back across month and year boundaries correctly, so the first day of a
        ' month yields the last day of the previous month.
        dt = dt.AddDays(-1)
        Return dt.ToString("yyyyMMdd")
    End Function
    Public Function KSPToday() As String
        ' Includes the time part (midnight) and uses the current culture's default format, so the
        ' text depends on regional settings.
        Return Today.ToString
    End Function
    Public Function KSPToday2() As String
        Dim sToday As String
        ' Zero-padded yyyyMMdd text, the same shape that KSPLastDay returns but for today.
        sToday = Format(Today.Year, "0000") & Format(Today.Month, "00") & Format(Today.Day, "00")
        Return sToday
    End Function
    Public Function KSPToday2YYYYMMDD() As Integer
        Dim iToday As Integer

        ' Year times 10000 plus month times 100 plus day packs the date into eight digits. Two
        ' results therefore compare numerically in date order.
        iToday = (Today.Year * 10000) + (Today.Month * 100) + Today.Day
        Return iToday
    End Function
    Public Function KSPToday2YYYYMM() As Integer
        Dim iToday As Integer

        ' Six-digit yyyyMM value; year times 100 leaves the last two digits for the month.
        iToday = (Today.Year * 100) + (Today.Month)
        Return iToday
    End Function
    Public Function KSPToday3() As String
        ' In a .NET custom format "/" is replaced by the culture's date separator, so the
        ' separator is not always a slash.
        Return DateTime.Now.ToString("yyyy/MM/dd")
    End Function
    Public Function KSPTime() As String
        Dim sTime As String
        ' Hours come from the 24-hour clock and every part is padded to two digits, giving six
        ' characters such as "090502".
        sTime = Format(TimeOfDay.Hour, "00") + Format(TimeOfDay.Minute, "00") + Format(TimeOfDay.Second, "00")
        Return sTime
    End Function
    Public Function KSPTime2() As String
        ' ":" in a custom format is the culture's time separator, so the output follows regional
        ' settings.
        Return DateTime.Now.ToString("HH:mm:ss")
    End Function
    Public Function KSPTime3() As String
        ' Fourteen-digit yyyyMMddHHmmss stamp with no separators, usable in file names.
        Return DateTime.Now.ToString("yyyyMMddHHmmss")
    End Function


    Public Function KSPDaysInMonth(ByVal intYYYY As Integer, ByVal intMM As Integer) As Integer
        Dim iDayInMonth As Integer
        ' Date.DaysInMonth throws for a month outside 1 to 12, whereas KSPRetNumberOfDate returns
        ' 0 in that case.
        iDayInMonth = Date.DaysInMonth(intYYYY, intMM)
        Return iDayInMonth
    End Function
    Public Function KSPMakeFullpath_ForCheckInput(ByVal sFileName As String) As String
        ' Flag 0 returns relative names unchanged, without the application folder in front.
        Return KSPMakeFullpath_Check1(sFileName, 0)
    End Function
    Public Function KSPMakeFullpath(ByVal sFileName As String) As String
        ' Flag 1 prefixes relative names with the application folder.
        Return KSPMakeFullpath_Check1(sFileName, 1)
    End Function
    ''' <summary>
    ''' Tests run in order: Nothing gives "", http and https URLs pass through, SHUTDOWN and REBOOT
    ''' pass through, a path inside the application folder loses that prefix, and a name starting
    ''' with a drive, "." or "\" is kept. Any other name gets the folder in front when intFlag is
    ''' not 0. A path inside the application folder comes back relative for either flag value.
    ''' </summary>
    Public Function KSPMakeFullpath_Check1(ByVal sFileName As String, ByVal intFlag As Integer) As String
        Dim sPath As String
        Dim sNewName As String
        Try
            If sFileName Is Nothing Then
                Return ""
            End If
            If sFileName.Length > "https://".Length Then
                If sFileName.Substring(0, "http://".Length) = "http://" Then
                    Return sFileName
                ElseIf sFileName.Substring(0, "https://".Length) = "https://" Then
                    Return sFileName

                End If
            End If

        Catch ex As Exception
            Return ""
        End Try


        If sFileName.ToUpper = KSDC_SHUTDOWN Then
            Return sFileName

        ElseIf sFileName.ToUpper = KSDC_REBOOT Then
            Return sFileName

        End If
        sPath = KSPMyAppDir() & "\"
        If sFileName.Length > sPath.Length Then
            ' The comparison is case-sensitive. With the folder "C:\App", the input
            ' "C:\App\data\a.txt" returns "data\a.txt", but "c:\app\data\a.txt" is not stripped.
            If sFileName.Substring(0, sPath.Length) = sPath Then
                Return sFileName.Substring(sPath.Length, sFileName.Length - sPath.Length)
            End If
        End If

        If sFileName.Length > 1 Then
            ' A colon in the second character marks a drive path; a leading "." or "\" marks a
            ' relative-dot or rooted name. Such names are never prefixed.
            If sFileName.Substring(1, 1) = ":" Or sFileName.Substring(0, 1) = "." Or _
                sFileName.Substring(0, 1) = "\" Then
                sNewName = sFileName
            Else
                If intFlag = 0 Then
                    sNewName = sFileName

                Else
                    sNewName = sPath & sFileName

                End If

            End If
        Else
            ' Names of zero or one character return "" for either flag.
            sNewName = ""

        End If
        Return sNewName
    End Function
    ''' <summary>
    ''' Scans backwards for the last "\" and returns the text after it. For example, "C:\a\b.txt"
    ''' gives "b.txt". Inputs shorter than three characters, inputs ending in "\" and inputs with no
    ''' backslash all give "".
    ''' </summary>
    Public Function KSPRetFileNameOnly(ByVal sFullPath As String) As String
        Dim iLen As Integer
        Dim n As Integer
        iLen = sFullPath.Length
        If iLen < 3 Then
            Return ""
        End If
        For n = iLen To 1 Step -1
            If Mid(sFullPath, n, 1) = "\" Then
                If n = iLen Then
                    Return ""
                End If
                Return Mid(sFullPath, n + 1, iLen - n)
            End If

        Next
        Return ""

    End Function


    ''' <summary>
    ''' Peels components off the end of sDir into G_KSPSTRWRK. "C:\dir\sub\f.txt" fills slot 1
    ''' "f.txt", 2 "sub", 3 "dir", 4 "C:" and returns 0. It returns -2 when the last stored
    ''' component is not shaped like "X:", which is the case for relative and UNC paths. When the
    ''' 20-slot limit stops the loop first, the result stays -1 unless that final check replaces it
    ''' with -2.
    ''' </summary>
    Public Function KSPDoSplitDir(ByVal sDir As String) As Integer
        Dim iRet As Integer = 0
        Dim iRev As Integer
        Dim sWrk As String
        ' Only the count is reset, so callers must read no further than G_KSPSTRWRK_Cnt.
        G_KSPSTRWRK_Cnt = 0
        sWrk = sDir
        iRet = -1
        Do While G_KSPSTRWRK_Cnt < GC_KSPSTRWRK_MAXCNT
            iRev = InStrRev(sWrk, "\", -1, CompareMethod.Binary)
            If iRev > 0 Then
                ' A trailing backslash is dropped without storing anything, so "C:\dir\" splits
                ' like "C:\dir" and doubled backslashes collapse.
                If iRev = sWrk.Length Then
                    If sWrk.Length = 1 Then
                        sWrk = ""
                    Else
                        sWrk = Mid(sWrk, 1, sWrk.Length - 1)
                    End If

                Else
                    G_KSPSTRWRK_Cnt += 1
                    G_KSPSTRWRK(G_KSPSTRWRK_Cnt) = Mid(sWrk, iRev + 1, sWrk.Length - iRev)
                    If iRev > 1 Then
                        sWrk = Mid(sWrk, 1, iRev - 1)
                    Else
                        sWrk = ""
                    End If

                End If
            Else
                ' No backslash remains, so what is left is a drive, a drive followed by a name, or
                ' a plain name. Each case stores its last pieces and ends the loop with 0.
                iRev = InStrRev(sWrk, ":", -1, CompareMethod.Binary)
                If iRev > 0 Then
                    If iRev = sWrk.Length Then
                        G_KSPSTRWRK_Cnt += 1
                        G_KSPSTRWRK(G_KSPSTRWRK_Cnt) = sWrk
                    Else
                        G_KSPSTRWRK_Cnt += 1
                        G_KSPSTRWRK(G_KSPSTRWRK_Cnt) = Mid(sWrk, iRev + 1, sWrk.Length - iRev)
                        If iRev > 1 Then
                            ' With "C:file" the name goes into slot 1 and "C:" into slot 2, but
                            ' only while a slot remains free.
                            If G_KSPSTRWRK_Cnt < GC_KSPSTRWRK_MAXCNT Then
                                G_KSPSTRWRK_Cnt += 1
                                If Mid(sWrk, iRev, 1) = ":" Then
                                    G_KSPSTRWRK(G_KSPSTRWRK_Cnt) = Mid(sWrk, 1, iRev)
                                Else
                                    G_KSPSTRWRK(G_KSPSTRWRK_Cnt) = Mid(sWrk, 1, iRev - 1)
                                End If
                            End If
                        End If

                    End If
                Else
                    ' A remainder with no separator, including an empty one, is stored as the
                    ' first path element. For "\\srv\share" that element is "", which the check
                    ' below turns into -2.
                    G_KSPSTRWRK_Cnt += 1
                    G_KSPSTRWRK(G_KSPSTRWRK_Cnt) = sWrk
                    sWrk = ""
                End If
                iRet = 0
                Exit Do

            End If
        Loop
        If G_KSPSTRWRK_Cnt > 0 Then
            ' The first path element must have at least two characters with ":" as the second,
            ' such as "C:" or "C:x".
            If G_KSPSTRWRK(G_KSPSTRWRK_Cnt).Length < 2 Then
                iRet = -2
            Else
                If Mid(G_KSPSTRWRK(G_KSPSTRWRK_Cnt), 2, 1) <> ":" Then
                    iRet = -2
                End If
            End If

        End If

        Return iRet
    End Function


    ''' <summary>
    ''' Creates every folder that leads to the file in sFileFullPath, leaving out the final file
    ''' component. It returns the split's -1 or -2 when the path cannot be split, -3 at the first
    ''' folder that cannot be created, and 0 otherwise. A path directly under a drive, such as
    ''' "C:\f.txt", splits into only two slots and creates nothing.
    ''' </summary>
    Public Function KSPDoMakeCascadeDir2MakeFile(ByVal sFileFullPath As String) As Integer
        Dim iRet As Integer = 0
        Dim n As Integer
        Dim sWrk As String
        iRet = KSPDoSplitDir(sFileFullPath)
        If iRet = 0 And G_KSPSTRWRK_Cnt > 2 Then

            sWrk = ""
            ' The loop walks from the drive side toward the file. For "C:\a\b\f.txt" (count 4) it
            ' creates "C:\a" and then "C:\a\b". Slot 1, the file name, is never reached.
            For n = G_KSPSTRWRK_Cnt - 1 To 2 Step -1
                If n = G_KSPSTRWRK_Cnt Then
                ElseIf n = G_KSPSTRWRK_Cnt - 1 Then
                    ' On the first pass the drive in slot Cnt is joined to the first folder, which
                    ' gives something like "C:\a".
                    sWrk = sWrk & G_KSPSTRWRK(n + 1) & "\" & G_KSPSTRWRK(n)

                Else
                    sWrk = sWrk & "\" & G_KSPSTRWRK(n)

                End If

                ' Exists is given an empty string, which reports False, so CreateDirectory runs
                ' for every level. CreateDirectory leaves folders that already exist untouched.
                If System.IO.Directory.Exists("") Then

                Else
                    Try
                        System.IO.Directory.CreateDirectory(sWrk)
                    Catch ex As Exception
                        iRet = -3
                        Exit For
                    End Try

                End If

            Next
        End If

        Return iRet
    End Function
    ''' <summary>
    ''' Takes the folder part from KSPDoSplitFileName and creates it with one CreateDirectory call,
    ''' which also builds any missing parents. It needs no drive letter. A bare "file.txt" gives an
    ''' empty folder, which CreateDirectory rejects, so the result is -3.
    ''' </summary>
    Public Function KSPDoMakeCascadeDir2MakeFile2(ByVal sFileFullPath As String) As Integer
        Dim iRet As Integer = 0

        Dim sPath As String = ""
        Dim sfilename As String = ""
        Dim sExt As String = ""
        KSPDoSplitFileName(sFileFullPath, sPath, sfilename, sExt)
        Try
            System.IO.Directory.CreateDirectory(sPath)
        Catch ex As Exception
            iRet = -3
        End Try


        Return iRet



    End Function

    ''' <summary>
    ''' Splits at the last "." and then the last "\". For example, "C:\dir\name.txt" gives oPath
    ''' "C:\dir", oFile "name" and oExt "txt". A "." before the last "\" is no extension. With no
    ''' backslash, the last ":" is the split point instead. All three outputs are reset to "" first.
    ''' </summary>
    Public Sub KSPDoSplitFileName(ByVal istrFullPath As String, ByRef oPath As String, ByRef oFile As String, ByRef oExt As String)
        Dim w_Str As String
        Dim w_point As Integer
        oPath = ""
        oFile = ""
        oExt = ""
        w_point = InStrRev(istrFullPath, ".", -1, CompareMethod.Binary)
        ' InStrRev returns 0 when the character is absent. A name with no dot therefore never
        ' counts as having an extension, and a dot counts only when it lies after the last
        ' backslash.
        If w_point > InStrRev(istrFullPath, "\", -1, CompareMethod.Binary) Then
            ' A trailing dot, as in "name.", gives an empty extension, and the dot is removed from
            ' what is split next.
            If w_point = istrFullPath.Length Then
                oExt = ""
                If istrFullPath.Length = 1 Then
                    w_Str = ""
                Else
                    w_Str = Mid(istrFullPath, 1, istrFullPath.Length - 1)
                End If

            Else
                oExt = Mid(istrFullPath, w_point + 1, istrFullPath.Length - w_point)
                If w_point > 1 Then
                    w_Str = Mid(istrFullPath, 1, w_point - 1)
                Else
                    w_Str = ""
                End If

            End If
        Else
            oExt = ""
            w_Str = istrFullPath

        End If
        If w_Str = "" Then

        Else
            w_point = InStrRev(w_Str, "\", -1, CompareMethod.Binary)
            ' The colon fallback drops the colon itself: "C:name.txt" gives oPath "C", oFile
            ' "name" and oExt "txt".
            If w_point <= 0 Then w_point = InStrRev(w_Str, ":", -1, CompareMethod.Binary)

            If w_point > 0 Then

                ' A string ending in a separator, such as "C:\dir\", gives an empty oFile and
                ' oPath "C:\dir".
                If w_point = w_Str.Length Then
                    oFile = ""
                    If w_Str.Length = 1 Then
                        oPath = ""
                    Else
                        oPath = Mid(w_Str, 1, w_Str.Length - 1)
                    End If

                Else

                    oFile = Mid(w_Str, w_point + 1, w_Str.Length - w_point)
                    ' A name right after a leading separator, as in "\name", leaves oPath empty.
                    If w_point > 1 Then
                        oPath = Mid(w_Str, 1, w_point - 1)
                    Else
                        oPath = ""
                    End If

                End If
            Else
                oFile = w_Str
                oPath = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Pads with eight zeros and keeps the rightmost intLen characters. (255, 4) gives "00FF"; (-1,
    ''' 4) gives "FFFF" because Hex uses two's complement. An intLen at or above the padded length
    ''' returns the whole padded string. intLen must not be negative, or Mid throws.
    ''' </summary>
    Public Function KSPInt2Hex(ByVal iIntVal As Integer, ByVal intLen As Integer) As String
        Dim sVal As String
        Dim iLen As Integer
        sVal = "00000000" & Hex(iIntVal)
        iLen = sVal.Length
        If intLen < iLen Then
            Return Mid(sVal, iLen - intLen + 1, intLen)
        End If
        Return sVal

    End Function

    ''' <summary>
    ''' Reads one comma-separated field starting at the 1-based position Loc and moves Loc past its
    ''' comma. For a,"b,c",d, calls from Loc = 1 return "a", "b,c" and "d", and Loc ends at 11.
    ''' After the last field it returns "". Empty fields also return "", so callers must stop on Loc
    ''' exceeding the length, not on an empty result.
    ''' </summary>
    Public Function KspGetField(ByRef Loc As Integer, ByVal lin As String) As String
        'Is there another field in lin where Loc is pointing?
        'if YES, returns the entry and updates Loc to show next start
        Dim MaxL As Integer, Start As Integer, ende As Integer, ze As String

        MaxL = lin.Length
        ' Trailing characters below code 32, such as CR, LF and tab, are excluded from MaxL, so a
        ' line read with its terminator parses the same as one without.
        Do While MaxL > 0
            If Asc(lin.Substring(MaxL - 1, 1)) < 32 Then
                MaxL = MaxL - 1
            Else
                Exit Do
            End If
        Loop
        'if no more
        ze = ""
        If Loc > MaxL Then
            Return ze
        End If
        'look for left Quote and comma
        ende = InStr(Loc, lin, ",", CompareMethod.Binary)
        If ende < 1 Then ende = MaxL + 1
        ' A comma right at Loc is an empty field; "a,,b" returns "" for the middle field and skips
        ' the comma.
        If ende = Loc Then
            Loc = Loc + 1
            Return ze
        End If
        Start = InStr(Loc, lin, Chr(34), CompareMethod.Binary)
        ' When the first quote at or after Loc sits just before the comma, the field is returned
        ' empty. For example, x",y yields "" and then "y".
        If ende = Start + 1 Then
            Loc = ende + 1
            Return ""
        End If
        ' Quoting applies only when the first quote falls inside the current field, that is,
        ' between Loc and its comma.
        If Start >= Loc And Start <= ende Then
            'look for right quote
            Start = Start + 1
            If Start < MaxL Then
                ende = InStr(Start, lin, Chr(34), CompareMethod.Binary)
                If ende = Start Then ze = ""
                If ende > Start Then
                    ze = Mid(lin, Start, ende - Start)
                    Loc = ende + 1
                    ende = InStr(Loc, lin, ",", CompareMethod.Binary)
                Else
                    ' With no closing quote the field runs from just after the opening quote to
                    ' the next comma, or to the end of the line.
                    ende = InStr(Start, lin, ",", CompareMethod.Binary)
                    If ende > 0 Then
                        ze = Mid(lin, Start, ende - Start)
                        Loc = ende + 1
                        Return ze
                    Else
                        ende = MaxL
                        ze = Mid(lin, Start, ende - Start + 1)
                        Loc = ende + 1
                        Return ze
                    End If

                End If

                ' Anything between the closing quote and the next comma is discarded; Loc moves
                ' past that comma, or to the end when there is none.
                If ende > 0 Then Loc = ende + 1 Else Loc = MaxL + 1

            End If
            Return ze

        Else
            If ende > Loc Then
                ze = Mid(lin, Loc, ende - Loc)
                Loc = ende + 1
                Return ze
            Else
                ende = MaxL
                ze = Mid(lin, Loc, ende - Loc + 1)
                Loc = ende + 1
                Return ze
            End If


        End If


    End Function




    ''' <summary>
    ''' Same algorithm as KspGetField, but the separator searched for is the lowercase letter "o"
    ''' with a binary compare. For example, "aob" yields "a" and then "b".
    ''' </summary>
    Public Function KspGetField_o(ByRef Loc As Integer, ByVal lin As String) As String
        'Is there another field in lin where Loc is pointing?
        'if YES, returns the entry and updates Loc to show next start
        Dim MaxL As Integer, Start As Integer, ende As Integer, ze As String
        MaxL = lin.Length
        Do While MaxL > 0
            If Asc(lin.Substring(MaxL - 1, 1)) < 32 Then
                MaxL = MaxL - 1
            Else
                Exit Do
            End If
        Loop
        'if no more
        ze = ""
        If Loc > MaxL Then
            Return ze
        End If
        'look for left Quote and comma
        ende = InStr(Loc, lin, "o", CompareMethod.Binary)
        If ende < 1 Then ende = MaxL + 1
        If ende = Loc Then
            Loc = Loc + 1
            Return ze
        End If
        Start = InStr(Loc, lin, Chr(34), CompareMethod.Binary)
        If ende = Start + 1 Then
            Loc = ende + 1
            Return ""
        End If
        If Start >= Loc And Start <= ende Then
            'look for right quote
            Start = Start + 1
            If Start < MaxL Then
                ende = InStr(Start, lin, Chr(34), CompareMethod.Binary)
                If ende = Start Then ze = ""
                If ende > Start Then
                    ze = Mid(lin, Start, ende - Start)
                    Loc = ende + 1
                    ende = InStr(Loc, lin, "o", CompareMethod.Binary)
                Else
                    ' As in KspGetField, a field with no closing quote ends at the next comma or
                    ' at the end of the line.
                    ende = InStr(Start, lin, ",", CompareMethod.Binary)
                    If ende > 0 Then
                        ze = Mid(lin, Start, ende - Start)
                        Loc = ende + 1
                        Return ze
                    Else
                        ende = MaxL
                        ze = Mid(lin, Start, ende - Start + 1)
                        Loc = ende + 1
                        Return ze
                    End If

                End If

                If ende > 0 Then Loc = ende + 1 Else Loc = MaxL + 1

            End If
            Return ze

        Else
            If ende > Loc Then
                ze = Mid(lin, Loc, ende - Loc)
                Loc = ende + 1
                Return ze
            Else
                ende = MaxL
                ze = Mid(lin, Loc, ende - Loc + 1)
                Loc = ende + 1
                Return ze
            End If


        End If


    End Function
    ''' <summary>
    ''' Space-separated version of KspGetField. Leading spaces are skipped first, so a run of spaces
    ''' acts as one separator, and quotes let a field contain spaces. For example, a  "b c" d yields
    ''' "a", "b c" and "d". Trailing spaces make the next call return "" with Loc past the end.
    ''' </summary>
    Public Function KspGetField_Space(ByRef Loc As Integer, ByVal lin As String) As String
        'Is there another field in lin where Loc is pointing?
        'if YES, returns the entry and updates Loc to show next start
        Dim MaxL As Integer, Start As Integer, ende As Integer, ze As String
        MaxL = lin.Length
        Do While MaxL > 0
            If Asc(lin.Substring(MaxL - 1, 1)) < 32 Then
                MaxL = MaxL - 1
            Else
                Exit Do
            End If
        Loop
        'if no more
        ze = ""
        ' The skip loop also ends the parse: running out of characters while skipping spaces
        ' returns "".
        Do
            If Loc > MaxL Then
                Return ze
            End If
            If Mid(lin, Loc, 1) <> " " Then
                Exit Do
            Else
                Loc = Loc + 1
            End If

        Loop
        'look for left Quote and comma
        ende = InStr(Loc, lin, " ", CompareMethod.Binary)
        If ende < 1 Then ende = MaxL + 1
        If ende = Loc Then
            Loc = Loc + 1
            Return ze
        End If
        Start = InStr(Loc, lin, Chr(34), CompareMethod.Binary)
        If ende = Start + 1 Then
            Loc = ende + 1
            Return ""
        End If
        If Start >= Loc And Start <= ende Then
            'look for right quote
            Start = Start + 1
            If Start < MaxL Then
                ende = InStr(Start, lin, Chr(34), CompareMethod.Binary)
                If ende = Start Then ze = ""
                If ende > Start Then
                    ze = Mid(lin, Start, ende - Start)
                    Loc = ende + 1
                    ende = InStr(Loc, lin, " ", CompareMethod.Binary)
                Else
                    ' A field with no closing quote ends at the next comma or at the end of the
                    ' line, not at a space.
                    ende = InStr(Start, lin, ",", CompareMethod.Binary)
                    If ende > 0 Then
                        ze = Mid(lin, Start, ende - Start)
                        Loc = ende + 1
                        Return ze
                    Else
                        ende = MaxL
                        ze = Mid(lin, Start, ende - Start + 1)
                        Loc = ende + 1
                        Return ze
                    End If
                End If

                If ende > 0 Then Loc = ende + 1 Else Loc = MaxL + 1

            End If
            Return ze

        Else
            If ende > Loc Then
                ze = Mid(lin, Loc, ende - Loc)
                Loc = ende + 1
                Return ze
            Else
                ende = MaxL
                ze = Mid(lin, Loc, ende - Loc + 1)
                Loc = ende + 1
                Return ze
            End If


        End If


    End Function
    ''' <summary>
    ''' True only for text of at least four characters in the form "X:\...". "C:\" alone, UNC paths
    ''' and relative names all give False.
    ''' </summary>
    Public Function KSPIsFullPath(ByVal sFileName As String) As Boolean
        If sFileName Is Nothing Then
            Return False
        End If
        If sFileName.Length < 4 Then
            Return False
        End If
        If sFileName.Substring(1, 1) <> ":" Then
            Return False
        End If
        If sFileName.Substring(2, 1) <> "\" Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns 1 as soon as one file matches sWildCard and 0 when none does. A missing folder makes
    ''' GetFiles throw, and the exception reaches the caller.
    ''' </summary>
    Public Function KSPIsAnyFileInFolder(ByVal sFolderName As String, ByVal sWildCard As String) As Integer
        Dim iRet As Integer = 0
        Dim sFileNameFullPath As String
        For Each sFileNameFullPath In System.IO.Directory.GetFiles(sFolderName, sWildCard)
            iRet = 1
            Exit For
        Next

        Return iRet
    End Function
    Public Function KSPGetFiles(ByVal sFullPath As String) As Integer
        Dim di As New IO.DirectoryInfo(sFullPath)

        Dim iRet As Integer = 0

        Return iRet
    End Function

    Public Function KSPFileIsReadOnly(ByVal sFullPath As String) As Integer
        Dim iRet As Integer = 0
        Return iRet
    End Function
    ''' <summary>
    ''' Returns the length in bytes, -1 when the file does not exist, and -2 when reading it throws.
    ''' </summary>
    Public Function KSPFileSize(ByVal sFullPath As String) As System.Int64
        Dim ilen As System.Int64 = 0
        Try
            If System.IO.File.Exists(sFullPath) Then

                Dim fi As New IO.FileInfo(sFullPath)
                ilen = fi.Length
            Else
                ilen = -1

            End If

        Catch ex As Exception
            ilen = -2
        End Try

        Return ilen
    End Function
    Public Function KSPFileCreationTime(ByVal sFullPath As String) As String
        Dim sFileCreationTime As String = ""
        Try
            If System.IO.File.Exists(sFullPath) Then

                ' Local creation time formatted by the current culture. A missing file or any
                ' error gives "".
                sFileCreationTime = System.IO.File.GetCreationTime(sFullPath).ToString()
            Else
                sFileCreationTime = ""

            End If

        Catch ex As Exception

            sFileCreationTime = ""
        End Try

        Return sFileCreationTime
    End Function
    Public Function KSPFileIsExist(ByVal sFullPath As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' File.Exists returns False, rather than throwing, for a directory, an empty or
            ' invalid path, or a path the process cannot access; all of these give -1.
            If System.IO.File.Exists(sFullPath) Then
            Else
                iRet = -1
            End If

        Catch ex As Exception
            iRet = -2
        End Try


        Return iRet
    End Function

    ''' <summary>
    ''' Returns only the name, not the path, of the first file in sPath that matches the pattern. No
    ''' match or any error, including a missing folder, gives "".
    ''' </summary>
    Public Function KSPFileIsExistWildCard(ByVal sPath As String, ByVal sFName As String) As String
        Dim iRet As Integer = 0
        Dim di As System.IO.DirectoryInfo
        Dim fi As System.IO.FileInfo
        Dim sRet As String = ""
        Try
            di = New System.IO.DirectoryInfo(sPath)
            For Each fi In di.GetFiles(sFName)
                If fi.Name <> "" Then
                    Return fi.Name
                End If
            Next
            sRet = ""


        Catch ex As Exception
            sRet = ""
        End Try


        Return sRet
    End Function

    ''' <summary>
    ''' Returns -2 when the source is missing. An existing destination is then deleted, its parent
    ''' folders are built, and the file is copied, with -11 when the copy fails. Building folders
    ''' needs a drive-rooted destination, so a relative destination also yields -2, through
    ''' KSPDoSplitDir.
    ''' </summary>
    Public Function KSPFileCopy(ByVal sFullPathFr As String, ByVal sFullPathTo As String) As Integer
        Dim iRet As Integer = 0
        If KSPFileIsExist(sFullPathFr) <> 0 Then
            Return -2
        End If
        If KSPFileIsExist(sFullPathTo) = 0 Then
            KSPFileDelete(sFullPathTo)
        End If
        iRet = KSPDoMakeCascadeDir2MakeFile(sFullPathTo)
        If iRet = 0 Then


            Try
                System.IO.File.Copy(sFullPathFr, sFullPathTo, True)

            Catch ex As Exception
                iRet = -11

            End Try
        End If

        Return iRet
    End Function
    ''' <summary>
    ''' The destination comes first in the parameter list. With intFlag 0 an existing destination is
    ''' left alone and 1 is returned. Any other flag overwrites. A failed copy returns -1 and writes
    ''' an error line through Logging.KSPWrite_Logging.
    ''' </summary>
    Public Function KSPCopy1File_ByCheckExist(ByVal desFullPath As String, ByVal srcFullPath As String, ByVal intFlag As Integer) As Integer

        Dim iRet As Integer = 0
        Dim iRet2 As Integer
        Try
            If intFlag = 0 Then
                iRet2 = KSPFileIsExist(desFullPath)
                If iRet2 = 0 And intFlag = 0 Then
                    Return 1
                End If

            End If
            System.IO.File.Copy(srcFullPath, desFullPath, True)
        Catch ex As Exception
            iRet = -1
            Logging.KSPWrite_Logging(Logging.G_MyLOGLevelNow, GT_wLog.ErrLog, "ERR:ModFileCopy.DoFileCopy1File:" & ex.Message)

        End Try
        Return iRet
    End Function
    Public Function KSPFileDelete(ByVal sFullPath As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' File.Delete does not throw for a file that is already absent, so that case returns
            ' 0.
            System.IO.File.Delete(sFullPath)
        Catch ex As Exception
            iRet = -1
        End Try


        Return iRet
    End Function

    Public Function KSPFileMove(ByVal sFullPathFr As String, ByVal sFullPathTo As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' File.Move throws when the destination already exists, which gives -1, so a move
            ' never overwrites.
            System.IO.File.Move(sFullPathFr, sFullPathTo)
        Catch ex As Exception
            iRet = -1
        End Try


        Return iRet
    End Function

    Public Function KSPFileCreate(ByVal sFullPath As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' Creates the file, or truncates an existing one to empty. Close releases the handle
            ' at once so later calls can open the file.
            System.IO.File.Create(sFullPath).Close()
        Catch ex As Exception
            iRet = -1
        End Try


        Return iRet
    End Function
    Public Function KSPFileCreateWithMakeDirCascade(ByVal sFullName As String) As Integer
        Dim iRet As Integer = 0
        ' Folders first, then the empty file; the first non-zero code is returned.
        iRet = KSPDoMakeCascadeDir2MakeFile(sFullName)
        If iRet = 0 Then
            iRet = KSPFileCreate(sFullName)
        End If

        Return iRet
    End Function


    Public Function KSPFileCreateWithContents(ByVal sFullPath As String, ByVal sContents As String) As Integer
        Dim iRet As Integer = 0
        Dim FileNo As Integer
        iRet = KSPDoMakeCascadeDir2MakeFile(sFullPath)
        If iRet = 0 Then
            Try
                FileNo = FreeFile()

                ' Output mode overwrites any existing file, and PrintLine adds a line ending after
                ' sContents. A failed folder build returns its code before the file is opened.
                FileOpen(FileNo, sFullPath, OpenMode.Output)
                PrintLine(FileNo, sContents)
                FileClose(FileNo)
            Catch ex As Exception
                iRet = -11

            End Try
        End If

        Return iRet
    End Function

    Public Function KSPFileReplace(ByVal sFullPathFr As String, ByVal sFullPathTo As String, ByVal sFullPathBackup As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' The contents of sFullPathFr replace sFullPathTo, the old destination is kept at
            ' sFullPathBackup, and the source name disappears. The destination must already exist.
            System.IO.File.Replace(sFullPathFr, sFullPathTo, sFullPathBackup)
        Catch ex As Exception
            iRet = -1
        End Try

        Return iRet
    End Function
    Public Function KSPDirDelete(ByVal sFullPath As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' Without the recursive option, a folder that still holds anything cannot be deleted
            ' and gives -1.
            System.IO.Directory.Delete(sFullPath)
        Catch ex As Exception
            iRet = -1
        End Try


        Return iRet
    End Function

    Public Function KSPDirDeleteAll(ByVal sFullPath As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' Removes the folder together with all files and subfolders; failure gives -1.
            My.Computer.FileSystem.DeleteDirectory(sFullPath, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Catch ex As Exception
            iRet = -1
        End Try


        Return iRet
    End Function
    Public Function KSPDirCopyAll(ByVal sFullPathFr As String, ByVal sFullPathTo As String) As Integer
        Dim iRet As Integer = 0
        Try
            ' Creates the destination folder as needed. Without an overwrite argument, an existing
            ' file in the destination makes the call throw, which gives -1.
            My.Computer.FileSystem.CopyDirectory(sFullPathFr, sFullPathTo)
        Catch ex As Exception
            iRet = -1
        End Try


        Return iRet
    End Function
    Public Sub KSP_AddTextFile(ByVal sFileFullPath As String, ByVal sMsg As String)

        Dim FileNo As Integer

        Try
            FileNo = FreeFile()
            ' Append mode creates the file when it is missing, and each call adds sMsg as one
            ' line. Errors are swallowed, so a failed write goes unreported.
            FileOpen(FileNo, sFileFullPath, OpenMode.Append)
            PrintLine(FileNo, sMsg)
            FileClose(FileNo)
        Catch ex As Exception

        End Try


    End Sub
    Public Sub Ksp_WriteTextFile(ByVal sFileFullPath As String, ByVal sMsg As String)
        Dim sw As IO.StreamWriter
        ' Overwrites the file using Shift_JIS encoding and adds no line ending. Exceptions are not
        ' caught here.
        sw = New IO.StreamWriter(sFileFullPath, False, System.Text.Encoding.GetEncoding("shift_jis"))

        sw.Write(sMsg)
        sw.Close()

    End Sub

    Public Sub Ksp_WriteTextFile_Append(ByVal sFileFullPath As String, ByVal sMsg As String)
        Dim sw As IO.StreamWriter
        ' The True argument appends, and creates the file when it is missing.
        sw = New IO.StreamWriter(sFileFullPath, True, System.Text.Encoding.GetEncoding("shift_jis"))

        sw.Write(sMsg)
        sw.Close()

    End Sub


    Public Sub Ksp_WriteTextFile_Lines(ByVal sFileFullPath As String, ByRef sMsg() As String, ByVal intNumLine As Integer)
        Dim sw As IO.StreamWriter
        Dim i As Integer
        sw = New IO.StreamWriter(sFileFullPath, False, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Writes elements 1 through intNumLine, each followed by a line ending. Element 0 is
        ' ignored, so the array needs at least intNumLine + 1 elements.
        For i = 1 To intNumLine
            sw.WriteLine(sMsg(i))

        Next

        sw.Close()

    End Sub

    ''' <summary>
    ''' Reads a key into a 256-character buffer and trims the result. When the key is missing or its
    ''' value is empty, iDef is written back to the INI file and returned. On any error the handler
    ''' resumes at L0, so the function returns Nothing if the failure came before the result was
    ''' assigned.
    ''' </summary>
    Public Function KSPDoGetIniString(ByVal iSec As String, ByVal iKey As String, ByVal iDef As String, ByVal iniFllPath As String) As String
        Dim iRet As Integer
        Dim iTmp As String
        On Error GoTo L1

        Dim wk2 As New System.Text.StringBuilder(256)

        iRet = GetPrivateProfileString(iSec, iKey, "", wk2, Convert.ToUInt32(wk2.Capacity), iniFllPath)
        iTmp = wk2.ToString()
        ' An empty result covers both a missing key and a key present with an empty value, so both
        ' are replaced by the default in the file.
        If (iTmp = "") Then
            iRet = WritePrivateProfileString(iSec, iKey, iDef, iniFllPath)
            iTmp = iDef

        End If
        KSPDoGetIniString = Trim(iTmp)
L0:
        On Error GoTo 0
        Exit Function
L1:
        Resume L0

    End Function
    Public Function KSPDoGetIniString2(ByVal iSec As String, ByVal iKey As String, ByVal iDef As String, ByVal iniFllPath As String) As String
        Dim iRet As Integer
        Dim iTmp As String
        On Error GoTo L1

        Dim wk2 As New System.Text.StringBuilder(256)

        ' Passing iDef to the API makes Windows return it for a missing key, and nothing is
        ' written to the file. A key that is present but empty still returns "".
        iRet = GetPrivateProfileString(iSec, iKey, iDef, wk2, Convert.ToUInt32(wk2.Capacity), iniFllPath)
        iTmp = wk2.ToString()

        KSPDoGetIniString2 = Trim(iTmp)
L0:
        On Error GoTo 0
        Exit Function
L1:
        Resume L0

    End Function

    Public Sub KSPDoSetIniString(ByVal iSec As String, ByVal iKey As String, ByVal iStr As String, ByVal iniFllPath As String)
        Dim iRet As Integer
        On Error GoTo L1
        ' The API's return value is stored but never checked, so a failed write is silent. Passing
        ' Nothing as iStr removes the key, and Nothing as iKey removes the whole section.
        iRet = WritePrivateProfileString(iSec, iKey, iStr, iniFllPath)
L0:
        On Error GoTo 0
        Exit Sub
L1:
        Resume L0
    End Sub

    Public Sub KSPTopCenterForm(ByVal Fm As System.Windows.Forms.Form)
        Dim iHeight As Integer
        Dim iWidth As Integer
        iWidth = SystemInformation.WorkingArea.Width
        iHeight = SystemInformation.WorkingArea.Height
        ' Centers horizontally on the primary screen's working area at the top edge. The "\"
        ' operator divides as integers, so an odd difference rounds down.
        Fm.Location = New Point((iWidth - Fm.Width) \ 2, 0)

    End Sub
    Public Sub KSPCenterForm(ByRef Fm As System.Windows.Forms.Form)
        Dim iHeight As Integer
        Dim iWidth As Integer
        iWidth = SystemInformation.WorkingArea.Width
        iHeight = SystemInformation.WorkingArea.Height
        ' Centers on both axes within the working area, which excludes the taskbar.
        Fm.Location = New Point((iWidth - Fm.Width) \ 2, (iHeight - Fm.Height) \ 2)

    End Sub

    Public Sub KSPCenterForm_withPanelDialog(ByRef Fm As System.Windows.Forms.Form, ByRef Pn As System.Windows.Forms.Panel)


        KSPCenterForm(Fm)
        ' The "/" operator divides as floating point and the result is rounded on assignment to
        ' Integer, with halves going to the even value: a difference of 101 gives 50 and 103 gives
        ' 52. Fm.Height includes the title bar and borders.
        Pn.Top = ((Fm.Height - Pn.Height) / 2)
        Pn.Left = ((Fm.Width - Pn.Width) / 2)

    End Sub

    Public Sub KSPCenterForm_withPanelAndTitle(ByRef Fm As System.Windows.Forms.Form, ByRef Pn As System.Windows.Forms.Panel, ByVal intTitleHeight As Integer)
        Dim iHeight As Integer
        Dim iWidth As Integer

        iWidth = SystemInformation.WorkingArea.Width
        iHeight = SystemInformation.WorkingArea.Height
        ' The panel is centered on the working-area size, not on the form's size. intTitleHeight
        ' has no effect on the result.
        Fm.WindowState = FormWindowState.Maximized
        Pn.Top = ((iHeight - Pn.Height) / 2)
        Pn.Left = ((iWidth - Pn.Width) / 2)

    End Sub

    Public Sub KSPCenterForm_withPanel(ByRef Fm As System.Windows.Forms.Form, ByRef Pn As System.Windows.Forms.Panel)

        ' The form must be maximized before the panel is centered, so that Fm.Width and Fm.Height
        ' already hold the maximized size.
        Fm.WindowState = FormWindowState.Maximized
        KSPCenterForm_withPanel2(Fm, Pn)

    End Sub
    Public Sub KSPCenterForm_withPanel2(ByRef Fm As System.Windows.Forms.Form, ByRef Pn As System.Windows.Forms.Panel)

        Pn.Top = ((Fm.Height - Pn.Height) / 2)
        Pn.Left = ((Fm.Width - Pn.Width) / 2)

    End Sub


    Public Function KSPFormModal(ByVal frm1 As System.Windows.Forms.Form) As Integer
        Dim iRet As Integer = 0
        ' ShowDialog blocks until the form closes, and the form is then disposed, so the caller
        ' cannot show it again. The return value is always 0.
        frm1.ShowDialog()

        frm1.Dispose()
        Return iRet
    End Function
    Public Function KSPFormModeless(ByVal frm1 As System.Windows.Forms.Form) As Integer
        Dim iRet As Integer = 0
        ' Show returns at once, and the form stays alive until it is closed.
        frm1.Show()

        Return iRet
    End Function

    Private Sub DoListBoxClear(ByVal ListBox1 As System.Windows.Forms.ListBox)
        ListBox1.Items.Clear()

    End Sub
    Private Sub DoDispListBox(ByVal ListBox1 As System.Windows.Forms.ListBox, ByVal intMaxLine As Integer, ByVal sLine As String)
        ' The list is cleared only once it holds more than intMaxLine items, so it peaks at
        ' intMaxLine + 1 lines. With 100, the 102nd line starts a fresh list.
        If ListBox1.Items.Count > intMaxLine Then

            ListBox1.Items.Clear()

        End If

        ListBox1.Items.Add(sLine)
        ' Selecting the newest item scrolls the list to it.
        ListBox1.SetSelected(ListBox1.Items.Count - 1, True)


    End Sub

    Public Sub KSPSetProgressBarValue(ByVal pb As ProgressBar, ByVal intVal As Integer)

        ' Setting one past the target and then back makes the last change a decrease, which the
        ' bar draws without its animated fill. At the maximum, the maximum is raised by one for
        ' the step and then restored. intVal must lie between Minimum and Maximum, or setting
        ' Value throws.
        If pb.Value < intVal Then
            If intVal < pb.Maximum Then
                pb.Value = intVal + 1
                pb.Value = intVal
            Else
                pb.Maximum = pb.Maximum + 1
                pb.Value = intVal + 1
                pb.Value = intVal
                pb.Maximum = pb.Maximum - 1

            End If

        Else
            pb.Value = intVal


        End If
        pb.Refresh()

        Exit Sub


    End Sub
    Public Sub KSPMostPriorityMe()

    End Sub
    Public Sub KSPDoEvents()

    End Sub
    Public Sub KSPSleep(ByVal intMsec As Integer)

        ' Blocks the calling thread, so a form on that thread stops repainting for the whole wait.
        Thread.Sleep(intMsec)


    End Sub
    ''' <summary>
    ''' Busy-waits for intMSec milliseconds by polling Environment.TickCount, keeping the thread and
    ''' one CPU core busy.
    ''' </summary>
    Public Sub KSPDelayMSEC(ByVal intMSec As Integer)
        Try
            Dim tEnd As Long
            Dim tTick As Long
            Dim t As Long
            t = intMSec
            tTick = Environment.TickCount
            tEnd = tTick

            Do While tEnd - tTick < t
                ' TickCount is a signed 32-bit count that wraps to a negative value. If it wraps
                ' mid-wait, the later reading is smaller and the loop ends early instead of
                ' spinning on.
                If tEnd < tTick Then
                    Exit Do
                End If

                KSPDoEvents()


                tEnd = Environment.TickCount

            Loop
        Catch ex As Exception

        End Try


        Exit Sub


    End Sub
    Public Sub KSPDelay(ByVal intSec As Integer)
        Dim i As Integer
        Dim tEnd As Long
        Dim t As Long
        Dim tTick As Long
        ' Waits of zero or fewer seconds return at once.
        If intSec < 1 Then
            Exit Sub
        End If


        Try
            ' Each second is a separate 1000 ms spin with its own start tick, so a wrap cuts short
            ' only the current second.
            For i = 1 To intSec
                t = 1000
                tTick = Environment.TickCount

                tEnd = tTick

                Do While tEnd - tTick < t
                    If tEnd < tTick Then
                        Exit Do
                    End If

                    KSPDoEvents()

                    tEnd = Environment.TickCount

                Loop


            Next

        Catch ex As Exception

        End Try

        Exit Sub


    End Sub
    Public Function KSPIsLeapYear(ByVal intYear As Integer) As Boolean
        '閏年の場合はTRUEを返す
        If intYear Mod 4 = 0 Then
            ' Gregorian rule: years divisible by 100 are leap only when also divisible by 400, so
            ' 2000 is a leap year and 1900 is not.
            If intYear Mod 100 = 0 Then
                If intYear Mod 400 = 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True


            End If
        Else
            Return False
        End If
    End Function

    Public Function KSPRetNumberOfDate(ByVal intY As Integer, ByVal intM As Integer) As Integer


        ' Month 2 depends on KSPIsLeapYear, and any month outside 1 to 12 returns 0 rather than
        ' throwing.
        Select Case intM
            Case 1
                Return 31
            Case 2
                If KSPIsLeapYear(intY) Then
                    Return 29
                Else
                    Return 28

                End If

            Case 3
                Return 31
            Case 4
                Return 30

            Case 5
                Return 31

            Case 6
                Return 30

            Case 7
                Return 31

            Case 8
                Return 31
            Case 9
                Return 30
            Case 10
                Return 31

            Case 11
                Return 30

            Case 12
                Return 31
            Case Else
                Return 0
        End Select

    End Function

    Public Function KSPRetWeek(ByVal intYYYY As Integer, ByVal intMM As Integer, intDD As Integer) As Integer
        ' The time of day has no effect on DayOfWeek. An invalid year, month or day makes the
        ' constructor throw. The result runs from 0 for Sunday to 6 for Saturday.
        Dim mydate As New Date(intYYYY, intMM, intDD, 12, 30, 30)
        Return DirectCast(mydate.DayOfWeek, Integer)
    End Function
    Public Sub KSPDoSendkeys()

    End Sub

End Module
