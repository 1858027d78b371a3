Imports System.IO

Namespace Global.CommonUse

    ''' <summary>
    ''' Reads and writes INI files as text, with the same calls as FrmSetSve's kernel32 ones, so that
    ''' they work where kernel32 is missing. Section and key names match without regard to case.
    ''' </summary>
    Public Class DoMyFile

        ''' <summary>
        ''' Returns the key's value, or "" when the file, the section or the key is missing.
        ''' </summary>
        Public Function GetMyINI(ByVal mSection As String, ByVal keyword As String, Optional ByVal MyIni As String = "setup.ini") As String
            Dim lines As List(Of String) = ReadLines(MyIni)
            Dim i As Integer = FindKey(lines, mSection, keyword, Nothing)
            If i < 0 Then Return ""
            Return lines(i).Substring(lines(i).IndexOf("="c) + 1).Trim()
        End Function

        ''' <summary>
        ''' Replaces the key's line, or adds it at the end of its section; a missing section is
        ''' added at the end of the file, and a missing file is made.
        ''' </summary>
        Public Sub SetMyINI(ByVal mSection As String, ByVal keyword As String, ByVal KeyValue As String, Optional ByVal MyIni As String = "setup.ini")
            Dim lines As List(Of String) = ReadLines(MyIni)
            Dim sectionEnd As Integer = -1
            Dim i As Integer = FindKey(lines, mSection, keyword, sectionEnd)
            If i >= 0 Then
                lines(i) = keyword & "=" & KeyValue
            ElseIf sectionEnd >= 0 Then
                lines.Insert(sectionEnd, keyword & "=" & KeyValue)
            Else
                lines.Add("[" & mSection & "]")
                lines.Add(keyword & "=" & KeyValue)
            End If
            File.WriteAllLines(MyIni, lines)
        End Sub

        ''' <summary>
        ''' The password as it is kept in the INI file: protected for this Windows user (DPAPI), in Base64.
        ''' </summary>
        Public Function ProtectPwd(ByVal cPwd As String) As String
            Return Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(cPwd), Nothing, DataProtectionScope.CurrentUser))
        End Function

        ''' <summary>
        ''' The password that ProtectPwd kept as cValue; a password saved in plain text before comes back as it is.
        ''' </summary>
        Public Function UnprotectPwd(ByVal cValue As String) As String
            Try
                Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(cValue), Nothing, DataProtectionScope.CurrentUser))
            Catch ex As Exception
                Return cValue
            End Try
        End Function

        Private Function ReadLines(MyIni As String) As List(Of String)
            If Not File.Exists(MyIni) Then Return New List(Of String)
            Return File.ReadAllLines(MyIni).ToList()
        End Function

        ''' <summary>
        ''' Returns the index of the key's line in the section, or -1. sectionEnd is set to the index
        ''' after the section's last non-blank line, or stays -1 when there is no such section.
        ''' </summary>
        Private Function FindKey(lines As List(Of String), mSection As String, keyword As String, ByRef sectionEnd As Integer) As Integer
            Dim inSection As Boolean = False
            For i As Integer = 0 To lines.Count - 1
                Dim t As String = lines(i).Trim()
                If t.StartsWith("[") Then
                    inSection = String.Equals(t, "[" & mSection & "]", StringComparison.OrdinalIgnoreCase)
                    If inSection Then sectionEnd = i + 1
                ElseIf inSection AndAlso t <> "" Then
                    sectionEnd = i + 1
                    If t.Contains("=") AndAlso String.Equals(t.Substring(0, t.IndexOf("="c)).Trim(), keyword, StringComparison.OrdinalIgnoreCase) Then
                        Return i
                    End If
                End If
            Next
            Return -1
        End Function

    End Class

End Namespace
