' Validates a typed configuration-mode keyword against a command table, and applies policy, group,
' match-condition, action and area settings for the currently selected device. configmode_topcheck
' resolves an abbreviation to one full command in commands(0), or reports the outcome through
' cmd_status. Each add_ and insert_ routine first looks up the device number for system_device in
' dev_names, then deletes and reinserts rows in a *_temp table over the shared Connection.
' config_modify_exception_cmds works on the text configuration file jconfig_tmp.jcf through a
' scratch copy instead. The writing routines set config_modified when they finish their update.
Option Strict Off
Option Explicit On

Imports System.Drawing.Color
Imports System.Net.Sockets
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic

Imports System.Windows.Forms
Imports System.data.OleDb
Imports System.Data.SqlClient

Partial Module modsim

    ''' <summary>
    ''' Returns True for empty input, or when the keyword is the start of exactly one row of
    ''' configmode_cmds1. "yes" and "no" return False with cmd_status set to that word. More than
    ''' one match returns False with cmd_status "Ambigious Command", and zero matches returns False
    ''' with cmd_status empty. cmd_status is cleared first so a stale value never survives.
    ''' </summary>
    Function configmode_topcheck(ByVal top_cmd As String) As Boolean
        Dim rs As OleDb.OleDbDataReader
        Dim icmd As OleDb.OleDbCommand
        Dim strsql As String
        Dim lenchar As Integer
        Dim topcmdvalid As Boolean
        Dim char1 As String
        Dim i As Integer
        Dim asciicode As Integer
        Dim iflag As Boolean
        Dim wkstr As String

        cmd_status = ""
        If top_cmd = "" Then
            configmode_topcheck = True
            Exit Function
        ElseIf top_cmd = "yes" Then
            cmd_status = "yes"
            Exit Function
        ElseIf top_cmd = "no" Then
            cmd_status = "no"
            Exit Function
        End If

        ' Checks one character per pass by taking the leftmost character and then dropping it from
        ' wkstr. Any character outside 0-9, A-Z or a-z returns False at once, so hyphens or spaces
        ' are rejected before the database is queried.
        lenchar = Len(top_cmd)
        topcmdvalid = False
        wkstr = top_cmd
        For i = 1 To lenchar
            char1 = Left(wkstr, 1)
            asciicode = Asc(char1)
            If asciicode >= 48 And asciicode <= 57 _
           Or asciicode >= 65 And asciicode <= 90 _
           Or asciicode >= 97 And asciicode <= 122 Then
                'character is a valid character
                topcmdvalid = True
            Else
                topcmdvalid = False
                configmode_topcheck = False
                Exit Function
            End If
            wkstr = Right(wkstr, Len(wkstr) - 1)
        Next
        If Not topcmdvalid Then
            configmode_topcheck = False
            Exit Function
        End If
        iflag = False
        ' top_cmd is passed ByVal, so appending the % wildcard only changes the local copy. The
        ' LIKE query then matches every command that starts with the typed text; for example "po"
        ' becomes "po%".
        top_cmd = top_cmd + "%"
        icmd = New OleDb.OleDbCommand("SELECT * From configmode_cmds1 WHERE command like ? ", Connection)
        icmd.Parameters.AddWithValue("?", top_cmd)
        rs = icmd.ExecuteReader()
        ' The first reader only counts matches. It is closed and the same query is run again to
        ' read the single row, because the first reader has already moved past it.
        i = 0
        Do While rs.Read()
            i = i + 1
        Loop
        rs.Close()
        If i > 1 Then
            cmd_status = "Ambigious Command"
            Exit Function

        ElseIf i = 1 Then
            icmd = New OleDb.OleDbCommand("SELECT * From configmode_cmds1 WHERE command like ? ", Connection)
            icmd.Parameters.AddWithValue("?", top_cmd)
            rs = icmd.ExecuteReader()
            rs.Read()
            ' commands(0) receives the stored full spelling, so later steps see the complete
            ' keyword rather than the abbreviation that was typed.
            commands(0) = rs("command")
            configmode_topcheck = True
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Rewrites a setting inside one nested block of the current device's section in
    ''' jconfig_tmp.jcf. search_string is the space-joined path of block names to reach, router_vble
    ''' is the key to find, and cmd_typed supplies values from its third-last and last words. Output
    ''' goes line by line to jconfig_tmp1.jcf, which is then copied back over the original.
    ''' cmds_show collects the matched block headers and the changed line.
    ''' </summary>
    Private Sub config_modify_exception_cmds(ByVal cmd_typed As String, ByVal search_string As String, ByVal router_vble As String)
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim fn As Integer
        Dim strsql As String
        Dim cfgline As String
        Dim j As Integer
        Dim cfg_tokens() As String
        Dim fn1 As Integer
        Dim wkstr As String
        Dim close_extra_cfg_cmds As Integer
        Dim i As Integer
        Dim lstr As Integer
        Dim new_cfg_line As String
        Dim bgn_cfg As String
        Dim strBeforeDot As String
        Dim cmd_tokens() As String

        Dim max_index As Integer
        Dim cfg_exit As Boolean
        Dim tmp_cfgline As String
        Dim char_before_dot As String
        Dim char_after_dot As String

        Dim k As Integer
        Dim dev_item As String
        Dim import_export_flag As String
        Dim dev_num As Integer
        Dim loop_test As Boolean
        Dim wk_str As String
        Dim wk_loop As Boolean
        Dim j1 As Integer
        Dim group_name_tmp As String

        group_name_tmp = ""
        ' Each FreeFile call must follow the previous FileOpen; otherwise both calls would hand
        ' out the same file number.
        fn = FreeFile()
        FileOpen(fn, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        fn1 = FreeFile()
        FileOpen(fn1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        cmd_tokens = Split(cmd_typed, " ")
        bgn_cfg = system_device
        ' Only lines after the exact header "Begin <device>" are examined, and everything before
        ' it is copied through unchanged. The inner loop then consumes the rest of the file, so
        ' only the first such header is processed.
        bgn_cfg = "Begin " & bgn_cfg
        Do Until EOF(fn)
            cfgline = LineInput(fn)
            If cfgline = bgn_cfg Then
                PrintLine(fn1, cfgline)
                Do Until EOF(fn)
                    cfgline = LineInput(fn)
                    ' Any line containing "Begin" anywhere counts as a block opening, and any line
                    ' containing "End" counts as a closing. The test is a substring match, not a
                    ' token match.
                    If InStr(cfgline, "Begin") Then
                        cfg_tokens = Split(Trim(cfgline), " ")
                        ' strBeforeDot becomes the block's path. It is the words after "Begin" on
                        ' their own, or those words appended to the path of the last matched
                        ' block. For example, with group_name_tmp "protocols" and the line "Begin
                        ' bgp", the path is "protocols bgp".
                        If group_name_tmp = "" Then
                            strBeforeDot = cfg_tokens(1)
                            For j = 2 To UBound(cfg_tokens)
                                strBeforeDot = strBeforeDot & " " & cfg_tokens(j)
                            Next
                        Else
                            strBeforeDot = group_name_tmp
                            For j = 1 To UBound(cfg_tokens)
                                strBeforeDot = strBeforeDot & " " & cfg_tokens(j)
                            Next
                        End If
                        ' The appended spaces make the containment test end on a whole name, so a
                        ' path "bg" does not match inside "bgp". The j1 = 0 condition means the
                        ' reader is not inside a block whose path failed to match.
                        If InStr(search_string & " ", strBeforeDot & " ") <> 0 And j1 = 0 Then
                            group_name_tmp = strBeforeDot
                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                            cmds_show(UBound(cmds_show)) = cfgline
                            ' The block is entered for editing only when its path equals
                            ' search_string completely, ignoring case. A matching ancestor is just
                            ' copied through and remembered in group_name_tmp.
                            If StrComp(search_string, strBeforeDot, CompareMethod.Text) = 0 Then
                                PrintLine(fn1, cfgline)
                                Do While True
                                    cfgline = LineInput(fn)
                                    If InStr(cfgline, "Begin") Then
                                        ' close_extra_cfg_cmds counts child blocks opened inside
                                        ' the target. Their End lines are copied rather than taken
                                        ' as the end of the target block.
                                        close_extra_cfg_cmds = close_extra_cfg_cmds + 1
                                        PrintLine(fn1, cfgline)
                                    ElseIf InStr(cfgline, "End") <> 0 And close_extra_cfg_cmds <> 0 Then
                                        close_extra_cfg_cmds = close_extra_cfg_cmds - 1
                                        PrintLine(fn1, cfgline)
                                    ElseIf InStr(cfgline, "Begin") = 0 And InStr(cfgline, "End") = 0 Then
                                        ' The text before the first "=" is the key. lstr is where
                                        ' the key starts, so a rewritten line keeps the original
                                        ' indentation.
                                        cfg_tokens = Split(cfgline, "=")
                                        cfg_tokens(0) = Trim(cfg_tokens(0))
                                        lstr = InStr(cfgline, cfg_tokens(0))
                                        If cfg_tokens(0) = router_vble Then
                                            config_modified = True
                                            If router_vble = "hold-time" Then
                                                ' For cmd_typed ending "up 10 down 20", the
                                                ' third-last word is 10 and the last is 20, giving
                                                ' "hold-time = up 10, down 20". For any other
                                                ' router_vble the matched line is written back
                                                ' unchanged but is still flagged as modified.
                                                cfgline = Space(lstr - 1) & cfg_tokens(0) & " = up " & cmd_tokens(UBound(cmd_tokens) - 2) & ", down " & cmd_tokens(UBound(cmd_tokens))
                                            End If
                                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                            cmds_show(UBound(cmds_show)) = cfgline
                                            configured = True
                                            PrintLine(fn1, cfgline)
                                            ' After the change, the rest of the input is copied
                                            ' verbatim and Exit Do leaves the innermost loop. The
                                            ' outer loops then see end of file and stop.
                                            Do Until EOF(fn)
                                                cfgline = LineInput(fn)
                                                PrintLine(fn1, cfgline)
                                            Loop
                                            Exit Do

                                        Else
                                            PrintLine(fn1, cfgline)
                                        End If
                                    ElseIf InStr(cfgline, "End") <> 0 And close_extra_cfg_cmds = 0 Then
                                        ' Reaching the target block's own End without finding the
                                        ' key inserts a new hold-time line just before that End.
                                        ' Because lstr is 1-based, End has lstr-1 leading spaces,
                                        ' so the new line sits five spaces deeper. The inserted
                                        ' key is always hold-time, whatever router_vble is.
                                        lstr = InStr(cfgline, "End")
                                        config_modified = True
                                        new_cfg_line = Space(lstr + 4) & "hold-time = up " & cmd_tokens(UBound(cmd_tokens) - 2) & ", down " & cmd_tokens(UBound(cmd_tokens))
                                        configured = True
                                        PrintLine(fn1, new_cfg_line)
                                        PrintLine(fn1, cfgline)

                                        Do Until EOF(fn)
                                            cfgline = LineInput(fn)
                                            PrintLine(fn1, cfgline)
                                        Loop
                                        Exit Do
                                    End If
                                Loop
                            Else
                                PrintLine(fn1, cfgline)
                            End If
                        Else
                            PrintLine(fn1, cfgline)
                            ' j1 tracks depth inside blocks whose path did not match. While it is
                            ' above zero no header can be matched, so same-named blocks elsewhere
                            ' are skipped.
                            j1 = j1 + 1
                        End If
                    ElseIf InStr(cfgline, "End") Then
                        j1 = j1 - 1
                        PrintLine(fn1, cfgline)
                    Else
                        PrintLine(fn1, cfgline)
                    End If
                Loop
            Else
                PrintLine(fn1, cfgline)
            End If
        Loop
        FileClose(fn)
        FileClose(fn1)
        ' Copies the edited scratch file back over jconfig_tmp.jcf, reusing the two file numbers
        ' now that both files are closed.
        FileOpen(fn, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        FileOpen(fn1, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)
        Do Until EOF(fn1)
            cfgline = LineInput(fn1)
            PrintLine(fn, cfgline)
        Loop
        FileClose(fn)
        FileClose(fn1)
    End Sub
    ''' <summary>
    ''' Replaces the export policy list of a group for the current device in gropus_temp. Existing
    ''' rows for that group and device are deleted, then one row per policy name is inserted with
    ''' consecutive groups_index values.
    ''' </summary>
    Public Sub add_export_policy(ByVal strGrpName As String, ByVal strPolicy As String)
        Dim strSql As String
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim wdPolicy() As String
        Dim wdPolicycnt As Integer
        Dim index As Integer
        Dim dev_num As Integer

        ' The device number comes from the first dev_names row whose name matches system_device;
        ' if there is no row, reading rs(0) throws.
        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs(0)
        rs.Close()
        ' Rows are matched on group name and device number together, so the same group name on
        ' another device is left alone.
        icmd = New OleDb.OleDbCommand("select group_name from gropus_temp where group_name = ? and dev_num = " & dev_num & "  ", Connection)
        icmd.Parameters.AddWithValue("?", If(strGrpName, ""))
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            icmd = New OleDb.OleDbCommand("DELETE * from gropus_temp where group_name = ? and dev_num = " & dev_num, Connection)
            icmd.Parameters.AddWithValue("?", If(strGrpName, ""))
            icmd.ExecuteNonQuery()
        End If
        rs.Close()
        ' The next index is one past the largest groups_index in the whole table, not just this
        ' device's rows. On an empty table MAX gives NULL, which is mapped to 0, so numbering
        ' starts at 1.
        icmd = New OleDb.OleDbCommand("select max(groups_index) from gropus_temp ", Connection)
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            index = IIf(IsDBNull(rs.Item(0)), 0, rs.Item(0))
        End If
        rs.Close()
        index = index + 1
        ' Policy names arrive separated by the literal text SPACE, possibly wrapped in brackets. A
        ' trailing SPACE is appended so Split always ends with an empty element, which UBound - 1
        ' leaves out. For example, "[p1SPACEp2]" gives {"p1","p2",""} and inserts p1 and p2. An
        ' empty strPolicy still inserts one empty policy name.
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy & "SPACE"
        wdPolicy = Split(strPolicy, "SPACE")
        wdPolicycnt = UBound(wdPolicy) - 1
        For ctr = 0 To wdPolicycnt
            icmd = New OleDb.OleDbCommand("INSERT INTO gropus_temp (groups_index,group_name,export_policy,dev_num) VALUES (" & index & ", ?, ?," & dev_num & ")", Connection)
            icmd.Parameters.AddWithValue("?", If(strGrpName, ""))
            icmd.Parameters.AddWithValue("?", wdPolicy(ctr))
            icmd.ExecuteNonQuery()
            index = index + 1
        Next
        config_modified = True
    End Sub
    ''' <summary>
    ''' Uses the same delete-then-insert scheme as add_export_policy, applied to the import policies
    ''' of a neighbor in neighbors_temp. neigh_index is numbered from one past the table-wide
    ''' maximum.
    ''' </summary>
    Private Sub add_import_policy(ByVal strNeigName As String, ByVal strPolicy As String)
        Dim strSql As String
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim wdPolicy() As String
        Dim wdPolicycnt As Integer
        Dim index As Integer
        Dim dev_num As Integer

        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs(0)
        rs.Close()

        icmd = New OleDb.OleDbCommand("select neighbor_name from neighbors_temp where neighbor_name = ? and dev_num = " & dev_num, Connection)
        icmd.Parameters.AddWithValue("?", If(strNeigName, ""))
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            icmd = New OleDb.OleDbCommand("DELETE * from neighbors_temp where neighbor_name = ? and dev_num = " & dev_num, Connection)
            icmd.Parameters.AddWithValue("?", If(strNeigName, ""))
            icmd.ExecuteNonQuery()
        End If
        rs.Close()
        icmd = New OleDb.OleDbCommand("select max(neigh_index) from neighbors_temp", Connection)
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            index = IIf(IsDBNull(rs.Item(0)), 0, rs.Item(0))
        End If
        rs.Close()
        index = index + 1
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy & "SPACE"
        wdPolicy = Split(strPolicy, "SPACE")
        wdPolicycnt = UBound(wdPolicy) - 1
        For ctr = 0 To wdPolicycnt
            icmd = New OleDb.OleDbCommand("INSERT INTO neighbors_temp (neigh_index,neighbor_name,import_policy,dev_num) VALUES (" & index & ", ?, ?," & dev_num & ")", Connection)
            icmd.Parameters.AddWithValue("?", If(strNeigName, ""))
            icmd.Parameters.AddWithValue("?", wdPolicy(ctr))
            icmd.ExecuteNonQuery()
            index = index + 1
        Next
        config_modified = True
    End Sub

    ''' <summary>
    ''' Assigns an interface of the current device to a group and records its protocol code. The
    ''' code is "r" when commands(1) is rip, "rpng" when it is ripng, and an empty string otherwise.
    ''' Only an existing interface_details_temp row is updated; if none matches nothing changes, yet
    ''' config_modified is still set.
    ''' </summary>
    Private Sub add_group_name(ByVal strGroupName As String, ByVal strIFace As String)
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim dev_num As Integer
        Dim iprot As String
        iprot = ""

        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs("dev_num")
        rs.Close()

        If commands(1) = "rip" Then
            iprot = "r"
        ElseIf commands(1) = "ripng" Then
            iprot = "rpng"
        End If

        icmd = New OleDb.OleDbCommand("UPDATE interface_details_temp SET interface_group  = ?,interface_protocol = ? where interface_name = ? and dev_num = " & dev_num, Connection)
        icmd.Parameters.AddWithValue("?", If(strGroupName, ""))
        icmd.Parameters.AddWithValue("?", iprot)
        icmd.Parameters.AddWithValue("?", If(strIFace, ""))
        icmd.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Replaces one from-condition of a policy term in from_matchconditions_temp. strMatchCond must
    ''' hold at least two space-separated words, and the second word is stored; for example
    ''' "protocol bgp" stores bgp.
    ''' </summary>
    Private Sub add_from_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)
        Dim strSql As String
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim index As Integer
        Dim wdMatchCond() As String
        Dim dev_num As Integer

        wdMatchCond = Split(strMatchCond, " ")
        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs("dev_num")
        rs.Close()
        ' commands(6) chooses the column: prefix_list when it is "prefix-list", otherwise
        ' protocol. The matching row is deleted first so repeating the command does not duplicate
        ' it.
        icmd = New OleDb.OleDbCommand("DELETE * from from_matchconditions_temp where policy_name = ? and term_name = ? and " & If(commands(6) = "prefix-list", "prefix_list", "protocol") & " = ? and dev_num = " & dev_num, Connection)
        icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
        icmd.Parameters.AddWithValue("?", If(strTerm, ""))
        icmd.Parameters.AddWithValue("?", wdMatchCond(1))
        icmd.ExecuteNonQuery()

        icmd = New OleDb.OleDbCommand("select max(match_index) from from_matchconditions_temp", Connection)
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            index = IIf(IsDBNull(rs.Item(0)), 0, rs.Item(0))
        End If
        rs.Close()
        index = index + 1
        ' Only "protocol" and "prefix-list" insert a new row. Any other commands(6) value deletes
        ' from the protocol column and inserts nothing, though config_modified is still set.
        If commands(6) = "protocol" Then
            icmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_temp (match_index,policy_name,term_name,protocol,dev_num) VALUES (" & index & ", ?, ?, ?," & dev_num & ")", Connection)
            icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
            icmd.Parameters.AddWithValue("?", If(strTerm, ""))
            icmd.Parameters.AddWithValue("?", wdMatchCond(1))
            icmd.ExecuteNonQuery()
        ElseIf commands(6) = "prefix-list" Then
            icmd = New OleDb.OleDbCommand("INSERT INTO from_matchconditions_temp (match_index,policy_name,term_name,dev_num,prefix_list) VALUES (" & index & ", ?, ?," & dev_num & ", ?)", Connection)
            icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
            icmd.Parameters.AddWithValue("?", If(strTerm, ""))
            icmd.Parameters.AddWithValue("?", wdMatchCond(1))
            icmd.ExecuteNonQuery()
        End If
        config_modified = True
    End Sub
    ''' <summary>
    ''' Replaces a to-condition protocol for a policy term in to_matchconditions_temp, using the
    ''' second word of strMatchCond. It follows the same delete-then-insert and table-wide index
    ''' scheme as add_from_match_cond.
    ''' </summary>
    Private Sub add_to_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)
        Dim strSql As String
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim index As Integer
        Dim wdMatchCond() As String
        Dim dev_num As Integer

        wdMatchCond = Split(strMatchCond, " ")

        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs(0)
        rs.Close()

        icmd = New OleDb.OleDbCommand("DELETE * from to_matchconditions_temp where policy_name = ? and term_name = ? and protocol = ? and dev_num = " & dev_num, Connection)
        icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
        icmd.Parameters.AddWithValue("?", If(strTerm, ""))
        icmd.Parameters.AddWithValue("?", wdMatchCond(1))
        icmd.ExecuteNonQuery()


        icmd = New OleDb.OleDbCommand("select max(match_index) from to_matchconditions_temp", Connection)
        rs = icmd.ExecuteReader()
        index = 0
        If rs.HasRows Then
            rs.Read()
            index = IIf(IsDBNull(rs.Item(0)), 0, rs.Item(0))
        End If
        rs.Close()
        index = index + 1
        icmd = New OleDb.OleDbCommand("INSERT INTO to_matchconditions_temp (match_index,policy_name,term_name,protocol,dev_num) VALUES (" & index & ", ?, ?, ?," & dev_num & ")", Connection)
        icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
        icmd.Parameters.AddWithValue("?", If(strTerm, ""))
        icmd.Parameters.AddWithValue("?", wdMatchCond(1))
        icmd.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Keeps at most one action per policy term for this device. All existing then_actions_temp
    ''' rows for the term are deleted before the single new flowcontrol_action row is inserted.
    ''' </summary>
    Private Sub add_then_action(ByVal strPolicy As String, ByVal strTerm As String, ByVal strAction As String)
        Dim strSql As String
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim ctr As Integer
        Dim index As Integer
        Dim dev_num As Integer

        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs(0)
        rs.Close()

        icmd = New OleDb.OleDbCommand("DELETE * from then_actions_temp where policy_name = ? and term_name = ? and dev_num = " & dev_num, Connection)
        icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
        icmd.Parameters.AddWithValue("?", If(strTerm, ""))
        icmd.ExecuteNonQuery()
        icmd = New OleDb.OleDbCommand("select max(actions_index) from then_actions_temp ", Connection)
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            index = IIf(IsDBNull(rs.Item(0)), 0, rs.Item(0))
        End If
        rs.Close()
        index = index + 1
        icmd = New OleDb.OleDbCommand("INSERT INTO then_actions_temp (actions_index,policy_name,term_name,flowcontrol_action,dev_num) VALUES (" & index & ", ?, ?, ?," & dev_num & ")", Connection)
        icmd.Parameters.AddWithValue("?", If(strPolicy, ""))
        icmd.Parameters.AddWithValue("?", If(strTerm, ""))
        icmd.Parameters.AddWithValue("?", If(strAction, ""))
        icmd.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Adds an area to area_temp for the current device unless it is already present; in that case
    ''' the routine exits without setting config_modified. The area number is an Integer, so it is
    ''' concatenated into the SQL directly rather than passed as a parameter.
    ''' </summary>
    Sub insert_area_number(ByVal intAreaId As Integer)
        Dim icmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim index As Integer
        Dim dev_num As Integer

        icmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        icmd.Parameters.AddWithValue("?", If(system_device, ""))
        rs = icmd.ExecuteReader()
        rs.Read()
        dev_num = rs(0)
        rs.Close()
        icmd = New OleDb.OleDbCommand("select * from area_temp where area_num = " & intAreaId & " and dev_num  = " & dev_num, Connection)
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Close()
            Exit Sub
        End If
        rs.Close()
        ' area_index is one past the table-wide maximum, starting at 1 when the table is empty.
        icmd = New OleDb.OleDbCommand("select max(area_index) from area_temp", Connection)
        rs = icmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            index = IIf(IsDBNull(rs.Item(0)), 0, rs.Item(0))
        End If
        rs.Close()
        index = index + 1
        icmd = New OleDb.OleDbCommand("INSERT INTO area_temp (area_index,area_num,dev_num) VALUES (" & index & ", " & intAreaId & "," & dev_num & ")", Connection)
        icmd.ExecuteNonQuery()
        config_modified = True
    End Sub
End Module
