' Interprets a typed switch command against command tables on the shared OleDb Connection and
' applies it to the simulated device. commandcheck1 takes single-word input, matches it as a
' prefix in tblsublabcmds for the current prompt and device, and on a unique match runs
' ExecuteFoundCommand. ExecuteFoundCommand updates prompt and response and passes parameter values
' to add_int_details or ConfigureDevice, or hands commands flagged incomplete to
' checkcondfor_incompcommand. Input containing spaces goes to multicmdlevelcheck2, which clears
' per-command state and resolves multi-word commands. update_confvariable_trunkadmode records
' trunk mode per interface in the variables table.
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' sets the trunk admin mode of each interface in the current range to trunk
    ''' to determine the assoc mode in related sections
    ''' </summary>
    ''' <param name="strcmdtyped">the command typed</param>
    Private Sub update_confvariable_trunkadmode(ByVal strcmdtyped As String)
        Dim ads2 As OleDbDataAdapter
        Dim strfinddeviceusedcolname, strconfigvariable As String
        Dim ds2 As New DataTable
        Dim drow2 As DataRow
        Dim dcol2 As DataColumn
        Dim i As Integer
        ' The range bounds come from module state, and each interface in the range with a known
        ' type gets its own "<type>_trunk_admode" row updated. The command test sits inside the
        ' loop, so any other command leaves the table unchanged.
        For i = _rangeStart To _rangeEnd
            If ifacetype_range(i) <> "" And StrComp(strcmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then
                strconfigvariable = ifacetype_range(i) & "_trunk_admode"
                ads2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                ads2.SelectCommand.Parameters.AddWithValue("@Config_Variable", strconfigvariable)
                ads2.Fill(ds2)
                For Each drow2 In ds2.Rows
                    'Step1
                    For Each dcol2 In ds2.Columns
                        ' The column whose name matches deviceused, ignoring case, is the one set.
                        ' The column name is concatenated into the SQL, while the variable name is
                        ' bound as a parameter.
                        If StrComp(dcol2.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            strfinddeviceusedcolname = dcol2.ColumnName
                            Dim acmd2 As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & strfinddeviceusedcolname & " = 'trunk' where Config_Variable = ? ", Connection)
                            acmd2.Parameters.AddWithValue("@Config_Variable", strconfigvariable)
                            acmd2.ExecuteNonQuery()
                            GoTo loopexit1
                        End If
                    Next
                    ' Only the first returned row is examined. If no column matches deviceused,
                    ' nothing is updated for this interface.
                    GoTo loopexit1
                Next
loopexit1:      'Step1
            End If
        Next
    End Sub
    Public Sub commandcheck1()

        Dim drr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim cmdcnt As Integer = 0

        ' Input without a space is a single, possibly abbreviated word. Anything else goes to
        ' multicmdlevelcheck2, which does its own escaping.
        If InStr(query_rec, " ") = 0 Then
            ' Quotes are doubled and "[" becomes two quotes so the text can't break the LIKE
            ' pattern. The trailing % makes a prefix match, so "conf" becomes "conf%" and matches
            ' any command starting with it.
            query_rec = Replace(query_rec, "'", "''")
            query_rec = Replace(query_rec, "[", "''")
            query_rec = query_rec & "%"
            cmdcnt = 0
            ' OleDb binds ? placeholders by position, so the three AddWithValue calls must stay in
            ' this order. A missing prompt is sent as an empty string.
            cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?", Connection)
            cmd.Parameters.AddWithValue("@command", query_rec)
            cmd.Parameters.AddWithValue("@commandprompt", If(prompt, ""))
            cmd.Parameters.AddWithValue("@ref", dev_used_ind)
            drr = cmd.ExecuteReader
            If drr.HasRows Then
                ' The row count decides the outcome: one match is a command, while two or more
                ' mean the abbreviation is ambiguous and nothing runs.
                While drr.Read
                    cmdcnt += 1
                End While
                If cmdcnt = 0 Then
                    CommandFound = False
                    Exit Sub
                ElseIf cmdcnt >= 2 Then
                    CommandFound = True
                    AmbiguousCommand = True
                Else
                    CommandFound = True
                End If
            Else
                CommandFound = False
                drr.Close()
                Exit Sub
            End If

            drr.Close()
            ' ExecuteFoundCommand repeats the same query and relies on query_rec still holding the
            ' escaped prefix pattern.
            If CommandFound = True And AmbiguousCommand = False Then
                ExecuteFoundCommand()
            End If
        Else
            multicmdlevelcheck2()
        End If
    End Sub
    Private Sub ExecuteFoundCommand()
        Dim cmd As OleDbCommand
        Dim drr As OleDbDataReader
        Dim cmdind As Integer = 0
        Dim cmd_name As String = ""
        Dim last_cmd As String = "end_cmd"
        Dim prm_values() As String
        Dim prm_cnt, prm_val_ind1, prm_val_ind5 As Integer
        prm_cnt = 0
        prm_val_ind1 = 0
        prm_val_ind5 = 0
        cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = ?", Connection)
        cmd.Parameters.AddWithValue("@command", query_rec)
        cmd.Parameters.AddWithValue("@commandprompt", If(prompt, ""))
        cmd.Parameters.AddWithValue("@ref", dev_used_ind)
        drr = cmd.ExecuteReader
        If drr.HasRows Then
            drr.Read()
            ' Column 3 holds the command text. It is kept in CommandWords(0) because
            ' checkcondfor_incompcommand uses it as the name of the command to configure.
            CommandWords(0) = drr.Item(3)
            ' Column 13 marks an incomplete command, and its index from column 0 selects the
            ' follow-up row. The reader is closed first so the nested query runs with no reader
            ' open on Connection.
            If drr.Item(13) = True Then
                incompcmd = True
                cmdind = drr.Item(0)
                drr.Close()
                checkcondfor_incompcommand(last_cmd, cmdind)
                Exit Sub
            ElseIf drr.Item(5) = True Then
                cmdstatus = True
                prompt = drr.Item(4)
                response = drr.Item(14)
                rcommand = drr.Item(3)
                ' Leaving interface or line mode sets the current interface type to "nill".
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                    ifacetype = "nill"
                End If
                ' Column 6 flags that parameters follow, and column 9 gives their count.
                If drr.Item(6) Then
                    cmd_name = drr.Item(3)
                    prm_cnt = drr.Item(9)
                    ReDim prm_values(prm_cnt - 1)
                    prm_val_ind1 = 10
                    prm_val_ind5 = 0
                    Dim l As Integer
                    ' Parameters are read from columns 10, 11 and 12 in turn; a fourth is taken
                    ' from column 7 and the loop stops. A count of 2 yields columns 10 and 11, and
                    ' a count of 4 yields 10, 11, 12 and 7. With a count of 5 the last slot stays
                    ' Nothing, and a count of 0 gives an empty array.
                    For l = 0 To prm_cnt - 1
                        If prm_val_ind1 > 12 Then
                            prm_values(prm_val_ind5) = drr.Item(7)
                            Exit For
                        Else
                            prm_values(prm_val_ind5) = drr.Item(prm_val_ind1)
                            prm_val_ind5 += 1
                            prm_val_ind1 += 1
                        End If
                    Next
                    ' The test uses the prompt just read from the row, so a command that enters
                    ' interface mode is routed to add_int_details. Device index 2 always goes to
                    ' ConfigureDevice.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(prm_values, cmd_name)
                    Else
                        ConfigureDevice(prm_values, cmd_name)
                    End If
                End If
            End If
        End If
        drr.Close()
    End Sub
    Private Sub checkcondfor_incompcommand(ByVal last_cmd As String, ByVal cmdind As Integer)

        Dim cmd As OleDbCommand
        Dim drr As OleDbDataReader
        Dim prm_cnt As Integer
        Dim prm_values() As String
        prm_cnt = 0
        Dim prm_val_ind1, prm_val_ind5 As Integer
        Dim temp_int1 As String
        ' Finds the follow-up row in tblsublabcmds1 whose command matches last_cmd and whose ref
        ' points to the tblsublabcmds row with index cmdind for the current device. The index is
        ' compared as text through LIKE.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like ? and tblsublabcmds.ref = ?) ", Connection)
        cmd.Parameters.AddWithValue("@command", If(last_cmd, ""))
        cmd.Parameters.AddWithValue("@tbl_index", CStr(cmdind))
        cmd.Parameters.AddWithValue("@ref", dev_used_ind)
        drr = cmd.ExecuteReader
        If drr.HasRows Then
            drr.Read()
            ' A matching row completes the command. With no row, incompcmd stays True.
            incompcmd = False
            If drr.Item(2) = True Then
                prm_cnt = drr.Item(3)
                ReDim prm_values(prm_cnt - 1)
                prm_val_ind1 = 4
                prm_val_ind5 = 0
                Dim n As Integer
                ' Uses the same layout as ExecuteFoundCommand, shifted: flag in column 2, count in
                ' column 3, values in columns 4 to 6, and a fourth value from column 11.
                For n = 0 To prm_cnt - 1
                    If prm_val_ind1 > 6 Then
                        prm_values(prm_val_ind5) = drr.Item(11)
                        Exit For
                    Else
                        prm_values(prm_val_ind5) = drr.Item(prm_val_ind1)
                        prm_val_ind5 += 1
                        prm_val_ind1 += 1
                    End If
                Next
                ' The name is the command text that ExecuteFoundCommand stored from the first
                ' table.
                temp_int1 = CommandWords(0)
                temp_int1 = CommandWords(0)
                ' Unlike ExecuteFoundCommand, this method doesn't change the prompt, so the
                ' current prompt picks the target.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(prm_values, temp_int1)
                Else
                    ConfigureDevice(prm_values, temp_int1)
                End If
            End If
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                ifacetype = "nill"
            End If
        End If
        drr.Close()
    End Sub
    Private Sub multicmdlevelcheck2()

        Dim cmds As String = ""
        Dim cmd_line As String
        Dim temp_prompt As String = ""
        Dim prompt_cpy As String = ""
        Dim ulmt As Integer = 0
        Dim ttemp() As String

        ' All per-command state is reset first so nothing from the previous command leaks into
        ' word matching.
        rval = 0
        ' Values of an earlier command are cleared too; the range update reads routvalues(0).
        ReDim routvalues(UBound(routvalues))
        For ulmt = 0 To UBound(CommandWords)
            CommandWords(ulmt) = ""
        Next
        For ulmt = 0 To 9
            tblind(ulmt) = 0
        Next

        AmbiguousCommand = False
        query_rec = Replace(query_rec, "'", "''")
        query_rec = Replace(query_rec, "[", "''")

        ' The prompt is saved because checking a "do" command may change it; it is restored at the
        ' end.
        prompt_cpy = prompt
        cmdtypedsplit = Split(query_rec, " ")

        ' "do" runs a privileged command from a configuration prompt. At "#" or ">" the word is
        ' left as it is.
        If cmdtypedsplit(0) = "do" And prompt <> "#" And prompt <> ">" Then
            temp_prompt = cmdtypedsplit(0)
            query_rec = condtocheck_docommand(query_rec)
            ' Any text containing "configure t" or "vlan d" is refused. It is reported as found
            ' with a message, so no further lookup runs.
            If query_rec = "configure terminal" Or InStr(query_rec, "configure t") > 0 Then
                response = "This particular command is disabled at this level"
                CommandFound = True
                cmdstatus = True
                Exit Sub
            End If
            If query_rec = "vlan database" Or InStr(query_rec, "vlan d") > 0 Then
                response = "This particular command is disabled at this level"
                CommandFound = True
                cmdstatus = True
                Exit Sub
            End If

            cmds = "#"
        End If

        query_rec = functoret_interfacecombination(query_rec)

        ' Get the array of command types
        cmdtypedsplit = Split(query_rec, " ")

        ' A single word left after rewriting is handled by condtocheck_docommandinfirstlevel
        ' instead.
        If UBound(cmdtypedsplit) = 0 Then
            condtocheck_docommandinfirstlevel()
            Exit Sub
        End If

        checkthecommand_infirstlevel(cmdtypedsplit(0), cmds, temp_prompt)
        ' Only a complete, unambiguous match builds the full command line from the words the
        ' first-level check stored.
        If CommandFound = True And incompcmd = False And AmbiguousCommand = False Then
            cmd_line = ""
            cmd_line = CommandWords(0)

            ' Every slot is joined, so unused trailing slots leave trailing spaces in cmd_line.
            For ulmt = 1 To UBound(CommandWords)
                cmd_line = cmd_line & " " & CommandWords(ulmt)
            Next
            Dim enumber As String = ""
            ' The last character is dropped. With a slash, the segment holding the type is used: the
            ' first one, or the second after "WAN Slot", so "serial0/1" and "WAN Slot 0/serial1" give
            ' "serial".
            If InStr(interface_type, "/") = 0 And interface_type <> "" Then
                enumber = Left(interface_type, Len(interface_type) - 1)
            ElseIf interface_type <> "" Then
                ttemp = Split(interface_type, "/")
                If InStr(ttemp(0), "WAN Slot") = 1 Then
                    enumber = Left(ttemp(1), Len(ttemp(1)) - 1)
                Else
                    enumber = Left(ttemp(0), Len(ttemp(0)) - 1)
                End If
            End If
            procto_checkthecomandtyped(enumber, cmd_line)
        End If

        ' The saved prompt is restored only for "do" commands, so the user stays at the
        ' configuration prompt.
        If temp_prompt = "do" Then
            prompt = prompt_cpy
        End If

    End Sub
End Module
