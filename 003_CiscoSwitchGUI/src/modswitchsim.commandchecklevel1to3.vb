Option Strict Off
Option Explicit On
Imports System.Threading.Thread
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Looks up the linevty_pass row of swvblestbl and returns the value in the column whose name
    ''' matches deviceused, compared without case. Only the first row is examined, because the Exit
    ''' For after the column loop leaves once that row's columns are scanned. GoTo 100 jumps past
    ''' both loops on the first match. With no row or no matching column the result stays the empty
    ''' string.
    ''' </summary>
    Private Function fetchvtypass() As String

        fetchvtypass = ""

        Dim dtadapter As OleDb.OleDbDataAdapter
        Dim dttable As New DataTable
        Dim rowcnt As Integer = 0
        Dim colname As String = ""

        dtadapter = New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'linevty_pass' ", Connection)
        dtadapter.Fill(dttable)

        For Each dr As DataRow In dttable.Rows

            For Each dc As DataColumn In dttable.Columns

                colname = dc.ColumnName

                If StrComp(colname, deviceused, CompareMethod.Text) = 0 Then
                    fetchvtypass = dr(dc)
                    GoTo 100
                End If

            Next

            Exit For

        Next

100:

    End Function
    ''' <summary>
    ''' Same column-per-device lookup as fetchvtypass, applied to the lineaux_pass row.
    ''' </summary>
    Private Function fetchauxpass() As String

        fetchauxpass = ""

        Dim dtadapter As OleDb.OleDbDataAdapter
        Dim dttable As New DataTable
        Dim rowcnt As Integer = 0
        Dim colname As String = ""

        dtadapter = New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'lineaux_pass' ", Connection)
        dtadapter.Fill(dttable)

        For Each dr As DataRow In dttable.Rows

            For Each dc As DataColumn In dttable.Columns

                colname = dc.ColumnName

                If StrComp(colname, deviceused, CompareMethod.Text) = 0 Then
                    fetchauxpass = dr(dc)
                    GoTo 100
                End If

            Next

            Exit For

        Next

