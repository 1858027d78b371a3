Imports System.IO
Imports CommonUse

''' <summary>
''' The main window. On load it reads the saved user from Mellalix.ini and opens FrmRegister or
''' FrmLogin over itself, starts the WebSocket server and connects the TCP client, whose data it
''' hands on to the WebSocket clients.
''' </summary>
Public Class EvtaLinMain
    Public Shared webServerIP As String = "www.app-server.example"
    Public Shared cID As String = ""
    Public Shared cName As String = ""
    Public Shared cPwd As String = ""
    Public Shared isLogined As Boolean = False

    Dim doFile As New DoMyFile
    Dim wsServer As FleckWebSocketVb.ServerByFleck
    Dim WithEvents tcpClient As New SocketTcpClient

    Private Sub EvtaLinMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iniFile As String = Application.StartupPath & "\Mellalix.ini"
        cID = doFile.GetMyINI("UserInfo", "cID", iniFile)
        cName = doFile.GetMyINI("UserInfo", "cName", iniFile)
        cPwd = doFile.UnprotectPwd(doFile.GetMyINI("UserInfo", "cPwd", iniFile))

        wsServer = New FleckWebSocketVb.ServerByFleck()
        wsServer.SvrListen()

        Dim tcpSvrIP As String = doFile.GetMyINI("SvrInfo", "tcpSvrIP", iniFile)
        If tcpSvrIP <> "" Then
            tcpClient.ConnectToServer(tcpSvrIP, CInt(Val(doFile.GetMyINI("SvrInfo", "tcpSvrPort", iniFile))))
        End If

        If cID = "" Then
            Dim registerForm As New FrmRegister
            registerForm.Show(Me)
        Else
            Dim loginForm As New FrmLogin(cID)
            loginForm.Show(Me)
        End If
    End Sub

    Private Sub tcpClient_TcpSvrDataComing(data As Byte()) Handles tcpClient.TcpSvrDataComing
        wsServer.SendData(data)
    End Sub

    Private Sub tcpClient_ConnectTcpSvrOk() Handles tcpClient.ConnectTcpSvrOk
        myWriteLog("ConnectTcpSvrOk", "TcpClient")
    End Sub

    Private Sub tcpClient_ConnectTcpSvrFailed() Handles tcpClient.ConnectTcpSvrFailed
        myWriteLog("ConnectTcpSvrFailed", "TcpClient")
    End Sub

    Private Sub EvtaLinMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        tcpClient.turnOff()
        If wsServer IsNot Nothing Then wsServer.Dispose()
    End Sub

    ''' <summary>
    ''' Appends Msg, cSource and the time as one line to cAppLog.txt beside the program.
    ''' </summary>
    Public Shared Sub myWriteLog(Msg As String, cSource As String)
        Dim mLog As New StreamWriter(Application.StartupPath & "\" & "cAppLog.txt", True, System.Text.Encoding.UTF8)

        mLog.Write(vbNewLine & Msg & "--" & cSource)
        mLog.Write("--操作时间：" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        mLog.Close()
    End Sub
End Class
