' Resolves the fourth, fifth and sixth words of a typed switch command against a chain of lookup
' tables, then runs the matched command or descends to the next word. Each level counts rows in
' its table whose command starts with the typed word and whose parents match the indices already
' stored in tblind and the device in dev_used_ind. Zero matches go to a level-specific handler for
' entries starting with "<"; two or more set AmbiguousCommand; exactly one stores the word and
' index and then either recurses, executes, or marks the command incomplete and looks for an
' "end_cmd" child. Earlier levels must have filled tblind(0..2) and CommandWords(0..2) first, and
' all results come back through shared flags such as CommandFound, incompcmd and cmdstatus.
Imports System.Data.OleDb

Partial Module modswitchsim

#Region "wizard config"
    '**********************************CHECKING COMMANDS FOR THE 4TH LEVEL***********************
    Private Sub checkthecommand_infourthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        'searching the database for the commands and executing the commands
        '3rd level search first
        Dim cmdfromdb, stringt, sqltext As String
        ' Handles the fourth typed word (cmdtypedsplit(3)) against tblsublabcmds3, using the three
        ' parent indices found by earlier levels.
        Dim loopcnt, noofargs, i, cntcomexecu, cntcomfnd As Integer
        ' LIKE pattern for rows whose command text starts with "<"; it is used only when the typed
        ' word itself matches nothing.
        Const stval = "<%"
        Dim tempstr As String = cmdtyped
        ' The trailing "%" makes the typed word a prefix, so an abbreviation such as "sw" matches
        ' any command starting with "sw".
        cmdtyped = cmdtyped & "%"
        ' Cleared first so the caller sees False unless a branch below sets it.
        CommandFound = False
        sqltext = ""
        'to check if there are other commands matching the same command from the given range
        stringt = "SELECT * From tblsublabcmds3 " &
                        "WHERE tblsublabcmds3.command like ? and ref in" &
                        "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                        "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " &
                        "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                        "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " &
                        "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                        "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) "

        ' Only the typed word is passed as a parameter; the parent indices and device reference
        ' are concatenated into the nested subqueries that tie the row to its parent chain.
        Dim cmd As OleDbCommand = New OleDbCommand(stringt, Connection)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        ' Counts the matches; the reader is forward-only and is used up here, so the single-match
        ' case runs the query again.
        cntcomfnd = 0
        While reader.Read
            cntcomfnd = cntcomfnd + 1
        End While
        reader.Close()
        ' No prefix match, so the "<" entries under the same parent chain are handed to the
        ' zero-match handler together with the prompt to restore.
        If cntcomfnd = 0 Then

            CommandFound = False
            sqltext = "SELECT * From tblsublabcmds3 " &
                        "WHERE tblsublabcmds3.command like '" & stval & "' and ref in " &
                        "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                        "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " &
                        "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                        "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " &
                        "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                        "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))"

            checkthecondwhen_iiszero_forfourthlevel(sqltext, prompttemp)
        ElseIf cntcomfnd >= 2 And Trim(tempstr) = "vlan" Then
            ' At this level ambiguity is reported only when the trimmed word is exactly "vlan";
            ' for other words with two or more matches no branch runs and CommandFound stays
            ' False.
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Return
        ElseIf cntcomfnd = 1 Then

            ' Runs the same query again because the counting pass already consumed the first
            ' reader.
            cmd = New OleDbCommand(stringt, Connection)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = cmd.ExecuteReader
            reader.Read()

            ' Column 1 holds the command text and column 0 its index; the index becomes the parent
            ' filter for the next level's queries.
            CommandWords(3) = reader.Item(1)
            tblind(3) = reader.Item(0)

            ' Column 7 set means more words may follow; UBound above 3 means a fifth word exists,
            ' at cmdtypedsplit(4), so resolution moves down one level.
            If reader.Item(7) = True And UBound(cmdtypedsplit) > 3 Then
                cmdstatus = True
                incompcmd = False
                CommandFound = False
                checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)

            ElseIf reader.Item(7) = False And UBound(cmdtypedsplit) = 3 Then

                ' Column 8 is the response text; a DBNull value becomes "".
                response = IIf(IsDBNull(reader.Item(8)), "", reader.Item(8))

                ' Column 2 says whether arguments are supplied, and column 3 says how many.
                If reader.Item(2) = True Then
                    noofargs = reader.Item(3)
                    ReDim rvbles(noofargs - 1)

                    ' Arguments come from columns 4 to 6, and any fourth slot takes column 11
                    ' before the loop stops. With 2 arguments: rvbles(0)=col 4, rvbles(1)=col 5.
                    ' With 5: cols 4, 5, 6, then col 11 in rvbles(3), and rvbles(4) stays unset.
                    cntcomexecu = 3 + 1
                    i = 0
                    For loopcnt = 0 To noofargs - 1
                        If cntcomexecu > 6 Then
                            'to see the range is added 
                            rvbles(i) = reader.Item(11)
                            Exit For
                        End If
                        rvbles(i) = reader.Item(cntcomexecu)
                        i = i + 1
                        cntcomexecu = cntcomexecu + 1
                    Next
                    'the statement will contain the entire cmd i.e, the language construct + command.
                    cmdfromdb = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3)
                    ' The prompt is tested before it is overwritten below, so the mode active when
                    ' the command was typed chooses the target; device 2 always goes to
                    ' ConfigureDevice.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmdfromdb)
                    Else
                        ConfigureDevice(rvbles, cmdfromdb)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True

                ' Switches to the prompt passed in by the caller once the command has run.
                prompt = prompttemp
                ' The interface type survives only if the new mode is interface, line or
                ' subinterface.
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                ' Range entries 1 to 12 are reset unless the new mode is interface-range; entry 0
                ' is never touched here.
                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If

            ElseIf reader.Item(7) = True And UBound(cmdtypedsplit) <= 3 Then

                ' The command needs more words but none were typed, so it stays incomplete unless
                ' an end_cmd child exists below it.
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(3) = reader.Item(0)
                ' If an end_cmd row exists, the call below clears incompcmd and runs it. A leaf
                ' command with extra words matches no branch and leaves CommandFound False.
                checkfor_endcmd_infifthlevel(prompttemp)
            End If
        End If
        ' Closes the reader from whichever query ran last; closing one that is already closed has
        ' no effect.
        reader.Close()
    End Sub
    ''' <summary>
    ''' Looks in tblsublabcmds4 for an "end_cmd" child of the fourth-level match and, if one exists,
    ''' runs it as though the command were complete.
    ''' </summary>
    Private Sub checkfor_endcmd_infifthlevel(ByVal prompttemp As String)
        'to check any end_cmd for each command in 1st level
        Dim comdrun, stringt, sqltext As String
        Dim pindex As Integer
        ' No wildcard is appended, so only the end_cmd entry itself is searched for.
        sqltext = "end_cmd"
        stringt = "SELECT * From tblsublabcmds4 " &
                       "WHERE tblsublabcmds4.command like '" & sqltext & "' and ref in " &
                       "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " &
                       "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " &
                       "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                       "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " &
                       "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                       "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " &
                       "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                       "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "

        ' Nothing is passed as a parameter; every value is concatenated into the SQL text.
        Dim command As OleDbCommand = New OleDbCommand(stringt, Connection)
        Dim reader As OleDbDataReader = command.ExecuteReader

        ' With no rows, nothing changes and the caller's incompcmd = True stands.
        If reader.HasRows Then

            ' Only the first row is used, even if several end_cmd rows match.
            reader.Read()
            incompcmd = False

            ' Arguments are built from the same columns as in the command handlers, with column 11
            ' as the overflow slot.
            If reader.Item(2) = True Then
                pindex = reader.Item(3)
                ReDim rvbles(pindex - 1)
                Dim cntcomexecu, i, loopcnt As Integer
                cntcomexecu = 3 + 1
                i = 0
                For loopcnt = 0 To pindex - 1
                    If cntcomexecu > 6 Then
                        rvbles(i) = reader.Item(11)
                        Exit For
                    End If
                    rvbles(i) = reader.Item(cntcomexecu)
                    i = i + 1
                    cntcomexecu = cntcomexecu + 1
                Next
                'the statement will contain the entire cmd i.e, the language construct + command.
                comdrun = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)
                ' comdrun includes CommandWords(4), which this method does not set, so it carries
                ' whatever value that slot already holds.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, comdrun)
                Else
                    ConfigureDevice(rvbles, comdrun)
                End If
            End If

            ' The same prompt and interface-type reset as after a normal command runs.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim i As Integer
                For i = 1 To 12
                    ifacetype_range(i) = "nill"
                Next
            End If
        End If

        reader.Close()
    End Sub
    '********************************** END CHECKING COMMANDS FOR THE 4TH LEVEL************************

    '**********************************CHECKING COMMANDS FOR THE 5TH LEVEL***********************
    Private Sub checkthecommand_infifthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        'searching the database for the commands and executing the commands
        '4th level search first
        Dim stringt, cmdfromdb, sqltext, noofargs As String
        ' Handles the fifth typed word against tblsublabcmds4, with tblind(3) added to the parent
        ' chain.
        Dim i, cntcomexecu, cntcomfnd As Integer
        ' noofargs is a String and loopcnt a Double, so ReDim and the For loop depend on implicit
        ' numeric conversion.
        Dim loopcnt As Double
        cntcomfnd = 0
        Const stval = "<%"
        Dim tempstr As String = cmdtyped
        ' Prefix matching, as at the fourth level.
        cmdtyped = cmdtyped & "%"
        CommandFound = False
        sqltext = ""
        'to check how many commands are there for the given command + next commands
        stringt = "SELECT * From tblsublabcmds4 " &
                        "WHERE tblsublabcmds4.command like ? and ref in" &
                        "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " &
                        "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" &
                        "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                        "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" &
                        "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                        "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" &
                        "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                        "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))"

        ' Counts matches first; the single-match case runs the query again.
        Dim cmd As OleDbCommand = New OleDbCommand(stringt, Connection)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        While reader.Read
            cntcomfnd = cntcomfnd + 1
        End While
        reader.Close()

        ' No match, so the "<" entries under tblind(3) go to the fifth-level zero-match handler.
        If cntcomfnd = 0 Then

            CommandFound = False
            sqltext = "SELECT * From tblsublabcmds4 " &
                        "WHERE tblsublabcmds4.command like '" & stval & "' and ref in " &
                        "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " &
                        "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " &
                        "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                        "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " &
                        "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                        "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" &
                        "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                        "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "
            checkthecondwhen_iiszero_forfifthlevel(sqltext, prompttemp)

        ElseIf cntcomfnd >= 2 Then
            'So giving only single option back as ambiguous cmd instead of returning the available options to the user.
            incompcmd = False
            ' Unlike the fourth level, any two or more matches are reported as ambiguous, whatever
            ' the word.
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Return
        ElseIf cntcomfnd = 1 Then

            ' Re-executes the query to read the one matching row.
            cmd = New OleDbCommand(stringt, Connection)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = cmd.ExecuteReader
            reader.Read()

            ' Stores the matched word and its index for building the command and for sixth-level
            ' queries.
            CommandWords(4) = reader.Item(1)
            tblind(4) = reader.Item(0)
            ' A sixth word exists at cmdtypedsplit(5). On descent cmdstatus and incompcmd are left
            ' unchanged, unlike at the fourth level.
            If reader.Item(7) = True And UBound(cmdtypedsplit) > 4 Then
                CommandFound = False
                checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)

            ElseIf reader.Item(7) = False And UBound(cmdtypedsplit) = 4 Then

                ' Response text from column 8, or "" when it is null.
                response = IIf(IsDBNull(reader.Item(8)), "", reader.Item(8))

                If reader.Item(2) = True Then
                    noofargs = reader.Item(3)
                    ReDim rvbles(noofargs - 1)

                    ' Same argument column mapping as the fourth level: columns 4 to 6, then
                    ' column 11 for a fourth argument.
                    cntcomexecu = 3 + 1
                    i = 0
                    For loopcnt = 0 To noofargs - 1
                        If cntcomexecu > 6 Then
                            'to see the range is added 
                            rvbles(i) = reader.Item(11)
                            Exit For
                        End If
                        rvbles(i) = reader.Item(cntcomexecu)
                        i = i + 1
                        cntcomexecu = cntcomexecu + 1
                    Next
                    'the statement will contain the entire cmd i.e, the language construct + command.
                    cmdfromdb = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmdfromdb)
                    Else
                        ConfigureDevice(rvbles, cmdfromdb)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True

                ' Restores the caller's prompt and clears interface state that does not belong to
                ' the new mode.
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If

                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If
            ElseIf reader.Item(7) = True And UBound(cmdtypedsplit) <= 4 Then

                ' Command left incomplete; an end_cmd child, if present, completes it.
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(4) = reader.Item(0)
                checkfor_endcmd_insixthlevel(prompttemp)
            End If
        End If
        ' Closes whichever reader was opened last.
        reader.Close()
    End Sub

    '**********************************CHECKING COMMANDS FOR THE 6TH LEVEL*************************
    Private Sub checkthecommand_insixthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        'searching the database for the commands and executing the commands
        '5th level search first
        Dim stringt, cmdfromdb, sqltext, noofargs As String
        ' Handles the sixth typed word against tblsublabcmds5, filtering by the five parent
        ' indices tblind(0..4).
        Dim i, cntcomexecu, cntcomfnd As Integer
        Dim loopcnt As Double
        cntcomfnd = 0
        Const stval = "<%"
        Dim tempstr As String = cmdtyped
        cmdtyped = cmdtyped & "%"
        CommandFound = False
        sqltext = ""
        ' The nesting adds one subquery per level, from tblind(4) back to the device reference at
        ' the root.
        stringt = "SELECT * From tblsublabcmds5 " &
                        "WHERE tblsublabcmds5.command like ? and ref in" &
                        "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " &
                        "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " &
                        " and ref in" &
                        "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " &
                        "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" &
                        "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                        "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" &
                        "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                        "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " &
                        "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                        "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "

        Dim cmd As OleDbCommand = New OleDbCommand(stringt, Connection)
        cmd.Parameters.AddWithValue("@command", cmdtyped)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        While reader.Read
            cntcomfnd = cntcomfnd + 1
        End While
        reader.Close()

        ' No prefix match, so the "<" entries at this level go to the sixth-level zero-match
        ' handler.
        If cntcomfnd = 0 Then

            CommandFound = False
            sqltext = "SELECT * From tblsublabcmds5 " &
                        "WHERE tblsublabcmds5.command like '" & stval & "' and ref in" &
                        "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " &
                        "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " &
                        " and ref in" &
                        "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " &
                        "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in" &
                        "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
                        "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in" &
                        "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
                        "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in" &
                        "(select tblsublabcmds.tbl_index from tblsublabcmds " &
                        "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
            checkthecondwhen_iiszero_forsixthlevel(sqltext, prompttemp)
        ElseIf cntcomfnd >= 2 Then
            'So giving only single option back as ambiguous cmd instead of returning the available options to the user.
            incompcmd = False
            ' Two or more prefix matches are always reported as ambiguous here.
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Return

        ElseIf cntcomfnd = 1 Then

            ' Re-executes the query, because the counting pass exhausted the reader.
            cmd = New OleDbCommand(stringt, Connection)
            cmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = cmd.ExecuteReader
            reader.Read()

            ' The index stored in tblind(5) is the parent filter used by the seventh level and by
            ' the end_cmd lookup.
            CommandWords(5) = reader.Item(1)
            tblind(5) = reader.Item(0)

            ' A seventh word exists, so resolution continues with cmdtypedsplit(6).
            If reader.Item(7) = True And UBound(cmdtypedsplit) > 5 Then
                CommandFound = False
                checkthecommand_inseventhlevel(cmdtypedsplit(6), prompttemp)
            ElseIf reader.Item(7) = False And UBound(cmdtypedsplit) = 5 Then

                ' Response text, or "" when column 8 is null.
                response = IIf(IsDBNull(reader.Item(8)), "", reader.Item(8))
                If reader.Item(2) = True Then
                    noofargs = reader.Item(3)
                    ReDim rvbles(noofargs - 1)

                    ' Argument collection as at the other levels; more than four arguments leave
                    ' the extra slots unset.
                    cntcomexecu = 3 + 1
                    i = 0
                    For loopcnt = 0 To noofargs - 1
                        If cntcomexecu > 6 Then
                            'to see the range is added 
                            rvbles(i) = reader.Item(11)
                            Exit For
                        End If
                        rvbles(i) = reader.Item(cntcomexecu)
                        i = i + 1
                        cntcomexecu = cntcomexecu + 1
                    Next
                    'the statement will contain the entire cmd i.e, the language construct + command.
                    cmdfromdb = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5)
                    ' The full six-word command goes to interface details only in interface or
                    ' subinterface mode on devices other than 2.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmdfromdb)
                    Else
                        ConfigureDevice(rvbles, cmdfromdb)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True

                ' Restores the caller's prompt and clears stale interface-type state.
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If

                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If

            ElseIf reader.Item(7) = True And UBound(cmdtypedsplit) <= 5 Then

                ' Incomplete command; the call below clears incompcmd only if an end_cmd row
                ' exists in tblsublabcmds6.
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(5) = reader.Item(0)
                checkfor_endcmd_inseventhlevel(prompttemp)
            End If
        End If
        ' Closes the last opened reader.
        reader.Close()
    End Sub
    ''' <summary>
    ''' Looks in tblsublabcmds6 for an end_cmd child of the sixth-level match and runs the first one
    ''' found.
    ''' </summary>
    Private Sub checkfor_endcmd_inseventhlevel(ByVal prompttemp As String)
        'to check any end_cmd for each command in this level
        Dim comdrun, stringt, sqltext As String
        Dim pindex As Integer
        ' Exact command text to search for; no "%" is added.
        sqltext = "end_cmd"
        'return single or multi values
        stringt = "SELECT * From tblsublabcmds6 " &
            "WHERE tblsublabcmds6.command like '" & sqltext & "' and ref in " &
            "(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 " &
            "WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "' and ref in " &
            "(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 " &
            "WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in " &
            "(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 " &
            "WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in " &
            "(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 " &
            "WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in " &
            "(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 " &
            "WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in " &
            "(select tblsublabcmds.tbl_index from tblsublabcmds " &
            "where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))"

        ' The six parent indices and the device reference are all concatenated into the query
        ' text.
        Dim command As OleDbCommand = New OleDbCommand(stringt, Connection)
        Dim reader As OleDbDataReader = command.ExecuteReader

        'execute only 1 command  even if there are multiple options in the given range
        If reader.HasRows Then

            ' Only the first row is taken, as the comment above says.
            reader.Read()
            incompcmd = False

            ' Column 2 gates argument collection, and column 3 gives the count used to size
            ' rvbles.
            If reader.Item(2) = True Then
                pindex = reader.Item(3)
                ReDim rvbles(pindex - 1)
                Dim cntcomexecu, i, loopcnt As Integer
                ' Columns 4 to 6 fill the first three arguments, and column 11 fills a fourth
                ' before the loop exits.
                cntcomexecu = 3 + 1
                i = 0
                For loopcnt = 0 To pindex - 1
                    If cntcomexecu > 6 Then
                        rvbles(i) = reader.Item(11)
                        Exit For
                    End If
                    rvbles(i) = reader.Item(cntcomexecu)
                    i = i + 1
                    cntcomexecu = cntcomexecu + 1
                Next
                'the statement will contain the entire cmd i.e, the language construct + command.
                comdrun = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6)
                ' comdrun includes CommandWords(6), which is not assigned in this method.
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, comdrun)
                Else
                    ConfigureDevice(rvbles, comdrun)
                End If
            End If

            ' Restores the caller's prompt after the end_cmd runs.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If

            ' Interface-range slots 1 to 12 are cleared unless the new mode is interface-range.
            If prompt <> "(config-if-range)#" Then
                Dim i As Integer
                For i = 1 To 12
                    ifacetype_range(i) = "nill"
                Next
            End If

        End If
        ' If no end_cmd row matched, only this close runs and the caller's incomplete state is
        ' kept.
        reader.Close()
    End Sub
    '********************************** END CHECKING COMMANDS FOR THE 6TH LEVEL*************************
#End Region

End Module
