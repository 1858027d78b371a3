' Tests drive FrmSetSve and its helpers through their buttons. They cover the password gate,
' registry auto-start, the XML and INI settings beside the test program, starting and closing
' EvtaLin, and encrypting the server address. They also cover the update download, and user
' details checked and saved through the WebApi module. Every test that clicks FrmSetSve buttons
' first opens the form with OpenSetSve, because showing it brings up its password dialog.
' MessagesOf collects the message texts for exact comparison, and Mcstx.ini values are read back
' through the form's own GetMyINI.
Imports System.IO
Imports SetNTService

Public Class SetNTServiceTests

    ''' <summary>
    ''' Shows FrmSetSve and answers its password dialog with each of passwords in turn, returning
    ''' the prompts the dialog showed.
    ''' </summary>
    Private Shared Function OpenSetSve(frm As FrmSetSve, ParamArray passwords As String()) As List(Of String)
        Dim prompts As New List(Of String)
        MessagesOf(Sub() frm.Show(), other:=
            Sub(f)
                Dim dlg = CType(f, FrmDlg)
                prompts.Add(dlg.MsgTxt.Text)
                ' Dialogs are answered in the order they appear. With ("wrong", "admin"), the
                ' first dialog gets "wrong" and the second "admin". With ("wrong") alone, the
                ' second dialog makes the count 2, more than the one password given, so it is
                ' cancelled.
                If prompts.Count > passwords.Length Then
                    dlg.Cancel.PerformClick()
                Else
                    dlg.InputText.Text = passwords(prompts.Count - 1)
                    dlg.OK.PerformClick()
                End If
            End Sub)
        Return prompts
    End Function

    <Fact>
    Public Sub PasswordGateOpensOnAdminOnly()
        Dim frm As New FrmSetSve
        ' The wrong password brings a second prompt with an error text. "admin" then opens the
        ' form with its default names and paths.
        Assert.Equal({"请输入密码：", "密码不正确！"}, OpenSetSve(frm, "wrong", "admin"))
        Assert.True(frm.Visible)
        Assert.Equal("MstxNetService", frm.SvcNameTxt.Text)
        Assert.Equal("EvtaLin_Svc", frm.regNameTxt.Text)
        Assert.Equal(Application.StartupPath & "\EvtaLin.exe", frm.cAutoRunExePathTxt.Text)
        Assert.StartsWith("本机IP:", frm.lb_LocalIP.Text)
        frm.Close()

        frm = New FrmSetSve
        ' Cancelling after a wrong password closes and disposes the form.
        Assert.Equal({"请输入密码：", "密码不正确！"}, OpenSetSve(frm, "wrong"))
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub AutoStartIsSetCheckedAndRemovedInTheRegistry()
        Dim frm As New FrmSetSve
        OpenSetSve(frm, "admin")
        ' Each click must show exactly one message box, and its text is returned.
        Dim click = Function(button As Button) MessagesOf(Sub() button.PerformClick()).Single()
        Dim exe As String = Path.Combine(Application.StartupPath, "EvtaLin.exe")
        ' A fresh name is used each run, so registry values left by earlier runs are not touched.
        frm.regNameTxt.Text = Unique("EvtaLin_Test")
        frm.cAutoRunExePathTxt.Text = ""
        ' An empty path and the service program's path both get the same refusal.
        Assert.Equal("请输入自启动程序的全路径名称,自启程序不能是NT服务程序。", click(frm.SetAutoStartBtn))
        frm.cAutoRunExePathTxt.Text = Path.Combine(Application.StartupPath, "Mstx_Service_CS.exe")
        Assert.Equal("请输入自启动程序的全路径名称,自启程序不能是NT服务程序。", click(frm.SetAutoStartBtn))

        frm.cAutoRunExePathTxt.Text = exe
        Assert.Equal("成功设置。当前设置：" & exe, click(frm.SetAutoStartBtn))
        Assert.Equal("已设置，当前设置为：" & exe, click(frm.ChkRegtBtn))
        ' Setting auto-start also records "True" under Reg/xpath in SystemRS.xml.
        Assert.Equal("True", New CSysXML(Path.Combine(Application.StartupPath, "SystemRS.xml")).GetElement("Reg", "xpath"))
        Assert.Equal("成功删除。当前设置：", click(frm.RemoveAutoStartBtn))
        Assert.Equal("当前设置为空。", click(frm.ChkRegtBtn))
        frm.regNameTxt.Text = ""
        Assert.Equal("请输入自启动程序设置名称", click(frm.RemoveAutoStartBtn))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ProcessListHoldsThisProcess()
        Dim frm As New FrmProc(True)
        frm.Show()
        Dim id As String = Process.GetCurrentProcess().Id.ToString()
        ' The test's own process must be listed, as an item whose text is its ID.
        Assert.Contains(frm.ListView1.Items.Cast(Of ListViewItem)(), Function(item) item.Text = id)
        Assert.Equal("Rmc进程未运行", frm.Label1.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub XmlSettingsFileIsMadeReadAndSaved()
        Dim file As String = Path.Combine(Application.StartupPath, "CSysXMLTest.xml")
        ' The file is deleted so that the constructor must create it with its defaults.
        IO.File.Delete(file)
        Dim xml As New CSysXML(file)
        Assert.True(IO.File.Exists(file))
        Assert.Equal("192.168.1.101", xml.GetElement("IS", "num"))
        ' GetElement gives "" for an empty element and an error text for a missing section.
        ' SaveElement returns False for a missing element. Fresh instances show the save reached
        ' the file and the other defaults were kept.
        Assert.Equal("", xml.GetElement("Reg", "xpath"))
        Assert.True(xml.SaveElement("Reg", "xpath", "True"))
        Assert.Equal("True", New CSysXML(file).GetElement("Reg", "xpath"))
        Assert.Equal("True", New CSysXML(file).GetElement("RunVS", "xhide"))
        Assert.Equal("Get Xml Error.", xml.GetElement("Missing", "num"))
        Assert.False(xml.SaveElement("IS", "missing", "1"))
    End Sub

    <Fact>
    Public Sub MainProgramIsRunCheckedAndClosed()
        Dim frm As New FrmSetSve
        OpenSetSve(frm, "admin")
        ' Started from a path with "\", EvtaLin finds its assemblies by MONO_PATH, as the README says.
        Environment.SetEnvironmentVariable("MONO_PATH", Application.StartupPath)
        ' The process list taken before the click lets the new EvtaLin process be found by
        ' difference. Under Mono its name starts with "mono".
        Dim before = Process.GetProcesses().Select(Function(p) p.Id).ToList()
        Assert.Equal({"已经启动主程序。"}, MessagesOf(Sub() frm.RunApp.PerformClick()))
        Dim evtaLin As Process = Process.GetProcesses().Single(Function(p) Not before.Contains(p.Id) AndAlso p.ProcessName.StartsWith("mono"))
        Try
            ' Answering No to the "not running, run it?" question keeps the check from starting
            ' the program.
            Dim check = Function() MessagesOf(Sub() frm.ChkRunBtn.PerformClick(), DialogResult.No).Single()
            ' Startup takes time, so the check repeats for up to 30 seconds until it reports
            ' running.
            Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
            Dim answer As String
            Do
                answer = check()
            Loop Until answer = "主程序已经运行。" OrElse DateTime.Now > deadline
            Assert.Equal("主程序已经运行。", answer)
            Assert.Equal({"已经关闭主程序。"}, MessagesOf(Sub() frm.CloseApp.PerformClick()))
            ' WaitForExit confirms the process really ended, not just that the message was shown.
            Assert.True(evtaLin.WaitForExit(10000))
            Assert.Equal("主程序未运行。要运行吗", check())

            ' A main window that will not close is asked for a while, then reported as still running.
            Dim allowClose As Boolean = False
            Dim stubborn As Form = Nothing
            ' Its own thread goes on running after it closes, so that its window really goes.
            Dim ui As New Threading.Thread(Sub()
                                               ' The window is titled like EvtaLin's main window,
                                               ' and its FormClosing cancels until allowClose is
                                               ' set.
                                               stubborn = New Form With {.Text = "EvtaLinMain"}
                                               AddHandler stubborn.FormClosing, Sub(sender, e) e.Cancel = Not allowClose
                                               stubborn.Show()
                                               ' Application.Run keeps a message loop on this
                                               ' thread, so the window can still be closed later
                                               ' through Invoke.
                                               Application.Run()
                                           End Sub) With {.IsBackground = True}
            ui.Start()
            ' CloseApp is clicked only once the window is visible.
            Do Until stubborn IsNot Nothing AndAlso stubborn.Visible
                Threading.Thread.Sleep(100)
            Loop
            ' The timer fires once, after 20 seconds, and allows the close, so the test ends even
            ' if CloseApp keeps asking.
            Using giveUp As New Threading.Timer(Sub(state) allowClose = True, Nothing, 20000, Threading.Timeout.Infinite)
                Assert.Equal({"主程序已经运行。"}, MessagesOf(Sub() frm.CloseApp.PerformClick()))
            End Using
            allowClose = True
            ' The window belongs to the ui thread, so it is closed there.
            stubborn.Invoke(Sub() stubborn.Close())
        Finally
            ' This kills EvtaLin if a failed assertion left it running.
            If Not evtaLin.HasExited Then evtaLin.Kill()
            frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AddressReportGivesItsConnectionBack()
        Dim http As New StackHttpClient("www.portal.example")
        For i As Integer = 1 To 3
            Dim address = Net.IPAddress.Parse("198.51.100." & i.ToString())
            ' Each report must finish within 10 seconds, and the WebApi module's tp_info.txt must
            ' end with its address.
            Assert.True(Task.Run(Sub() http.HttpWebRq_GetTo_NorneRio(address)).Wait(10000), "report " & i & " hung")
            Assert.Equal(address.ToString(), File.ReadAllLines(Path.Combine(RepoRoot(), "bin", "WebApi", "tp_info.txt")).Last())
        Next
    End Sub

    <Fact>
    Public Sub ServerAddressComesBackFromItsEncryption()
        Dim frm As New FrmSetSve
        For i As Integer = 1 To 3000
            Dim hidden As String = frm.CryptED("E", "update.example:8080")
            Assert.DoesNotContain("update", hidden)
            Assert.Equal("update.example:8080", frm.CryptED("D", hidden))
            ' Randomize(i) reseeds the VB random-number generator each round, so the round trip
            ' must hold under 3000 different seeds. The hidden text must never show the plain
            ' host.
            Randomize(i)
        Next
    End Sub

    <Fact>
    Public Sub ServerAddressIsSetEncryptedAndReadBack()
        Dim frm As New FrmSetSve
        OpenSetSve(frm, "admin")
        frm.TextBox1.Text = ""
        Assert.Equal({"请输入侦听IP地址。"}, MessagesOf(Sub() frm.Set_IP.PerformClick()))
        frm.TextBox1.Text = "10.1.2.3"
        Assert.Equal({"设置成功。IS=10.1.2.3"}, MessagesOf(Sub() frm.Set_IP.PerformClick()))
        ' Set_IP stores the address encrypted under CntCxIS/IS, so the saved value is neither
        ' empty nor readable.
        Dim hidden As String = frm.GetMyINI("CntCxIS", "IS", Path.Combine(Application.StartupPath, "Mcstx.ini"))
        Assert.NotEqual("", hidden)
        Assert.DoesNotContain("10.1.2.3", hidden)
        frm.TextBox1.Text = ""
        ' Get_IP reads that value back and decrypts it into the box.
        frm.Get_IP.PerformClick()
        Assert.Equal("10.1.2.3", frm.TextBox1.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub ProductIsSavedAsTheProgramToGuard()
        Dim frm As New FrmSetSve
        OpenSetSve(frm, "admin")
        Dim ini As String = Path.Combine(Application.StartupPath, "Mcstx.ini")
        Assert.Equal({"保存设置成功。当前进程设置为：EvtaLin.exe"}, MessagesOf(Sub() frm.SaveSetBtn.PerformClick()))
        ' By default the guarded program is EvtaLin.exe, saved under GuardInfo/ExeName.
        Assert.Equal("EvtaLin.exe", frm.GetMyINI("GuardInfo", "ExeName", ini))
        ' Choosing the other product changes the auto-run path, and saving keeps only its file
        ' name.
        frm.RadioMstx.Checked = True
        Assert.Equal(Application.StartupPath & "\MstxWinClient.exe", frm.cAutoRunExePathTxt.Text)
        MessagesOf(Sub() frm.SaveSetBtn.PerformClick())
        Assert.Equal("MstxWinClient.exe", frm.GetMyINI("GuardInfo", "ExeName", ini))
        frm.Close()
    End Sub

    <Fact>
    Public Sub UpdateIsCheckedDownloadedAndRemembered()
        Dim frm As New FrmSetSve
        OpenSetSve(frm, "admin")
        Dim saved As String = Path.Combine(Application.StartupPath, "UpdateFiles.zip")
        ' The file is deleted first, so the byte comparison proves a new download.
        IO.File.Delete(saved)
        ' The older version saved under AppInfo/cVersion makes the server's 2.1.0 an update. Yes
        ' answers the download question.
        frm.SetMyINI("AppInfo", "cVersion", "2.0.9", Path.Combine(Application.StartupPath, "Mcstx.ini"))
        Dim messages = MessagesOf(Sub() frm.ChkUpdate.PerformClick(), DialogResult.Yes)
        Assert.Equal("有更新，现在下载更新吗？", messages(0))
        Assert.StartsWith("文件下载完成！保存路径: " & Application.StartupPath & "\UpdateFiles.zip;ver=2.1.0", messages(1))
        Assert.Equal("文件下载完成！", frm.txt_MsgOrProgress.Text)
        ' The saved file must match, byte for byte, the archive that the WebApi module serves.
        Assert.Equal(IO.File.ReadAllBytes(Path.Combine(RepoRoot(), "stubs", "WebApi", "download", "SmartMonitor", "ClientWin", "EvtaLin-Upt.zip")), IO.File.ReadAllBytes(saved))
        ' The second check finding nothing new shows that the downloaded version was stored.
        Assert.Equal({"已经是最新版本，不需要更新"}, MessagesOf(Sub() frm.ChkUpdate.PerformClick()))
        frm.Close()
    End Sub

    <Fact>
    Public Sub UserInfoIsCheckedInOrderSavedAndTested()
        Dim http As New StackHttpClient("update.example")
        Dim other As String = Unique("other")
        Dim otherMobile As String = Unique("134")
        http.CheckUserRegisterByPOST(other, otherMobile, "pw", other & "@example.com")
        Dim name As String = Unique("u") & "张三"
        ' The API answers "ok-<id>", so the part after "-" is the new user's ID.
        Dim cID As String = http.CheckUserRegisterByPOST(name, Unique("133"), "old", name & "@example.com").Split("-"c)(1)

        ' ID "0" is never issued, since the WebApi module numbers users from 10001. Each later
        ' call makes one more field free, so the next check is reached: name, then mobile, then
        ' email.
        Assert.Equal("用户ID不存在，如果不知道请联系管理员。请重新输入！", http.SaveUserInfo_ToSvr("0", name, "pw", "1", "e"))
        Assert.Equal("用户名称已存在，请更换用户名！", http.SaveUserInfo_ToSvr(cID, other, "pw", otherMobile, other & "@example.com"))
        Assert.Equal("电话号码已存在，请重新输入！", http.SaveUserInfo_ToSvr(cID, name, "pw", otherMobile, other & "@example.com"))
        Assert.Equal("电子邮箱已经已存在，请重新输入！", http.SaveUserInfo_ToSvr(cID, name, "pw", Unique("132"), other & "@example.com"))

        Dim frm As New FrmSetSve
        OpenSetSve(frm, "admin")
        frm.txt_UserID.Text = cID
        frm.txt_UserName.Text = name
        frm.txt_UserPwd.Text = "new pw&1"
        frm.txt_UserMail.Text = name & "@example.com"
        frm.txt_UserMobile.Text = Unique("131")
        ' The server still holds the old password before the save, so the login check fails.
        Assert.Equal({"用户登录验证失败，请检查输入信息是否正确。"}, MessagesOf(Sub() frm.btn_CheckLogon.PerformClick()))
        Assert.Equal({"保存结果：成功！"}, MessagesOf(Sub() frm.btn_SaveUserInfo.PerformClick()))
        ' The new password must not be kept in Mcstx.ini as plain text.
        Assert.DoesNotContain("new pw&1", File.ReadAllText(Path.Combine(Application.StartupPath, "Mcstx.ini")))
        Assert.Equal({"用户登录验证成功！"}, MessagesOf(Sub() frm.btn_CheckLogon.PerformClick()))
        Dim boxes = {frm.txt_UserID, frm.txt_UserName, frm.txt_UserPwd, frm.txt_UserMail, frm.txt_UserMobile}
        Dim typed = boxes.Select(Function(box) box.Text).ToList()
        For Each box As TextBox In boxes
            box.Text = ""
        Next
        frm.btn_LoadUserInfo.PerformClick()
        ' Loading must restore all five boxes exactly as typed, password included.
        Assert.Equal(typed, boxes.Select(Function(box) box.Text))
        frm.txt_UserName.Text = other
        ' A refused save shows the server's reason after the failure text.
        Assert.Equal({"保存结果：失败！用户名称已存在，请更换用户名！"}, MessagesOf(Sub() frm.btn_SaveUserInfo.PerformClick()))
        frm.Close()
    End Sub

End Class
