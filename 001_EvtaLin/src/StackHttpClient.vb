Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Public Class StackHttpClient
    ' Define a callback which confirms the authentication
    Private Shared _defaultServerCertificateValidationCallback As RemoteCertificateValidationCallback
    Private Shared _overrideCertificateValidation As Boolean = False
    Private Shared _callbackLocker As Object = New Object
    Private cSrvIP As String = "www.app-server.example"
    Private cUrl As String = Nothing
    Public isLogined As Boolean = False

    Public Sub New(_cSrvIP As String)
        cSrvIP = _cSrvIP
        cUrl = "https://" & cSrvIP
    End Sub
    Public Function UserLogin(userID As String, userName As String, userPwd As String) As Boolean
        Dim cParamUrl = cUrl & "/login_xhr"
        ' ccTel is always sent as 0000. Every value is URL-encoded, so characters such as & or =
        ' in a password cannot break the form.
        Dim cParamData = "ccUser=" & WebUtility.UrlEncode(userID) & "&ccName=" & WebUtility.UrlEncode(userName) & "&ccPwd=" & WebUtility.UrlEncode(userPwd) & "&ccTel=0000"
        Dim rtv = PostData(cParamUrl, cParamData)
        ' Only the exact body "ok" counts as success, so "OK" or "ok" followed by a newline sets
        ' isLogined to False. If PostData throws, isLogined keeps its previous value.
        If (rtv = "ok") Then
            isLogined = True
            Return True
        Else
            isLogined = False
            Return False
        End If

    End Function
    Public Function getConnected() As Boolean
        Return isLogined

    End Function

    Public Function CheckFieldValueByPOST(cField As String, cValue As String, cUserID As String) As String
        'check field value by post function
        Dim cParamUrl = cUrl & "/chkvalue_xhr"
        Dim cParamData = "ccField=" & WebUtility.UrlEncode(cField) & "&ccValue=" & WebUtility.UrlEncode(cValue) & "&ccUser=" & WebUtility.UrlEncode(cUserID)
        Dim rtv = PostData(cParamUrl, cParamData)
        Return rtv
    End Function

    Public Function CheckUserRegisterByPOST(cName As String, cMobile As String, cPwd As String, cEmail As String) As String
        Dim cParamUrl = cUrl & "/register_xhr"
        Dim cParamData = "ccMobile=" & WebUtility.UrlEncode(cMobile) & "&ccName=" & WebUtility.UrlEncode(cName) & "&ccPwd=" & WebUtility.UrlEncode(cPwd) & "&ccEmail=" & WebUtility.UrlEncode(cEmail)
        Dim rtv = PostData(cParamUrl, cParamData)
        Return rtv
    End Function

    ''' <summary>
    ''' data must already be an encoded query string because it is appended after "?". For example,
    ''' url "/a" with data "x=1" requests "/a?x=1", and empty data leaves a trailing "?".
    ''' </summary>
    Public Function GetData(url As String, data As String) As String
        ' Install the certificate validation callback
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ' The previous callback is stored in a Shared field that each call overwrites. After the
        ' first call, unless other code changes it, the stored value is OurCertificateValidation
        ' itself.
        ServicePointManager.ServerCertificateValidationCallback = New Security.RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True


        '这里的url是页面地址，Data是我们向目标页面传递的参数
        Dim Request = DirectCast(WebRequest.Create(url & "?" & data), HttpWebRequest)
        '设置用GET方式传值
        Request.Method = "GET"
        Using hwrs As WebResponse = Request.GetResponse, sReader As New StreamReader(hwrs.GetResponseStream)
            '获取返回值
            Return sReader.ReadToEnd()
        End Using

    End Function

    ''' <summary>
    ''' Setting Expect100Continue is process-wide. Turning it off makes POSTs send the body at once
    ''' instead of first waiting for a 100 Continue reply.
    ''' </summary>
    Public Shared Function PostData(url As String, data As String) As String
        ' Install the certificate validation callback
        ServicePointManager.Expect100Continue = False

        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New Security.RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True

        'Ｗebrequest（表单数据）的处理替换
        Dim Request = DirectCast(WebRequest.Create(url), HttpWebRequest)
        Request.Method = "POST"
        Request.ContentType = "application/x-www-form-urlencoded"

        '对发送的数据进行编码
        Dim encoding As UTF8Encoding = New UTF8Encoding()
        ' 将字符串采用UTF8编码,返回字节数组
        Dim postBytes As Byte() = encoding.GetBytes(data)
        '设置POST的数据类型和长度
        Request.ContentLength = postBytes.Length
        '将URL编码后的字符串转化为字节
        Dim requestStream As Stream = Request.GetRequestStream()
        ' ContentLength, set above, is the UTF-8 byte count rather than the character count, and
        ' it must be set before GetRequestStream. For example, "a=é" is 3 characters but 4 bytes.
        requestStream.Write(postBytes, 0, postBytes.Length)
        ' The request stream must be closed before GetResponse sends the request. A 4xx or 5xx
        ' status there throws WebException to the caller.
        requestStream.Close()
        '获取页面返回的流内容
        Using response As WebResponse = Request.GetResponse(), sReader As New StreamReader(response.GetResponseStream)
            Return sReader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Follows the same flow as PostData through the base WebRequest type, but as an instance
    ''' method and without changing Expect100Continue.
    ''' </summary>
    Private Function HttpWebRq_PostData(site As String, message As String) As String
        ' Install the certificate validation callback
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New Security.RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True

        'Ｗebrequest（表单数据）的处理替换
        Dim wbRequst As WebRequest = WebRequest.Create(site)
        '对发送的数据进行编码
        Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
        ' 将字符串采用UTF8编码,返回字节数组
        Dim postDataBytes As Byte() = encoding.GetBytes(message)
        '设置POST的数据类型和长度
        wbRequst.Method = "POST"
        wbRequst.ContentType = "application/x-www-form-urlencoded"
        wbRequst.ContentLength = postDataBytes.Length
        '将URL编码后的字符串转化为字节
        Dim requestStream As Stream = wbRequst.GetRequestStream()
        requestStream.Write(postDataBytes, 0, postDataBytes.Length)
        requestStream.Close()
        '获取页面返回的流内容
        Using responseResult As WebResponse = wbRequst.GetResponse(), requestResult As New StreamReader(responseResult.GetResponseStream)
            Return requestResult.ReadToEnd()
        End Using
    End Function

    Public Sub HttpWebRq_GetTo_NorneRio(myIP As IPAddress)
        ' The address is appended unencoded. IPAddress.ToString gives the dotted form for IPv4,
        ' which needs no escaping in a query.
        Dim cSrvUrl As String = "http://www.app-server.example:9001/tp_info?cIP=" & myIP.ToString
        ' Install the certificate validation callback
        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New Security.RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True

        'Ｗebrequest（表单数据）的处理替换
        Dim wbRequst As HttpWebRequest = DirectCast(WebRequest.Create(cSrvUrl), HttpWebRequest)
        ' Only the request itself matters here, because the body is never read. An error status
        ' throws out of this Sub.
        wbRequst.Method = "GET"
        ' wbRequst开始获取返回值
        Dim myResponse As WebResponse = wbRequst.GetResponse()
        ' 从流读取字符串放在结果中
        Dim sr As StreamReader = New StreamReader(myResponse.GetResponseStream())
        ' Closing the reader also closes the response stream it wraps.
        sr.Close()
    End Sub


    Private Shared Function OurCertificateValidation(s As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        ' Accepts a certificate only when there are no SSL policy errors, so a name mismatch, an
        ' untrusted chain or a missing certificate fails the request.
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function


    Private Function IsNetworkAvailable(url As String, Optional timeoutMs As Integer = 5000) As Boolean
        Dim result As Boolean = False
        ' Install the certificate validation callback
        ServicePointManager.Expect100Continue = False

        _defaultServerCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
        ServicePointManager.ServerCertificateValidationCallback = New Security.RemoteCertificateValidationCallback(AddressOf OurCertificateValidation)
        _overrideCertificateValidation = True

        ' This only reports whether a local network interface is usable. The HEAD request below
        ' checks whether url itself answers.
        If My.Computer.Network.IsAvailable = False Then
            EvtaLinMain.myWriteLog("ConnectError--Now no available network.", "None")
            Return False
        End If
        Try
            Dim request As HttpWebRequest = DirectCast(HttpWebRequest.Create(url), HttpWebRequest)
            request.Method = "HEAD" ' 只请求头部，节省流量
            request.Timeout = timeoutMs
            request.ReadWriteTimeout = timeoutMs
            ' With KeepAlive set to False, the connection is closed after this probe instead of
            ' being pooled.
            request.KeepAlive = False

            Using response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
                ' Only status 200 gives True, so a 204 gives False. Redirects are followed first,
                ' and error statuses such as 404 throw WebException and are logged as a connection
                ' error.
                result = (response.StatusCode = HttpStatusCode.OK)
            End Using
        Catch ex As WebException
            ' 网络异常，例如超时、DNS错误等
            If ex.Status = WebExceptionStatus.Timeout Then
                ' Timeouts get their own log line. DNS failures, refused connections and HTTP
                ' error statuses take the other branch.
                EvtaLinMain.myWriteLog("IsNetworkAvailable-网络连接超时。", "None")
            Else
                EvtaLinMain.myWriteLog("IsNetworkAvailable-网络连接出错。", "None")
            End If

            Return False
        Catch ex As Exception
            ' 其他异常
            EvtaLinMain.myWriteLog("IsNetworkAvailable-网络不可用。", "None")
            Return False
        End Try
        Return result
    End Function

End Class
