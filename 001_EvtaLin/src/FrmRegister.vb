' Registration dialog: it checks that all fields are filled and both passwords match, then asks
' the server whether the name, mobile and email are free. After that it registers the user and, on
' an "ok-" reply, writes the new ID and details into Mellalix.ini beside the executable.
' meCloseFlag is shared between the buttons and the Closing handler, which blocks any close while
' the flag is still 0.
Imports System.ComponentModel
Imports CommonUse

Public Class FrmRegister

    Dim doFile As New DoMyFile
    Dim myHttp As New StackHttpClient(EvtaLinMain.webServerIP)
    ''' <summary>
    ''' Must be set to nonzero before each Close call, or FrmRegister_Closing cancels the close.
    ''' </summary>
    Public meCloseFlag As Int32 = 0 ' 0:用户名框未选择任何关闭按钮；1:点击取消按钮关闭用户名框；2:点击确定按钮关闭用户名号框

    Private Sub FrmRegister_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Me.CenterToScreen()
        cName.TabIndex = 1
        cName.Focus()
    End Sub

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        ' 首先检查必填数据：姓名、手机号、邮箱、密码。
        If cName.Text = "" Or cEmail.Text = "" Or cMobile.Text = "" Or cPwd1.Text = "" Or cPwd2.Text = "" Then
            MsgBox("姓名、手机号、邮箱、密码均不能为空，请重新输入。")
            Exit Sub
        End If
        '（密码 2 个要一致）
        If cPwd1.Text <> cPwd2.Text Then
            MsgBox("密码和确认密码不一致，请重新输入。")
            Exit Sub
        End If
        '（姓名、手机号、邮箱要和已存在数据不重复）
        If myHttp Is Nothing Then myHttp = New StackHttpClient(EvtaLinMain.webServerIP)
        ' All three checks run before any result is tested, and any reply other than exactly "ok"
        ' counts as already taken.
        Dim nameRet As String = myHttp.CheckFieldValueByPOST("name", cName.Text, "")
        Dim mobileRet As String = myHttp.CheckFieldValueByPOST("mobile", cMobile.Text, "")
        Dim emailRet As String = myHttp.CheckFieldValueByPOST("email", cEmail.Text, "")
        If nameRet <> "ok" Then
            MsgBox("用户名已经存在，请重新输入。 ")
            Exit Sub
        End If
        If mobileRet <> "ok" Then
            MsgBox("手机号码已经存在，请重新输入。")
            Exit Sub
        End If
        If emailRet <> "ok" Then
            MsgBox("邮箱已经存在，请重新输入。")
            Exit Sub
        End If

        ' 注册远程用户（新建账号）
        Dim RetStr As String = myHttp.CheckUserRegisterByPOST(cName.Text, cMobile.Text, cPwd1.Text, cEmail.Text)
        ' The reply is expected to look like "ok-12345": the prefix is "ok-" and Split gives ID
        ' "12345" from the second dash-separated piece.
        Dim isStrOK As String = Strings.Left(Trim(RetStr), 3)

        ' 登记（本地config 注册信息（ID、name、mobile、pwd）; 远程添加一个新用户。)
        If isStrOK = "ok-" Then
            Dim cID As String = RetStr.Split("-"c)(1)
            doFile.SetMyINI("UserInfo", "cID", cID, Application.StartupPath + "\Mellalix.ini")
            doFile.SetMyINI("UserInfo", "cName", cName.Text, Application.StartupPath + "\Mellalix.ini")
            ' The password is stored through ProtectPwd, not as typed.
            doFile.SetMyINI("UserInfo", "cPwd", doFile.ProtectPwd(cPwd1.Text), Application.StartupPath + "\Mellalix.ini")
            doFile.SetMyINI("UserInfo", "cMobile", cMobile.Text, Application.StartupPath + "\Mellalix.ini")
            doFile.SetMyINI("UserInfo", "cEmail", cEmail.Text, Application.StartupPath + "\Mellalix.ini")
            MsgBox("注册成功！你的临时ID号是：" + cID + "，请使用此ID号登录，有效期一个月。")
            Me.meCloseFlag = 2
            Me.Close()
        Else
            MsgBox("注册未成功！请稍后再试。")
        End If

    End Sub

    ''' <summary>
    ''' A flag of 1 lets the close go through.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        meCloseFlag = 1
        Me.Close()
    end sub

    Private Sub loginBtn_Click(sender As Object, e As EventArgs) Handles loginBtn.Click
        ' The flag is set and Close is called before the login dialog is shown modally.
        meCloseFlag = 1
        Me.Close()
        Dim loginForm As New FrmLogin(EvtaLinMain.cID)
        loginForm.ShowDialog()
    End Sub

    Private Sub FrmRegister_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Only 0 blocks closing, so the title-bar close button cannot dismiss the form.
        If meCloseFlag = 0 Then
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub
End Class