100:

    End Function
    ''' <summary>
    ''' Same column-per-device lookup as fetchvtypass, applied to the lineconsole_pass row.
    ''' </summary>
    Private Function fetchlineconsolpass() As String

        fetchlineconsolpass = ""

        Dim dtadapter As OleDb.OleDbDataAdapter
        Dim dttable As New DataTable
        Dim rowcnt As Integer = 0
        Dim colname As String = ""

        dtadapter = New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'lineconsole_pass' ", Connection)
        dtadapter.Fill(dttable)

        For Each dr As DataRow In dttable.Rows

            For Each dc As DataColumn In dttable.Columns

                colname = dc.ColumnName

                If StrComp(colname, deviceused, CompareMethod.Text) = 0 Then
                    fetchlineconsolpass = dr(dc)
                    GoTo 100
                End If

            Next

            Exit For

        Next

100:

    End Function
    ''' <summary>
    ''' Returns Dev_cat for the first Device row named devname, or the empty string when none
    ''' matches. A Nothing devname is sent as the empty string.
    ''' </summary>
    Private Function fetchdevplatform(ByVal devname As String) As String

        fetchdevplatform = ""
        Dim tmpstr As String
        tmpstr = "select Dev_cat from Device where Device_Name = ?"
        Dim cmd As OleDbCommand = New OleDbCommand(tmpstr, Connection)
        cmd.Parameters.AddWithValue("?", If(devname, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            fetchdevplatform = dr(0)
        End If

        dr.Close()

    End Function

    ''' <summary>
    ''' Builds the text handed to showcmddisplay. Unless the second word is history or clock, the
    ''' device category goes after the first word: Router in mode 1, Switch in mode 2, and in other
    ''' modes device_cat keeps its earlier value. Empty later words are dropped, so
    ''' {"show","vlan","","brief"} in mode 2 gives "show Switch vlan brief".
    ''' </summary>
    Private Sub condfor_showcommands()
        Dim strtmp As String

        If (StrComp(CommandWords(1), "history") <> 0 And StrComp(CommandWords(1), "clock") <> 0) Then
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            strtmp = CommandWords(0) & " " & device_cat
        Else
            strtmp = CommandWords(0)
        End If
        For cnt_scmds As Integer = 1 To UBound(CommandWords)
            If StrComp(CommandWords(cnt_scmds), "") <> 0 Then
                strtmp = strtmp & " " & CommandWords(cnt_scmds)
            End If
        Next
        showcmddisplay(strtmp)

    End Sub

    ''' <summary>
    ''' Resolves the first typed word against tblsublabcmds for the current prompt and device mode,
    ''' then hands the rest to the second level. Results are reported through module flags
    ''' (CommandFound, AmbiguousCommand, incompcmd, cmdstatus), not a return value.
    ''' </summary>
    Private Sub checkthecommand_infirstlevel(ByVal cmdtyped As String, ByVal docmdpmt As String, ByVal strdocmd As String)
        Dim cmdtmp As String = cmdtyped
        Dim tempindex As Integer = 0
        Dim dr As OleDbDataReader
        Dim rowcnt As Integer = 0
        Dim tmpprompt As String
        Dim strsql As String = ""

        ' Quotes are doubled so the word fits inside the SQL literal, and the trailing % turns the
        ' match into a prefix match, so "conf" finds "configure".
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"

        ' A "do" command typed at a configuration prompt is looked up under docmdpmt instead of
        ' the current prompt.
        If StrComp(strdocmd, "do") = 0 And StrComp(prompt, "#") <> 0 And StrComp(prompt, ">") <> 0 Then
            strsql = "SELECT * From tblsublabcmds " & "WHERE command like '" & cmdtyped & "' and commandprompt = '" & docmdpmt & "' And ref = " & dev_used_ind

            Dim cmd As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds " & "WHERE command like '" & cmdtyped & "' and commandprompt = '" & docmdpmt & "' And ref = " & dev_used_ind, Connection)
            dr = cmd.ExecuteReader()
        Else
            strsql = "SELECT * From tblsublabcmds " & "WHERE command like '" & cmdtyped & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind
            Dim cmd As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds " & "WHERE command like '" & cmdtyped & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind, Connection)
            dr = cmd.ExecuteReader()
        End If
        ' The reader only moves forward, so the rows are counted first and the same query is run
        ' again later to read the single match.
        While (dr.Read())
            rowcnt = rowcnt + 1
        End While
        dr.Close()
        If rowcnt = 0 Then
            CommandFound = False
            Exit Sub
        ElseIf rowcnt < 2 Then
            Dim cmd As OleDbCommand = New OleDbCommand(strsql, Connection)
            dr = cmd.ExecuteReader()
            dr.Read()
            ' Column 4 holds the prompt the command leads to, column 3 the full command word and
            ' column 0 the row index that the deeper levels filter on.
            tmpprompt = dr(4)
            CommandWords(0) = dr(3)
            tblind(0) = dr(0)
            dr.Close()
            checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), tmpprompt, strdocmd, docmdpmt)
            Exit Sub
        Else
            ' Several prefix matches normally mean ambiguity. For exactly ip, dial or dialer, the
            ' untouched typed word is tried as an exact match against the trimmed prompt, so it
            ' can still resolve.
            If StrComp(cmdtmp, "ip") = 0 Or StrComp(cmdtmp, "dial") = 0 Or StrComp(cmdtmp, "dialer") = 0 Then
                Dim cmd As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds " & "WHERE command = '" & cmdtmp & "' and commandprompt = '" & Trim(prompt) & "' And ref = " & dev_used_ind, Connection)
                dr = cmd.ExecuteReader()


                If (dr.HasRows()) Then
                    dr.Read()
                    tblind(0) = dr(0)
                    tmpprompt = dr(4)
                    CommandWords(0) = dr(3)
                    dr.Close()

                    checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), tmpprompt, strdocmd, docmdpmt)
                Else
                    dr.Close()
                    incompcmd = False
                    CommandFound = True
                    AmbiguousCommand = True
                    cmdstatus = True
                End If
            Else
                incompcmd = False
                CommandFound = True
                AmbiguousCommand = True
                cmdstatus = True
                Exit Sub

            End If

        End If
    End Sub

    ''' <summary>
    ''' Second level: matches the next typed word against tblsublabcmds1 rows whose ref is the
    ''' level-1 row cmdind for this device mode, using the same count-then-rerun pattern as the
    ''' first level.
    ''' </summary>
    Private Sub checkthecommand_inseclevel(ByVal cmdtyped As String, ByVal cmdind As Integer, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        Dim dr As OleDbDataReader
        Dim rowcnt As Integer = 0
        Dim tmpprompt As String = "<%"
        Dim cmdtmp As String = ""

        cmdtmp = cmdtyped
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"

        Dim tmpsql As String = ""
        Dim strsql As String = ""

        strsql = "select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command "
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, Connection)
        dr = cmd.ExecuteReader()
        While (dr.Read())
            rowcnt = rowcnt + 1
        End While


        dr.Close()

        ' With no match, the row whose command starts with "<" is fetched instead and handed to
        ' checkthecondwhen_iiszero_forseclevel.
        If rowcnt = 0 Then
            CommandFound = False
            tmpsql = "SELECT * From tblsublabcmds1 WHERE command like '" & tmpprompt & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ")"
            checkthecondwhen_iiszero_forseclevel(tmpsql, prompttemp, strdocmd, docmdpmt)
            Exit Sub

        ElseIf rowcnt >= 2 And (Trim(cmdtmp) = "vlan") Then
            incompcmd = False
            CommandWords(1) = "vlan"
            CommandFound = True
            cmdstatus = True
            Exit Sub
        ElseIf rowcnt >= 2 And (Trim(cmdtmp) <> "vlan") Then
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub
        ElseIf rowcnt = 1 Then

            Dim cmd1 As OleDbCommand = New OleDbCommand(strsql, Connection)
            dr = cmd1.ExecuteReader()
            dr.Read()

            CommandWords(1) = dr(1)
            tblind(1) = dr(0)

            ' Column 7 says whether the entry expects more words. If it does and more were typed,
            ' the third word goes to the third level. If it does not and exactly two words were
            ' typed, the command completes here. If it does but nothing more was typed, the
            ' command is marked incomplete and an end_cmd entry is sought.
            If dr(7) = True And UBound(cmdtypedsplit) > 1 Then

                checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)

            ElseIf dr(7) = False And UBound(cmdtypedsplit) = 1 Then

                ' Column 8 holds the text to show, and a database null becomes the empty string.
                response = IIf(IsDBNull(dr(8)), "", dr(8))

                ' Column 2 marks commands that change the device configuration.
                If dr(2) = True Then ConfigureDevice_inseclevel(strsql, prompttemp)

                CommandFound = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp

                ' Leaving the interface, line or subinterface prompts clears ifacetype, and
                ' leaving the range prompt clears range slots 1 to 12, so later commands do not
                ' act on a stale interface.
                If StrComp(prompt, "(config-if)#") <> 0 And StrComp(prompt, "(config-line)#") <> 0 And StrComp(prompt, "(config-subif)#") <> 0 Then
                    ifacetype = "nill"
                End If

                If StrComp(prompt, "(config-if-range)#") <> 0 Then
                    For a As Integer = 1 To 12
                        ifacetype_range(a) = "nill"
                    Next
                End If


            ElseIf dr(7) = True And UBound(cmdtypedsplit) <= 1 Then
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(1) = dr(0)
                checkfor_endcmd_inthirdlevel(prompttemp)
            End If
        End If
        dr.Close()


    End Sub
    ''' <summary>
    ''' Reruns the single-row query and gathers the command's values. Column 3 gives how many are
    ''' needed, and columns 4, 5 and 6 fill the first three slots in order. A fourth slot takes
    ''' column 11 and the loop stops there. With a count of 2 rvbles is {col4, col5}; with 5 it is
    ''' {col4, col5, col6, col11} plus one slot left unset.
    ''' </summary>
    Private Sub ConfigureDevice_inseclevel(ByVal strtmpsql As String, ByVal prompttemp As String)

        Dim cmd1 As OleDbCommand = New OleDbCommand(strtmpsql, Connection)
        Dim dr As OleDbDataReader = cmd1.ExecuteReader()
        dr.Read()

        ' This local response hides the module-level response, so the text set by the caller is
        ' not overwritten here.
        Dim response As String
        Dim varindex As Integer = dr(3)
        ReDim rvbles(varindex - 1)

        Dim val As Integer = 4
        Dim cnt As Integer = 0

        For a As Integer = 0 To varindex - 1
            If val > 6 Then
                rvbles(cnt) = dr(11)
                Exit For
            End If
            rvbles(cnt) = dr(val)
            cnt = cnt + 1
            val = val + 1
        Next

        response = CommandWords(0) & " " & CommandWords(1)
        ' On an interface or subinterface prompt in any mode but 2, the values go to
        ' add_int_details; otherwise they go to ConfigureDevice. Both receive the first two
        ' command words joined by a space.
        If (StrComp(prompt, "(config-if)#") = 0 Or StrComp(prompt, "(config-subif)#") = 0) And dev_used_ind <> 2 Then

            add_int_details(rvbles, response)

        Else
            Call ConfigureDevice(rvbles, response)

        End If


        dr.Close()


    End Sub
    ''' <summary>
    ''' Third level: matches the third typed word against tblsublabcmds2 under the chain tblind(1)
    ''' then tblind(0), with the same count-then-rerun pattern. Unlike the second level, several
    ''' matches are always reported as ambiguous.
    ''' </summary>
    Private Sub checkthecommand_inthirdlevel(ByVal cmdtyped As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)

        Dim dr As OleDbDataReader
        Dim varindex As String
        Dim cnt As Integer
        Dim val As Integer
        Dim rowcnt As Integer = 0

        Dim tmpprompt As String = "<%"
        Dim cmdtmp As String
        Dim strsql As String = ""
        CommandFound = False

        cmdtmp = cmdtyped

        cmdtyped = Replace(cmdtyped, "'", "''") & "%"

        CommandFound = False

        Dim tmpsql As String = ""

        Dim sample As String

        strsql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & _
        "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & _
        "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))"

        Dim cmd As OleDbCommand = New OleDbCommand(strsql, Connection)

        dr = cmd.ExecuteReader()
        While (dr.Read())
            rowcnt = rowcnt + 1
        End While
        dr.Close()

        If rowcnt = 0 Then
            CommandFound = False
            ' With no match, the "<"-prefixed placeholder row under the same chain goes to
            ' checkthecondwhen_iiszero_forthirdlevel.
            tmpsql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & tmpprompt & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command "
            checkthecondwhen_iiszero_forthirdlevel(tmpsql, prompttemp)
            Exit Sub

        ElseIf rowcnt >= 2 Then
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub

        ElseIf rowcnt = 1 Then

            Dim cmd1 As OleDbCommand = New OleDbCommand(strsql, Connection)
            dr = cmd1.ExecuteReader()
            dr.Read()

            CommandWords(2) = dr(1)
            tblind(2) = dr(0)

            ' CommandFound is left False before the fourth level, so only that level's result
            ' decides it.
            If dr(7) = True And UBound(cmdtypedsplit) > 2 Then
                cmdstatus = True
                incompcmd = False
                CommandFound = False
                checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)

            ElseIf dr(7) = False And UBound(cmdtypedsplit) = 2 Then
                response = IIf(IsDBNull(dr(8)), "", dr(8))
                If dr(2) = True Then

                    varindex = dr(3)
                    ' varindex is a string here and is converted implicitly, which Option Strict
                    ' Off allows. Values are gathered with the same column mapping as
                    ' ConfigureDevice_inseclevel, and the command text is three words.
                    ReDim rvbles(varindex - 1)

                    val = 4
                    cnt = 0

                    For a As Double = 0 To varindex - 1
                        If val > 6 Then
                            rvbles(cnt) = dr(11)
                            Exit For
                        End If
                        rvbles(cnt) = dr(val)
                        cnt = cnt + 1
                        val = val + 1
                    Next

                    sample = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2)
                    If (StrComp(prompt, "(config-if)#") = 0 Or StrComp(prompt, "(config-subif)#") = 0) And dev_used_ind <> 2 Then

                        add_int_details(rvbles, sample)

                    Else
                        Call ConfigureDevice(rvbles, sample)

                    End If
                End If

                CommandFound = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp

                If StrComp(prompt, "(config-if)#") <> 0 And StrComp(prompt, "(config-line)#") <> 0 And StrComp(prompt, "(config-subif)#") <> 0 Then
                    ifacetype = "nill"
                End If

                If StrComp(prompt, "(config-if-range)#") <> 0 Then
                    For a As Integer = 1 To 12
                        ifacetype_range(a) = "nill"
                    Next
                End If

            ElseIf dr(7) = True And UBound(cmdtypedsplit) <= 2 Then
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(2) = dr(0)

                checkfor_endcmd_infourthlevel(prompttemp)
            End If
        End If
        dr.Close()

    End Sub

    ''' <summary>
    ''' Called when the command needs more words but none were typed. It looks for an end_cmd entry
    ''' in tblsublabcmds3 under the chain tblind(2), tblind(1), tblind(0). If one exists the command
    ''' counts as complete: its configuration is applied, using the four-word command text, and the
    ''' prompt changes. Otherwise incompcmd stays as the caller left it.
    ''' </summary>
    Private Sub checkfor_endcmd_infourthlevel(ByVal prompttemp As String)

        Dim front As String
        Dim strsql As String = "end_cmd"

        Dim cmd1 As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & _
        strsql & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & _
        "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & _
        "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) ", Connection)

        Dim dr1 As OleDbDataReader = cmd1.ExecuteReader()

        If (dr1.HasRows()) Then
            dr1.Read()

            incompcmd = False
            ' Values are gathered with the same column mapping as the other levels, and routing to
            ' add_int_details or ConfigureDevice follows the same prompt and mode test.
            If dr1(2) = True Then
                Dim varindex As Integer = dr1(3)
                ReDim rvbles(varindex - 1)
                Dim val As Integer = 4
                Dim cnt As Integer = 0

                For a As Integer = 0 To varindex - 1
                    If val > 6 Then
                        rvbles(cnt) = dr1(11)
                        Exit For
                    End If
                    rvbles(cnt) = dr1(val)
                    cnt = cnt + 1
                    val = val + 1
                Next

                front = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3)

                If (StrComp(prompt, "(config-if)#") = 0 Or StrComp(prompt, "(config-subif)#") = 0) And dev_used_ind <> 2 Then

                    add_int_details(rvbles, front)

                Else
                    Call ConfigureDevice(rvbles, front)

                End If
            End If

            prompt = prompttemp

            If StrComp(prompt, "(config-if)#") <> 0 And StrComp(prompt, "(config-line)#") <> 0 And StrComp(prompt, "(config-subif)#") <> 0 Then
                ifacetype = "nill"
            End If

            If StrComp(prompt, "(config-if-range)#") <> 0 Then
                For a As Integer = 1 To 12
                    ifacetype_range(a) = "nill"
                Next
            End If

        End If
        dr1.Close()

    End Sub
End Module
