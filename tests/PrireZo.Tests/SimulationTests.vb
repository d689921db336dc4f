Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' VelmeLinシミュレーション: the form answers as the unit, from SIMULATION.INI.
''' </summary>
Public Class SimulationTests

    ''' <summary>Sends raw bytes and collects what comes back while the form's loop runs.</summary>
    Private Function Exchange(ByVal stream As NetworkStream, ByVal bytes As Byte(), ByVal cond As Func(Of String, Boolean), ByVal intMSec As Integer) As String
        ' Sends framed commands over TCP to the form while it acts as the unit, and collects the
        ' byte replies. The form runs on the test's thread, so it can accept and answer only while
        ' Exchange pumps its message loop. Exchange reads inside the condition it passes to
        ' PumpUntil and returns whatever arrived when time ran out, even if the condition never
        ' held.
        Dim sGot As String = ""
        stream.Write(bytes, 0, bytes.Length)
        PumpUntil(Function()
                      Do While stream.DataAvailable
                          Dim buffer(4095) As Byte
                          Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                          For i As Integer = 0 To n - 1
                              ' ChrW keeps each byte as one character, so reply lengths count
                              ' bytes.
                              sGot &= ChrW(buffer(i))
                          Next
                      Loop
                      Return cond(sGot)
                  End Function, intMSec)
        Return sGot
    End Function

    Private Function Frame(ByVal sCmd As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(STX & sCmd & ETX)
    End Function

    <Fact>
    Public Sub Simulation_AnswersCommandsFromItsIniUntilPressedAgain()
        Using f As PrireZo.frmMain = OpenForm()
            ' The first press makes the form listen on port 50000, the port the client below uses.
            f.btnSIMULATION.PerformClick()
            Using client As New TcpClient("127.0.0.1", 50000)
                Dim stream As NetworkStream = client.GetStream()
                Dim sReply As String = STX & "D00123400150026121510300010010000" & ETX
                Assert.Equal(sReply, Exchange(stream, Frame("GTDM"), Function(s) s.Length >= sReply.Length, 3000))
                ' The 35 in brackets equals the reply's 33 characters plus STX and ETX.
                Assert.True(ListHas(f, "Send:[35][<2>D00123400150026121510300010010000<3>]"))

                ' [DMD] names a file: each of its lines goes back framed.
                Dim sLines As String = ""
                ' SIM_DMD.TXT in the application folder holds the lines the DMD section names, and
                ' each line is expected back as its own frame.
                For Each sLine As String In File.ReadAllLines(Path.Combine(AppDir(), "SIM_DMD.TXT"))
                    sLines &= STX & sLine & ETX
                Next
                Assert.Equal(sLines, Exchange(stream, Frame("DMD1261215"), Function(s) s.Length >= sLines.Length, 5000))

                ' A command that no section names gets no reply.
                Assert.Equal("", Exchange(stream, Frame("ZZ01"), Function(s) s <> "", 1000))
            End Using

            ' A second press stops listening, so a new connection is refused with a
            ' SocketException.
            f.btnSIMULATION.PerformClick()
            Assert.Throws(Of SocketException)(Sub()
                                                  Using c As New TcpClient("127.0.0.1", 50000)
                                                  End Using
                                              End Sub)
            f.Close()
        End Using
    End Sub

End Class
