Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Configuration.Install
Imports System.IO
Imports System.ServiceProcess
Imports System.Security.AccessControl
Imports System.Security.Principal

Public Class FrmSetSve
    Private xml As New CSysXML(Application.StartupPath & "\SystemRS.xml")
    Private mainFormName As String = "EvtaLinMain"
    Private AutoRunRegName As String = "EvtaLin_Svc"
    Private exeFileName As String = "EvtaLin.exe"

    Private AutoRunExePath As String = Application.StartupPath & "\" & exeFileName

    Private cServiceName As String = "MstxNetService"
    Private ServiceFileName = "Mstx_Service_CS.exe"
    Private ServiceExePath As String = Application.StartupPath & "\" + ServiceFileName


    Public Const WM_CLOSE As Integer = &H10 'Windows event for closing applications

    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Integer

    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

    Public Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd As IntPtr, ByVal hWnd1 As IntPtr, ByVal lpsz As String, ByVal lpsz1 As String) As IntPtr

    Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lclassName As String, ByVal windowTitle As String) As Integer

    Private Sub SetServiceBtn_Click(sender As Object, e As EventArgs) Handles SetServiceBtn.Click
        Dim IsReady As Boolean = True

        If cServiceExePathTxt.Text <> "" Then
            ServiceExePath = cServiceExePathTxt.Text
        Else
            IsReady = False
        End If
        If SvcNameTxt.Text <> "" Then
            cServiceName = SvcNameTxt.Text
        Else
            IsReady = False
        End If
        If IsReady = False Then
            MessageBox.Show("程序路径为空或服务名为空，无法继续安装。")
            Return
        End If

        If File.Exists(ServiceExePath) Then
            IsReady = InstallWinService(cServiceName, ServiceExePath)
        Else
            MessageBox.Show("文件不存在，请检查后再试。")
        End If

    End Sub
    Private Sub RemoveServiceBtn_Click(sender As Object, e As EventArgs) Handles RemoveServiceBtn.Click
        Dim IsReady As Boolean = True

        If cServiceExePathTxt.Text <> "" Then
            ServiceExePath = cServiceExePathTxt.Text
        Else
            IsReady = False
        End If
        If SvcNameTxt.Text <> "" Then
            cServiceName = SvcNameTxt.Text
        Else
            IsReady = False
        End If
        If IsReady = False Then
            MessageBox.Show("程序路径为空或服务名为空，无法继续。")
            Return
        End If

        IsReady = RemoveWinService(cServiceName, ServiceExePath)

    End Sub
    Private Sub StartServiceBtn_Click(sender As Object, e As EventArgs) Handles StartServiceBtn.Click
        StartWinService(cServiceName)
    End Sub

    Private Sub StopServiceBtn_Click(sender As Object, e As EventArgs) Handles StopServiceBtn.Click
        StopWinService(cServiceName)
    End Sub
    Public Function InstallWinService(cSvcName As String, cSvcExePath As String) As Boolean
        Dim bRet As Boolean = False
        If ServiceIsExisted(cSvcName) = False Then
            Try
                ManagedInstallerClass.InstallHelper(New String() {cSvcExePath})
                bRet = True
                MessageBox.Show("安装服务成功。")

            Catch ex As Exception
                bRet = False
                MessageBox.Show("InstallService Error:" & ex.Message)
            End Try
        Else

            bRet = False
            MessageBox.Show(cSvcName & "该服务已经存在，不用重复安装。")

        End If
        Return bRet
    End Function
    Public Function RemoveWinService(cSvcName As String, cSvcExePath As String) As Boolean
        Dim bRet As Boolean = False
        If ServiceIsExisted(cSvcName) Then
            Try
                ManagedInstallerClass.InstallHelper(New String() {"/u", cSvcExePath})
                bRet = True
                MessageBox.Show("卸载服务成功。")
            Catch ex As Exception
                bRet = False
                MessageBox.Show("RemoveService Error:" & ex.Message)
            End Try
        Else

            bRet = False
            MessageBox.Show(cSvcName & "不存在。")

        End If
        Return bRet
    End Function
    Public Function StartWinService(cSvcName As String) As Boolean
        Dim bRet As Boolean = False
        Try

            If IsServiceRunning(cSvcName) Then

                MsgBox("服务已经启动，不要重复启动。")
                Return True

            End If
            Dim services() = ServiceController.GetServices
            For Each serv As ServiceController In services
                If serv.ServiceName = cSvcName Then
                    serv.Start()
                    bRet = True
                    Exit For
                End If
            Next
            If bRet Then
                MessageBox.Show(cSvcName & "已成功启动。")
            Else
                MessageBox.Show(cSvcName & "不在列表中，未成功启动。")
            End If
        Catch ex As Exception
            bRet = False
            MessageBox.Show("Start Error：" & ex.Message)
        End Try
        Return bRet
    End Function

    Public Function StopWinService(cSvcName As String) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim services() = ServiceController.GetServices
            For Each serv As ServiceController In services
                If serv.ServiceName = cSvcName Then
                    serv.Stop()
                    bRet = True
                    Exit For
                End If
            Next
            If bRet Then
                MessageBox.Show(cSvcName & "已成功停止。")
            Else
                MessageBox.Show(cSvcName & "不在列表中，未成功停止。")
            End If
        Catch ex As Exception
            bRet = False
            MessageBox.Show("Stop Error：" & ex.Message)
        End Try
        Return bRet
    End Function
    Private Function ServiceIsExisted(cSvcName As String) As Boolean
        Try
            Dim services() = ServiceController.GetServices
            For Each serv As ServiceController In services
                If serv.ServiceName = cSvcName Then
                    Return True
                End If
            Next

        Catch ex As Exception
            Return False
        End Try
        Return False

    End Function
    Public Function IsServiceRunning(serviceName As String) As Boolean
        Try
            Using sc As New ServiceController(serviceName)
                sc.Refresh() ' 确保获取最新的服务状态
                Return sc.Status = ServiceControllerStatus.Running
            End Using
        Catch ex As InvalidOperationException
            ' 处理可能的异常，例如服务不存在或没有足够的权限
            Console.WriteLine($"错误: {ex.Message}")
            Return False
        Catch ex As Exception
            Console.WriteLine($"发生异常: {ex.Message}")
            Return False
        End Try
    End Function

    Private Sub FileDlgBtn_Click(sender As Object, e As EventArgs) Handles FileDlgBtn.Click
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Filter = "exe files (*.exe)|*.exe|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = False
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then

            cServiceExePathTxt.Text = OpenFileDialog1.FileName
        End If
    End Sub
    Private Sub FileBrowseBtn_Click(sender As Object, e As EventArgs) Handles FileBrowseBtn.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then

            cServiceExePathTxt.Text = FolderBrowserDialog1.SelectedPath

        End If
    End Sub
    Private Sub ChkRegtBtn_Click(sender As Object, e As EventArgs) Handles ChkRegtBtn.Click
        Dim cAppName As String

        cAppName = regNameTxt.Text
        If cAppName = "" Then
            cAppName = AutoRunRegName
        End If

        ChkExeAutoStartBySystem(cAppName)

    End Sub
    Private Sub SetAutoStartBtn_Click(sender As Object, e As EventArgs) Handles SetAutoStartBtn.Click
        Dim cAppName As String

        cAppName = regNameTxt.Text

        If cAppName = "" Then
            cAppName = AutoRunRegName
        End If

        If cAutoRunExePathTxt.Text = "" Or cAutoRunExePathTxt.Text.IndexOf(ServiceFileName) <> -1 Then
            MsgBox("请输入自启动程序的全路径名称,自启程序不能是NT服务程序。")
            Return
        End If
        SetExeAutoStartBySystem(cAppName, cAutoRunExePathTxt.Text)

    End Sub
    Private Sub RemoveAutoStartBtn_Click(sender As Object, e As EventArgs) Handles RemoveAutoStartBtn.Click
        Dim cAppName As String

        cAppName = regNameTxt.Text
        If cAppName = "" Then
            MsgBox("请输入自启动程序设置名称")
            Return
        End If

        RemoveAutoStartBySystem(cAppName)

    End Sub
    Public Sub SetExeAutoStartBySystem(cAppName As String, cAppPath As String)
        Dim CurrentValue As String

        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)

        If Not System.Environment.Is64BitOperatingSystem Then
            key?.Close()
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If


        CurrentValue = key.GetValue(cAppName)     ' Check for a current setting...
        If (CurrentValue = Nothing) Or (CurrentValue Is Nothing) Then
            key.SetValue(cAppName, cAppPath)
        Else
            key.DeleteValue(cAppName)
            key.SetValue(cAppName, cAppPath)
        End If
        key.Close()
        xml.SaveElement("Reg", "xpath", "True")
        MsgBox("成功设置。当前设置：" & cAppPath)
    End Sub
    Public Sub RemoveAutoStartBySystem(cAppName As String)
        Dim CurrentValue As String

        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)

        If Not System.Environment.Is64BitOperatingSystem Then
            key?.Close()
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If

        CurrentValue = key.GetValue(cAppName)     ' Check for a current setting...
        Do While CurrentValue <> Nothing
            key.DeleteValue(cAppName)
            CurrentValue = key.GetValue(cAppName)     ' Check for a current setting...
        Loop
        key.Close()

        MsgBox("成功删除。当前设置：" & CurrentValue)
    End Sub
    Public Sub ChkExeAutoStartBySystem(cAppName As String)
        Dim CurrentValue As String

        Dim key As Microsoft.Win32.RegistryKey
        key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\wow6432node\\microsoft\\windows\\currentversion\\run", True)

        If Not System.Environment.Is64BitOperatingSystem Then
            key?.Close()
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\microsoft\\windows\\currentversion\\run", True)
        End If

        CurrentValue = key.GetValue(cAppName)     ' Check for a current setting...
        key.Close()

        If CurrentValue = Nothing Then

            MsgBox("当前设置为空。")

        Else
            MsgBox("已设置，当前设置为：" & CurrentValue)

        End If
    End Sub
    Private Sub FrmSetSve_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.CenterToScreen()
        Dim cDlg As New FrmDlg("请输入密码：", True)

        Dim Result = cDlg.ShowDialog()

        If Result = System.Windows.Forms.DialogResult.Cancel Then
            Me.Close()
        Else
            Do While (Result = System.Windows.Forms.DialogResult.OK And cDlg.InputText.Text <> "admin")
                cDlg.MsgTxt.Text = "密码不正确！"
                Result = cDlg.ShowDialog()
            Loop
            If Result = System.Windows.Forms.DialogResult.Cancel Then
                Me.Close()
            End If
        End If
        Me.SvcNameTxt.Text = cServiceName
        regNameTxt.Text = AutoRunRegName
        cServiceExePathTxt.Text = ServiceExePath
        cAutoRunExePathTxt.Text = AutoRunExePath
        lb_LocalIP.Text = "本机IP:" & GetMyComputerIP().ToString.Trim

        LoadUserInfo()
    End Sub


    Private Sub ChkRunBtn_Click(sender As Object, e As EventArgs) Handles ChkRunBtn.Click
        If CheckMyWinApp(mainFormName) = True Then
            MsgBox("主程序已经运行。")
            Return
        Else
            If MsgBox("主程序未运行。要运行吗", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                RunApp_Click(sender, e)
            End If
        End If
    End Sub
    Private Sub RunApp_Click(sender As Object, e As EventArgs) Handles RunApp.Click
        Dim appPath As String
        Dim appNamePath = cAutoRunExePathTxt.Text

        If appNamePath <> "" Then
            appPath = appNamePath
        Else
            appPath = AutoRunExePath
        End If

        If FileIO.FileSystem.FileExists(appPath) Then
            Call Process.Start(appPath)
            MsgBox("已经启动主程序。")
        Else
            MsgBox("主程序不存在。" & appPath)

        End If

    End Sub
    Private Sub CloseApp_Click(sender As Object, e As EventArgs) Handles CloseApp.Click
        Me.CloseMyWinApp(mainFormName, False)
        If CheckMyWinApp(mainFormName) = True Then
            MsgBox("主程序已经运行。")
        Else
            MsgBox("已经关闭主程序。")
        End If
    End Sub

    Private Function CheckMyWinApp(cWinTitle As String) As Boolean
        On Error Resume Next
        Dim cWinClass As String = vbNullString
        Dim mWinHnd As Integer
        mWinHnd = Me.FindWindow(cWinClass, cWinTitle)
        If mWinHnd <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub CloseMyWinApp(cWinTitle As String, Optional UsePost As Boolean = False)
        On Error Resume Next
        Dim cWinClass As String = vbNullString
        Dim mWinHnd As Integer
        mWinHnd = Me.FindWindow(cWinClass, cWinTitle)
        If mWinHnd <> 0 Then
            If UsePost = False Then
                Me.SendMessage(mWinHnd, WM_CLOSE, 0, 0)
            Else
                Me.PostMessage(mWinHnd, WM_CLOSE, 0, 0)
            End If

            cWinClass = vbNullString
            mWinHnd = Me.FindWindow(cWinClass, cWinTitle)

            ' A window that does not close is asked again for about five seconds, then left open.
            Dim nTry As Integer = 0
            Do While mWinHnd <> 0 And nTry < 50
                Threading.Thread.Sleep(100)
                nTry = nTry + 1
                If UsePost = False Then
                    Me.SendMessage(mWinHnd, WM_CLOSE, 0, 0)
                Else
                    Me.PostMessage(mWinHnd, WM_CLOSE, 0, 0)
                End If

                cWinClass = vbNullString
                mWinHnd = Me.FindWindow(cWinClass, cWinTitle)
            Loop


        End If
    End Sub

    Private Function GetMyComputerIP() As System.Net.IPAddress
        'Get the IP address of the running computer

        Dim hostName As String = System.Net.Dns.GetHostName()

        Dim myIP As System.Net.IPAddress


        Dim host As System.Net.IPHostEntry = System.Net.Dns.GetHostByName(hostName)
        Dim ips As System.Net.IPAddress() = host.AddressList
        Dim k As Integer
        For k = 0 To UBound(ips)
            myIP = ips(k)
        Next


        Return myIP
    End Function
    Private Sub selAutoRunExe_Click(sender As Object, e As EventArgs) Handles selAutoRunExe.Click
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        OpenFileDialog1.Filter = "exe files (*.exe)|*.exe|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = False
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            cAutoRunExePathTxt.Text = OpenFileDialog1.FileName
        End If
    End Sub
    Private Function getCurrentOS() As String
        Dim osVersion = Environment.OSVersion.Version

        ' Windows 8 的版本号是 6.2
        Dim win8Version = New Version("6.2")

        If osVersion.CompareTo(win8Version) >= 0 Then
            Console.WriteLine("当前系统是WIN8及以上版本系统。")
        Else
            Console.WriteLine("当前系统不是WIN8及以上版本系统。")
        End If

        Dim is64BitOS As Boolean = Environment.Is64BitOperatingSystem

    End Function
    Private Sub Get_IP_Click(sender As Object, e As EventArgs) Handles Get_IP.Click
        Dim cRet As String
        Dim Section As String = "CntCxIS"
        Dim KeyWord As String = "IS"
        cRet = GetFromMyINI(Section, KeyWord, True)
        TextBox1.Text = cRet
    End Sub
    Private Sub Set_IP_Click(sender As Object, e As EventArgs) Handles Set_IP.Click
        Dim cRet As String
        cRet = TextBox1.Text.Trim
        Dim Section As String = "CntCxIS"
        Dim KeyWord As String = "IS"

        If cRet = "" Then
            MsgBox("请输入侦听IP地址。")
            Return
        End If
        SetToMyINI(Section, KeyWord, cRet, True)

    End Sub


    Private Sub RadioBravelin_CheckedChanged(sender As Object, e As EventArgs) Handles RadioBravelin.CheckedChanged

        If RadioBravelin.Checked = True Then
            mainFormName = "EvtaLinMain"
            AutoRunRegName = "EvtaLin_Svc"
            exeFileName = "EvtaLin.exe"
        ElseIf RadioMstx.Checked = True Then
            mainFormName = "FrmCltMain"
            AutoRunRegName = "MstxWinClient_Svc"
            exeFileName = "MstxWinClient.exe"

        End If
        regNameTxt.Text = AutoRunRegName
        cAutoRunExePathTxt.Text = Application.StartupPath & "\" & exeFileName
    End Sub

    Private Sub RadioMstx_CheckedChanged(sender As Object, e As EventArgs) Handles RadioMstx.CheckedChanged

    End Sub

    Private Sub SaveSetBtn_Click(sender As Object, e As EventArgs) Handles SaveSetBtn.Click
        Dim cMcstxPath As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")
        SetMyINI("GuardInfo", "ExeName", exeFileName, cMcstxPath)
        MsgBox("保存设置成功。当前进程设置为：" & exeFileName)

    End Sub
    Private Function GetFromMyINI(cSection As String, cKey As String, Optional isDecryption As Boolean = False) As String
        On Error Resume Next
        Dim cFileName As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")
        Dim cRet As String
        Dim cSetValue As String

        If String.IsNullOrWhiteSpace(cSection) or String.isNullOrEmpty(ckey) Then
            Throw New InvalidOperationException("Section和KeyWord均不能为空。")
        End If

        If FileExists(cFileName) Then
            cRet = GetMyINI(cSection, cKey, cFileName)
            If isDecryption Then
                cRet = CryptED("D", cRet, "YOUR_CRYPT_KEY")
            End If

        Else
            cRet = ""
        End If

        Return cRet
    End Function

    Private Sub SetToMyINI(cSection As String, cKey As String, cValue As String, Optional isEncryption As Boolean = False)
        On Error GoTo LabErr
        Dim cFileName As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")
        Dim cERet = cValue

        If String.IsNullOrWhiteSpace(cSection) or String.isNullOrEmpty(cKey) Then
            Throw New InvalidOperationException("Section和KeyWord均不能为空。")
        End If
        If cValue = "" Then
            Return
        End If

        If isEncryption Then
            cERet = CryptED("E", cValue, "YOUR_CRYPT_KEY")
        End If
        SetMyINI(cSection, cKey, cERet, cFileName)
        MsgBox("设置成功。" & cKey & "=" & cValue)
        Return
LabErr:
        MsgBox("设置IP出错，稍后重试。")

    End Sub
    Public Function GetMyINI(ByVal mSection As String, ByVal keyword As String, Optional ByVal MyIni As String = "setup.ini") As String
        On Error Resume Next '防止出错
        Dim IniBuf As String
        Dim RetCount As Integer
        IniBuf = Space(1024)
        RetCount = GetPrivateProfileString(mSection, keyword, "", IniBuf, IniBuf.Length, MyIni)
        GetMyINI = Strings.Left(IniBuf, RetCount)
    End Function

    Public Sub SetMyINI(ByVal mSection As String, ByVal keyword As String, ByVal KeyValue As String, Optional ByVal MyIni As String = "setup.ini")
        WritePrivateProfileString(mSection, keyword, KeyValue, MyIni)
    End Sub
    Public Function CryptED(ByVal Action As String, ByVal Src As String, Optional ByVal Key As String = "YOUR_CRYPT_KEY") As String
        Dim KeyLen As Integer = 0
        Dim KeyPos As Integer = 0
        Dim offset As Integer = 0
        Dim dest As String = ""
        Dim SrcPos As Integer
        Dim SrcAsc As Integer
        Dim Range As Integer
        'Offset为变动量
        KeyLen = Len(Key)
        If Action = "E" Then
            Randomize()
            Range = 255
            offset = Int((Rnd() * 10000) Mod Range) + 1
            dest = Hex(offset)
            If Len(dest) = 1 Then dest = "0" & dest
            For SrcPos = 1 To Len(Src)
                SrcAsc = (Asc(Mid(Src, SrcPos, 1)) + offset) Mod 255
                If KeyPos < KeyLen Then
                    KeyPos = KeyPos + 1
                Else
                    KeyPos = 1
                End If
                SrcAsc = SrcAsc Xor Asc(Mid(Key, KeyPos, 1))
                Dim t = Hex(SrcAsc)
                If Len(t) < 2 Then
                    t = t + Space(2 - Len(t))
                End If
                dest = dest & t
                offset = SrcAsc
            Next
        ElseIf Action = "D" Then
            offset = Val("&H" & Strings.Left(Src, 2))
            For SrcPos = 3 To Len(Src) Step 2
                Dim SrcByte As Integer = Val("&H" & Trim(Mid(Src, SrcPos, 2)))
                If KeyPos < KeyLen Then
                    KeyPos = KeyPos + 1
                Else
                    KeyPos = 1
                End If
                SrcAsc = SrcByte Xor Asc(Mid(Key, KeyPos, 1))
                If SrcAsc <= offset Then
                    SrcAsc = 255 + SrcAsc - offset
                Else
                    SrcAsc = SrcAsc - offset
                End If
                dest = dest & Chr(SrcAsc)
                offset = SrcByte
            Next
        Else
            dest = "null"
        End If
        Return dest
    End Function

    Private Sub viewProcessBtn_Click(sender As Object, e As EventArgs) Handles viewProcessBtn.Click
        Dim mDlg As New FrmProc(True)
        mDlg.Show()
    End Sub
    Private Sub ChkUser_Click(sender As Object, e As EventArgs) Handles ChkUser.Click

        If Not IsAdministrator() Then


            ' 提升权限
            RestartAsAdmin()

            MsgBox("自身当前没有管理员权限，需要以管理员身份重新运行。")
            Return
        End If
        Dim currentUsername As String = Environment.UserName
        Try
            ' 执行命令行操作
            ExecuteCommand($"net localgroup Administrators ""{currentUsername}"" /add")

            Me.myWriteLog("当前用户(" & currentUsername & ")已成功添加到管理员组。", True)
        Catch ex As Exception
            If ex.Message.Contains("发生系统错误 1378。") Then
                Me.myWriteLog("当前用户已经在管理员组中", )
            Else
                Me.myWriteLog($"当前用户加入管理员组操作失败: {ex.Message}", True)
            End If
        End Try

        ' 设置目录访问权限
        Dim targetDirectory As String = Application.StartupPath
        Try
            ' 设置目录权限
            SetFullControlPermission(targetDirectory)
            Me.myWriteLog("目录访问权限设置成功！", True)
        Catch ex As UnauthorizedAccessException
            Me.myWriteLog($"自身权限不足: {ex.Message}", True)
        Catch ex As DirectoryNotFoundException
            Me.myWriteLog($"目标目录不存在: {ex.Message}", True)
        Catch ex As Exception
            Me.myWriteLog($"操作失败: {ex.Message}", True)
        End Try
    End Sub

    Private Sub SetFullControlPermission(directoryPath As String)
        ' 获取目录的访问控制
        Dim directorySecurity As DirectorySecurity = System.IO.Directory.GetAccessControl(directoryPath)

        ' 创建新的访问控制条目（允许当前用户拥有完全控制权限）
        Dim userIdentity As New System.Security.Principal.NTAccount(Environment.UserDomainName, Environment.UserName)
        Dim accessRule As FileSystemAccessRule = New FileSystemAccessRule(userIdentity, FileSystemRights.FullControl, InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.None, AccessControlType.Allow)

        ' 添加访问规则到目录的访问控制列表
        directorySecurity.AddAccessRule(accessRule)

        ' 设置目录的访问控制
        System.IO.Directory.SetAccessControl(directoryPath, directorySecurity)
    End Sub


    Private Function IsAdministrator() As Boolean
        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim principal As New WindowsPrincipal(identity)
        Return principal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    Private Sub RestartAsAdmin()
        Dim startInfo As New ProcessStartInfo()
        startInfo.FileName = System.Diagnostics.Process.GetCurrentProcess.MainModule.FileName
        startInfo.UseShellExecute = True
        startInfo.Verb = "runas" ' 提升权限的关键

        Try
            Process.Start(startInfo)
        Catch ex As System.ComponentModel.Win32Exception
            ' 用户拒绝了权限请求
            Me.myWriteLog("RestartAsAdmin--用户拒绝了权限请求。", True)
        End Try

        Environment.Exit(0)
    End Sub


    Private Sub ExecuteCommand(command As String)
        Dim processInfo As New ProcessStartInfo() With {
       .FileName = "cmd.exe",
       .Arguments = $"/C {command}",
       .WindowStyle = ProcessWindowStyle.Hidden,
       .CreateNoWindow = True,
       .UseShellExecute = False,
       .RedirectStandardError = True
   }

        Using proc As Process = Process.Start(processInfo)
            proc.WaitForExit()

            If proc.ExitCode <> 0 Then
                Dim errorMessage As String = proc.StandardError.ReadToEnd()
                Throw New InvalidOperationException($"命令执行失败: {errorMessage}")
            End If
        End Using
    End Sub

    Private Sub myWriteLog(Msg As String, Optional isShowBox As Boolean = False)
        Dim mLog As New StreamWriter(Application.StartupPath & "\" & "cAppLog2.txt", True, System.Text.Encoding.UTF8)

        mLog.Write(vbNewLine & Msg)
        mLog.Write("--操作时间：" & DateTime.Now.ToString("yyy-MM-dd HH:mm:ss"))
        mLog.Close()

        If isShowBox Then
            MsgBox(Msg)
        End If
    End Sub
    Private Sub ChkUpdate_Click(sender As Object, e As EventArgs) Handles ChkUpdate.Click
        Dim fileUrl As String = "http://update.example/download/SmartMonitor/ClientWin/EvtaLin-Upt.zip"
        Dim savePath As String = Application.StartupPath & "\UpdateFiles.zip"

        Dim host As String = "update.example"
        Dim myHttp As New StackHttpClient(host)

        Dim jsonString As String = myHttp.GetData("http://update.example/app_update_check", "AppName=" & "BravelinClientWin")


        If jsonString IsNot Nothing Then
            Try
                ' 使用JsonNode.Parse解析JSON字符串
                Dim jsonObject As Text.Json.Nodes.JsonNode = System.Text.Json.Nodes.JsonNode.Parse(jsonString)

                ' 使用索引器访问属性
                Dim ver As String = jsonObject("Version").ToString()
                Dim alert As String = jsonObject("Notification").ToString()
                Dim downLoadStr As String = jsonObject("DownLoadStr").ToString()
                Dim fncChg As String = jsonObject("FunctionChg").ToString()

                Dim cCurVer As String = GetVersionFromMyINI()

                If downLoadStr.Contains("EvtaLin-Upt.zip") Then
                    fileUrl = downLoadStr
                End If

                If CompareVersions(ver, cCurVer) >= 1 Then
                    Dim result As DialogResult = MessageBox.Show("有更新，现在下载更新吗？", "更新提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If result = DialogResult.Yes Then
                        ' 用户选择现在更新

                        txt_MsgOrProgress.Text = "Downloading, ..."
                        txt_MsgOrProgress.Refresh()

                        Dim rs As String = myHttp.DownloadFileWithProgress(fileUrl, savePath, txt_MsgOrProgress)
                        If rs = "ok" Then
                            MsgBox("文件下载完成！保存路径: " & savePath & ";ver=" & ver & ";cVer=" & cCurVer)
                            SetVersionToMyINI(ver)
                        Else
                            MsgBox("文件下载出错： " & rs)
                        End If
                    ElseIf result = DialogResult.No Then
                        ' 用户选择现在不更新
                    End If
                Else
                    MsgBox("已经是最新版本，不需要更新")
                End If
            Catch ex As Exception
                ' 处理解析或访问属性失败的情况
                MsgBox($"错误: {ex.Message}")
            End Try
        Else
            MsgBox("服务器返回空字符串")
        End If

    End Sub

    Private Function GetVersionFromMyINI() As String
        On Error Resume Next
        Dim cFileName As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")
        Dim cRet As String
        cRet = GetMyINI("AppInfo", "cVersion", cFileName)

        Return cRet
    End Function


    Private Sub SetVersionToMyINI(cVer As String)
        On Error GoTo LabErr
        Dim cFileName As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")

        If cVer = "" Then
            Return
        End If

        SetMyINI("AppInfo", "cVersion", cVer, cFileName)

        Return
LabErr:
        MsgBox("设置Version出错，稍后重试。")

    End Sub
    Private Function CompareVersions(version1 As String, version2 As String) As Integer
        Dim arr1() As String = version1.Split("."c)
        Dim arr2() As String = version2.Split("."c)

        Dim maxLength As Integer = Math.Max(arr1.Length, arr2.Length)

        Dim v1(0 To maxLength - 1) As Integer
        Dim v2(0 To maxLength - 1) As Integer

        ' 将版本号转换为整数数组
        For i As Integer = 0 To maxLength - 1
            Integer.TryParse(If(i < arr1.Length, arr1(i), "0"), v1(i))
            Integer.TryParse(If(i < arr2.Length, arr2(i), "0"), v2(i))
        Next

        ' 逐位比较版本号
        For i As Integer = 0 To maxLength - 1
            If v1(i) > v2(i) Then
                Return 1 ' version1 大于 version2
            ElseIf v1(i) < v2(i) Then
                Return -1 ' version1 小于 version2
            End If
        Next

        Return 0 ' version1 等于 version2
    End Function
    Private Sub btn_SaveUserInfo_Click(sender As Object, e As EventArgs) Handles btn_SaveUserInfo.Click
        SaveUserInfo()
    End Sub
    Private Sub btn_LoadUserInfo_Click(sender As Object, e As EventArgs) Handles btn_LoadUserInfo.Click
        LoadUserInfo()
    End Sub
    Private Sub btn_CheckLogon_Click(sender As Object, e As EventArgs) Handles btn_CheckLogon.Click
        Dim userID As String = txt_UserID.Text.Trim()
        Dim userName As String = txt_UserName.Text.Trim()
        Dim userPwd As String = txt_UserPwd.Text.Trim()
        Dim userEmail As String = txt_UserMail.Text.Trim()
        Dim userMobile As String = txt_UserMobile.Text.Trim()
        Dim host As String = "update.example"
        Dim myHttp As New StackHttpClient(host)

        If userID = "" Or userPwd = "" Or userEmail = "" Or userMobile = "" Or userName = "" Then
            MsgBox("所有字段都不能为空。")
            Return
        End If

        ' 调用UserLogin函数执行登录验证
        If myHttp.UserLogin(userID, userName, userPwd, userMobile) Then
            ' 登录成功，执行相应的操作
            MsgBox("用户登录验证成功！")
        Else
            ' 登录失败，执行相应的操作
            MsgBox("用户登录验证失败，请检查输入信息是否正确。")
        End If
    End Sub
    Private Sub SaveUserInfo()
        Try
            ' 获取用户输入的信息
            Dim userID As String = txt_UserID.Text.Trim()
            Dim userName As String = txt_UserName.Text.Trim()
            Dim userPwd As String = txt_UserPwd.Text.Trim()
            Dim userEmail As String = txt_UserMail.Text.Trim()
            Dim userMobile As String = txt_UserMobile.Text.Trim()
            Dim userInfoIni As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")
            Dim cSection As String = "UserInfo"

            Dim userInfo As New Dictionary(Of String, String) From {
            {"cID", userID},
            {"cName", userName},
            {"cPwd", Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(userPwd), Nothing, DataProtectionScope.CurrentUser))},
            {"cEmail", userEmail},
            {"cMobile", userMobile}
        }
            If userID = "" Or userPwd = "" Or userEmail = "" Or userMobile = "" Or userName = "" Then
                MsgBox("所有字段都不能为空。")
                Return
            End If

            ' 将数据发送到服务器，成功后再保存到本地并显示保存成功的消息
            Dim host As String = "update.example"
            Dim myHttp As New StackHttpClient(host)

            Dim cRet As String = myHttp.SaveUserInfo_ToSvr(userID, userName, userPwd, userMobile, userEmail)
            If cRet.ToLower = "ok" Then

                For Each kvp As KeyValuePair(Of String, String) In userInfo
                    SetMyINI(cSection, kvp.Key, kvp.Value, userInfoIni)
                Next
                MsgBox("保存结果：成功！")

            Else
                MsgBox("保存结果：失败！" & cRet)

            End If

        Catch ex As Exception
            ' 添加异常处理
            MessageBox.Show("保存用户信息时出错，请稍后重试。" & vbCrLf & ex.Message, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub LoadUserInfo()
        Try
            Dim userInfoIni As String = System.IO.Path.Combine(Application.StartupPath, "Mcstx.ini")
            Dim cSection As String = "UserInfo"

            ' 检查文件是否存在，如果存在才读取内容
            If Not File.Exists(userInfoIni) Then
                Return
            End If
            ' 使用字典存储用户信息的键值对
            Dim userInfo As New Dictionary(Of String, TextBox) From {
            {"cID", Me.txt_UserID},
            {"cName", Me.txt_UserName},
            {"cPwd", Me.txt_UserPwd},
            {"cEmail", Me.txt_UserMail},
            {"cMobile", Me.txt_UserMobile}
        }
            Dim cntUserinfo As Integer
            cntUserinfo = 0
            ' 遍历字典，获取值并设置文本框的内容
            For Each kvp As KeyValuePair(Of String, TextBox) In userInfo
                Dim value As String = GetMyINI(cSection, kvp.Key, userInfoIni)
                If kvp.Key = "cPwd" Then
                    Try
                        value = System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(value), Nothing, DataProtectionScope.CurrentUser))
                    Catch ex As Exception
                        ' A password saved in plain text before stays as it is.
                    End Try
                End If
                kvp.Value.Text = value

                If Not String.IsNullOrWhiteSpace(value) Then
                    cntUserinfo = cntUserinfo + 1
                End If
            Next

        Catch ex As Exception
            ' 添加异常处理
            MessageBox.Show("加载用户信息时出错，请稍后重试。" & vbCrLf & ex.Message, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub btn_SetMailAddr()
        Dim cRet As String
        cRet = txt_MsgOrProgress.Text.Trim
        Dim Section As String = "EMail"
        Dim KeyWord As String = "mailAddr"

        If cRet = "" Then
            MsgBox("请输入EMail地址。")
            Return
        End If
        SetToMyINI(Section, KeyWord, cRet)

    End Sub

End Class
