' Client for a form-posting HTTP service. The constructor turns a host into a base URL, and the
' login, field-check, registration and profile-update calls each post URL-encoded fields to a path
' under it through the shared PostData, reading the whole reply as text. Login and field checks
' treat only the exact reply "ok" as success, and SaveUserInfo_ToSvr chains several field checks
' before its update. Each request helper except the download first installs
' OurCertificateValidation as the process-wide certificate callback. Errors are caught only in
' DownloadFileWithProgress, which streams a file to disk while showing percent progress in a
' TextBox.
Imports System.IO
Imports System.Net
Imports System.Net.Cache
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Text

Public Class StackHttpClient

    ''' <summary>
    ''' Overwritten in the constructor; request URLs are built from cUrl.
    ''' </summary>
    Dim cSrvIP As String = "www.portal.example"
    Dim cUrl As String = Nothing
    Public isLogined As Boolean = False
    Public Sub New(_cSrvIP As String)
        cSrvIP = _cSrvIP
        If _cSrvIP.StartsWith("http://") Or _cSrvIP.StartsWith("https://") Then
            cUrl = _cSrvIP
        Else
            cUrl = "https://" + _cSrvIP
        End If
    End Sub
    ''' <summary>
    ''' 登陆 http接口,检查账户是否有效。
    ''' </summary>
    ''' <param name="userID"></param>
    ''' <param name="userName"></param>
    ''' <param name="userPwd"></param>
    ''' <param name="userTel"></param>
    ''' <returns></returns>
    Public Function UserLogin(userID As String, userName As String, userPwd As String, userTel As String) As Boolean
        Dim site As String = cUrl & "/login_xhr"
        Dim data As String = "ccUser=" & WebUtility.UrlEncode(userID) & "&ccName=" & WebUtility.UrlEncode(userName) & "&ccPwd=" & WebUtility.UrlEncode(userPwd) & "&ccTel=" & WebUtility.UrlEncode(userTel)
        ' Only an exact, case-sensitive "ok" body counts. Any other reply clears isLogined, while
        ' a network or HTTP error throws out of PostData and leaves the flag unchanged.
        If PostData(site, data) = "ok" Then
            isLogined = True
            Return True
        End If
        isLogined = False
        Return False
    End Function
    
    Public Function getConnected() As Boolean
        Return isLogined
    End Function
 
    ''' <summary>
    ''' 保存用户的信息到服务器
    ''' </summary>
    ''' <param name="cUserID"></param>
    ''' <param name="cUserName"></param>
    ''' <param name="cUserPwd"></param>
    ''' <param name="cUserTel"></param>
    ''' <param name="cUserMail"></param>
    ''' <returns></returns>
    Public Function SaveUserInfo_ToSvr(cUserID As String, cUserName As String, cUserPwd As String, cUserTel As String, cUserMail As String) As String
        Dim site As String = cUrl & "/chkvalue_xhr"
        ' Checks run in order, and the first failure returns its message, so later fields go
        ' unchecked. The user ID check reads the reply the other way from the rest: an "ok" for
        ' userid yields the not-found message, while for name, mobile and email any reply other
        ' than "ok" means the value is taken.
        If CheckFieldValueByPOST("userid", cUserID, cUserID) = True Then
            Return "用户ID不存在，如果不知道请联系管理员。请重新输入！"
        ElseIf CheckFieldValueByPOST("name", cUserName, cUserID) = False Then
            Return "用户名称已存在，请更换用户名！"
        ElseIf CheckFieldValueByPOST("mobile", cUserTel, cUserID) = False Then
            Return "电话号码已存在，请重新输入！"
        ElseIf CheckFieldValueByPOST("email", cUserMail, cUserID) = False Then
            Return "电子邮箱已经已存在，请重新输入！"
        End If
        '更新数据
        site = cUrl + "/userupdate_xhr"
 
        Dim postData2 As String = String.Join("&",
            "ccUser=" & WebUtility.UrlEncode(cUserID),
            "ccName=" & WebUtility.UrlEncode(cUserName),
            "ccPwd=" & WebUtility.UrlEncode(cUserPwd),
            "ccMobile=" & WebUtility.UrlEncode(cUserTel),
            "ccEmail=" & WebUtility.UrlEncode(cUserMail)
        )
        ' Unlike the check branches, this returns the server's reply text unchanged, so callers
        ' must compare the text to tell outcomes apart.
        Return PostData(site, postData2)
    End Function
    
    Public Function CheckFieldValueByPOST(cField As String, cValue As String, cUserID As String) As Boolean
        Dim site As String = cUrl & "/chkvalue_xhr"
        ' Each part is URL-encoded, so an & or = inside user input cannot split the form into
        ' extra fields.
        Dim data As String = "ccField=" & WebUtility.UrlEncode(cField) & "&ccValue=" & WebUtility.UrlEncode(cValue) & "&ccUser=" & WebUtility.UrlEncode(cUserID)
        If PostData(site, data) = "ok" Then
            Return True
        End If
        Return False
    End Function
    
    Public Function CheckUserRegisterByPOST(cName As String, cMobile As String, cPwd As String, cEmail As String) As String
        Dim site As String = cUrl & "/register_xhr"
        Dim data As String = "ccMobile=" & WebUtility.UrlEncode(cMobile) & "&ccName=" & WebUtility.UrlEncode(cName) & "&ccPwd=" & WebUtility.UrlEncode(cPwd) & "&ccEmail=" & WebUtility.UrlEncode(cEmail)
        ' Returns the reply body as is, leaving its meaning to the caller.
        Return PostData(site, data)
    End Function
    Public Function GetData(url As String, data As String) As String
        '解决SSL/TLS安全通道错误
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ' ServicePointManager is process-wide, so this callback then applies to every HTTPS
        ' request in the process.
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True

        ' data is appended after ? without encoding, so the caller must pass an already encoded
        ' query string.
        Dim req As HttpWebRequest = DirectCast(HttpWebRequest.Create(url & "?" & data), HttpWebRequest)
        req.Method = "GET"

        Using repStream As StreamReader = New StreamReader(req.GetResponse().GetResponseStream())
            Return repStream.ReadToEnd()
        End Using
    End Function
    ''' <summary>
    ''' Shared, so it uses no instance state. The instance methods above all route through it, and a
    ''' network failure or error status surfaces as an exception from GetResponse.
    ''' </summary>
    Public Shared Function PostData(url As String, data As String) As String
        ' Sends the body at once instead of first waiting for a 100-Continue reply from the
        ' server.
        ServicePointManager.Expect100Continue = False
        '解决SSL/TLS安全通道错误
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True

        Dim req As HttpWebRequest = DirectCast(HttpWebRequest.Create(url), HttpWebRequest)
        req.Method = "POST"
        req.ContentType = "application/x-www-form-urlencoded"

        Dim postBytes = New UTF8Encoding().GetBytes(data)
        ' ContentLength must be the UTF-8 byte count, which is larger than data.Length whenever
        ' data holds non-ASCII characters.
        req.ContentLength = postBytes.Length
        Dim reqStream As Stream = req.GetRequestStream()
        reqStream.Write(postBytes, 0, postBytes.Length)
        reqStream.Close()

        Using repStream As StreamReader = New StreamReader(req.GetResponse().GetResponseStream())
            Return repStream.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Same POST flow as PostData, but through the base WebRequest type, with the reader closed
    ''' explicitly rather than by Using.
    ''' </summary>
    Private Function HttpWebRq_PostData(site As String, message As String) As String
        '解决SSL/TLS安全通道错误
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True


        Dim request1 As WebRequest = WebRequest.Create(site)
        Dim tobytes As Byte() = System.Text.Encoding.UTF8.GetBytes(message)

        request1.Method = "POST"
        request1.ContentType = "application/x-www-form-urlencoded"
        request1.ContentLength = tobytes.Length
        Dim reqstream As Stream = request1.GetRequestStream()
        reqstream.Write(tobytes, 0, tobytes.Length)
        reqstream.Close()

        Dim responset1 As WebResponse = request1.GetResponse()
        Dim responsestream As StreamReader = New StreamReader(responset1.GetResponseStream())

        Dim strresult As String = responsestream.ReadToEnd()
        responsestream.Close()
        Return strresult
    End Function
    Public Sub HttpWebRq_GetTo_NorneRio(myIP As System.Net.IPAddress)
        Dim cIP As String = myIP.ToString
        ' The address's ToString form goes into the query unescaped. The reply body is discarded,
        ' so only sending the request matters, and a failure throws to the caller.
        Dim site As String = "http://www.portal.example:9001/tp_info?cIP=" & cIP
        '解决SSL/TLS安全通道错误
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True
        Dim req As HttpWebRequest = DirectCast(HttpWebRequest.Create(site), HttpWebRequest)
        req.Method = "GET"

        Dim resp As WebResponse = req.GetResponse()
        Dim read As New System.IO.StreamReader(resp.GetResponseStream)
        read.Close()
    End Sub
    ''' <summary>
    ''' SSL/TLS (Transport Layer Security) see also: https://en.wikipedia.org/wiki/Transport_Layer_Security
    ''' 远程证书验证
    ''' 返回True表示通过认证
    ''' 解决加密通道问题
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="certificate"></param>
    ''' <param name="chain"></param>
    ''' <param name="sslPolicyErrors"></param>
    ''' <returns></returns>
    Private Shared Function OurCertificateValidation(s As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        ' Gives the same outcome as default validation: a name mismatch, chain error or missing
        ' certificate rejects the connection.
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' 验证标志（非线程安全实现）
    ''' </summary>
    Private Shared _overrideCertificateValidation As Boolean = False

    ''' <summary>
    ''' 回调锁
    ''' </summary>
    Private Shared _callbackLocker As New Object()

    ''' <summary>
    ''' 默认的服务证书验证回调 委托
    ''' </summary>
    Private Shared _defaultServerCertificateValidationCallback As RemoteCertificateValidationCallback
    ''' <summary>
    ''' Blocks the calling thread until the download ends. The TextBox is updated inside the loop,
    ''' and Refresh forces a repaint because the message loop does not run meanwhile. Returns "ok"
    ''' on success, otherwise the exception message.
    ''' </summary>
    Public Function DownloadFileWithProgress(url As String, savePath As String, cTxt As System.Windows.Forms.TextBox) As String
        Try
            Dim req As HttpWebRequest = DirectCast(HttpWebRequest.Create(url), HttpWebRequest)
            ' Timeout is in milliseconds, so 300000 is five minutes. It covers waiting for the
            ' response; reading the body is governed by ReadWriteTimeout.
            req.Timeout = 300000 ' 5分钟超时

            ' FileMode.Create truncates an existing file. If an error occurs mid-download, the
            ' Using block closes the streams and the partly written file stays on disk.
            Using resp As HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse),
              respStream As Stream = resp.GetResponseStream(),
              fileStream As New FileStream(savePath, FileMode.Create, FileAccess.Write)

                Dim buffer(4095) As Byte ' 4KB缓冲区
                Dim bytesRead As Integer
                Dim totalBytesRead As Long = 0
                ' ContentLength is -1 when the server sends no length; progress is then never
                ' shown, only the final message.
                Dim totalBytes As Long = resp.ContentLength

                While True
                    bytesRead = respStream.Read(buffer, 0, buffer.Length)
                    If bytesRead = 0 Then Exit While

                    fileStream.Write(buffer, 0, bytesRead)
                    totalBytesRead += bytesRead

                    ' 报告进度
                    If totalBytes > 0 Then
                        ' Example: 12288 of 1000000 bytes gives 1228800 / 1000000 = 1.2288, which
                        ' CInt rounds to 1. The multiply happens in Long, so large files do not
                        ' overflow.
                        Dim progress As Integer = CInt((totalBytesRead * 100) / totalBytes)
                        cTxt.ForeColor = System.Drawing.Color.Blue
                        cTxt.Text = String.Format("下载进度: {0}%", progress)
                        Console.WriteLine(String.Format("下载进度: {0}%", progress))
                        cTxt.Refresh()
                    End If
                End While
            End Using
            cTxt.ForeColor = System.Drawing.Color.Red
            cTxt.Text = "文件下载完成！"
            cTxt.Refresh()
            Console.WriteLine("文件下载完成！保存路径: " + savePath)
            Return "ok"
        Catch ex As Exception
            cTxt.ForeColor = System.Drawing.Color.Red
            cTxt.Text = "下载失败: " & ex.Message
            cTxt.Refresh()
            Console.WriteLine("下载失败: " + ex.Message)
            Return ex.Message
        End Try
    End Function
End Class
