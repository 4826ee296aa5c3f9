Imports System.Data.OleDb
''' <summary>
''' Shared state of the main program: the install folder, the connection the licence gate reads,
''' the lab manual's current lab and the simulator-running flag.
''' </summary>
Module modmain
    Public con As OleDbConnection
    Public lab_name As String
    Public prevlab_name As String
    Public strparentnode As String = ""
    Public strparentnode1 As String = ""
    Public strsubnode As String
    ''' <summary>
    ''' "cisco" or "juniper" after a lab is loaded, "" before; picks the database of a lab index.
    ''' </summary>
    Public gstrlab_type As String = ""
    Public gintlabind As Integer
    Public gintprevlabind As Integer = 0
    Public gintlabcomplete As Integer
    Public intlabattemptedcnt As Integer
    Public gblnlabsuccess As Boolean
    Public blnisfrunning As Boolean
    Public DwLink As String
    Public DownloadedFileLink As String

    ''' <summary>
    ''' The program folder: the folder of this assembly (My.Application.Info names the entry
    ''' assembly's, which is another program's when a test runner hosts the main window).
    ''' </summary>
    Public Function App_path() As String
        Return System.IO.Path.GetDirectoryName(GetType(modmain).Assembly.Location)
    End Function

    Public Function app_path1() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\switchsimforciscojuniper"
    End Function

    Public Sub procto_accdatabase()
        Try
            con = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=<database-password>")
            con.Open()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Marks the lab in gintlabind attempted, and completed when every one of its Lab_DemoAnswers
    ''' rows succeeded, in the database gstrlab_type names. Saving the lab's configuration files is
    ''' the simulators' own save_labcompleted. A lab reset since it was loaded is left as reset.
    ''' </summary>
    Public Sub save_labcompleted()
        Dim conn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim blnlabreset As Boolean
        Dim intanswers, intanswerscorrect As Integer
        If gintlabind = 0 Or gstrlab_type = "" Then Exit Sub
        If gstrlab_type = "cisco" Then
            conn = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=<cisco-db-password>")
        Else
            conn = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & App_path() & "\junos_switchsim.mdb;Persist Security Info=True;Jet OLEDB:Database Password=<juniper-db-password>")
        End If
        conn.Open()
        cmd = New OleDbCommand("select * from Lab_DemoExercises where labind=?", conn)
        cmd.Parameters.AddWithValue("@labind", gintlabind)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            blnlabreset = dr(6)
        End If
        dr.Close()
        If blnlabreset Then
            cmd = New OleDbCommand("update Lab_DemoExercises set lab_reset=no where labind=?", conn)
            cmd.Parameters.AddWithValue("@labind", gintlabind)
            cmd.ExecuteNonQuery()
        Else
            cmd = New OleDbCommand("select count(*) from Lab_DemoAnswers where labind=?", conn)
            cmd.Parameters.AddWithValue("@labind", gintlabind)
            dr = cmd.ExecuteReader
            dr.Read()
            intanswers = dr(0)
            dr.Close()
            cmd = New OleDbCommand("select count(*) from Lab_DemoAnswers where labind=? and labsuccess=yes", conn)
            cmd.Parameters.AddWithValue("@labind", gintlabind)
            dr = cmd.ExecuteReader
            dr.Read()
            intanswerscorrect = dr(0)
            dr.Close()
            cmd = New OleDbCommand("update Lab_DemoExercises set last_attempted=yes,lab_completed=? where labind=?", conn)
            cmd.Parameters.AddWithValue("@lab_completed", intanswerscorrect <> 0 And intanswers = intanswerscorrect)
            cmd.Parameters.AddWithValue("@labind", gintlabind)
            cmd.ExecuteNonQuery()
        End If
        conn.Close()
    End Sub
End Module
