' Tests drive EvtaLin's forms and classes against real local endpoints: Mellalix.ini beside the
' test program, a WebSocket server on local port 8888, loopback TCP listeners on ports the system
' picks, and the WebApi module reached through EvtaLinMain.webServerIP. xUnit builds a new
' instance for each test, so the constructor's delete makes every test start without a saved user.
' Clicks run through MessagesOf, which closes each message box and returns its text for exact
' comparison. Names come from Unique because the WebApi module keeps its users in memory, and
' names, mobiles and emails must not clash.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.WebSockets
Imports System.Threading
Imports System.Collections.Concurrent
Imports EvtaLin

Public Class EvtaLinTests

    ''' <summary>
    ''' This is the same path that EvtaLinMain_Load builds from Application.StartupPath, so the
    ''' tests read and write the very file the forms use.
    ''' </summary>
    Private ReadOnly iniFile As String = Path.Combine(Application.StartupPath, "Mellalix.ini")
    Private ReadOnly doFile As New CommonUse.DoMyFile

    Public Sub New()
        ' File.Delete does nothing when the file is absent. The register-or-login test and the
        ' refusal test both depend on starting without this file.
        File.Delete(iniFile)
    End Sub

    Private Shared Function Connect() As ClientWebSocket
        Dim ws As New ClientWebSocket()
        ' The wait is capped at 5 seconds and its result is not checked, so a connection that did
        ' not open surfaces as a failure in the first Receive.
        ws.ConnectAsync(New Uri("ws://127.0.0.1:8888/"), CancellationToken.None).Wait(5000)
        Return ws
    End Function

    ''' <summary>
    ''' One ReceiveAsync goes into a 4096-byte buffer, so a longer message would come back cut
    ''' short. Only the Count bytes received are kept: a 3-byte binary frame yields Data of length
    ''' 3. The 5-second wait turns a missing message into a failed assertion rather than a hang.
    ''' </summary>
    Private Shared Function Receive(ws As ClientWebSocket) As (Kind As WebSocketMessageType, Data As Byte())
        Dim buffer(4095) As Byte
        Dim got = ws.ReceiveAsync(New ArraySegment(Of Byte)(buffer), CancellationToken.None)
        Assert.True(got.Wait(5000), "nothing received")
        Return (got.Result.MessageType, buffer.Take(got.Result.Count).ToArray())
    End Function

    Private Shared Function ReceiveText(ws As ClientWebSocket) As String
        Dim message = Receive(ws)
        ' A binary frame fails here.
        Assert.Equal(WebSocketMessageType.Text, message.Kind)
        Return Text.Encoding.UTF8.GetString(message.Data)
    End Function

    <Fact>
    Public Sub MainWindowOpensRegisterWithoutSavedUserAndLoginWithIt()
        ' Load runs on Show. With the INI deleted, cID reads as "", and the register form is the
        ' only form the window owns.
        Dim main As New EvtaLinMain
        main.Show()
        Assert.Equal("EvtaLinMain", main.Text)
        Assert.IsType(Of FrmRegister)(main.OwnedForms.Single())
        main.Close()

        ' A saved cID sends the second Load down the login branch, with the ID shown in FrmLogin's
        ' user name box.
        doFile.SetMyINI("UserInfo", "cID", "10042", iniFile)
        main = New EvtaLinMain
        main.Show()
        Dim login = Assert.IsType(Of FrmLogin)(main.OwnedForms.Single())
        Assert.Equal("10042", login.UsernameTextBox.Text)
        main.Close()
    End Sub

    <Fact>
    Public Sub IniFileKeepsEachKeyInItsSection()
        ' The order matters. After the first two calls, the lines are [UserInfo], cID=10001,
        ' [SvrInfo], tcpSvrIP=…, and FindKey leaves sectionEnd at 2. So cName is inserted at index
        ' 2, before [SvrInfo], and the second cID call replaces index 1 in place.
        doFile.SetMyINI("UserInfo", "cID", "10001", iniFile)
        doFile.SetMyINI("SvrInfo", "tcpSvrIP", "127.0.0.1", iniFile)
        doFile.SetMyINI("UserInfo", "cName", "张三", iniFile)
        doFile.SetMyINI("UserInfo", "cID", "10002", iniFile)
        Assert.Equal("10002", doFile.GetMyINI("UserInfo", "cID", iniFile))
        Assert.Equal("张三", doFile.GetMyINI("UserInfo", "cName", iniFile))
        Assert.Equal("127.0.0.1", doFile.GetMyINI("SvrInfo", "tcpSvrIP", iniFile))
        ' cID exists only under UserInfo, so a lookup under SvrInfo must not pick up the other
        ' section's value.
        Assert.Equal("", doFile.GetMyINI("SvrInfo", "cID", iniFile))
        Assert.Equal("", doFile.GetMyINI("UserInfo", "cPwd", iniFile))
        Assert.Equal({"[UserInfo]", "cID=10002", "cName=张三", "[SvrInfo]", "tcpSvrIP=127.0.0.1"}, File.ReadAllLines(iniFile))
    End Sub

    <Fact>
    Public Sub WebSocketServerGreetsEchoesAndPushes()
        ' The Finally disposes the server so that port 8888 is free for the next test.
        Dim server As New FleckWebSocketVb.ServerByFleck()
        server.SvrListen()
        Try
            Using ws = Connect()
                ' A new client first gets the greeting, and text it sends comes back with an
                ' "Echo: " prefix.
                Assert.Equal("OK--mitalin", ReceiveText(ws))
                ws.SendAsync(New ArraySegment(Of Byte)(Text.Encoding.UTF8.GetBytes("hi 你好")), WebSocketMessageType.Text, True, CancellationToken.None).Wait()
                Assert.Equal("Echo: hi 你好", ReceiveText(ws))
                ' A string from SendData arrives as a text frame and bytes arrive as a binary
                ' frame.
                server.SendData("pushed")
                Assert.Equal("pushed", ReceiveText(ws))
                server.SendData(New Byte() {1, 2, 3})
                Dim message = Receive(ws)
                Assert.Equal(WebSocketMessageType.Binary, message.Kind)
                Assert.Equal(New Byte() {1, 2, 3}, message.Data)
            End Using
        Finally
            server.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TcpClientConnectsReceivesSendsAndReportsRefusal()
        ' Port 0 lets the system choose a free port. The same port is reused after Stop to provoke
        ' a refused connection.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim events As New List(Of String)
        ' The collection lets the test wait, with a timeout, for data raised on the client's own
        ' thread.
        Dim chunks As New BlockingCollection(Of Byte())
        Dim client As New SocketTcpClient
        AddHandler client.ConnectTcpSvrOk, Sub() events.Add("ok")
        AddHandler client.ConnectTcpSvrFailed, Sub() events.Add("failed")
        AddHandler client.TcpSvrDataComing, Sub(data) chunks.Add(data)

        client.ConnectToServer("127.0.0.1", port)
        Using peer = listener.AcceptTcpClient()
            peer.GetStream().Write({7, 8, 9}, 0, 3)
            Dim chunk As Byte() = Nothing
            Assert.True(chunks.TryTake(chunk, 5000))
            Assert.Equal(New Byte() {7, 8, 9}, chunk)
            client.SendMessage("hello 你好")
            Dim expected = Text.Encoding.UTF8.GetBytes("hello 你好")
            ' Read may return fewer bytes than asked, so the loop runs until every expected byte
            ' is in. ReceiveTimeout ends a missing byte in an exception instead of a hang.
            Dim sent(expected.Length - 1) As Byte
            peer.ReceiveTimeout = 5000
            Dim count As Integer = 0
            While count < sent.Length
                count += peer.GetStream().Read(sent, count, sent.Length - count)
            End While
            Assert.Equal(expected, sent)
        End Using
        ' The server has closed the connection; turnOff must still end the receive thread.
        Assert.True(Task.Run(Sub() client.turnOff()).Wait(5000), "turnOff did not return")
        listener.Stop()
        Assert.Equal({"ok"}, events)

        Dim refused As New SocketTcpClient
        AddHandler refused.ConnectTcpSvrFailed, Sub() events.Add("failed")
        ' The assertion follows the call directly, so a refused connection must raise
        ' ConnectTcpSvrFailed before ConnectToServer returns.
        refused.ConnectToServer("127.0.0.1", port)
        Assert.Equal({"ok", "failed"}, events)
    End Sub

    <Fact>
    Public Sub MainWindowHandsTcpDataOnToWebSocketClients()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        doFile.SetMyINI("UserInfo", "cID", "10042", iniFile)
        doFile.SetMyINI("SvrInfo", "tcpSvrIP", "127.0.0.1", iniFile)
        ' The port is saved as text, and Load turns it back into a number with Val and CInt.
        doFile.SetMyINI("SvrInfo", "tcpSvrPort", CType(listener.LocalEndpoint, IPEndPoint).Port.ToString(), iniFile)
        Dim main As New EvtaLinMain
        main.Show()
        Try
            ' AcceptTcpClient returns once Load, run inside Show, has connected.
            Using peer = listener.AcceptTcpClient(), ws = Connect()
                Assert.Equal("OK--mitalin", ReceiveText(ws))
                ' The bytes 0 and 255 show that the data passes through as binary, with no text
                ' conversion.
                peer.GetStream().Write({0, 1, 2, 255}, 0, 4)
                Assert.Equal(New Byte() {0, 1, 2, 255}, Receive(ws).Data)
            End Using
            ' myWriteLog starts each entry with a new line, so the file's last line is the newest
            ' entry.
            Assert.Contains("ConnectTcpSvrOk", File.ReadAllLines(Path.Combine(Application.StartupPath, "cAppLog.txt")).Last())
        Finally
            ' FormClosing turns the TCP client off and disposes the WebSocket server, which frees
            ' port 8888.
            main.Close()
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub RegisterSavesTheNewUser()
        Dim name As String = Unique("user")
        Dim frm As New FrmRegister
        frm.Show()
        frm.cName.Text = name
        frm.cMobile.Text = Unique("138")
        frm.cEmail.Text = name & "+x@example.com"
        ' The space and "&" here, and the "+" in the email, must be encoded in the form body. The
        ' server checks below confirm they arrived unchanged.
        frm.cPwd1.Text = "pw 1&2"
        frm.cPwd2.Text = "pw 1&2"
        Dim messages = MessagesOf(Sub() frm.OK.PerformClick())
        ' The new ID is known only from the INI after the click, and the expected message is built
        ' from it.
        Dim cID As String = doFile.GetMyINI("UserInfo", "cID", iniFile)
        Assert.Equal({"注册成功！你的临时ID号是：" & cID & "，请使用此ID号登录，有效期一个月。"}, messages)
        Assert.Equal(name, doFile.GetMyINI("UserInfo", "cName", iniFile))
        Assert.Equal(frm.cMobile.Text, doFile.GetMyINI("UserInfo", "cMobile", iniFile))
        Assert.Equal(name & "+x@example.com", doFile.GetMyINI("UserInfo", "cEmail", iniFile))
        Assert.DoesNotContain("pw 1&2", File.ReadAllText(iniFile))
        Assert.True(frm.IsDisposed)
        ' The server got the password and the email as they were typed.
        Dim http As New StackHttpClient(EvtaLinMain.webServerIP)
        Assert.True(http.UserLogin(cID, name, "pw 1&2"))
        Assert.Equal("exists", http.CheckFieldValueByPOST("email", name & "+x@example.com", ""))
    End Sub

    <Fact>
    Public Sub RegisterRefusesEmptyFieldsUnequalPasswordsAndTakenValues()
        Dim taken As String = Unique("user")
        Dim takenMobile As String = Unique("137")
        Dim http As New StackHttpClient(EvtaLinMain.webServerIP)
        Assert.StartsWith("ok-", http.CheckUserRegisterByPOST(taken, takenMobile, "pw", taken & "@example.com"))
        Dim frm As New FrmRegister
        frm.Show()
        ' Each try resets all five fields with "pw" as the first password, and each click must
        ' show exactly one message box.
        Dim tryWith = Function(name As String, mobile As String, email As String, pwd2 As String)
                          frm.cName.Text = name
                          frm.cMobile.Text = mobile
                          frm.cEmail.Text = email
                          frm.cPwd1.Text = "pw"
                          frm.cPwd2.Text = pwd2
                          Return MessagesOf(Sub() frm.OK.PerformClick()).Single()
                      End Function
        Dim free As String = Unique("free")
        ' An empty field is caught first and unequal passwords next. The server refusals follow in
        ' the order name, mobile, email, with the earlier fields free each time.
        Assert.Equal("姓名、手机号、邮箱、密码均不能为空，请重新输入。", tryWith(free, "", "a@b", "pw"))
        Assert.Equal("密码和确认密码不一致，请重新输入。", tryWith(free, "1", "a@b", "pw2"))
        ' The expected text ends with a space, as the form shows it.
        Assert.Equal("用户名已经存在，请重新输入。 ", tryWith(taken, Unique("136"), free & "@b", "pw"))
        Assert.Equal("手机号码已经存在，请重新输入。", tryWith(free, takenMobile, free & "@b", "pw"))
        Assert.Equal("邮箱已经存在，请重新输入。", tryWith(free, Unique("136"), taken & "@example.com", "pw"))
        Assert.False(File.Exists(iniFile))
        frm.Cancel.PerformClick()
    End Sub

    <Fact>
    Public Sub LoginAcceptsTheRightPasswordOnly()
        Dim name As String = Unique("user")
        ' Registration answers "ok-<id>", so the part after "-" is the ID: "ok-10005" gives
        ' "10005".
        Dim cID As String = New StackHttpClient(EvtaLinMain.webServerIP).CheckUserRegisterByPOST(name, Unique("135"), "se+cr&et", name & "@example.com").Split("-"c)(1)
        ' FrmLogin is given only the ID. The name later expected in the INI is placed in this
        ' shared field.
        EvtaLinMain.cName = name
        Dim frm As New FrmLogin(cID)
        frm.Show()
        frm.PasswordTextBox.Text = "wrong"
        Assert.Equal({"登录失败，请重新输入密码"}, MessagesOf(Sub() frm.OK.PerformClick()))
        Assert.False(EvtaLinMain.isLogined)
        frm.UsernameTextBox.Text = ""
        Assert.Equal({"用户名不能为空。"}, MessagesOf(Sub() frm.OK.PerformClick()))
        frm.UsernameTextBox.Text = cID
        frm.PasswordTextBox.Text = "se+cr&et"
        Assert.Equal({"登录成功！"}, MessagesOf(Sub() frm.OK.PerformClick()))
        Assert.True(EvtaLinMain.isLogined)
        Assert.Equal(cID, EvtaLinMain.cID)
        Assert.Equal(cID, doFile.GetMyINI("UserInfo", "cID", iniFile))
        Assert.Equal(name, doFile.GetMyINI("UserInfo", "cName", iniFile))
        Assert.DoesNotContain("se+cr&et", File.ReadAllText(iniFile))
        ' The main window reads the saved password back.
        EvtaLinMain.cPwd = ""
        ' cPwd was cleared above, so the value checked next can only come from Load reading and
        ' decoding the INI.
        Dim main As New EvtaLinMain
        main.Show()
        Assert.Equal("se+cr&et", EvtaLinMain.cPwd)
        main.Close()
    End Sub

    <Fact>
    Public Sub MailReachesTheServerWithItsFieldsIntact()
        Dim subject As String = Unique("Hello & welcome ") & " 你好"
        ' The fields travel in the query string, and the WebApi module appends all of them as one
        ' JSON line to sent_mail.txt.
        Dim reply = Task.Run(Function() MailApiHelper.MailSendByGET("https://" & EvtaLinMain.webServerIP & "/", "mail user", "smtp.example", "to@example.com", subject, "a+b=c & d", "<p>正文</p>", "True", "token 1")).Result
        Assert.Equal("ok", reply)
        ' The WebApi module writes into its own folder, bin/WebApi under the checkout root.
        Dim kept = Text.Json.JsonDocument.Parse(File.ReadAllLines(Path.Combine(RepoRoot(), "bin", "WebApi", "sent_mail.txt")).Last()).RootElement
        Assert.Equal(subject, kept.GetProperty("cSubject").GetString())
        Assert.Equal("a+b=c & d", kept.GetProperty("cText").GetString())
        Assert.Equal("<p>正文</p>", kept.GetProperty("cHtml").GetString())
        Assert.Equal("mail user", kept.GetProperty("UserName").GetString())
        Assert.Equal("token 1", kept.GetProperty("cToken").GetString())

        ' The WebApi module has no "/none" call and answers 404, for which the helper is expected
        ' to return Nothing.
        Assert.Null(Task.Run(Function() MailApiHelper.MailSendByGET("https://" & EvtaLinMain.webServerIP & "/none", "u", "h", "t", "s", "x", "y", "True", "k")).Result)
    End Sub

    <Fact>
    Public Sub AddressReportReachesTheServer()
        Dim http As New StackHttpClient(EvtaLinMain.webServerIP)
        ' Each report gives its connection back, so the third is not held up by the first two.
        For i As Integer = 1 To 3
            Dim address = IPAddress.Parse("192.0.2." & i.ToString())
            Assert.True(Task.Run(Sub() http.HttpWebRq_GetTo_NorneRio(address)).Wait(10000), "report " & i & " hung")
            ' The WebApi module appends each reported cIP to tp_info.txt, so the last line shows
            ' this report.
            Assert.Equal(address.ToString(), File.ReadAllLines(Path.Combine(RepoRoot(), "bin", "WebApi", "tp_info.txt")).Last())
        Next
    End Sub

End Class
