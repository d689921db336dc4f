Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The far end of a test: a TCP listener on 127.0.0.1 that accepts one client, keeps every byte
''' it receives and can answer it.
''' </summary>
Friend Class TestPeer
    Implements IDisposable

    ''' <summary>
    ''' A listener on the loopback address with port 0, so the system picks a free port that Port
    ''' reports. A background thread accepts one client and appends each received byte to m_Received
    ''' under a lock, and Text takes its snapshot under the same lock. Closed becomes true when a
    ''' read returns 0 or throws. Send needs the client to have been accepted first, and Dispose
    ''' closes both ends.
    ''' </summary>
    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Received As New List(Of Byte)
    Private m_Client As TcpClient
    Private m_Closed As Boolean

    Public Sub New()
        m_Listener = New TcpListener(IPAddress.Loopback, 0)
        m_Listener.Start()
        Dim t As New Thread(AddressOf Serve)
        ' A background thread does not keep the test process alive if Serve is still blocked in
        ' Accept or Read.
        t.IsBackground = True
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Serve()
        Try
            m_Client = m_Listener.AcceptTcpClient()
            Dim stream As NetworkStream = m_Client.GetStream()
            Dim buffer(4095) As Byte
            Do
                Dim n As Integer = stream.Read(buffer, 0, buffer.Length)
                ' A read of 0 bytes means the form closed its side.
                If n <= 0 Then Exit Do
                SyncLock m_Received
                    For i As Integer = 0 To n - 1
                        m_Received.Add(buffer(i))
                    Next
                End SyncLock
            Loop
        Catch ex As Exception
        End Try
        m_Closed = True
    End Sub

    ''' <summary>What has arrived so far, one character a byte.</summary>
    Public Function Text() As String
        SyncLock m_Received
            ' Each byte 0 to 255 becomes the character with the same code, so 0xFF stays one
            ' character.
            Return New String(m_Received.ConvertAll(Function(b) ChrW(b)).ToArray())
        End SyncLock
    End Function

    Public ReadOnly Property Closed As Boolean
        Get
            Return m_Closed
        End Get
    End Property

    Public Sub Send(ByVal sFrame As String)
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(sFrame)
        ' m_Client is Nothing until a client has been accepted, so Send must follow the form's
        ' connection.
        m_Client.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Client IsNot Nothing Then m_Client.Close()
        m_Listener.Stop()
    End Sub
End Class
