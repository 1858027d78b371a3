''' <summary>
''' Login dialog that prefills the user name and checks the typed credentials against the web server
''' through StackHttpClient.UserLogin. On success it sets EvtaLinMain's shared login fields, writes
''' them to Mellalix.ini, and closes; on failure the form stays open for another try.
''' </summary>
Public Class FrmLogin
    Dim doFile As New CommonUse.DoMyFile
    Dim myHttp As New StackHttpClient(EvtaLinMain.webServerIP)
    Dim cUserName As String = "Admin"
    ''' <summary>
    ''' Set True at the start of every OK click, even if the login then fails, so only
    ''' EvtaLinMain.isLogined shows success.
    ''' </summary>
    Public isClick_Ok As Boolean = False


    Public Sub New(Optional ByVal _cUserName As String = "Admin")
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        cUserName = _cUserName
    End Sub
    Private Sub FrmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.UsernameTextBox.Text = cUserName
        Me.CenterToScreen()
        Me.PasswordTextBox.TabIndex = 1
        ' The user name arrives prefilled, so focus starts on the password.
        Me.PasswordTextBox.Focus()
    End Sub
    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        isClick_Ok = True
        If Me.UsernameTextBox.Text <> "" Then
            If myHttp Is Nothing Then myHttp = New StackHttpClient(EvtaLinMain.webServerIP)
            If Not myHttp.UserLogin(UsernameTextBox.Text, EvtaLinMain.cName, PasswordTextBox.Text) Then
                EvtaLinMain.isLogined = False
                MsgBox("登录失败，请重新输入密码")
                Exit Sub
            Else
                EvtaLinMain.isLogined = True
                EvtaLinMain.cID = UsernameTextBox.Text
                EvtaLinMain.cPwd = PasswordTextBox.Text
                doFile.SetMyINI("UserInfo", "cID", EvtaLinMain.cID, Application.StartupPath & "\Mellalix.ini")
                doFile.SetMyINI("UserInfo", "cName", EvtaLinMain.cName, Application.StartupPath & "\Mellalix.ini")
                ' The password goes through ProtectPwd before being written, while cID and cName
                ' are stored as entered.
                doFile.SetMyINI("UserInfo", "cPwd", doFile.ProtectPwd(EvtaLinMain.cPwd), Application.StartupPath & "\Mellalix.ini")
                MsgBox("登录成功！")
                Me.Close()
            End If
        Else
            MsgBox("用户名不能为空。")
        End If
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        isClick_Ok = False
        Me.Close()
    End Sub
End Class
