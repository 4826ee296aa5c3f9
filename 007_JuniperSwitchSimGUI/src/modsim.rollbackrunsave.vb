' Handles the rename, rollback, run and save commands of the simulated switch CLI. Each command
' reads the typed text plus shared module state such as cmd_banner, mode and blnCommited, and
' reports problems by setting cmd_status rather than returning a value. Rename and run rebuild the
' typed words into a statement and pass it to statementpath_check. Rollback copies
' jconfig_roolback.jcf over both working files and reloads two temp tables from their roll copies
' over the shared OleDb Connection. Save copies jconfig_tmp.jcf into the config folder and passes
' a matching .tbl path to save_tables. The private save_* helpers each dump one table as a tagged
' section into a file the caller has already opened.
Imports System.Data.OleDb
Partial Module modsim
    ''' <summary>
    ''' Turns "rename &lt;old&gt; to &lt;new&gt;" into a full "rename ..." path and a "set ..."
    ''' path, both prefixed with the current edit context, and validates each with
    ''' statementpath_check.
    ''' </summary>
    Sub rename_check(ByVal cmd_typed As String)
        Dim cmd_part() As String
        Dim lhs_command As String
        Dim rhs_command As String
        Dim last_keyword As String = ""
        ' Needs exactly one " to " separator: "a" gives one part and "a to b to c" gives three,
        ' and both are rejected.
        cmd_part = Split(cmd_typed, " to ")
        If UBound(cmd_part) < 1 Then
            cmd_status = "syntax error, expecting to."
            Exit Sub
        ElseIf UBound(cmd_part) > 1 Then
            cmd_status = "syntax error, can be rennamed only once."
            Exit Sub
        End If
        lhs_command = cmd_part(0)
        rhs_command = cmd_part(1)
        Dim splitpath As String
        Dim cnt As Integer
        Dim cntr As Integer
        Dim mycommand() As String
        ' Strips the first and last characters of the banner, so "[edit interfaces]" becomes "edit
        ' interfaces". This assumes the banner has at least two characters.
        splitpath = Left(cmd_banner, Len(cmd_banner) - 1)
        splitpath = Right(splitpath, Len(splitpath) - 1)
        Dim mybanner() As String
        mybanner = Split(splitpath, " ")
        ' The words after the first banner word form the edit context. At "[edit]" there is only
        ' one word, so last_keyword stays empty.
        If UBound(mybanner, 1) > 0 Then
            last_keyword = mybanner(1)
            For cnt = 2 To UBound(mybanner, 1)
                last_keyword = last_keyword & " " & mybanner(cnt)
            Next
        End If
        ' Split with no delimiter breaks on spaces. Word 0 is the command word itself and is
        ' dropped, and the context is put in its place.
        cmd_part = Split(lhs_command)
        If UBound(cmd_part, 1) > 0 Then
            If last_keyword <> "" Then
                lhs_command = last_keyword
                For cnt = 1 To UBound(cmd_part)
                    lhs_command = lhs_command & " " & cmd_part(cnt)
                Next
            Else
                lhs_command = cmd_part(1)
                For cnt = 2 To UBound(cmd_part)
                    lhs_command = lhs_command & " " & cmd_part(cnt)
                Next
            End If
        End If
        ' Example: at "[edit interfaces]", typing "rename ge-0/0/0 unit 0 to unit 1" gives the
        ' left side "rename interfaces ge-0/0/0 unit 0".
        lhs_command = "rename " & lhs_command
        lhs_command = Trim(lhs_command)
        ' Rejoins the words with single spaces. mycommand is kept because the right side is built
        ' from it below.
        mycommand = Split(lhs_command, " ")
        lhs_command = mycommand(0)
        For cnt = 1 To UBound(mycommand, 1)
            lhs_command = lhs_command & " " & mycommand(cnt)
        Next
        If statementpath_check(lhs_command) = True Then
            rhs_command = Trim(rhs_command)
            Dim myrhscmd() As String
            myrhscmd = Split(rhs_command, " ")
            ' Finds the first left-side word equal to the first new word and keeps the path before
            ' it. Continuing the example, "unit" matches at index 3, so the right side becomes
            ' "interfaces ge-0/0/0 unit 1".
            For cnt = 0 To UBound(mycommand)
                If mycommand(cnt) = myrhscmd(0) Then
                    rhs_command = mycommand(1)
                    For cntr = 2 To cnt - 1
                        rhs_command = rhs_command & " " & mycommand(cntr)
                    Next
                    For cntr = 0 To UBound(myrhscmd, 1)
                        rhs_command = rhs_command & " " & myrhscmd(cntr)
                    Next
                    Exit For
                End If
            Next
            ' If no word matched, the right side is just the trimmed new words as typed.
            rhs_command = "set " & rhs_command
            ' The rebuilt "set ..." statement is run through the same path check as the rename
            ' statement.
            If statementpath_check(rhs_command) = True Then
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores the committed configuration. It accepts only the bare command at the top "[edit]"
    ''' level, and only after a commit has happened.
    ''' </summary>
    Sub roolback_check(ByVal cmd_typed As String)
        Dim cmd_part() As String
        Dim ln As String
        cmd_part = Split(cmd_typed, " ")
        ' Any extra word, or any deeper edit level, makes the command unknown.
        If cmd_banner <> "[edit]" Or UBound(cmd_part) > 0 Then
            cmd_status = "Command not found"
        Else
            ' blnCommited must be set elsewhere before a rollback source is considered to exist.
            If blnCommited = False Then
                cmd_status = "The configuration has not been yet comitted to rollback"
            Else 'commited=true
                Dim fileno1 As Integer
                ' FreeFile returns the lowest unused file number, so each call must come after the
                ' previous FileOpen or two handles would get the same number.
                fileno1 = FreeFile()
                ' Open a file for input.
                FileOpen(fileno1, App_path() & "\" & "jconfig_roolback.jcf", OpenMode.Input)
                ' Open files for output.
                Dim fileno2 As Integer
                fileno2 = FreeFile()
                ' Output mode recreates both working files, so their previous contents are
                ' replaced by the rollback copy.
                FileOpen(fileno2, App_path() & "\" & "jconfig_tmp.jcf", OpenMode.Output)
                Dim fileno3 As Integer
                fileno3 = FreeFile()
                FileOpen(fileno3, App_path() & "\" & "jconfig_tmp1.jcf", OpenMode.Output)
                ' Marks the configuration as changed before the copy runs.
                config_modified = True
                ' Every line of the rollback file is written identically to both working files.
                Do While Not EOF(fileno1)
                    ln = LineInput(fileno1)
                    PrintLine(fileno2, ln)
                    PrintLine(fileno3, ln)
                Loop
                FileClose(fileno1)
                FileClose(fileno2)
                FileClose(fileno3)
                'rollback not done here for firewallinfo, ipconfig, etc since these files are connected directly
                Dim cmd4 As OleDbCommand
                ' The temp table is emptied first so that only rows from the roll table remain
                ' after the copy.
                cmd4 = New OleDbCommand("DELETE * from interface_details_temp", Connection)
                cmd4.ExecuteNonQuery()
                Dim myreader As OleDbDataReader
                cmd4 = New OleDbCommand("SELECT * From interface_details_roll", Connection)
                myreader = cmd4.ExecuteReader
                Do While myreader.Read
                    ' OleDb binds "?" parameters by position, not by name, so the order of the
                    ' AddWithValue calls must match the column list.
                    cmd4 = New OleDbCommand("INSERT INTO interface_details_temp (interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,dev_num) " & _
                                             "VALUES(?,?,?,?,?,?,?,?,?,?)", Connection)
                    ' Reader ordinals 0 to 8 fill the first nine columns. Ordinal 9 is skipped and
                    ' ordinal 10 goes into dev_num, so the roll table's column layout must keep
                    ' those positions.
                    For Each fieldno As Integer In New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 10}
                        cmd4.Parameters.AddWithValue("?", myreader.Item(fieldno))
                    Next
                    cmd4.ExecuteNonQuery()
                Loop
                myreader.Close()
                ' Static routes get the same clear-then-copy treatment, with ordinals 0 to 6
                ' mapped one-to-one onto the seven listed columns.
                cmd4 = New OleDbCommand("DELETE * from static_routes_temp", Connection)
                cmd4.ExecuteNonQuery()
                cmd4 = New OleDbCommand("SELECT * From static_routes_roll", Connection)
                myreader = cmd4.ExecuteReader
                Do While myreader.Read
                    cmd4 = New OleDbCommand("INSERT INTO static_routes_temp(dest_ip,dest_mask,nexthop_ip,preference,metric,route_active,dev_num) " & _
                                             "VALUES (?,?,?,?,?,?,?)", Connection)
                    For Each fieldno As Integer In New Integer() {0, 1, 2, 3, 4, 5, 6}
                        cmd4.Parameters.AddWithValue("?", myreader.Item(fieldno))
                    Next
                    cmd4.ExecuteNonQuery()
                Loop
                myreader.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs an operational-mode command from configuration mode by switching mode to "om" just for
    ''' the path check.
    ''' </summary>
    Sub run_check(ByVal cmd_typed As String)
        mode = "om"
        Dim myarray() As String
        Dim k As Integer
        myarray = Split(cmd_typed, " ")
        ' Drops the first word, so "run show route" is checked as "show route". A single word is
        ' passed on unchanged.
        If UBound(myarray, 1) > 0 Then
            cmd_typed = myarray(1)
            For k = 2 To UBound(myarray, 1)
                cmd_typed = cmd_typed & " " & myarray(k)
            Next
        End If
        ' The result is ignored; any output or error comes from statementpath_check and the state
        ' it sets.
        Call statementpath_check(cmd_typed)
        ' Puts mode back to configuration mode, which later commands expect.
        mode = "cm"
    End Sub
    ''' <summary>
    ''' Saves the working configuration as config\&lt;name&gt;.jcf plus a matching .tbl file. It is
    ''' allowed only at the "[edit]" level.
    ''' </summary>
    Sub save_check(ByVal cmd_typed As String)
        If cmd_banner <> "[edit]" Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        Dim cmd_part() As String
        cmd_part = Split(cmd_typed, " ")
        ' Exactly two words are required, as in "save sw1".
        If UBound(cmd_part, 1) <> 1 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        Dim swname As String
        swname = cmd_part(1)
        Dim myfullfilepath As String
        myfullfilepath = App_path() & "\config\" & swname & ".jcf"
        Dim lastpos As Integer
        Dim strfilepath As String
        Dim endpart As String
        Dim splitfile() As String
        Dim cnt As Integer
        Dim f1 As Integer
        Dim f2 As Integer
        Try

            f1 = FreeFile()
            Dim line As String
            ' The working copy jconfig_tmp.jcf is the source, so whatever rollback or edits left
            ' there is what gets saved.
            FileOpen(f1, App_path() & "\" & "jconfig_tmp.jcf", OpenMode.Input)

            f2 = FreeFile()
            ' Output mode creates the file or overwrites an existing save of the same name.
            FileOpen(f2, App_path() & "\config\" & swname & ".jcf", OpenMode.Output)
            ' Marks the configuration as changed as soon as the destination file has been opened.
            config_modified = True
            Do While Not EOF(f1)
                line = LineInput(f1)
                PrintLine(f2, line)
            Loop
            FileClose(f1)
            FileClose(f2)
            ' Replaces the last extension with "tbl". For example, "sw1" gives
            ' "...\config\sw1.jcf", which splits to "sw1" and becomes "...\config\sw1.tbl". A name
            ' like "core.a" keeps its inner dot and gives "core.a.tbl".
            lastpos = InStrRev(myfullfilepath, "\")
            strfilepath = Left(myfullfilepath, lastpos)
            endpart = Right(myfullfilepath, Len(myfullfilepath) - lastpos)
            splitfile = Split(endpart, ".")
            endpart = splitfile(0)
            For cnt = 1 To UBound(splitfile) - 1
                endpart = endpart & "." & splitfile(cnt)
            Next
            endpart = endpart & "."
            endpart = strfilepath & endpart & "tbl"
            ' The table dump goes to the derived .tbl path right after the .jcf copy succeeds.
            Call save_tables(endpart)
        Catch
            FileClose(f1, f2)
            cmd_status = "File Not Found"
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Writes the hostnames table as a "&lt;hostnames&gt;" section to file number if1, which must
    ''' already be open for output.
    ''' </summary>
    Private Sub save_device_coordinatesto_file(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM hostnames", Connection)
        myreader = cmd4.ExecuteReader
        ' The first query is used only to read FieldCount. The Read result is ignored, so an empty
        ' table still yields a field count.
        myreader.Read()
        totalfields = myreader.FieldCount
        myreader.Close()
        ' The section tag is always written, even when no rows follow.
        PrintLine(if1, "<hostnames>")
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM hostnames", Connection)
        myreader = cmd4.ExecuteReader
        ' Rows are written only when gblnopenexp is set, and only in that case is strjfilepath
        ' cleared afterwards.
        If gblnopenexp = True Then
            Do While myreader.Read
                For cnt1 = 0 To totalfields - 1
                    ' Each field becomes one "column : value" line, and "[EOR]" ends each row.
                    mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                    PrintLine(if1, mywriter)
                Next
                PrintLine(if1, "[EOR]")
            Loop
            myreader.Close()
            strjfilepath = ""
        Else
            myreader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Dumps interface_holdtime_pmt in the same tag, "name : value" and "[EOR]" format. The first
    ''' query again serves only to get the column count.
    ''' </summary>
    Private Sub save_holdtime_tofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM interface_holdtime_pmt ", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        ' The tag is printed while the first reader is still open; it only needs to come before
        ' the rows.
        PrintLine(if1, "<interface_holdtime_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM interface_holdtime_pmt ", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for BGP_negdetails_pmt, under the "&lt;BGP_negdetails_pmt&gt;" tag.
    ''' </summary>
    Private Sub save_BGP_negdetails_tofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<BGP_negdetails_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM BGP_negdetails_pmt ", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for MPLS_det_pmt. The double space in the first query does not change the
    ''' SQL.
    ''' </summary>
    Private Sub save_mpls_details_tofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  MPLS_det_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<MPLS_det_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM MPLS_det_pmt ", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for IPV6_Info_pmt, with one "[EOR]" line after each row.
    ''' </summary>
    Private Sub save_ipv6_details_tofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  IPV6_Info_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<IPV6_Info_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM IPV6_Info_pmt ", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for ACL_pmt, writing every column of every row.
    ''' </summary>
    Private Sub save_acl_details_tofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  ACL_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<ACL_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM ACL_pmt", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for sourcenat_pmt, under the "&lt;sourcenat_pmt&gt;" tag.
    ''' </summary>
    Private Sub save_sourcenat_detailstofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  sourcenat_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<sourcenat_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM sourcenat_pmt", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for sourcenatpool_pmt, under the "&lt;sourcenatpool_pmt&gt;" tag.
    ''' </summary>
    Private Sub save_sourcenatpool_dettofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  sourcenatpool_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<sourcenatpool_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM sourcenatpool_pmt", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for destnat_pmt, under the "&lt;destnat_pmt&gt;" tag.
    ''' </summary>
    Private Sub save_destinationnat_detailstofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  destnat_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<destnat_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM destnat_pmt", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for destnatpool_pmt, under the "&lt;destnatpool_pmt&gt;" tag.
    ''' </summary>
    Private Sub save_destinationpool_tofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  destnatpool_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<destnatpool_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM destnatpool_pmt", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
    ''' <summary>
    ''' Same dump pattern for staticnat_pmt. The column count comes from the first query and the
    ''' rows from the second.
    ''' </summary>
    Private Sub save_staticnat_detailstofile(ByVal if1 As Integer)
        Dim myreader As OleDbDataReader
        Dim mywriter As String
        Dim cnt1 As Integer
        Dim totalfields As Integer
        Dim cmd4 As OleDbCommand
        cmd4 = New OleDbCommand("SELECT * FROM  staticnat_pmt", Connection)
        myreader = cmd4.ExecuteReader
        myreader.Read()
        PrintLine(if1, "<staticnat_pmt>")
        totalfields = myreader.FieldCount()
        myreader.Close()
        cnt1 = 0
        cmd4 = New OleDbCommand("SELECT * FROM staticnat_pmt", Connection)
        myreader = cmd4.ExecuteReader
        Do While myreader.Read
            For cnt1 = 0 To totalfields - 1
                mywriter = myreader.GetName(cnt1) & " : " & myreader.Item(cnt1)
                PrintLine(if1, mywriter)
            Next
            PrintLine(if1, "[EOR]")
        Loop
        myreader.Close()
    End Sub
End Module
