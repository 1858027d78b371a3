' Sends mail by calling a remote /send_mail endpoint with an HTTP GET, passing each field as a
' URL-encoded query parameter through one shared HttpClient with a 30-second timeout.
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text.Json


Public Class MailApiHelper
    ' 复用 HttpClient
    Private Shared ReadOnly Http As New HttpClient() With {.Timeout = TimeSpan.FromSeconds(30)}
    ''' <summary>
    ''' 以 GET 方法调用 /send_mail
    ''' </summary>
    Public Shared Async Function MailSendByGET(cSvrIP As String, mailUser As String, mailHost As String, toMailAddr As String, cSubject As String, cText As String, cHtml As String, isSSL As String, mitalinToken As String) As Task(Of String)
        ' 拼出 GET 请求的完整地址
        Dim urlGet As String = cSvrIP.TrimEnd("/"c) + "/send_mail"
        ' TrimEnd drops any trailing slashes from the base, so a base ending in "/" or "//" still
        ' yields a single "/send_mail".
        Try
            ' A non-2xx status, a timeout or a malformed base throws. The Catch logs it and
            ' returns Nothing, so callers must check for Nothing instead of catching.
            Return Await RequestByGet($"{urlGet}?cToken={WebUtility.UrlEncode(mitalinToken)}&UserName={WebUtility.UrlEncode(mailUser)}&mailHost={WebUtility.UrlEncode(mailHost)}&toEMail={WebUtility.UrlEncode(toMailAddr)}&cSubject={WebUtility.UrlEncode(cSubject)}&cText={WebUtility.UrlEncode(cText)}&cHtml={WebUtility.UrlEncode(cHtml)}&IsSSL={WebUtility.UrlEncode(isSSL)}", False)
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The awaited GetAsync reports a request that exceeds the shared client's 30-second timeout as
    ''' an exception. That exception reaches MailSendByGET's Catch.
    ''' </summary>
    Private Shared Async Function RequestByGet(urlStr As String, noChildThread As Boolean) As Task(Of String)
        Dim response = Await Http.GetAsync(urlStr)
        Using response
            response.EnsureSuccessStatusCode() ' 确保 200-299 状态码
            Return Await response.Content.ReadAsStringAsync()
        End Using
    End Function

End Class
