' Runs a Fleck WebSocket server that keeps each open connection in a shared list, echoes every
' incoming text message to all of them, and lets the host push text or binary data to that same
' list. SvrListen must run before SendData, since it creates both the list and the server. Both
' are Shared, so every instance of the class works on the same server and list, and a second
' SvrListen replaces them.
Imports Fleck
Namespace FleckWebSocketVb

    Public Class ServerByFleck

        Private Shared wsServer As WebSocketServer = Nothing
        Private Shared allSockets As List(Of Fleck.IWebSocketConnection)

        Private Property cPort As Integer
        Private Property cIPAddr As String

        ' 无参构造函数，所有属性赋默认值
        Public Sub New()
            cPort = 8888             ' 默认端口
            cIPAddr = "0.0.0.0"      ' 默认监听所有 IP
            Console.WriteLine("无参构造函数被调用")
        End Sub

        ' 带参数构造函数，指定 IP 和端口
        Public Sub New(ipAddr As String, port As Integer)
            cPort = port
            cIPAddr = ipAddr
        End Sub

        Public Sub SvrListen()
            FleckLog.Level = LogLevel.Debug
            ' 存储所有已连接的客户端
            allSockets = New List(Of IWebSocketConnection)()

            ' 创建 WebSocket 服务器实例
            wsServer = New WebSocketServer($"ws://{cIPAddr}:{cPort}", True)

            ' 开始监听并设置事件处理程序
            wsServer.Start(
                Sub(socket)
                    ' 连接打开时
                    socket.OnOpen = Sub()
                                        Console.WriteLine("Open!")
                                        ' Handlers for different connections can run at the same
                                        ' time, so every access to the shared list goes through
                                        ' SyncLock on the list.
                                        SyncLock allSockets
                                            allSockets.Add(socket)
                                        End SyncLock
                                        socket.Send("OK--mitalin")
                                    End Sub

                    ' 连接关闭时
                    socket.OnClose = Sub()
                                         Console.WriteLine("Close!")
                                         SyncLock allSockets
                                             allSockets.Remove(socket)
                                         End SyncLock
                                     End Sub

                    ' 接收消息时，广播给所有连接的客户端
                    socket.OnMessage = Sub(message)
                                           Console.WriteLine(message)
                                           SyncLock allSockets
                                               ' Every client, including the sender, gets the
                                               ' message with "Echo: " in front. ToList makes the
                                               ' loop walk a copy rather than the live list.
                                               allSockets.ToList().ForEach(Sub(s) s.Send("Echo: " & message))
                                           End SyncLock
                                       End Sub
                End Sub)
        End Sub

        ' 主动向所有客户端发送二进制数据
        Public Sub SendData(data As Byte())
            Try
                ' Before SvrListen, allSockets is Nothing, so SyncLock throws and the Catch only
                ' logs the error.
                SyncLock allSockets
                    For Each s In allSockets.ToList()
                        s.Send(data)
                    Next
                End SyncLock
            Catch ex As Exception
                Console.WriteLine("Send-Byte--Err:" & ex.ToString())
            End Try
        End Sub
        ' 主动向所有客户端发送文本
        Public Sub SendData(data As String)
            Try
                SyncLock allSockets
                    For Each s In allSockets.ToList()
                        s.Send(data)
                    Next
                End SyncLock
            Catch ex As Exception
                Console.WriteLine("Send-Text-Err:" & ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Disposes only the shared server and does nothing before SvrListen. The connection list
        ''' is not cleared here.
        ''' </summary>
        Public Sub Dispose()
            If wsServer IsNot Nothing Then
                wsServer.Dispose()
            End If
        End Sub

    End Class

End Namespace
