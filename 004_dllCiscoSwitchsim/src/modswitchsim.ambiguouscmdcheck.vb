Imports System.Data.OleDb

Partial Module modswitchsim


    Public cmds() As String

    ''' <summary>
    ''' Processes the list of available commands at each level of command typed by the user.
    ''' Checks whether the actual command to be executed is present at different levels of
    ''' command typed by the user. If present displays the possible availble comands at next
    ''' available levels.
    ''' It also checks whether any command is ambigous (matches with more than one command
    ''' in the next level of command tree)
    ''' </summary>
    Public Sub proctolist_availablecmds1(ByVal cmdtyped As String)

        Dim i As Integer
        Dim oread As OleDbDataReader
        Dim varcmd As String

        ' CommandWords and tblind are cleared on every call so that values from the previous
        ' command never steer this lookup.
        For i = 0 To UBound(CommandWords)
            CommandWords(i) = ""
        Next

        ' tblind has one slot per level table, tblsublabcmds through tblsublabcmds9. Each slot
        ' holds the tbl_index of the row chosen at that level, and the next level's query filters
        ' on it.
        For i = 0 To 9
            tblind(i) = 0
        Next

        ' Splitting on single spaces makes each typed word one level of the tree. A trailing space
        ' yields an empty last word: "ip " gives {"ip", ""}, so cmdlevel is 0 and the next level
        ' is listed in full.
        cmds = Split(cmdtyped, " ")
        cmds = Split(cmdtyped, " ")
        Dim l As Integer = UBound(cmds)
        cmdlevel = UBound(cmds) - 1
        ' The first word is matched as a prefix, so the count below is the number of first-level
        ' commands starting with it for this prompt and device.
        varcmd = cmds(0) + "%"
        Dim cmd1 As New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", Connection)
        ' OLE DB binds ? placeholders by position, not by name, so the parameters must be added in
        ' the order the placeholders appear.
        cmd1.Parameters.AddWithValue("@command", varcmd)
        cmd1.Parameters.AddWithValue("@commandprompt", prompt)
        oread = cmd1.ExecuteReader()
        i = 0
        While oread.Read()
            i = i + 1
        End While
        oread.Close()
        ' With no match the routine returns without touching outputdisp, cmd_help or cont_help1.
        If i = 0 Then Exit Sub
        ' Among ambiguous prefixes only "ip", "dial" and "dialer" are resolved, by an exact-match
        ' lookup. Any other ambiguous first word ends here with no help list.
        If i >= 2 Then
            If cmds(0) = "ip" Or cmds(0) = "dial" Or cmds(0) = "dialer" Then
                Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", Connection)
                cmd9.Parameters.AddWithValue("@command", cmds(0))
                cmd9.Parameters.AddWithValue("@commandprompt", prompt)
                oread = cmd9.ExecuteReader()
                oread.Read()
                ' Column 0 is the row's tbl_index, which links it to its children. Column 3 is the
                ' word stored in CommandWords.
                tblind(0) = oread.Item(0)
                CommandWords(0) = oread.Item(3)
                oread.Close()
                ' On this exact-match path the second level is searched whenever a second word
                ' exists, without the column 13 check used in the single-match path.
                If cmdlevel >= 0 Then
                    check_ambigouscommandin_seclevel()
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

        ElseIf i = 1 Then
            Dim cmd2 As New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", Connection)
            cmd2.Parameters.AddWithValue("@command", varcmd)
            cmd2.Parameters.AddWithValue("@commandprompt", prompt)
            oread = cmd2.ExecuteReader()
            oread.Read()
            CommandWords(0) = oread.Item(3)
            tblind(0) = oread.Item(0)
            ' The second level is searched only when column 13 of the matched row is True and at
            ' least a second word was typed. The reader stays open during the nested lookup and is
            ' closed only afterwards.
            If oread.Item(13) = True And cmdlevel >= 0 Then
                check_ambigouscommandin_seclevel()
            End If
            oread.Close()
            Exit Sub
        Else
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Checks whether a command at the first level of command tree is ambigous,
    ''' i.e. matches with more than one command in the second level of command tree
    ''' </summary>
    Private Sub check_ambigouscommandin_seclevel()

        Dim a As String = cmds(1)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Only second-level rows whose ref is the first-level row tblind(0), under device
        ' dev_used_ind, are listed. Rows are returned in command order.
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        ' tblind(1) and not_any_base keep the values of the last row read. With several matches,
        ' the alphabetically last one decides whether and where to descend. With no rows,
        ' not_any_base stays False and the list holds only the header.
        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(1) = oread.Item(0)
            ' An "end_cmd" row marks that the command may end here, and it is listed as "carriage
            ' return".
            If item = "end_cmd" Then
                item = "carriage return"
            End If
            ' The help text starts after column 40: "vlan" (4 characters) is followed by 36
            ' spaces. Items must be 40 characters or fewer, because Space rejects a negative
            ' count.
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' Descending replaces this list. Only the deepest level reached publishes its list.
        If not_any_base = True And (cmdlevel >= 1) Then
            checkinlevel3()
            Exit Sub
        End If

        ' These three module fields carry the result. In these routines they are only ever set to
        ' True, and cmd_help receives the newest list.
        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub


    ''' <summary>
    ''' Checks whether a command at second level of command tree is ambigous,
    ''' i.e. matches with more than one command in third level of command tree
    ''' </summary>
    Private Sub checkinlevel3()
        Dim a As String = cmds(2)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Each nested subquery pins one ancestor level to the tbl_index stored in tblind. A
        ' third-level row is listed only when it hangs under the exact chain chosen at levels one
        ' and two on this device.
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like ? and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(2) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' cmdlevel >= 2 guarantees that cmds(3) exists for the next level.
        If not_any_base = True And (cmdlevel >= 2) Then
            checkinlevel4()
            Exit Sub
        End If

        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Checks whether a command at third level of command tree is ambigous,
    ''' i.e. matches with more than one command in fourth level of command tree
    ''' </summary>
    Private Sub checkinlevel4()

        Dim a As String = cmds(3)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Same chain as the level above, extended by one table. tblind(2) must already be set by
        ' checkinlevel3.
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(3) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' cmdlevel >= 3 guarantees that cmds(4) exists.
        If not_any_base = True And (cmdlevel >= 3) Then
            checkinlevel5()
            Exit Sub
        End If

        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Checks whether a command at fourth level of command tree is ambigous,
    ''' i.e. matches with more than one command in fifth level of command tree
    ''' </summary>
    Private Sub checkinlevel5()

        Dim a As String = cmds(4)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Requires tblind(0) through tblind(3) from the levels above.
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(4) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' cmdlevel >= 4 guarantees that cmds(5) exists.
        If not_any_base = True And (cmdlevel >= 4) Then
            checkinlevel6()
            Exit Sub
        End If

        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Checks whether a command at fifth level of command tree is ambigous,
    ''' i.e. matches with more than one command in sixth level of command tree
    ''' </summary>
    Private Sub checkinlevel6()

        Dim a As String = cmds(5)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Requires tblind(0) through tblind(4). Each added table adds one more closing parenthesis
        ' at the end.
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds5 WHERE tblsublabcmds5.command like ? and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                                     " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                                     " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))) order by tblsublabcmds5.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(5) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While

        oread.Close()
        ' cmdlevel >= 5 guarantees that cmds(6) exists.
        If not_any_base = True And (cmdlevel >= 5) Then
            checkinlevel7()
            Exit Sub
        End If

        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Checks whether a command at sixth level of command tree is ambigous,
    ''' i.e. matches with more than one command in seventh level of command tree
    ''' </summary>
    Private Sub checkinlevel7()

        Dim a As String = cmds(6)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Requires tblind(0) through tblind(5).
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds6 WHERE tblsublabcmds6.command like ? and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" & _
                                        " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                                     " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                                     " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))) order by tblsublabcmds6.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(6) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"

            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While

        oread.Close()
        ' cmdlevel >= 6 guarantees that cmds(7) exists.
        If not_any_base = True And (cmdlevel >= 6) Then
            checkinlevel8()
            Exit Sub
        End If
        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Checks whether a command at seventh level of command tree is ambigous,
    ''' i.e. matches with more than one command in eighth level of command tree
    ''' </summary>
    Private Sub checkinlevel8()

        Dim a As String = cmds(7)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Requires tblind(0) through tblind(6).
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ? and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" & _
                                        " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                                     " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                                     " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) order by tblsublabcmds7.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(7) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' cmdlevel >= 7 guarantees that cmds(8) exists.
        If not_any_base = True And (cmdlevel >= 7) Then
            checkinlevel9()
            Exit Sub
        End If
        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Checks whether a command at eigth level of command tree is ambigous,
    ''' i.e. matches with more than one command in nineth level of command tree
    ''' </summary>
    Private Sub checkinlevel9()

        Dim a As String = cmds(8)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' Requires tblind(0) through tblind(7).
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ? and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" & _
                                        " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                                     " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                                     " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) order by tblsublabcmds8.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            tblind(8) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' cmdlevel >= 8 guarantees that cmds(9) exists.
        If not_any_base = True And (cmdlevel >= 8) Then
            checkinlevel10()
            Exit Sub
        End If
        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Lists the commands at the tenth level of command tree
    ''' that match the command typed at the ninth level
    ''' </summary>
    Private Sub checkinlevel10()

        Dim a As String = cmds(9)
        Dim i As Integer
        Dim sql As String
        Dim oread As OleDbDataReader
        Dim findstring, item As String
        Dim not_any_base As Boolean ' this is used if any parameter in subsequent commands, which should not be displayed is present in next table

        Dim cmd1 As String = "Possible completions"

        sql = a + "%"
        ' This is the deepest table. It requires tblind(0) through tblind(8), and words after the
        ' tenth are never looked up.
        Dim cmd9 As New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) & "'" & _
                                        " and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) & "' " & _
                                     " and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "'" & _
                                     " and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) order by tblsublabcmds9.command ", Connection)
        cmd9.Parameters.AddWithValue("@command", sql)
        oread = cmd9.ExecuteReader()

        While oread.Read()
            item = oread.Item(1) 'command
            findstring = IIf(IsDBNull(oread.Item(9)), "", oread.Item(9)) 'help
            not_any_base = oread.Item(7) 'checks whether it is any parameter that would not be inputted by the user
            ' tblind(9) is the last slot, and nothing reads it further down.
            tblind(9) = oread.Item(0)

            If item = "end_cmd" Then
                item = "carriage return"
            End If
            cmd1 = cmd1 & vbCrLf & item & Space(40 - Len(item)) & findstring
        End While
        oread.Close()
        ' This level always publishes its list, because there is no further level to descend to.
        outputdisp = True
        cmd_help = cmd1
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' This function finds the closest match to the command typed by the user
    ''' i.e. if you type 'config e' and press Tab key, next command will come as 'config exclusive'
    ''' </summary>
    Public Sub commandcomplete(ByVal qrec As String)

        Dim concmds As String = ""
        Dim varprompt As String
        Dim maxc As Integer
        Dim rec1() As String


        rec1 = Split(qrec, " ") ' splits the command string into array
        varprompt = prompt 'Sets the prompt to be used - if loading from config file, prompt is # else as set
        ' if "do" is typed, set the prompt as #
        If UBound(rec1) > 0 Then
            ' The "do" form is rewritten only when the current prompt is neither "#" nor ">". The
            ' remaining words are then looked up under "#". For example, "do sh run" at a
            ' configuration prompt becomes "sh run" with prompt "#".
            If rec1(0) = "do" And prompt <> "#" And prompt <> ">" Then
                varprompt = "#"
                ' The words after "do" are joined again with single spaces, and the final trailing
                ' space is trimmed off.
                For maxc = 1 To UBound(rec1)
                    concmds = concmds & rec1(maxc) & " "
                Next
                concmds = Trim(concmds)
                concmds = Trim_spaces(concmds)
                qrec = concmds
            End If
        End If

        ' A line with no space, including an empty one, is completed at the first level only.
        ' Anything else goes to the multi-level completion with the possibly rewritten prompt.
        If InStr(qrec, " ") = 0 Then
            check_commandinfirstlevel(qrec, varprompt) ' checks closest command if single command
            Exit Sub
        End If

        check_commandin_nextlevels(qrec, varprompt) ' checks closest command if compound command

    End Sub
End Module
