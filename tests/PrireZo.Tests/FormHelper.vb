Imports System.Threading

Friend Module FormHelper

    Public ReadOnly STX As String = ChrW(2)
    Public ReadOnly ETX As String = ChrW(3)

    ''' <summary>The folder the program runs from: SYSTEM.INI, Logging.ini and the logs.</summary>
    Public Function AppDir() As String
        Return PrireZo.KSPMyAppDir()
    End Function

    ''' <summary>Opens the main form as the program does, pointed at a peer on 127.0.0.1.</summary>
    Public Function OpenForm(Optional ByVal intPort As Integer = 0) As PrireZo.frmMain
        Dim f As New PrireZo.frmMain()
        f.Show()
        Application.DoEvents()
        f.txtIP.Text = "127.0.0.1"
        If intPort > 0 Then f.txtPortNo.Text = intPort.ToString()
        Return f
    End Function

    ''' <summary>Runs the form's message loop until the condition holds or the time is up.</summary>
    Public Function PumpUntil(ByVal cond As Func(Of Boolean), ByVal intMSec As Integer) As Boolean
        Dim tEnd As DateTime = DateTime.Now.AddMilliseconds(intMSec)
        Do
            Application.DoEvents()
            If cond() Then Return True
            Thread.Sleep(20)
        Loop While DateTime.Now < tEnd
        Return cond()
    End Function

    Public Function ListLines(ByVal f As PrireZo.frmMain) As List(Of String)
        Dim lines As New List(Of String)
        For Each o As Object In f.ListBox1.Items
            lines.Add(o.ToString())
        Next
        Return lines
    End Function

    Public Function ListHas(ByVal f As PrireZo.frmMain, ByVal sLine As String) As Boolean
        Return ListLines(f).Contains(sLine)
    End Function

End Module
