Imports System.IO
Imports Mono.Data.Sqlite

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the program folder, fresh data, and answering the message boxes a job
''' shows so that no test waits on a modal dialog.
''' </summary>
Public Module TestSupport
    Public ReadOnly AppDir As String = Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)
    Private ReadOnly RepoDir As String = Path.GetFullPath(Path.Combine(AppDir, "..", "..", "..", ".."))

    ''' <summary>Rebuilds both databases from their SQL text and clears markers and saved labs.</summary>
    Public Sub ResetData()
        For Each dbname In {"switch_simulator_db", "junos_switchsim"}
            Using cn As New SqliteConnection("Data Source=" & Path.Combine(AppDir, dbname & ".mdb"))
                cn.Open()
                Dim tables As New List(Of String)
                Using cmd As New SqliteCommand("select name from sqlite_master where type='table'", cn)
                    Using rd = cmd.ExecuteReader()
                        While rd.Read()
                            tables.Add(rd.GetString(0))
                        End While
                    End Using
                End Using
                Dim script As New Text.StringBuilder
                For Each t In tables
                    script.AppendLine("DROP TABLE [" & t & "];")
                Next
                For Each f In Directory.GetFiles(Path.Combine(RepoDir, "db", dbname), "*.sql").OrderBy(Function(x) x, StringComparer.Ordinal)
                    script.AppendLine(File.ReadAllText(f))
                Next
                Using cmd As New SqliteCommand(script.ToString(), cn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        Next
        For Each marker In {"cisco_switchsim", "juniper_switchsim", "cisco_switchsimgui", "juniper_switchsimgui"}
            File.Delete(Path.Combine(AppDir, "labs", marker & ".txt"))
        Next
        For Each folder In {"user_conf", "user_guiconf"}
            For Each f In Directory.GetFiles(Path.Combine(AppDir, folder))
                If Path.GetFileName(f) <> ".gitkeep" Then File.Delete(f)
            Next
        Next
    End Sub

    ''' <summary>The first value query gives in the database dbname (file name without .mdb).</summary>
    Public Function Sql(ByVal dbname As String, ByVal query As String) As Object
        Using cn As New SqliteConnection("Data Source=" & Path.Combine(AppDir, dbname & ".mdb"))
            cn.Open()
            Using cmd As New SqliteCommand(query, cn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs action; every message box shown meanwhile is answered with answer. Returns their texts.
    ''' </summary>
    Public Function Messages(ByVal answer As MsgBoxResult, ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer() With {.Interval = 30}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "MessageBoxForm" AndAlso f.DialogResult = DialogResult.None Then
                                       Dim fi = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       texts.Add(CStr(fi.GetValue(f)))
                                       f.DialogResult = CType(answer, DialogResult)
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
            Pump()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>
    ''' Runs action; Mono's file dialog it opens is answered with fileName, and message boxes with OK.
    ''' Returns the message box texts.
    ''' </summary>
    Public Function WithFile(ByVal fileName As String, ByVal action As Action) As List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "DialogForm").ToList()
                                   d.Controls.OfType(Of ComboBox)().First(Function(x) x.GetType() Is GetType(ComboBox) AndAlso x.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                                   d.Controls.OfType(Of Button)().First(Function(x) x.Text = "Save" OrElse x.Text = "Open").PerformClick()
                               Next
                           End Sub
        t.Start()
        Try
            Return Messages(MsgBoxResult.Ok, action)
        Finally
            t.Dispose()
        End Try
    End Function

    ''' <summary>A left click at x, y on c as the window system gives it (button down, button up).</summary>
    Public Sub ClickAt(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        Dim wndproc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each msg In {&H201, &H202}
            wndproc.Invoke(c, New Object() {Message.Create(c.Handle, msg, New IntPtr(If(msg = &H201, 1, 0)), New IntPtr(y << 16 Or x))})
        Next
    End Sub

    ''' <summary>Lets queued window messages run.</summary>
    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub
End Module
