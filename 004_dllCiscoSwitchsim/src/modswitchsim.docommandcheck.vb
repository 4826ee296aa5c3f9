' Matches typed switch commands against three linked command tables in an OleDb database and
' applies the matched command's stored values to the simulated device. tblsublabcmds holds
' first-level rows, tblsublabcmds1 rows point to them through ref, and tblsublabcmds2 rows point
' to tblsublabcmds1 in the same way. A child row whose command is "end_cmd" marks its parent as
' complete when no further words are typed, and that row's value columns are applied. The methods
' share state rather than returning it: prompt, incompcmd, CommandFound, cmdstatus, tblind,
' CommandWords, rvbles and the interface type fields. Values go to add_int_details in interface or
' subinterface mode on devices other than index 2, and to ConfigureDevice otherwise. Two string
' helpers rewrite typed text: one drops the leading word, the other splits an interface name from
' its number.
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Module modswitchsim

    ''' <summary>
    ''' Walks the rows of strsql and acts on those whose column 1 passes syntaxtblecheck against the
    ''' second typed word. It reads cmdtypedsplit(1), so at least two typed words are required. In
    ''' each row, column 7 marks a row with a further level and column 2 a row that carries values,
    ''' and the number of typed words picks the branch.
    ''' </summary>
    Private Sub checkthecondwhen_iiszero_forseclevel(strsql As String, prompttemp As String, strdocmd As String, docmdpmt As String)
        Dim sqlrdr2 As OleDbDataReader
        Dim end_cmd As String
        end_cmd = "end_cmd"
        Dim sqlcmd As New OleDbCommand(strsql, Connection)
        sqlrdr2 = sqlcmd.ExecuteReader
        While (sqlrdr2.Read())
            ' This sets the shared cmd field, which checkfor_incompcommand_inseclevel later uses
            ' to find this same row again.
            cmd = sqlrdr2.Item(1)
            CurrentCommandValue = cmdtypedsplit(1)
            If (syntaxtblecheck(cmd, CurrentCommandValue)) Then
                cmdstatus = True
                ' When two words are typed for a row that has a further level, the command is
                ' incomplete unless an end_cmd row exists beneath it. incompcmd is set True here,
                ' and only condtocheck_endcommand clears it, when it finds that row.
                If sqlrdr2.Item(7) = True And UBound(cmdtypedsplit) <= 1 Then
                    CommandFound = True
                    cmdstatus = True
                    incompcmd = True
                    tblind(1) = sqlrdr2.Item(0)
                    Dim sql As String
                    ' Quotes in the first typed word and in prompt are doubled before being placed
                    ' in the SQL. The query chains the end_cmd row in tblsublabcmds2 to the
                    ' tblsublabcmds1 row tblind(1), and that row to the first-level row named by
                    ' the first typed word at the current prompt and device.
                    sql = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & end_cmd & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.command like '" & Replace(cmdtypedsplit(0), "'", "''") & "' and commandprompt = '" & Replace(prompt, "'", "''") & "' and tblsublabcmds.ref = " & dev_used_ind & "))"
                    Dim con_query As String
                    con_query = CommandWords(0) & CommandWords(1)
                    condtocheck_endcommand(sql, prompttemp, con_query)
                    Exit While
                ElseIf sqlrdr2.Item(7) = False And UBound(cmdtypedsplit) >= 2 Then
                    Exit While
                ElseIf sqlrdr2.Item(7) = False And UBound(cmdtypedsplit) = 1 And sqlrdr2.Item(2) = False Then
                    incompcmd = False
                    prompt = prompttemp
                    CommandFound = True
                    response = IIf(IsDBNull(sqlrdr2.Item(8)), "", sqlrdr2.Item(8))
                    ' ifacetype is kept only in interface, line and subinterface modes.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                        ifacetype = "nill"
                    End If
                    ' In range mode the twelve ifacetype_range slots are left as they are; in any
                    ' other mode slots 1 to 12 are reset.
                    If prompt = "(config-if-range)#" Then
                        Exit While
                    End If
                    Dim vbrw As Integer
                    For vbrw = 1 To 12
                        ifacetype_range(vbrw) = "nill"
                    Next
                    Exit While
                Else
                    ' This is reached with column 7 True only when more than two words are typed,
                    ' because the two-word case exits above.
                    If sqlrdr2.Item(7) = True And UBound(cmdtypedsplit) > 1 Then
                        CommandFound = True

                    End If
                    ' Here column 7 is False, since the True-and-two-words case left the loop
                    ' earlier. The values are read by running strsql again and finding the row
                    ' named by cmd.
                    If sqlrdr2.Item(2) = True And UBound(cmdtypedsplit) = 1 Then
                        incompcmd = False
                        CommandFound = True
                        checkfor_incompcommand_inseclevel(strsql, prompttemp, strdocmd, docmdpmt)
                        Exit While
                    End If

                End If
                ' This is reached with column 7 True only after three or more words, so
                ' cmdtypedsplit(2) exists. The loop is not left after the call, so any later row
                ' that also passes syntaxtblecheck is processed as well.
                If sqlrdr2.Item(7) = True Then
                    tblind(1) = sqlrdr2.Item(0)
                    checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
                End If
            End If
        End While

        sqlrdr2.Close()
    End Sub
    ''' <summary>
    ''' Uses the row of strsql whose command is cmd, the one the caller matched. Column 3 gives the number of values to pass on.
    ''' </summary>
    Private Sub checkfor_incompcommand_inseclevel(strsql As String, prompttemp As String, strdocmd As String, docmdpmt As String)
        Dim sqlrdr4 As OleDbDataReader
        Dim i As Integer
        Dim j As Integer
        Dim strcmd As String
        strcmd = ""
        i = 0
        j = 0
        ' The local command is named cmd and shadows the shared field, which is why the comparison
        ' below qualifies it as modswitchsim.cmd.
        Dim cmd As New OleDbCommand(strsql, Connection)
        sqlrdr4 = cmd.ExecuteReader
        While sqlrdr4.Read()
            If sqlrdr4.Item(1) = modswitchsim.cmd Then Exit While
        End While
        Dim rvbleno As Integer
        ' The reader is left on the matching row, so the count and value columns come from that
        ' row.
        rvbleno = sqlrdr4.Item(3)
        ' A count of 0 gives an empty array, and the loop below then does not run.
        ReDim rvbles(rvbleno - 1)
        i = 4
        j = 0
        ' Values are copied from columns 4, 5 and 6, and a fourth value comes from column 11,
        ' after which the loop stops. With a count of 4 the array holds columns 4, 5, 6 and 11;
        ' with a count of 2 it holds columns 4 and 5.
        For cntrvbl As Integer = 0 To rvbleno - 1
            If i > 6 Then
                rvbles(j) = sqlrdr4.Item(11)
                Exit For
            Else
                rvbles(j) = sqlrdr4.Item(i)
                j = j + 1
                i = i + 1
            End If
        Next
        strcmd = CommandWords(0)
        ' The routing test uses the prompt before it is restored below. Interface and subinterface
        ' modes go to add_int_details unless dev_used_ind is 2.
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, strcmd)
        Else
            ConfigureDevice(rvbles, strcmd)
        End If
        prompt = prompttemp
        sqlrdr4.Close()
    End Sub
    ''' <summary>
    ''' Looks up the end_cmd row under the third level, keyed by tblind(0) for the first-level row
    ''' and tblind(1) for the second-level row. If no row matches, no shared state changes.
    ''' </summary>
    Private Sub checkfor_endcmd_inthirdlevel(prompttemp As String)
        Dim strcmd As String
        Dim sqlrdr4 As OleDbDataReader
        Dim end_cmd As String
        end_cmd = "end_cmd"
        Dim cmd As New OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & end_cmd & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) ", Connection)
        sqlrdr4 = cmd.ExecuteReader
        If sqlrdr4.HasRows = True Then
            sqlrdr4.Read()
            incompcmd = False
            If sqlrdr4.Item(2) = True Then
                Dim rvbleno As Integer
                rvbleno = sqlrdr4.Item(3)
                ReDim rvbles(rvbleno - 1)
                Dim i As Integer
                Dim j As Integer
                i = 4
                j = 0
                For cntrvbl As Integer = 0 To rvbleno - 1
                    If i > 6 Then
                        rvbles(j) = sqlrdr4.Item(11)
                        Exit For
                    Else
                        rvbles(j) = sqlrdr4.Item(i)
                        j = j + 1
                        i = i + 1
                    End If
                Next
                ' The key passed on is the first word, a space, and then the second and third
                ' words joined with no space between them.
                strcmd = CommandWords(0) & " " & CommandWords(1) & CommandWords(2)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, strcmd)
                Else
                    ConfigureDevice(rvbles, strcmd)
                End If
            End If
            ' The prompt is restored and the interface type fields reset only when an end_cmd row
            ' was found, using the same keep rules as the other completion paths.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim vbrw As Integer
                For vbrw = 1 To 12
                    ifacetype_range(vbrw) = "nill"
                Next
            End If
        End If
        sqlrdr4.Close()
    End Sub

    ''' <summary>
    ''' Returns the typed text without its first word. When the second word is a prefix of several
    ''' prevmodecmds rows for this device, only that second word is returned.
    ''' </summary>
    Private Function condtocheck_docommand(qrec As String) As String
        Dim ret As String
        Dim dscmd() As String
        Dim str As String
        Dim scnt As Integer
        Dim rescnt As Integer
        Dim tempstr As String

        str = ""
        tempstr = ""

        ' Split with no delimiter splits on single spaces.
        dscmd = Split(qrec)

        If UBound(dscmd) >= 1 Then
            str = dscmd(1) & "%"
        End If

        Dim sqlrdr As OleDb.OleDbDataReader
        ' OleDb binds ? placeholders by position, so the parameter name plays no part in matching.
        ' The device index is concatenated into the SQL.
        Dim cms As New OleDb.OleDbCommand("select * from prevmodecmds where command like ? and devindex =" & dev_used_ind, Connection)
        cms.Parameters.AddWithValue("@command", str)
        sqlrdr = cms.ExecuteReader()
        While sqlrdr.Read()
            scnt = scnt + 1
        End While
        sqlrdr.Close()

        ' For example, with "do show run": if "show%" matches one row, or no row, the result is
        ' "show run". If it matches two rows, tempstr stays empty and the result falls back to
        ' "show".
        If scnt = 1 Then
            For rescnt = 1 To UBound(dscmd)
                tempstr = tempstr & dscmd(rescnt) & " "
            Next
        ElseIf scnt = 0 AndAlso UBound(dscmd) > 0 Then
            For rescnt = 1 To UBound(dscmd)
                tempstr = tempstr & dscmd(rescnt) & " "
            Next
        End If


        tempstr = Trim(tempstr)
        tempstr = Trim_spaces(tempstr)
        If tempstr = "" Then tempstr = dscmd(1)

        ret = tempstr
        Return ret
    End Function

    ''' <summary>
    ''' Puts a space between an interface type and its number. The space goes before the character
    ''' just ahead of the first "/", else the first ".", else the trailing number (two words) or the last character. For example,
    ''' "interface fa0/1" becomes "interface fa 0/1", and "interface vlan1" becomes "interface vlan
    ''' 1".
    ''' </summary>
    Private Function functoret_interfacecombination(qrec As String) As String
        Dim respstr As String
        Dim ret As String
        Dim espcmd() As String
        Dim rem40_48 As String

        espcmd = Split(qrec)
        If UBound(espcmd) > 0 Then
            If UBound(espcmd) = 1 Then
                If espcmd(0) = "interface" Then
                    Dim fwd_slach_index As Integer
                    Dim dot_index As Integer
                    Dim remstr As String
                    remstr = qrec
                    ' InStr positions count over the whole text, including the leading command
                    ' word. Mid from one before the match keeps just that one preceding character
                    ' together with the rest.
                    fwd_slach_index = InStr(remstr, "/")
                    dot_index = InStr(remstr, ".")
                    If fwd_slach_index > 0 Then
                        rem40_48 = Mid(remstr, fwd_slach_index - 1)
                        respstr = Left(remstr, Len(remstr) - Len(rem40_48))
                    ElseIf dot_index > 0 Then
                        rem40_48 = Mid(remstr, dot_index - 1)
                        respstr = Left(remstr, Len(remstr) - Len(rem40_48))
                    Else
                        Dim dig_index As Integer = Len(remstr)
                        ' Char.IsDigit takes a zero-based index, so dig_index - 2 tests the
                        ' character before one-based position dig_index. For "interface vlan10"
                        ' (16 characters), dig_index steps back over "0" and "1" to 15, giving
                        ' "interface vlan" and "10".
                        Do While dig_index > 1 AndAlso Char.IsDigit(remstr, dig_index - 2)
                            dig_index = dig_index - 1
                        Loop
                        respstr = Left(remstr, dig_index - 1)
                        rem40_48 = Mid(remstr, dig_index)
                    End If
                    respstr = respstr & " " & rem40_48
                Else
                    respstr = qrec
                End If
            ElseIf UBound(espcmd) = 2 Then
                If espcmd(0) = "interface" And espcmd(2) = "point-to-point" Then
                    Dim fwd_slach_index As Integer
                    Dim dot_index As Integer
                    Dim remstr As String
                    remstr = qrec
                    fwd_slach_index = InStr(remstr, "/")
                    dot_index = InStr(remstr, ".")
                    If fwd_slach_index > 0 Then
                        rem40_48 = Mid(remstr, fwd_slach_index - 1)
                        respstr = Left(remstr, Len(remstr) - Len(rem40_48))
                    ElseIf dot_index > 0 Then
                        rem40_48 = Mid(remstr, dot_index - 1)
                        respstr = Left(remstr, Len(remstr) - Len(rem40_48))
                    Else
                        respstr = Left(remstr, Len(remstr) - 1)
                        rem40_48 = Right(remstr, 1)
                    End If
                    respstr = respstr & " " & rem40_48
                ElseIf espcmd(0) = "show" And espcmd(1) = "interfaces" And espcmd(2) <> "trunk" And UBound(espcmd) = 2 Then
                    Dim fwd_slach_index As Integer
                    Dim dot_index As Integer
                    Dim remstr As String
                    remstr = qrec
                    fwd_slach_index = InStr(remstr, "/")
                    dot_index = InStr(remstr, ".")
                    If fwd_slach_index > 0 Then
                        rem40_48 = Mid(remstr, fwd_slach_index - 1)
                        respstr = Left(remstr, Len(remstr) - Len(rem40_48))
                    ElseIf dot_index > 0 Then
                        rem40_48 = Mid(remstr, dot_index - 1)
                        respstr = Left(remstr, Len(remstr) - Len(rem40_48))
                    Else
                        respstr = Left(remstr, Len(remstr) - 1)
                        rem40_48 = Right(remstr, 1)
                    End If
                    respstr = respstr & " " & rem40_48
                Else
                    respstr = qrec
                End If
            Else
                respstr = qrec
            End If
        Else
            respstr = qrec
        End If

        ret = respstr
        Return ret

    End Function

    ''' <summary>
    ''' Looks up the whole typed text held in query_rec as a prefix among first-level commands at
    ''' the "#" prompt for the current device. It resets the shared flags first, so a caller can
    ''' tell unknown (CommandFound False), ambiguous (AmbiguousCommand True) and single-match
    ''' outcomes apart.
    ''' </summary>
    Private Sub condtocheck_docommandinfirstlevel()
        rval = 0
        CommandFound = False
        AmbiguousCommand = False
        cmdstatus = False
        incompcmd = False
        Dim sqlrdr2 As OleDb.OleDbDataReader
        Dim sqlrdr3 As OleDb.OleDbDataReader
        Dim v As Integer
        Dim end_cmd As String
        Dim con_query As String
        Dim rvbles() As String
        Dim prmtcmd As String
        end_cmd = "end_cmd"
        prmtcmd = "#"
        Dim pos As Integer
        pos = InStr(query_rec, " ")
        ' query_rec is changed in place, so it keeps its doubled quotes and trailing "%" after
        ' this call. likeValue turns doubled quotes back into single ones, so a typed "[" ends up
        ' as a single quote in the pattern.
        query_rec = Replace(query_rec, "'", "''")
        query_rec = Replace(query_rec, "[", "''")
        query_rec = query_rec & "%"
        Dim likeValue As String = Replace(query_rec, "''", "'")
        v = 0
        ' The same query runs up to three times: once to count matches, once to read the command
        ' name, and once to process the row.
        Dim cm As New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", Connection)
        cm.Parameters.AddWithValue("@command", likeValue)
        cm.Parameters.AddWithValue("@commandprompt", prmtcmd)
        sqlrdr2 = cm.ExecuteReader
        While sqlrdr2.Read()
            v = v + 1
        End While
        sqlrdr2.Close()
        If v = 0 Then
            CommandFound = False
            Exit Sub
        ElseIf v >= 2 Then
            CommandFound = True
            AmbiguousCommand = True

        Else
            Dim cm1 As New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", Connection)
            cm1.Parameters.AddWithValue("@command", likeValue)
            cm1.Parameters.AddWithValue("@commandprompt", prmtcmd)
            sqlrdr2 = cm1.ExecuteReader
            sqlrdr2.Read()
            CommandFound = True
            ' Column 3 holds the full command name, so a typed prefix such as "conf" is replaced
            ' by the stored name for later steps.
            CommandWords(0) = sqlrdr2.Item(3)
            sqlrdr2.Close()
        End If
        If CommandFound = True And AmbiguousCommand = False Then
            Dim cm1 As New OleDb.OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind & " ", Connection)
            cm1.Parameters.AddWithValue("@command", likeValue)
            cm1.Parameters.AddWithValue("@commandprompt", prmtcmd)

            sqlrdr2 = cm1.ExecuteReader
            sqlrdr2.Read()
            ' Column 13 marks a command with sub-commands. It stays incomplete unless
            ' tblsublabcmds1 holds an end_cmd row under it.
            If sqlrdr2.Item(13) Then
                incompcmd = True
                Dim i As Integer
                Dim j As Integer
                ' tblind(0) is the key the third-level end_cmd lookup reads.
                tblind(0) = sqlrdr2.Item(0)
                Dim cm2 As New OleDb.OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like '" & end_cmd & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & dev_used_ind & ") ", Connection)
                sqlrdr3 = cm2.ExecuteReader
                If sqlrdr3.HasRows = True Then
                    sqlrdr3.Read()
                    incompcmd = False
                    If sqlrdr3.Item(2) = True Then
                        Dim rvbleno As Integer
                        rvbleno = sqlrdr3.Item(3)
                        ReDim rvbles(rvbleno - 1)
                        i = 4
                        j = 0
                        For cntrvbl As Integer = 0 To rvbleno - 1
                            If i > 6 Then
                                rvbles(j) = sqlrdr3.Item(11)
                                Exit For
                            Else
                                rvbles(j) = sqlrdr3.Item(i)
                                j = j + 1
                                i = i + 1
                            End If
                        Next
                        con_query = CommandWords(0)
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(rvbles, con_query)
                        Else
                            ConfigureDevice(rvbles, con_query)
                        End If
                    End If

                    ' Here only interface and line modes keep ifacetype; subinterface mode is not
                    ' in this keep list.
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                        ifacetype = "nill"
                    End If
                End If
                sqlrdr3.Close()

            Else
                ' Column 5 marks a command that runs at once. The new prompt comes from column 4,
                ' so the routing test below already sees the mode being entered.
                If sqlrdr2.Item(5) Then
                    cmdstatus = True
                    prompt = sqlrdr2.Item(4)
                    response = sqlrdr2.Item(14)
                    rcommand = sqlrdr2.Item(3)
                    If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                        ifacetype = "nill"
                    End If
                    If sqlrdr2.Item(6) Then
                        Dim rvbleno As Integer
                        con_query = sqlrdr2.Item(3)
                        ' Values for a directly run command use a different layout: the count is
                        ' in column 9, the values are in columns 10, 11 and 12, and a fourth value
                        ' comes from column 17.
                        rvbleno = sqlrdr2.Item(9)
                        ReDim rvbles(rvbleno - 1)
                        Dim i As Integer
                        Dim j As Integer
                        i = 10
                        j = 0
                        For cntrvbl As Integer = 0 To rvbleno - 1
                            If i > 12 Then
                                rvbles(j) = sqlrdr2.Item(17)
                                Exit For
                            Else
                                rvbles(j) = sqlrdr2.Item(i)
                                j = j + 1
                                i = i + 1
                            End If
                        Next
                        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                            add_int_details(rvbles, con_query)
                        Else
                            ConfigureDevice(rvbles, con_query)
                        End If
                    End If
                End If
            End If
            sqlrdr2.Close()

        End If

    End Sub

    ''' <summary>
    ''' Applies the end_cmd row found by strsql using con_query as the command key. With no row,
    ''' nothing changes and incompcmd stays True, as set by the caller.
    ''' </summary>
    Private Sub condtocheck_endcommand(strsql As String, prompttemp As String, con_query As String)
        Dim sqlrdr2 As OleDbDataReader
        Dim cmd As New OleDbCommand(strsql, Connection)
        sqlrdr2 = cmd.ExecuteReader
        ' HasRows does not depend on Read, so the test below still works when Read finds nothing.
        sqlrdr2.Read()
        Dim i As Integer
        Dim j As Integer
        Dim rvbles_cnt As Integer
        rvbles_cnt = 0
        If sqlrdr2.HasRows = True Then
            incompcmd = False
            If sqlrdr2.Item(2) = True Then
                rvbles_cnt = sqlrdr2.Item(3)
                ReDim rvbles(rvbles_cnt - 1)
                i = 4
                j = 0
                For cntrvbl As Integer = 0 To rvbles_cnt - 1
                    If i > 6 Then
                        rvbles(j) = sqlrdr2.Item(11)
                        Exit For
                    Else
                        rvbles(j) = sqlrdr2.Item(i)
                        j = j + 1
                        i = i + 1
                    End If
                Next
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                    add_int_details(rvbles, con_query)
                Else
                    ConfigureDevice(rvbles, con_query)
                End If
            End If
            ' The prompt is restored whether or not the row carried values, and only after the
            ' routing test above has used the current prompt.
            prompt = prompttemp
            If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                ifacetype = "nill"
            End If
            If prompt <> "(config-if-range)#" Then
                Dim vbrw As Integer
                For vbrw = 1 To 12
                    ifacetype_range(vbrw) = "nill"
                Next
            End If
        End If
        sqlrdr2.Close()
    End Sub


End Module
