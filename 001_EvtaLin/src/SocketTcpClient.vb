' Wraps a blocking IPv4 TCP client. ConnectToServer connects synchronously and starts a separate
' thread that reads from the socket and raises TcpSvrDataComing for each chunk, SendMessage writes
' UTF-8 text, and turnOff closes the socket so the reading thread ends. TcpSvrDataComing is raised
' on that reading thread, not on the caller's thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class SocketTcpClient
    Private t As Thread
    Private WithEvents clientSocket As Socket

    Public Event TcpSvrDataComing(data As Byte())
    Public Event ConnectTcpSvrOk()
    Public Event ConnectTcpSvrFailed()

    Public Sub ConnectToServer(ip As String, port As Integer)
        Try
            clientSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            ' Any failure here, such as an unparsable address string or a refused connection,
            ' jumps to the Catch and raises ConnectTcpSvrFailed instead of throwing.
            clientSocket.Connect(New IPEndPoint(IPAddress.Parse(ip), port))
            t = New Thread(AddressOf ReceiveMessage)
            t.Start()
            RaiseEvent ConnectTcpSvrOk()
        Catch
            RaiseEvent ConnectTcpSvrFailed()
        End Try
    End Sub
    Private Sub ReceiveMessage()
        On Error Resume Next
        While True
            If clientSocket.Connected Then
                ' In VB, data(1024) gives the upper bound, so the buffer holds 1025 bytes. Each
                ' chunk is copied into an array of exactly length bytes, so a 10-byte read
                ' produces a 10-byte dv.
                Dim data(1024) As Byte
                ' length stays 0 when Receive throws on a closed socket.
                Dim length As Integer = 0
                length = clientSocket.Receive(data)
                If length > 0 Then
                    Dim dv = New Byte(length - 1) {}
                    Buffer.BlockCopy(data, 0, dv, 0, length)
                    RaiseEvent TcpSvrDataComing(dv)
                Else
                    ' The server closed the connection, or turnOff closed the socket: the thread
                    ' ends, so turnOff's Join returns.
                    Exit While
                End If
            Else
                Exit While
            End If
        End While
    End Sub
    Public Sub SendMessage(message As String)
        On Error Resume Next
        If (clientSocket.Connected) Then
            Dim data As Byte() = Encoding.UTF8.GetBytes(message)
            clientSocket.Send(data)

        Else
            ' Sending while disconnected raises ConnectTcpSvrFailed, the same event a failed
            ' connect raises.
            RaiseEvent ConnectTcpSvrFailed()
        End If

    End Sub


    Public Sub turnOff()
        On Error Resume Next
        If clientSocket IsNot Nothing Then
            clientSocket.Close()
            clientSocket.Dispose()
            If t.IsAlive Then
                t.Abort()
                t.Join()
            End If
        End If
    End Sub

End Class
