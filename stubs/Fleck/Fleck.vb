' Stand-in for the Fleck WebSocket library, which NuGet does not serve here. It holds only the
' members that FleckWebSocketVb.ServerByFleck calls, and hands the WebSocket work (handshake and
' frames, text and binary) on to WebSocketSharp.
Imports WebSocketSharp.Server

Public Enum LogLevel
    Debug
    Info
    Warn
    [Error]
End Enum

''' <summary>
''' Level is handed on to each server's WebSocketSharp log when the server starts.
''' </summary>
Public Class FleckLog
    Public Shared Level As LogLevel = LogLevel.Info
End Class

Public Interface IWebSocketConnection
    Property OnOpen As Action
    Property OnClose As Action
    Property OnMessage As Action(Of String)
    Sub Send(message As String)
    Sub Send(message As Byte())
End Interface

''' <summary>
''' Listens on the address of location (ws://ip:port), path "/". Every client gets a new connection
''' that Start's config sets up before it opens. supportDualStack is taken and not used: the server
''' listens on the address of location alone.
''' </summary>
Public Class WebSocketServer
    Implements IDisposable

    Private ReadOnly location As Uri
    Private server As WebSocketSharp.Server.WebSocketServer

    Public Sub New(location As String, supportDualStack As Boolean)
        Me.location = New Uri(location)
    End Sub

    Public Sub Start(config As Action(Of IWebSocketConnection))
        server = New WebSocketSharp.Server.WebSocketServer(Net.IPAddress.Parse(location.Host), location.Port)
        server.Log.Level = CType([Enum].Parse(GetType(WebSocketSharp.LogLevel), FleckLog.Level.ToString()), WebSocketSharp.LogLevel)
        server.AddWebSocketService(Of WebSocketConnection)("/", Sub(connection) config(connection))
        server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If server IsNot Nothing Then server.Stop()
    End Sub
End Class

Friend Class WebSocketConnection
    Inherits WebSocketBehavior
    Implements IWebSocketConnection

    Public Property OpenHandler As Action = Sub()
                                            End Sub Implements IWebSocketConnection.OnOpen
    Public Property CloseHandler As Action = Sub()
                                             End Sub Implements IWebSocketConnection.OnClose
    Public Property MessageHandler As Action(Of String) = Sub(message)
                                                         End Sub Implements IWebSocketConnection.OnMessage

    Public Sub SendText(message As String) Implements IWebSocketConnection.Send
        Send(message)
    End Sub

    Public Sub SendBytes(message As Byte()) Implements IWebSocketConnection.Send
        Send(message)
    End Sub

    Protected Overrides Sub OnOpen()
        OpenHandler.Invoke()
    End Sub

    Protected Overrides Sub OnClose(e As WebSocketSharp.CloseEventArgs)
        CloseHandler.Invoke()
    End Sub

    Protected Overrides Sub OnMessage(e As WebSocketSharp.MessageEventArgs)
        If e.IsText Then MessageHandler.Invoke(e.Data)
    End Sub
End Class
