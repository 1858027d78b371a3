' Stand-in for the programs' web API, which can't be had here. It listens on 127.0.0.1 only: https
' on 443 (www.app-server.example, update.example, with the certificate and key files given as the
' two arguments), http on 80 (update.example) and on 9001 (tp_info). Users are held in memory; sent
' mail and reported addresses are appended to sent_mail.txt and tp_info.txt beside this program.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.AspNetCore.Http

Module WebApi

    Private Class User
        Public Name As String
        Public Mobile As String
        Public Email As String
        Public Pwd As String
    End Class

    Private ReadOnly dataDir As String = AppContext.BaseDirectory
    Private ReadOnly users As New Dictionary(Of String, User)
    Private nextID As Integer = 10001

    Sub Main(args As String())
        Dim builder = WebApplication.CreateBuilder()
        builder.WebHost.ConfigureKestrel(
            Sub(kestrel)
                Dim cert = X509Certificate2.CreateFromPemFile(args(0), args(1))
                kestrel.Listen(IPAddress.Loopback, 443, Sub(listen) listen.UseHttps(cert))
                kestrel.Listen(IPAddress.Loopback, 80)
                kestrel.Listen(IPAddress.Loopback, 9001)
            End Sub)
        Dim app = builder.Build()
        app.Run(AddressOf Answer)
        app.Run()
    End Sub

    Private Async Function Answer(ctx As HttpContext) As Task
        Dim form As IFormCollection = FormCollection.Empty
        If ctx.Request.HasFormContentType Then form = Await ctx.Request.ReadFormAsync()
        Dim callPath As String = ctx.Request.Path.Value
        Dim body As String = Nothing
        SyncLock users
            body = Reply(callPath, ctx.Request.Query, form)
        End SyncLock
        Dim download As String = Path.Combine(dataDir, callPath.TrimStart("/"c))
        If body IsNot Nothing Then
            Await ctx.Response.WriteAsync(body)
        ElseIf callPath.StartsWith("/download/") AndAlso File.Exists(download) Then
            ctx.Response.ContentType = "application/zip"
            ctx.Response.ContentLength = New FileInfo(download).Length
            Await ctx.Response.SendFileAsync(download)
        Else
            ctx.Response.StatusCode = 404
        End If
    End Function

    ''' <summary>
    ''' The body that answers callPath, or Nothing when callPath is no call of the API.
    ''' </summary>
    Private Function Reply(callPath As String, query As IQueryCollection, form As IFormCollection) As String
        Dim userID As String = form("ccUser")
        Select Case callPath
            Case "/register_xhr"
                Dim id As String = nextID.ToString()
                nextID += 1
                users(id) = UserFrom(form)
                Return "ok-" & id
            Case "/chkvalue_xhr"
                Return CheckValue(form("ccField"), form("ccValue"), userID)
            Case "/login_xhr"
                If users.ContainsKey(userID) AndAlso users(userID).Pwd = form("ccPwd") Then Return "ok"
                Return "fail"
            Case "/userupdate_xhr"
                If Not users.ContainsKey(userID) Then Return "no such user"
                users(userID) = UserFrom(form)
                Return "ok"
            Case "/send_mail"
                Dim mail As New Dictionary(Of String, String)
                For Each field In query
                    mail(field.Key) = field.Value.ToString()
                Next
                File.AppendAllText(Path.Combine(dataDir, "sent_mail.txt"), JsonSerializer.Serialize(mail) & vbLf)
                Return "ok"
            Case "/tp_info"
                File.AppendAllText(Path.Combine(dataDir, "tp_info.txt"), query("cIP").ToString() & vbLf)
                Return "ok"
            Case "/app_update_check"
                Dim apps As JsonNode = JsonNode.Parse(File.ReadAllText(Path.Combine(dataDir, "app_update.json")))
                Dim appInfo As JsonNode = apps(query("AppName").ToString())
                If appInfo Is Nothing Then Return Nothing
                Return appInfo.ToJsonString()
        End Select
        Return Nothing
    End Function

    Private Function UserFrom(form As IFormCollection) As User
        Return New User With {.Name = form("ccName"), .Mobile = form("ccMobile"), .Email = form("ccEmail"), .Pwd = form("ccPwd")}
    End Function

    ''' <summary>
    ''' "ok" when the value is free: for userid, when there is no such user; for name, mobile and
    ''' email, when no user other than userID holds it.
    ''' </summary>
    Private Function CheckValue(field As String, value As String, userID As String) As String
        If field = "userid" Then Return If(users.ContainsKey(value), "exists", "ok")
        For Each kv In users
            Dim held As String = Nothing
            Select Case field
                Case "name" : held = kv.Value.Name
                Case "mobile" : held = kv.Value.Mobile
                Case "email" : held = kv.Value.Email
            End Select
            If kv.Key <> userID AndAlso held = value Then Return "exists"
        Next
        Return "ok"
    End Function

End Module
