<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRegister
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.cName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cMobile = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cEmail = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cPwd1 = New System.Windows.Forms.TextBox()
        Me.Label0 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cPwd2 = New System.Windows.Forms.TextBox()
        Me.loginBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(286, 122)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(94, 23)
        Me.OK.TabIndex = 6
        Me.OK.Text = "注册(&R)"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(286, 156)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(94, 23)
        Me.Cancel.TabIndex = 7
        Me.Cancel.Text = "取消(&C)"
        '
        'cName
        '
        Me.cName.Location = New System.Drawing.Point(102, 44)
        Me.cName.Name = "cName"
        Me.cName.Size = New System.Drawing.Size(144, 21)
        Me.cName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "姓    名："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "手    机："
        '
        'cMobile
        '
        Me.cMobile.Location = New System.Drawing.Point(102, 75)
        Me.cMobile.Name = "cMobile"
        Me.cMobile.Size = New System.Drawing.Size(144, 21)
        Me.cMobile.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 106)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "邮    箱："
        '
        'cEmail
        '
        Me.cEmail.Location = New System.Drawing.Point(102, 102)
        Me.cEmail.Name = "cEmail"
        Me.cEmail.Size = New System.Drawing.Size(144, 21)
        Me.cEmail.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 133)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 12)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "密    码："
        '
        'cPwd1
        '
        Me.cPwd1.Location = New System.Drawing.Point(102, 129)
        Me.cPwd1.Name = "cPwd1"
        Me.cPwd1.Size = New System.Drawing.Size(144, 21)
        Me.cPwd1.TabIndex = 4
        Me.cPwd1.UseSystemPasswordChar = True
        '
        'Label0
        '
        Me.Label0.AutoSize = True
        Me.Label0.Location = New System.Drawing.Point(36, 13)
        Me.Label0.Name = "Label0"
        Me.Label0.Size = New System.Drawing.Size(65, 12)
        Me.Label0.TabIndex = 14
        Me.Label0.Text = "用户注册："
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 162)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 12)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "确认密码："
        '
        'cPwd2
        '
        Me.cPwd2.Location = New System.Drawing.Point(102, 158)
        Me.cPwd2.Name = "cPwd2"
        Me.cPwd2.Size = New System.Drawing.Size(144, 21)
        Me.cPwd2.TabIndex = 5
        Me.cPwd2.UseSystemPasswordChar = True
        '
        'loginBtn
        '
        Me.loginBtn.Location = New System.Drawing.Point(286, 48)
        Me.loginBtn.Name = "loginBtn"
        Me.loginBtn.Size = New System.Drawing.Size(94, 43)
        Me.loginBtn.TabIndex = 17
        Me.loginBtn.Text = "登录" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(已有账号)"
        Me.loginBtn.UseVisualStyleBackColor = True
        '
        'FrmRegister
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(401, 219)
        Me.Controls.Add(Me.loginBtn)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cPwd2)
        Me.Controls.Add(Me.Label0)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cPwd1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cEmail)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cMobile)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cName)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRegister"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FrmRegister"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cMobile As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cPwd1 As System.Windows.Forms.TextBox
    Friend WithEvents Label0 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents loginBtn As System.Windows.Forms.Button
End Class
