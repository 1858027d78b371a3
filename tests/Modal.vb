Imports System.Reflection

''' <summary>
''' Runs code that opens modal windows on the test's own thread and answers them as a person would.
''' A timer on that thread looks at the open windows while they wait.
''' </summary>
Friend Module Modal

    ''' <summary>
    ''' Runs action; each message box it opens is closed with answer, and the texts of all of them
    ''' are returned in order. Any other modal window is handed to other.
    ''' </summary>
    Function MessagesOf(action As Action, Optional answer As DialogResult = DialogResult.OK, Optional other As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Using tick As New Timer With {.Interval = 100}
            AddHandler tick.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not f.Visible OrElse Not f.Modal OrElse answered.Contains(f) Then Continue For
                        ' A dialog shown again is answered again: it leaves the set when it hides.
                        answered.Add(f)
                        AddHandler f.VisibleChanged, Sub() If Not f.Visible Then answered.Remove(f)
                        If f.GetType().Name = "MessageBoxForm" Then
                            texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                            f.DialogResult = answer
                        ElseIf other IsNot Nothing Then
                            other(f)
                        End If
                    Next
                End Sub
            tick.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>
    ''' A name no earlier run has used, for users held by the stand-in web API.
    ''' </summary>
    Function Unique(prefix As String) As String
        Return prefix & DateTime.Now.Ticks.ToString().Substring(8)
    End Function

    ''' <summary>
    ''' The checkout's root: the tests run from tests/bin.
    ''' </summary>
    Function RepoRoot() As String
        Return IO.Path.GetFullPath(IO.Path.Combine(Application.StartupPath, "..", ".."))
    End Function

End Module
