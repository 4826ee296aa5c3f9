' Walks a typed command word by word through a chain of command tables, levels three to six, and
' decides whether it is complete, unfinished or carries values to apply. Each level's rows point
' to their parent row through ref, and the root row in tblsublabcmds carries dev_used_ind in its
' ref. The checkthecondwhen_iiszero routines scan candidate rows and match the typed word with
' syntaxtblecheck. They then do one of four things: pass an end_cmd query to
' condtocheck_endcommand, finish the command with its stored response, call a
' checkfor_incompcommand helper, or descend to the next level's check. The helpers copy one row's
' variable columns into the shared rvbles array, send it to add_int_details or ConfigureDevice,
' and restore prompt. tblind must hold the matched index for every level above before a deeper
' end_cmd query is built, and CommandFound, incompcmd, cmdstatus and response report the outcome.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Uses only the first row of strsql, so the query must return a row, because column 3 is read
    ''' without checking what Read returned. Column 3 is the number of variable values the command
    ''' takes.
    ''' </summary>
    Private Sub checkfor_incompcommand_insixthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim variablessixlevel As Integer = 0
        Dim rvblestringsixlevel As String = ""
        Dim varindex5 As Integer = 0
        Dim cmdc As OleDbCommand
        Dim cmdd As OleDbDataReader
        Dim sixthvbleint As Integer = 0
        Dim extraCount As Integer = 0

        cmdc = New OleDbCommand(strsql, Connection)

        cmdd = cmdc.ExecuteReader()

        cmdd.Read()


        sixthvbleint = cmdd(3)

        ' ReDim to count minus one gives exactly count slots; without Preserve, the previous
        ' rvbles contents are dropped, and a count of 0 yields an empty array so the loop below
        ' never runs.
        ReDim rvbles(sixthvbleint - 1)
        variablessixlevel = 4
        varindex5 = 0


        ' Slots take columns 4, 5 and 6 in order, then column 11, so at most four slots are
        ' filled: a count of 2 gives columns 4 and 5, while a count of 5 gives 4, 5, 6 and 11 and
        ' leaves the fifth slot at its default.
        For loopIndex As Integer = 0 To sixthvbleint - 1 Step 1
            ' After column 6 is used the next slot takes column 11 and the loop ends, however many
            ' iterations remain.
            If variablessixlevel > 6 Then
                rvbles(varindex5) = cmdd(11)
                Exit For
            End If

            rvbles(varindex5) = cmdd(variablessixlevel)
            varindex5 = varindex5 + 1
            variablessixlevel = variablessixlevel + 1

        Next

        ' The command text passed on is the first five typed words joined by single spaces, so
        ' CommandWords needs at least five elements.
        rvblestringsixlevel = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)

        ' Interface and subinterface modes store the values as interface details unless
        ' dev_used_ind is 2; every other prompt, and device 2, goes to ConfigureDevice.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, rvblestringsixlevel)
        Else
            ConfigureDevice(rvbles, rvblestringsixlevel)
        End If
        ' prompt goes back to the mode the caller captured before processing the command.
        prompt = prompttemp
        cmdd.Close()

    End Sub
    ''' <summary>
    ''' Looks for the end_cmd row beneath the fifth-level row tblind(4); if one exists, the command
    ''' ends at that level, and any values it carries are applied under the first six typed words.
    ''' </summary>
    Private Sub checkfor_endcmd_insixthlevel(ByVal prompttemp As String)
        Dim configstrsql As String
        Dim cmdnew As OleDbCommand
        Dim newreader As OleDbDataReader
        Dim end_cmd As String = "end_cmd"

        Dim variablesnowsix As Integer
        Dim varindexsix As Integer
        Dim sixthvbleint As Integer
        Dim rvblestringsix As String

        ' Each nested subquery limits ref to the tbl_index picked at the level above, so tblind(0)
        ' to tblind(4) must already be set; the indexes are concatenated directly into the SQL
        ' text.
        configstrsql = "SELECT * From tblsublabcmds5 " & _
                        "WHERE tblsublabcmds5.command like '" & end_cmd & "' and ref in (SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))))"

        cmdnew = New OleDbCommand(configstrsql, Connection)
        newreader = cmdnew.ExecuteReader

        ' With no end_cmd row nothing here changes, and incompcmd keeps whatever value the caller
        ' left.
        If newreader.HasRows Then
            newreader.Read()
            incompcmd = False
            ' Column 2 marks that the row carries variables; when it is false only the prompt
            ' restore and the interface resets below run.
            If newreader(2) = True Then
                sixthvbleint = newreader(3)
                ReDim rvbles(sixthvbleint - 1)
                variablesnowsix = 4
                varindexsix = 0
                For sixcnt As Integer = 0 To sixthvbleint - 1 Step 1
                    If variablesnowsix > 6 Then
                        rvbles(varindexsix) = newreader(11)
                        Exit For
                    End If

                    rvbles(varindexsix) = newreader(variablesnowsix)
                    varindexsix = varindexsix + 1
                    variablesnowsix = variablesnowsix + 1
                Next
                ' Unlike the sixth-level helper, this text joins six command words, so
                ' CommandWords needs at least six elements.
                rvblestringsix = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4) & " " & CommandWords(5)

                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, rvblestringsix)
                Else
                    ConfigureDevice(rvbles, rvblestringsix)

                End If

            End If
            prompt = prompttemp
            ' Leaving interface, line or subinterface mode clears the single interface type to
            ' nill; leaving range mode clears all twelve ifacetype_range slots, indexes 1 to 12.
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                For x As Integer = 1 To 12
                    ifacetype_range(x) = "nill"
                Next
            End If
        End If
        newreader.Close()
    End Sub

    ''' <summary>
    ''' Tests candidate rows against the fourth typed word, cmdtypedsplit(3), so at least four words
    ''' must be present. In a row, column 0 is its index, column 1 its command text, column 2 marks
    ''' variables, column 7 marks deeper levels and column 8 holds the response.
    ''' UBound(cmdtypedsplit) = 3 means exactly four words.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfourthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim end_cmd As String = "end_cmd"
        Dim cmdb As OleDbCommand
        Dim cmdreadb As OleDbDataReader
        Dim pl_index As String = ""
        Dim iteratevbleafterconftblch As Integer = 0
        cmdb = New OleDbCommand(strsql, Connection)
        cmdreadb = cmdb.ExecuteReader
        ' Rows are tried in reader order; the first branch ending in Exit While decides the
        ' outcome, otherwise the next row is tested.
        While cmdreadb.Read
            cmd = cmdreadb(1)
            CommandValue = cmdtypedsplit(3)

            If syntaxtblecheck(cmd, CommandValue) Then
                cmdstatus = True
                ' Four words typed under a row with deeper levels: the command is complete only if
                ' the level below has an end_cmd row, so the index goes into tblind(3) and
                ' condtocheck_endcommand receives that query and the four words.
                If cmdreadb(7) = True And UBound(cmdtypedsplit) <= 3 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(3) = cmdreadb(0)
                    pl_index = "SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like '" & end_cmd & "' and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  )))) "
                    Dim temp As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3)
                    condtocheck_endcommand(pl_index, prompttemp, temp)
                    Exit While
                ElseIf cmdreadb(7) = False And UBound(cmdtypedsplit) >= 4 Then
                    Exit While
                ElseIf cmdreadb(7) = False And UBound(cmdtypedsplit) = 3 And cmdreadb(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(cmdreadb(8)), "", cmdreadb(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For x As Integer = 1 To 12
                            ifacetype_range(x) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf cmdreadb(7) = True And UBound(cmdtypedsplit) > 3 Then
                    CommandFound = True
                End If
                ' Reached only for leaf rows, because a row with column 7 true and four words has
                ' already exited above.
                If cmdreadb(2) = True And UBound(cmdtypedsplit) = 3 Then
                    incompcmd = False
                    CommandFound = True

                    ' The helper looks up the row matched here by its index and takes the
                    ' variables from it.
                    checkfor_incompcommand_infourthlevel("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & cmdreadb(0) & "'", prompttemp)
                    Exit While
                End If

                ' Only rows with deeper levels and five or more words get here; storing tblind(3)
                ' first lets the fifth level chain its end_cmd query. The loop is not left
                ' afterwards, so later rows are still tried.
                If cmdreadb(7) = True Then
                    tblind(3) = cmdreadb(0)
                    checkthecommand_infifthlevel(cmdtypedsplit(4), prompttemp)

                End If

            End If
        End While
        cmdreadb.Close()
    End Sub

    ''' <summary>
    ''' Same decision sequence as the fourth level, one word deeper: it matches cmdtypedsplit(4),
    ''' uses tblind(4), builds its end_cmd query against tblsublabcmds5 and descends with
    ''' cmdtypedsplit(5).
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forfifthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim end_cmd As String = "end_cmd"
        Dim cmdb As OleDbCommand
        Dim cmdreadb As OleDbDataReader
        Dim pl_index As String = ""
        Dim iteratevbleafterconftblch As Integer = 0
        cmdb = New OleDbCommand(strsql, Connection)
        cmdreadb = cmdb.ExecuteReader
        While cmdreadb.Read
            cmd = cmdreadb(1)
            CommandValue = cmdtypedsplit(4)

            If syntaxtblecheck(cmd, CommandValue) Then
                cmdstatus = True
                ' Five words typed, UBound 4, under a row with deeper levels: completion depends
                ' on an end_cmd row beneath, checked with the five words as the command text.
                If cmdreadb(7) = True And UBound(cmdtypedsplit) <= 4 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(4) = cmdreadb(0)
                    ' The chain now runs five deep, from tblind(0) through the tblind(4) just
                    ' stored.
                    pl_index = "SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like '" & end_cmd & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "'  and ref in (SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))))) "
                    Dim temp As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)
                    condtocheck_endcommand(pl_index, prompttemp, temp)
                    Exit While
                ElseIf cmdreadb(7) = False And UBound(cmdtypedsplit) >= 5 Then

                    Exit While
                ElseIf cmdreadb(7) = False And UBound(cmdtypedsplit) = 4 And cmdreadb(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(cmdreadb(8)), "", cmdreadb(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For x As Integer = 1 To 12
                            ifacetype_range(x) = "nill"
                        Next
                    End If
                    Exit While
                ElseIf cmdreadb(7) = True And UBound(cmdtypedsplit) > 4 Then
                    CommandFound = True
                End If
                ' Reached only for leaf rows with five words, as the deeper-level case with five
                ' words left earlier.
                If cmdreadb(2) = True And UBound(cmdtypedsplit) = 4 Then
                    incompcmd = False
                    CommandFound = True
                    ' As at the fourth level, the helper reads the matched row, looked up by
                    ' its index.
                    checkfor_incompcommand_infifthlevel("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & cmdreadb(0) & "'", prompttemp)
                    Exit While
                End If
                ' Needs at least six words, since every case of column 7 true with UBound 4 or
                ' less has exited.
                If cmdreadb(7) = True Then
                    tblind(4) = cmdreadb(0)
                    checkthecommand_insixthlevel(cmdtypedsplit(5), prompttemp)
                End If
            End If
        End While
        cmdreadb.Close()
    End Sub

    ''' <summary>
    ''' Same extraction as the sixth-level helper: column 3 gives the count, values come from
    ''' columns 4, 5, 6 and then 11, and the first five command words form the command text.
    ''' </summary>
    Private Sub checkfor_incompcommand_infifthlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim variablesfivelevel As Integer = 0
        Dim rvblestringfivelevel As String = ""
        Dim varindex5 As Integer = 0
        Dim cmdc As OleDbCommand
        Dim cmdd As OleDbDataReader
        Dim fifthvbleint As Integer = 0
        Dim extraCount As Integer = 0

        cmdc = New OleDbCommand(strsql, Connection)

        cmdd = cmdc.ExecuteReader()

        cmdd.Read()


        fifthvbleint = cmdd(3)

        ' For a count of 3 the slots hold columns 4, 5 and 6 and the loop ends normally without
        ' reading column 11.
        ReDim rvbles(fifthvbleint - 1)
        variablesfivelevel = 4
        varindex5 = 0

        For loopIndex As Integer = 0 To fifthvbleint - 1 Step 1
            If variablesfivelevel > 6 Then
                rvbles(varindex5) = cmdd(11)
                Exit For
            End If

            rvbles(varindex5) = cmdd(variablesfivelevel)
            varindex5 = varindex5 + 1
            variablesfivelevel = variablesfivelevel + 1

        Next

        rvblestringfivelevel = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3) & " " & CommandWords(4)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, rvblestringfivelevel)
        Else
            ConfigureDevice(rvbles, rvblestringfivelevel)
        End If
        prompt = prompttemp
        cmdd.Close()

    End Sub

    ''' <summary>
    ''' Reads the row picked by index and fills rvbles the same way, reading only the first row,
    ''' which must exist.
    ''' </summary>
    Private Sub checkfor_incompcommand_infourthlevel(ByVal strsql As String, ByVal prompttemp As String)

        Dim variablesfourthlevel As Integer = 0
        Dim rvblestringfourthlevel As String = ""
        Dim varindex4 As Integer = 0
        Dim cmdc As OleDbCommand
        Dim cmdd As OleDbDataReader
        Dim fourthvbleint As Integer = 0
        Dim extraCount As Integer = 0


        cmdc = New OleDbCommand(strsql, Connection)
        cmdd = cmdc.ExecuteReader
        cmdd.Read()


        fourthvbleint = cmdd(3)
        ReDim rvbles(fourthvbleint - 1)
        variablesfourthlevel = 4
        varindex4 = 0
        For loopIndex As Integer = 0 To fourthvbleint - 1 Step 1
            If variablesfourthlevel > 6 Then
                rvbles(varindex4) = cmdd(11)
                Exit For
            End If
            rvbles(varindex4) = cmdd(variablesfourthlevel)
            varindex4 = varindex4 + 1
            variablesfourthlevel = variablesfourthlevel + 1
        Next
        ' The command text is the first four words, matching the four words typed when this helper
        ' is called.
        rvblestringfourthlevel = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2) & " " & CommandWords(3)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, rvblestringfourthlevel)
        Else
            ConfigureDevice(rvbles, rvblestringfourthlevel)

        End If
        prompt = prompttemp
        cmdd.Close()

    End Sub
    ''' <summary>
    ''' Tests candidate rows against the third typed word, with the same column meanings as the
    ''' deeper levels, plus special cases for ipv6, ping ipv6 and banner, motd, login and exec
    ''' commands.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forthirdlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim end_cmd As String = "end_cmd"
        Dim cmdb As OleDbCommand
        Dim cmdreadb As OleDbDataReader
        Dim pl_index As String = ""
        Dim iteratevbleafterconftblch As Integer = 0
        cmdb = New OleDbCommand(strsql, Connection)
        cmdreadb = cmdb.ExecuteReader
        While cmdreadb.Read
            cmd = cmdreadb(1)
            CommandValue = cmdtypedsplit(2)
            ' For ipv6 address, add or addr, and for ping ipv6, when a fourth word exists the
            ' third and fourth words are joined with a space and checked as one value.
            If cmdtypedsplit(0) = "ipv6" And (cmdtypedsplit(1) = "address" Or cmdtypedsplit(1) = "add" Or cmdtypedsplit(1) = "addr") And UBound(cmdtypedsplit) > 2 Then
                CommandValue = cmdtypedsplit(2) & " " & cmdtypedsplit(3)
            ElseIf cmdtypedsplit(0) = "ping" And cmdtypedsplit(1) = "ipv6" And UBound(cmdtypedsplit) > 2 Then
                CommandValue = cmdtypedsplit(2) & " " & cmdtypedsplit(3)
            End If
            If syntaxtblecheck(cmd, CommandValue) Then
                cmdstatus = True

                ' The banner test is true only when the first word is not banner and the second is
                ' not motd, so either word alone bypasses this branch and the next one.
                If cmdreadb(7) = True And UBound(cmdtypedsplit) <= 2 And (CommandWords(0) <> "banner" And CommandWords(1) <> "motd") Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(2) = cmdreadb(0)
                    ' The end_cmd query chains three deep, through tblind(2) down to the root tied
                    ' to dev_used_ind.
                    pl_index = "SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like '" & end_cmd & "' and ref in (SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))) "
                    Dim temp As String = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2)
                    condtocheck_endcommand(pl_index, prompttemp, temp)

                    Exit While
                ElseIf cmdreadb(7) = False And UBound(cmdtypedsplit) >= 3 And (CommandWords(0) <> "banner" And CommandWords(1) <> "motd") Then

                    ' An ipv6 command whose fourth word is EUI-64, in any letter case, is still
                    ' marked found before the scan ends.
                    If cmdtypedsplit(0) = "ipv6" And UCase(cmdtypedsplit(3)) = "EUI-64" Then
                        CommandFound = True
                    End If 'Adding for ipv6 address 22222/2 eui-64 section of the simulator
                    Exit While
                ElseIf cmdreadb(7) = False And UBound(cmdtypedsplit) = 2 And cmdreadb(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(cmdreadb(8)), "", cmdreadb(8))
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    If prompt <> "(config-if-range)#" Then
                        For x As Integer = 1 To 12
                            ifacetype_range(x) = "nill"
                        Next
                    End If

                    Exit While
                ElseIf cmdreadb(7) = True And UBound(cmdtypedsplit) > 2 Then
                    CommandFound = True


                End If
                ' And binds tighter than Or, so this holds for three words on a row with
                ' variables, for banner motd, or for any second word of login or exec, even with
                ' column 2 false, as long as no earlier branch exited.
                If (cmdreadb(2) = True And UBound(cmdtypedsplit) = 2) Or (CommandWords(0) = "banner" And CommandWords(1) = "motd" Or CommandWords(1) = "login" Or CommandWords(1) = "exec") Then
                    incompcmd = False
                    CommandFound = True
                    checkfor_incompcommand_inthirdlevel("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index like '" & cmdreadb(0) & "'", prompttemp)
                    Exit While
                End If
                ' Descends only with four or more words, after storing tblind(2) so the fourth
                ' level can chain through it; later rows are still tried afterwards.
                If cmdreadb(7) = True Then
                    tblind(2) = cmdreadb(0)
                    checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)

                End If

            End If
        End While
        cmdreadb.Close()
    End Sub

    ''' <summary>
    ''' Same extraction as the other helpers: column 3 gives the count, and values come from columns
    ''' 4, 5, 6 and then 11.
    ''' </summary>
    Private Sub checkfor_incompcommand_inthirdlevel(ByVal strsql As String, ByVal prompttemp As String)
        Dim variablesthirdlevel As Integer = 0
        Dim rvblestringthirdlevel As String = ""
        Dim varindex3 As Integer = 0
        Dim cmdc As OleDbCommand
        Dim cmdd As OleDbDataReader
        Dim thirdvbleint As Integer = 0
        Dim extraCount As Integer = 0

        cmdc = New OleDbCommand(strsql, Connection)
        cmdd = cmdc.ExecuteReader

        cmdd.Read()

        thirdvbleint = cmdd(3)
        ReDim rvbles(thirdvbleint - 1)
        variablesthirdlevel = 4
        varindex3 = 0

        For loopIndex As Integer = 0 To thirdvbleint - 1 Step 1
            If variablesthirdlevel > 6 Then
                rvbles(varindex3) = cmdd(11)
                Exit For
            End If
            rvbles(varindex3) = cmdd(variablesthirdlevel)
            varindex3 = varindex3 + 1
            variablesthirdlevel = variablesthirdlevel + 1

        Next
        ' Unlike the deeper helpers, the command text is only the first two command words, even
        ' when three were typed.
        rvblestringthirdlevel = CommandWords(0) & " " & CommandWords(1)

        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, rvblestringthirdlevel)
        Else
            ConfigureDevice(rvbles, rvblestringthirdlevel)
        End If
        prompt = prompttemp
        cmdd.Close()
    End Sub

End Module
