' Either reports whether one named process is running or lists every running process, depending on
' the flag passed to the constructor. With the flag false, Load runs the check, shows True or
' False in a message box and closes the form. With it true, Load fills a three-column ListView
' with each process's ID, name and executable path. Both paths take a fresh snapshot from
' Process.GetProcesses and treat an unreadable path as empty.
Imports System.Diagnostics
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Public Class FrmProc
    ''' <summary>
    ''' Set only in the constructor and read once in Load to choose between the check and the list.
    ''' </summary>
    Private _isShowAllProcess As Boolean = False

    Const BravelinProcessName = "EvtaLin"
    Const exeFileName As String = "Evdedex\EvtaLin.exe"

    Public Sub New(Optional isShowAllProcess As Boolean = False)
        InitializeComponent()
        _isShowAllProcess = isShowAllProcess
    End Sub

    Private Sub FrmProc_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _isShowAllProcess = False Then
            Dim isRunning = isBravelinRunning().ToString
            MsgBox("Bravelin-Running is " & isRunning)
            Me.Close()
            ' Exit Sub keeps showProcessList from running on the form that is closing.
            Exit Sub
        End If
        showProcessList()
    End Sub

    Private Sub showProcessList()

        Dim ProcArr As Process() = Process.GetProcesses()

        Dim i As Integer = 0
        ' Clear drops columns as well as items, so the three columns below are never doubled.
        ListView1.Clear()
        ListView1.Columns.Add("ID", 60, HorizontalAlignment.Left)
        ListView1.Columns.Add("Name", 170, HorizontalAlignment.Left)
        ' The path column takes what remains of the form width, e.g. 800 gives 500.
        ListView1.Columns.Add("File", Width - 300, HorizontalAlignment.Left)

        For Each p As Process In ProcArr
            Dim pId As String = p.Id.ToString()
            Dim pName As String = p.ProcessName

            Dim pFile As String = "0000"

            Try
                pFile = p.MainModule.FileName
            Catch ex As Exception
                ' The "0000" placeholder never survives: the value becomes the path or, on any
                ' exception, empty.
                pFile = ""
            End Try

            ListView1.Items.Add(New ListViewItem({pId, pName, pFile}))
            ' Highlighting goes by name alone, unlike isBravelinRunning, which also checks the path.
            If pName = BravelinProcessName Then
                ' i counts items added so far, so Items(i) is the row just appended.
                ListView1.Items(i).ForeColor = Color.Red
                ListView1.Items(i).BackColor = Color.Yellow
                ' The label is set on a match but never cleared when there is none.
                Label1.Text = "Rmc进程已经运行"
            End If
            i = i + 1

        Next
        '设置整行选中
        ListView1.FullRowSelect = True
        '设置网格线
        ListView1.GridLines = True
        ListView1.View = View.Details
    End Sub

    Private Function isBravelinRunning() As Boolean
        Dim ProcArr As Process() = Process.GetProcesses()
        For Each p As Process In ProcArr
            Dim pName As String = p.ProcessName
            Dim pFile As String = "0000"

            Try
                pFile = p.MainModule.FileName
            Catch ex As Exception
                pFile = ""
            End Try
            ' A match needs both the name and a path containing exeFileName; an unreadable path is
            ' empty here, so that process never counts as running. The path matches without regard to case.
            If pName = BravelinProcessName And pFile.IndexOf(exeFileName, StringComparison.OrdinalIgnoreCase) >= 0 Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
