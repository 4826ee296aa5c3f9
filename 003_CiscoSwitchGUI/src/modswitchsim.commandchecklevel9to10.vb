' Walks a typed command through the ninth and tenth word positions of the command hierarchy in
' tblsublabcmds8 and tblsublabcmds9, and handles eighth-position rows passed in by a caller. Each
' query keeps only children of the row chosen one level up by nesting IN subqueries over the
' indexes held in tblind, down to a top row whose ref is dev_used_ind. So tblind must be filled
' for every earlier level before a deeper check runs. A unique prefix match is written into
' CommandWords, and then the code either descends, looks for an end_cmd child, or copies the row's
' values into rvbles for Add_Int_Details or configuredevice. Results go back through the shared
' flags CommandFound, incompcmd, cmdstatus and AmbiguousCommand, and prompt is restored from
' prompttemp once a command completes.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Processes each row of strsql for the eighth word position, which is index 7 of
    ''' cmdtypedsplit. Only rows that syntaxtblecheck accepts can set flags, apply values or
    ''' descend.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_foreighthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim sqlcmd As New OleDbCommand(strsql, Connection)
        Dim reader As OleDbDataReader = sqlcmd.ExecuteReader()
        Dim endcmd As String = "end_cmd"
        Dim query As String = ""

        Dim ind As Integer = 0

        'Read the current command into an array. If the command is not in the 
        'command table of the syntaxtable, then this is an error for invalid 
        'command. Else, 
        '1. set the command found to true in the command table. For are found but 
        'that does not mean the command is syntactically correct.
        'The command is syntactically correct if the syntax attribute for the 
        'command is set to true.
        'Therefore, check if the syntax attribute is set to true in the command 
        'table. 
        '2. Same procedure applies to the sub-commands and values. Goto the sub-command
        'table for the sub-commands and the values table for the values.

        'Read the command, sub-command and value into an array. 
        'Note that here we are reading all the commands and checking if there are any
        'entries for the given command. If there are entries, then, there is a possibility
        'of command completion. Else, it is an invalid command.
        While reader.Read()
            ' Column 1 holds the row's command text and the typed word at index 7 is its candidate
            ' value, and both are passed to syntaxtblecheck.
            cmd = reader(1)
            CommandValue = cmdtypedsplit(7)

            If syntaxtblecheck(cmd, CommandValue) = True Then
                cmdstatus = True


                ' Column 7 True means the row has entries below it. When the typed word is also
                ' the last one, the row index is recorded and the end_cmd lookup decides the
                ' outcome, with incompcmd left True here.
                If reader(7) = True And UBound(cmdtypedsplit) <= 7 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(7) = reader(0)
                    ' The IN chain requires the end_cmd row in tblsublabcmds8 to be a child of
                    ' tblind(7), which must descend in turn through tblind(6) to tblind(0). LIKE
                    ' against index text with no wildcard matches only that index.
                    query = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & endcmd & "' and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

                    'This ensures that the endcmd is at the correct level in the hierarchy

                    Dim strdisplay As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7)
                    condtocheck_endcommand(query, prompttemp, strdisplay)
                    Exit While

                ElseIf reader(7) = False And UBound(cmdtypedsplit) >= 8 Then
                    ' More words were typed but this row has nothing below it, so the loop stops
                    ' without setting CommandFound or descending.
                    Exit While

                ElseIf reader(7) = False And UBound(cmdtypedsplit) = 7 And reader(2) = False Then
                    ' The last word was typed, the row has no children and column 2 is False, so
                    ' no values are collected. The command counts as complete and the row's column
                    ' 8 text becomes the response, or empty when it is null.
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(reader(8)) = True, "", reader(8))
                    ' This runs after prompt is restored, so ifacetype is kept only when the
                    ' restored prompt is the interface, line or sub-interface mode, and is set to
                    ' "nill" otherwise.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' Entries 1 to 12 of ifacetype_range are likewise set to "nill" unless the
                    ' restored prompt is the interface-range mode.
                    If prompt <> "(config-if-range)#" Then
                        For i = 1 To 12
                            ifacetype_range(i) = "nill"
                        Next
                    End If
                    Exit While

                ElseIf reader(7) = True And UBound(cmdtypedsplit) > 7 Then
                    ' The row has children and more words follow, so only CommandFound is set here
                    ' and the descent happens in the last If below.
                    CommandFound = True

                End If

                ' This is reached only for rows with no children, because a row with children and
                ' a last word has already left the loop. The row index is saved so that the value
                ' reader can find this row again.
                If reader(2) = True And UBound(cmdtypedsplit) = 7 Then
                    incompcmd = False
                    CommandFound = True
                    tblind(7) = reader(0)
                    checkfor_incompcommand_ineigththlevel(strsql, prompttemp)
                    Exit While

                End If

                ' Only rows with children and more typed words get here. tblind(7) is stored first
                ' because every ninth-level query reads it. The loop does not exit afterwards, so
                ' later rows are also tested.
                If reader(7) = True Then
                    tblind(7) = reader(0)
                    checkthecommand_inninethlevel(cmdtypedsplit(8), prompttemp)
                End If
            End If
        End While

        reader.Close()
    End Sub


    ''' <summary>
    ''' Collects the values of the eighth-position row and applies the command. It runs the caller's
    ''' query again on a new reader and skips rows until column 0 equals tblind(7).
    ''' </summary>
    Private Sub checkfor_incompcommand_ineigththlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim count As Integer = 0
        Dim strdisplay As String = ""
        Dim ind As Integer = 0
        Dim sqlcmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim scmdnumber As Integer = 0
        Dim scmdtype As Integer = 0

        sqlcmd = New OleDbCommand(strsql, Connection)
        reader = sqlcmd.ExecuteReader()
        ' strsql is run again from the start and the row whose index is in tblind(7) is used, so
        ' that row must be among those returned. Otherwise, reading column 3 fails.
        Do
            reader.Read()
        Loop Until reader(0) = tblind(7)
        'get the number of values expected at this level

        scmdnumber = reader(3)
        ' rvbles gets one slot per value counted in column 3. Values come from columns 4, 5 and 6
        ' in turn, and a fourth value comes from column 11 and ends the loop. For example, a count
        ' of 2 takes columns 4 and 5. A count of 5 takes columns 4, 5, 6 and 11 and leaves the
        ' last slot empty.
        ReDim rvbles(scmdnumber - 1)
        count = 4
        ind = 0

        'get the values and store them in the variable "rvbles"

        For I = 0 To scmdnumber - 1
            If count > 6 Then
                rvbles(ind) = reader(11)
                Exit For
            End If

            rvbles(ind) = reader(count)
            ind += 1
            count += 1

        Next
        ' The eight stored command words are joined with single spaces to form the text passed
        ' along with the values.
        strdisplay = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7)

        ' This test reads prompt before it is restored below, so the mode in force when the
        ' command was typed decides. Interface and sub-interface modes send values to
        ' Add_Int_Details unless dev_used_ind is 2, and every other case goes to configuredevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            Add_Int_Details(rvbles, strdisplay)
        Else
            configuredevice(rvbles, strdisplay)
        End If
        prompt = prompttemp
        reader.Close()

    End Sub
    ''' <summary>
    ''' Matches the ninth typed word, at index 8, against children of tblind(7) in tblsublabcmds8.
    ''' The trailing % makes the word a prefix pattern for the parameterised LIKE, so "sh" becomes
    ''' "sh%" and matches every entry starting with those letters. The matches are only counted at
    ''' first, and the query runs again to read a single match.
    ''' </summary>
    Private Sub checkthecommand_inninethlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim sqlcmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim count As Integer = 0
        Dim strdisplay As String
        Dim scmdnumber As String
        Dim strqueryinn As String
        Dim query As String
        Dim rangechar As String = "<%"
        Dim typedcmd As String = cmdtyped
        Dim count1, scmdtype As Integer
        cmdtyped = cmdtyped & "%"
        CommandFound = False
        query = ""

        strqueryinn = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "
        sqlcmd = New OleDbCommand(strqueryinn, Connection)
        sqlcmd.Parameters.AddWithValue("@command", cmdtyped)
        reader = sqlcmd.ExecuteReader()
        While reader.Read()
            count = count + 1
        End While
        reader.Close()

        ' No child starts with the typed word. Children whose command text begins with "<" are
        ' fetched instead and passed, with CommandFound False, to
        ' checkthecondwhen_iiszero_forninethlevel.
        If count = 0 Then
            CommandFound = False
            'For finding if the command complets with range option %
            query = "SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like '" & rangechar & "' and ref in(SELECT tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in( SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) "

            checkthecondwhen_iiszero_forninethlevel(query, prompttemp)

        ElseIf count >= 2 Then
            ' Two or more entries share the typed prefix, so the word is flagged ambiguous and no
            ' deeper level is checked. The counting reader is already closed at this point.
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub

        ElseIf count = 1 Then

            'If a command has  only one sub-command, then, there is 
            'command completion. Also, it can check if the rest of the command
            'is correct. This is done by pulling the next level sub-command 
            'and checking if it matches with what is given by the user.

            sqlcmd = New OleDbCommand(strqueryinn, Connection)
            sqlcmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = sqlcmd.ExecuteReader()
            reader.Read()

            ' The matched row's full command text replaces the typed prefix in CommandWords(8).
            ' Its index in tblind(8) becomes the parent filter for every tenth-level query.
            CommandWords(8) = reader(1)
            tblind(8) = reader(0)

            'Check if sub-command in the command is sub-command (Ensured by condition reader(7) = true) and
            'there are longer commands (ensured by the condition ubound(cmdtypedsplit)> lvl_index)

            If reader(7) = True And UBound(cmdtypedsplit) > 8 Then
                ' CommandFound is cleared again so that the tenth-level check alone sets it.
                CommandFound = False
                checkthecommand_intenthlevel(cmdtypedsplit(9), prompttemp)

            ElseIf reader(7) = False And UBound(cmdtypedsplit) = 8 Then
                ' The ninth word is the last one and the row has no children. Column 8 supplies
                ' the response, and when column 2 is True the values are read from columns 4 to 6
                ' and 11 as at the eighth level.
                response = IIf(IsDBNull(reader(8)) = True, "", reader(8))

                If reader(2) = True Then

                    scmdnumber = reader(3)
                    ReDim rvbles(scmdnumber - 1)
                    count1 = 4
                    scmdtype = 0

                    For I = 0 To scmdnumber - 1

                        If count1 > 6 Then
                            rvbles(scmdtype) = reader(11)
                            Exit For
                        End If

                        rvbles(scmdtype) = reader(count1)
                        scmdtype += 1
                        count1 += 1
                    Next

                    strdisplay = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)

                    ' The routing uses prompt before the restore a few lines below, as at the
                    ' eighth level.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        Add_Int_Details(rvbles, strdisplay)
                    Else
                        configuredevice(rvbles, strdisplay)
                    End If

                End If
                ' These flags and the prompt restore apply whether or not any values were
                ' collected.
                CommandFound = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp

                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If

            ElseIf reader(7) = True And UBound(cmdtypedsplit) <= 8 Then
                ' The last word matches a row that has children. The command stays incomplete
                ' unless checkfor_endcmd_intenthlevel finds an end_cmd child and clears incompcmd.
                CommandFound = True
                cmdstatus = True
                incompcmd = True
                tblind(8) = reader(0)
                checkfor_endcmd_intenthlevel(prompttemp)
            End If

        End If
        ' If the single match has no children but more words were typed, no branch above ran and
        ' CommandFound is still False from the start of the method.
        reader.Close()
    End Sub
    ''' <summary>
    ''' Looks in tblsublabcmds9 for an end_cmd child of tblind(8). When none exists nothing changes
    ''' here, so incompcmd stays True as the caller left it. When one exists, the command is
    ''' accepted, its values are applied if column 2 is True, and prompt is restored.
    ''' </summary>
    Private Sub checkfor_endcmd_intenthlevel(ByVal prompttemp As String)
        Dim scmdnumber As Integer
        Dim strdisplay As String
        Dim sqlcmd As OleDbCommand
        Dim reader As OleDbDataReader


        Dim end_command As String = "end_cmd"
        'Put the condition to check if no more than left of what 
        'has been typed '*' is typed
        Dim strqueryinn As String = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & end_command & "' and ref in (SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in (SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in (SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in (SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))))))) "
        sqlcmd = New OleDbCommand(strqueryinn, Connection)
        reader = sqlcmd.ExecuteReader()
        If reader.HasRows Then
            ' Only the first end_cmd row is read, even if the query returns more than one.
            reader.Read()
            incompcmd = False
            'Check if end_command is an array
            If reader.Item(2) = True Then

                scmdnumber = reader(3)
                ' The value layout is the same as at the other levels: columns 4, 5 and 6, then
                ' column 11 for a fourth value, which ends the loop.
                ReDim rvbles(scmdnumber - 1)
                Dim count As Integer = 4
                Dim scmdtype As Integer = 0

                For I = 0 To scmdnumber - 1
                    If count > 6 Then
                        rvbles(scmdtype) = reader(11)
                        Exit For
                    End If

                    rvbles(scmdtype) = reader(count)
                    scmdtype = scmdtype + 1
                    count = count + 1
                Next

                strdisplay = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    Add_Int_Details(rvbles, strdisplay)
                Else
                    configuredevice(rvbles, strdisplay)
                End If
            End If
            ' prompt is restored only after the interface-mode test above, and the ifacetype
            ' resets below compare against the restored value.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For I = 1 To 12
                    ifacetype_range(I) = "nill"
                Next
            End If
        End If
        reader.Close()
    End Sub
    'This procedure checks if the command is a command
    'in the commands table.

    Private Sub checkthecommand_intenthlevel(ByVal cmdtyped As String, ByVal prompttemp As String)
        Dim scmdnumber As Integer
        Dim sqlcmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim count As Integer = 0
        Dim count1, scmdtype As Integer
        Dim strdisplay As String
        Dim query1 As String
        Dim query As String
        Dim rangechar As String = "<%"
        Dim typedcmd As String = cmdtyped
        cmdtyped = cmdtyped & "%"

        CommandFound = False
        query = ""


        'check if the input command is in the commands table and is a sub-command (ensured by status = true)

        query1 = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "

        sqlcmd = New OleDbCommand(query1, Connection)
        sqlcmd.Parameters.AddWithValue("@command", cmdtyped)
        reader = sqlcmd.ExecuteReader()
        While reader.Read()
            count = count + 1
        End While
        reader.Close()
        If count = 0 Then
            ' No prefix match, so children beginning with "<" are passed to
            ' checkthecondwhen_iiszero_fortenthlevel with CommandFound False.
            CommandFound = False
            query = "SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & rangechar & "' and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) "
            checkthecondwhen_iiszero_fortenthlevel(query, prompttemp)
        ElseIf count >= 2 Then
            ' The ambiguity rule is the same as at the ninth level: any prefix shared by two or
            ' more entries stops the check.
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub

        ElseIf count = 1 Then
            sqlcmd = New OleDbCommand(query1, Connection)
            sqlcmd.Parameters.AddWithValue("@command", cmdtyped)
            reader = sqlcmd.ExecuteReader()
            reader.Read()

            ' Only a final word is handled. If more words follow it, no flag is set and
            ' CommandFound stays False.
            If UBound(cmdtypedsplit) = 9 Then
                CommandWords(9) = reader(1)
                response = IIf(IsDBNull(reader(8)) = True, "", reader(8))

                If reader(2) = True Then


                    ' With a count of 3 the loop takes columns 4, 5 and 6 and never reaches column
                    ' 11, while a count of 4 or more takes column 11 as the fourth value.
                    scmdnumber = reader(3)
                    ReDim rvbles(scmdnumber - 1)
                    count1 = 4
                    scmdtype = 0

                    For I = 0 To scmdnumber - 1
                        If count1 > 6 Then
                            rvbles(scmdtype) = reader(11)
                            Exit For
                        End If

                        rvbles(scmdtype) = reader(count1)
                        scmdtype += 1
                        count1 += 1
                    Next

                    strdisplay = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5) & " " & CommandWords(6) & " " & CommandWords(7) & " " & CommandWords(8) & " " & CommandWords(9)

                    ' The routing reads the unrestored prompt, so the mode in which the command
                    ' was typed decides which routine receives the values.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        Add_Int_Details(rvbles, strdisplay)
                    Else
                        configuredevice(rvbles, strdisplay)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True
                prompt = prompttemp
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                If prompt <> "(config-if-range)#" Then
                    For i = 1 To 12
                        ifacetype_range(i) = "nill"
                    Next
                End If
            End If
        End If
        ' On the unique-match path this closes the second reader. On the no-match path it repeats
        ' the close already done after counting.
        reader.Close()
    End Sub

End Module
