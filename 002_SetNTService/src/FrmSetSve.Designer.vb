<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSetSve
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SetServiceBtn = New System.Windows.Forms.Button()
        Me.RemoveServiceBtn = New System.Windows.Forms.Button()
        Me.StartServiceBtn = New System.Windows.Forms.Button()
        Me.StopServiceBtn = New System.Windows.Forms.Button()
        Me.ServiceController1 = New System.ServiceProcess.ServiceController()
        Me.cServiceExePathTxt = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FileDlgBtn = New System.Windows.Forms.Button()
        Me.SvcNameTxt = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FileBrowseBtn = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SetAutoStartBtn = New System.Windows.Forms.Button()
        Me.RemoveAutoStartBtn = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CloseApp = New System.Windows.Forms.Button()
        Me.RunApp = New System.Windows.Forms.Button()
        Me.ChkRunBtn = New System.Windows.Forms.Button()
        Me.ChkRegtBtn = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.regNameTxt = New System.Windows.Forms.TextBox()
        Me.cAutoRunExePathTxt = New System.Windows.Forms.TextBox()
        Me.selAutoRunExe = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lb_LocalIP = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Set_IP = New System.Windows.Forms.Button()
        Me.Get_IP = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.SaveSetBtn = New System.Windows.Forms.Button()
        Me.RadioMstx = New System.Windows.Forms.RadioButton()
        Me.RadioBravelin = New System.Windows.Forms.RadioButton()
        Me.viewProcessBtn = New System.Windows.Forms.Button()
        Me.ChkUser = New System.Windows.Forms.Button()
        Me.ChkUpdate = New System.Windows.Forms.Button()
        Me.txt_MsgOrProgress = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btn_LoadUserInfo = New System.Windows.Forms.Button()
        Me.txt_UserMail = New System.Windows.Forms.TextBox()
        Me.txt_UserMobile = New System.Windows.Forms.TextBox()
        Me.txt_UserName = New System.Windows.Forms.TextBox()
        Me.txt_UserPwd = New System.Windows.Forms.TextBox()
        Me.txt_UserID = New System.Windows.Forms.TextBox()
        Me.btn_SaveUserInfo = New System.Windows.Forms.Button()
        Me.btn_CheckLogon = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'SetServiceBtn
        '
        Me.SetServiceBtn.Location = New System.Drawing.Point(14, 32)
        Me.SetServiceBtn.Name = "SetServiceBtn"
        Me.SetServiceBtn.Size = New System.Drawing.Size(110, 23)
        Me.SetServiceBtn.TabIndex = 0
        Me.SetServiceBtn.Text = "InstallService"
        Me.SetServiceBtn.UseVisualStyleBackColor = True
        '
        'RemoveServiceBtn
        '
        Me.RemoveServiceBtn.Location = New System.Drawing.Point(137, 31)
        Me.RemoveServiceBtn.Name = "RemoveServiceBtn"
        Me.RemoveServiceBtn.Size = New System.Drawing.Size(101, 23)
        Me.RemoveServiceBtn.TabIndex = 1
        Me.RemoveServiceBtn.Text = "RemoveService"
        Me.RemoveServiceBtn.UseVisualStyleBackColor = True
        '
        'StartServiceBtn
        '
        Me.StartServiceBtn.Location = New System.Drawing.Point(32, 265)
        Me.StartServiceBtn.Name = "StartServiceBtn"
        Me.StartServiceBtn.Size = New System.Drawing.Size(111, 23)
        Me.StartServiceBtn.TabIndex = 2
        Me.StartServiceBtn.Text = "StartService"
        Me.StartServiceBtn.UseVisualStyleBackColor = True
        '
        'StopServiceBtn
        '
        Me.StopServiceBtn.Location = New System.Drawing.Point(155, 265)
        Me.StopServiceBtn.Name = "StopServiceBtn"
        Me.StopServiceBtn.Size = New System.Drawing.Size(101, 23)
        Me.StopServiceBtn.TabIndex = 3
        Me.StopServiceBtn.Text = "StopService"
        Me.StopServiceBtn.UseVisualStyleBackColor = True
        '
        'ServiceController1
        '
        '
        'cServiceExePathTxt
        '
        Me.cServiceExePathTxt.Enabled = False
        Me.cServiceExePathTxt.Location = New System.Drawing.Point(18, 101)
        Me.cServiceExePathTxt.Multiline = True
        Me.cServiceExePathTxt.Name = "cServiceExePathTxt"
        Me.cServiceExePathTxt.Size = New System.Drawing.Size(246, 48)
        Me.cServiceExePathTxt.TabIndex = 4
        Me.cServiceExePathTxt.Text = "E:\E-MyProgram\My_OthApp\MyNet_ServiceOK_Vd\Mstx_Service\bin\Release\Mstx_Service." &
    "exe"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FileDlgBtn
        '
        Me.FileDlgBtn.Enabled = False
        Me.FileDlgBtn.Location = New System.Drawing.Point(19, 72)
        Me.FileDlgBtn.Name = "FileDlgBtn"
        Me.FileDlgBtn.Size = New System.Drawing.Size(127, 23)
        Me.FileDlgBtn.TabIndex = 5
        Me.FileDlgBtn.Text = "选择Windows服务程序"
        Me.FileDlgBtn.UseVisualStyleBackColor = True
        '
        'SvcNameTxt
        '
        Me.SvcNameTxt.Enabled = False
        Me.SvcNameTxt.Location = New System.Drawing.Point(110, 161)
        Me.SvcNameTxt.Margin = New System.Windows.Forms.Padding(2)
        Me.SvcNameTxt.Name = "SvcNameTxt"
        Me.SvcNameTxt.Size = New System.Drawing.Size(154, 21)
        Me.SvcNameTxt.TabIndex = 6
        Me.SvcNameTxt.Text = "MstxNetService"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 164)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "请输入服务名："
        '
        'FileBrowseBtn
        '
        Me.FileBrowseBtn.Enabled = False
        Me.FileBrowseBtn.Location = New System.Drawing.Point(471, 20)
        Me.FileBrowseBtn.Name = "FileBrowseBtn"
        Me.FileBrowseBtn.Size = New System.Drawing.Size(81, 23)
        Me.FileBrowseBtn.TabIndex = 8
        Me.FileBrowseBtn.Text = "浏览目录"
        Me.FileBrowseBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RemoveServiceBtn)
        Me.GroupBox1.Controls.Add(Me.SetServiceBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 195)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(246, 115)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Set  Windows Service"
        '
        'SetAutoStartBtn
        '
        Me.SetAutoStartBtn.Location = New System.Drawing.Point(18, 49)
        Me.SetAutoStartBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.SetAutoStartBtn.Name = "SetAutoStartBtn"
        Me.SetAutoStartBtn.Size = New System.Drawing.Size(101, 25)
        Me.SetAutoStartBtn.TabIndex = 10
        Me.SetAutoStartBtn.Text = "设置自动启动"
        Me.SetAutoStartBtn.UseVisualStyleBackColor = True
        '
        'RemoveAutoStartBtn
        '
        Me.RemoveAutoStartBtn.Location = New System.Drawing.Point(18, 80)
        Me.RemoveAutoStartBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.RemoveAutoStartBtn.Name = "RemoveAutoStartBtn"
        Me.RemoveAutoStartBtn.Size = New System.Drawing.Size(101, 25)
        Me.RemoveAutoStartBtn.TabIndex = 11
        Me.RemoveAutoStartBtn.Text = "取消自动启动"
        Me.RemoveAutoStartBtn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CloseApp)
        Me.GroupBox2.Controls.Add(Me.RunApp)
        Me.GroupBox2.Controls.Add(Me.ChkRunBtn)
        Me.GroupBox2.Controls.Add(Me.ChkRegtBtn)
        Me.GroupBox2.Controls.Add(Me.RemoveAutoStartBtn)
        Me.GroupBox2.Controls.Add(Me.SetAutoStartBtn)
        Me.GroupBox2.Location = New System.Drawing.Point(280, 195)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(275, 115)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Set Windows App"
        '
        'CloseApp
        '
        Me.CloseApp.Location = New System.Drawing.Point(154, 80)
        Me.CloseApp.Margin = New System.Windows.Forms.Padding(2)
        Me.CloseApp.Name = "CloseApp"
        Me.CloseApp.Size = New System.Drawing.Size(100, 25)
        Me.CloseApp.TabIndex = 16
        Me.CloseApp.Text = "关闭主程序"
        Me.CloseApp.UseVisualStyleBackColor = True
        '
        'RunApp
        '
        Me.RunApp.Location = New System.Drawing.Point(154, 49)
        Me.RunApp.Margin = New System.Windows.Forms.Padding(2)
        Me.RunApp.Name = "RunApp"
        Me.RunApp.Size = New System.Drawing.Size(100, 25)
        Me.RunApp.TabIndex = 15
        Me.RunApp.Text = "运行主程序"
        Me.RunApp.UseVisualStyleBackColor = True
        '
        'ChkRunBtn
        '
        Me.ChkRunBtn.Location = New System.Drawing.Point(154, 19)
        Me.ChkRunBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.ChkRunBtn.Name = "ChkRunBtn"
        Me.ChkRunBtn.Size = New System.Drawing.Size(100, 25)
        Me.ChkRunBtn.TabIndex = 14
        Me.ChkRunBtn.Text = "检查主程序"
        Me.ChkRunBtn.UseVisualStyleBackColor = True
        '
        'ChkRegtBtn
        '
        Me.ChkRegtBtn.Location = New System.Drawing.Point(18, 19)
        Me.ChkRegtBtn.Margin = New System.Windows.Forms.Padding(2)
        Me.ChkRegtBtn.Name = "ChkRegtBtn"
        Me.ChkRegtBtn.Size = New System.Drawing.Size(101, 25)
        Me.ChkRegtBtn.TabIndex = 12
        Me.ChkRegtBtn.Text = "查看自启设置"
        Me.ChkRegtBtn.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(126, 30)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(112, 21)
        Me.TextBox1.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(281, 165)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "自启注册名："
        '
        'regNameTxt
        '
        Me.regNameTxt.Enabled = False
        Me.regNameTxt.Location = New System.Drawing.Point(368, 162)
        Me.regNameTxt.Name = "regNameTxt"
        Me.regNameTxt.Size = New System.Drawing.Size(184, 21)
        Me.regNameTxt.TabIndex = 16
        Me.regNameTxt.Text = "EvtaLin_Svc"
        '
        'cAutoRunExePathTxt
        '
        Me.cAutoRunExePathTxt.Enabled = False
        Me.cAutoRunExePathTxt.Location = New System.Drawing.Point(280, 101)
        Me.cAutoRunExePathTxt.Multiline = True
        Me.cAutoRunExePathTxt.Name = "cAutoRunExePathTxt"
        Me.cAutoRunExePathTxt.Size = New System.Drawing.Size(275, 48)
        Me.cAutoRunExePathTxt.TabIndex = 17
        Me.cAutoRunExePathTxt.Text = "E:\E-MyProgram\My_OthApp\MyNet_ServiceOK_Vd\Mstx_wsApp\bin\Release\EvtaLin.ex" &
    "e"
        '
        'selAutoRunExe
        '
        Me.selAutoRunExe.Enabled = False
        Me.selAutoRunExe.Location = New System.Drawing.Point(280, 72)
        Me.selAutoRunExe.Name = "selAutoRunExe"
        Me.selAutoRunExe.Size = New System.Drawing.Size(121, 23)
        Me.selAutoRunExe.TabIndex = 18
        Me.selAutoRunExe.Text = "选择自启动程序"
        Me.selAutoRunExe.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lb_LocalIP)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Set_IP)
        Me.GroupBox3.Controls.Add(Me.Get_IP)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(18, 315)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(246, 97)
        Me.GroupBox3.TabIndex = 19
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Set IP Info"
        '
        'lb_LocalIP
        '
        Me.lb_LocalIP.AutoSize = True
        Me.lb_LocalIP.BackColor = System.Drawing.SystemColors.Control
        Me.lb_LocalIP.Location = New System.Drawing.Point(124, 0)
        Me.lb_LocalIP.Name = "lb_LocalIP"
        Me.lb_LocalIP.Size = New System.Drawing.Size(47, 12)
        Me.lb_LocalIP.TabIndex = 28
        Me.lb_LocalIP.Text = "LocalIP"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 33)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Server-Side IP："
        '
        'Set_IP
        '
        Me.Set_IP.Location = New System.Drawing.Point(126, 60)
        Me.Set_IP.Margin = New System.Windows.Forms.Padding(2)
        Me.Set_IP.Name = "Set_IP"
        Me.Set_IP.Size = New System.Drawing.Size(112, 25)
        Me.Set_IP.TabIndex = 16
        Me.Set_IP.Text = "设置服务器IP"
        Me.Set_IP.UseVisualStyleBackColor = True
        '
        'Get_IP
        '
        Me.Get_IP.Location = New System.Drawing.Point(14, 59)
        Me.Get_IP.Margin = New System.Windows.Forms.Padding(2)
        Me.Get_IP.Name = "Get_IP"
        Me.Get_IP.Size = New System.Drawing.Size(107, 25)
        Me.Get_IP.TabIndex = 15
        Me.Get_IP.Text = "查看服务器IP"
        Me.Get_IP.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.SaveSetBtn)
        Me.GroupBox4.Controls.Add(Me.RadioMstx)
        Me.GroupBox4.Controls.Add(Me.RadioBravelin)
        Me.GroupBox4.Location = New System.Drawing.Point(19, 17)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(382, 44)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "选择产品"
        '
        'SaveSetBtn
        '
        Me.SaveSetBtn.Location = New System.Drawing.Point(286, 14)
        Me.SaveSetBtn.Name = "SaveSetBtn"
        Me.SaveSetBtn.Size = New System.Drawing.Size(57, 23)
        Me.SaveSetBtn.TabIndex = 2
        Me.SaveSetBtn.Text = "保存"
        Me.SaveSetBtn.UseVisualStyleBackColor = True
        '
        'RadioMstx
        '
        Me.RadioMstx.AutoSize = True
        Me.RadioMstx.Location = New System.Drawing.Point(136, 22)
        Me.RadioMstx.Name = "RadioMstx"
        Me.RadioMstx.Size = New System.Drawing.Size(119, 16)
        Me.RadioMstx.TabIndex = 1
        Me.RadioMstx.Text = "Mstx(局域网监控)"
        Me.RadioMstx.UseVisualStyleBackColor = True
        '
        'RadioBravelin
        '
        Me.RadioBravelin.AutoSize = True
        Me.RadioBravelin.Checked = True
        Me.RadioBravelin.Location = New System.Drawing.Point(35, 21)
        Me.RadioBravelin.Name = "RadioBravelin"
        Me.RadioBravelin.Size = New System.Drawing.Size(101, 16)
        Me.RadioBravelin.TabIndex = 0
        Me.RadioBravelin.TabStop = True
        Me.RadioBravelin.Text = "Bravelin(智能监控)"
        Me.RadioBravelin.UseVisualStyleBackColor = True
        '
        'viewProcessBtn
        '
        Me.viewProcessBtn.Enabled = False
        Me.viewProcessBtn.Location = New System.Drawing.Point(471, 49)
        Me.viewProcessBtn.Name = "viewProcessBtn"
        Me.viewProcessBtn.Size = New System.Drawing.Size(81, 23)
        Me.viewProcessBtn.TabIndex = 21
        Me.viewProcessBtn.Text = "查看进程"
        Me.viewProcessBtn.UseVisualStyleBackColor = True
        '
        'ChkUser
        '
        Me.ChkUser.Location = New System.Drawing.Point(140, 66)
        Me.ChkUser.Margin = New System.Windows.Forms.Padding(2)
        Me.ChkUser.Name = "ChkUser"
        Me.ChkUser.Size = New System.Drawing.Size(114, 23)
        Me.ChkUser.TabIndex = 22
        Me.ChkUser.Text = "检查并设置权限"
        Me.ChkUser.UseVisualStyleBackColor = True
        '
        'ChkUpdate
        '
        Me.ChkUpdate.Location = New System.Drawing.Point(14, 65)
        Me.ChkUpdate.Margin = New System.Windows.Forms.Padding(2)
        Me.ChkUpdate.Name = "ChkUpdate"
        Me.ChkUpdate.Size = New System.Drawing.Size(116, 23)
        Me.ChkUpdate.TabIndex = 23
        Me.ChkUpdate.Text = "检查并更新程序"
        Me.ChkUpdate.UseVisualStyleBackColor = True
        '
        'txt_MsgOrProgress
        '
        Me.txt_MsgOrProgress.ForeColor = System.Drawing.SystemColors.Highlight
        Me.txt_MsgOrProgress.Location = New System.Drawing.Point(140, 32)
        Me.txt_MsgOrProgress.Margin = New System.Windows.Forms.Padding(2)
        Me.txt_MsgOrProgress.Name = "txt_MsgOrProgress"
        Me.txt_MsgOrProgress.Size = New System.Drawing.Size(114, 21)
        Me.txt_MsgOrProgress.TabIndex = 24
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.ChkUser)
        Me.GroupBox5.Controls.Add(Me.txt_MsgOrProgress)
        Me.GroupBox5.Controls.Add(Me.ChkUpdate)
        Me.GroupBox5.Location = New System.Drawing.Point(280, 315)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(274, 97)
        Me.GroupBox5.TabIndex = 26
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Set App Access And Update"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(107, 12)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Update-Progress："
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btn_LoadUserInfo)
        Me.GroupBox6.Controls.Add(Me.txt_UserMail)
        Me.GroupBox6.Controls.Add(Me.txt_UserMobile)
        Me.GroupBox6.Controls.Add(Me.txt_UserName)
        Me.GroupBox6.Controls.Add(Me.txt_UserPwd)
        Me.GroupBox6.Controls.Add(Me.txt_UserID)
        Me.GroupBox6.Controls.Add(Me.btn_SaveUserInfo)
        Me.GroupBox6.Controls.Add(Me.btn_CheckLogon)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.Label8)
        Me.GroupBox6.Controls.Add(Me.Label7)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.Label5)
        Me.GroupBox6.Location = New System.Drawing.Point(19, 419)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(533, 138)
        Me.GroupBox6.TabIndex = 27
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Set User Infomations"
        '
        'btn_LoadUserInfo
        '
        Me.btn_LoadUserInfo.Location = New System.Drawing.Point(440, 30)
        Me.btn_LoadUserInfo.Name = "btn_LoadUserInfo"
        Me.btn_LoadUserInfo.Size = New System.Drawing.Size(75, 23)
        Me.btn_LoadUserInfo.TabIndex = 12
        Me.btn_LoadUserInfo.Text = "加载信息"
        Me.btn_LoadUserInfo.UseVisualStyleBackColor = True
        '
        'txt_UserMail
        '
        Me.txt_UserMail.Location = New System.Drawing.Point(231, 97)
        Me.txt_UserMail.Name = "txt_UserMail"
        Me.txt_UserMail.Size = New System.Drawing.Size(168, 21)
        Me.txt_UserMail.TabIndex = 11
        '
        'txt_UserMobile
        '
        Me.txt_UserMobile.Location = New System.Drawing.Point(231, 64)
        Me.txt_UserMobile.Name = "txt_UserMobile"
        Me.txt_UserMobile.Size = New System.Drawing.Size(168, 21)
        Me.txt_UserMobile.TabIndex = 10
        '
        'txt_UserName
        '
        Me.txt_UserName.Location = New System.Drawing.Point(50, 27)
        Me.txt_UserName.MaxLength = 30
        Me.txt_UserName.Name = "txt_UserName"
        Me.txt_UserName.Size = New System.Drawing.Size(187, 21)
        Me.txt_UserName.TabIndex = 9
        '
        'txt_UserPwd
        '
        Me.txt_UserPwd.Location = New System.Drawing.Point(51, 94)
        Me.txt_UserPwd.Name = "txt_UserPwd"
        Me.txt_UserPwd.Size = New System.Drawing.Size(85, 21)
        Me.txt_UserPwd.TabIndex = 8
        '
        'txt_UserID
        '
        Me.txt_UserID.Location = New System.Drawing.Point(51, 61)
        Me.txt_UserID.Name = "txt_UserID"
        Me.txt_UserID.Size = New System.Drawing.Size(85, 21)
        Me.txt_UserID.TabIndex = 7
        '
        'btn_SaveUserInfo
        '
        Me.btn_SaveUserInfo.Location = New System.Drawing.Point(440, 64)
        Me.btn_SaveUserInfo.Name = "btn_SaveUserInfo"
        Me.btn_SaveUserInfo.Size = New System.Drawing.Size(75, 23)
        Me.btn_SaveUserInfo.TabIndex = 6
        Me.btn_SaveUserInfo.Text = "保存信息"
        Me.btn_SaveUserInfo.UseVisualStyleBackColor = True
        '
        'btn_CheckLogon
        '
        Me.btn_CheckLogon.Location = New System.Drawing.Point(324, 29)
        Me.btn_CheckLogon.Name = "btn_CheckLogon"
        Me.btn_CheckLogon.Size = New System.Drawing.Size(75, 23)
        Me.btn_CheckLogon.TabIndex = 5
        Me.btn_CheckLogon.Text = "测试连接"
        Me.btn_CheckLogon.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(184, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 12)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "手机："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(184, 100)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "邮箱："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "名称："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(14, 97)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "密码："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "ID号："
        '
        'FrmSetSve
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(566, 569)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.viewProcessBtn)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.selAutoRunExe)
        Me.Controls.Add(Me.cAutoRunExePathTxt)
        Me.Controls.Add(Me.regNameTxt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FileBrowseBtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SvcNameTxt)
        Me.Controls.Add(Me.FileDlgBtn)
        Me.Controls.Add(Me.cServiceExePathTxt)
        Me.Controls.Add(Me.StopServiceBtn)
        Me.Controls.Add(Me.StartServiceBtn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "FrmSetSve"
        Me.Text = "mySetUtiles"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SetServiceBtn As Button
    Friend WithEvents RemoveServiceBtn As Button
    Friend WithEvents StartServiceBtn As Button
    Friend WithEvents StopServiceBtn As Button
    Friend WithEvents ServiceController1 As ServiceProcess.ServiceController
    Friend WithEvents cServiceExePathTxt As TextBox
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents FileDlgBtn As Button
    Friend WithEvents SvcNameTxt As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents FileBrowseBtn As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SetAutoStartBtn As Button
    Friend WithEvents RemoveAutoStartBtn As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ChkRegtBtn As Button
    Friend WithEvents ChkRunBtn As Button
    Friend WithEvents RunApp As Button
    Friend WithEvents CloseApp As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents regNameTxt As TextBox
    Friend WithEvents cAutoRunExePathTxt As TextBox
    Friend WithEvents selAutoRunExe As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Set_IP As Button
    Friend WithEvents Get_IP As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioMstx As RadioButton
    Friend WithEvents RadioBravelin As RadioButton
    Friend WithEvents SaveSetBtn As Button
    Friend WithEvents viewProcessBtn As Button
    Friend WithEvents ChkUser As Button
    Friend WithEvents ChkUpdate As Button
    Friend WithEvents txt_MsgOrProgress As TextBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btn_SaveUserInfo As Button
    Friend WithEvents btn_CheckLogon As Button
    Friend WithEvents txt_UserMail As TextBox
    Friend WithEvents txt_UserMobile As TextBox
    Friend WithEvents txt_UserName As TextBox
    Friend WithEvents txt_UserPwd As TextBox
    Friend WithEvents txt_UserID As TextBox
    Friend WithEvents btn_LoadUserInfo As Button
    Friend WithEvents lb_LocalIP As Label
End Class
