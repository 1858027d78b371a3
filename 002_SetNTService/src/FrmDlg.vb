''' <summary>
''' Asks for one line of text under a prompt. With isPassword the text box masks what is typed.
''' </summary>
Public Class FrmDlg

    Public Sub New(cMsg As String, Optional isPassword As Boolean = False)
        InitializeComponent()
        MsgTxt.Text = cMsg
        If isPassword Then InputText.PasswordChar = "*"c
    End Sub

End Class
