' Implements part of a simulated switch command line: show commands that build reply text, a check
' of config-mode first words, an edit of the temporary config file, and writes to the *_temp
' policy tables. Replies go out through the shared cmd_status string, not through return values,
' and most edits set config_modified. The database methods share the open connection con. Each
' first maps system_device to its dev_num in dev_names, then deletes the old rows for its key,
' takes max(index)+1 and inserts. config_modify_exception_cmds appends the path lines it passes to
' cmds_show, and create_current_config folds cmds_show into nested braces in config_stmt.txt.
Imports System.IO
Imports System.IO.Ports
Imports System.IO.Directory
Imports System.Data
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.Threading


Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the version reply from system_device and device_cat, followed by fixed package lines;
    ''' nothing is read from the configuration.
    ''' </summary>
    Private Sub procto_showversion_brief()
        cmd_status = "System " & system_device & vbCrLf & "model: " & device_cat & vbCrLf & "JUNOS Base OS boot [12.3R2.3]" & vbCrLf & "JUNOS Base OS Software Suite [12.3R2.3]" & vbCrLf & "JUNOS Kernel Software Suite  [12.3R2.3]" & vbCrLf & "JUNOS Packet Forwarding Engine Support [12.3R2.3]" & vbCrLf & "JUNOS Routing Software Suite [12.3R2.3]" & vbCrLf & "JUNOS Online Documentation   [12.3R2.3]" & vbCrLf & "JUNOS Crypto Software Suite  [12.3R2.3]"
    End Sub
    ''' <summary>
    ''' Lists the command history one entry per line as 'time -- command', starting at index 0.
    ''' cmdhis_time must have at least as many entries as cmdhis, or the loop indexes past its end.
    ''' </summary>
    Private Sub procto_showcli_history()

        Dim i As Integer
        Dim filenumber_temp_out As Integer
        cmd_status = cmdhis_time(0) & " -- " & cmdhis(0)
        For i = 1 To UBound(cmdhis)
            cmd_status = cmd_status & vbCrLf & cmdhis_time(i) & " -- " & cmdhis(i)
        Next
    End Sub
    ''' <summary>
    ''' Returns fixed CLI settings text; the values do not track any other state in the class.
    ''' </summary>
    Private Sub procto_showcli_foswitch()
        cmd_status = "CLI idle-timeout disabled" & vbCrLf & "CLI restart-on-upgrade set to on" & vbCrLf & "CLI screen-length set to 47" & vbCrLf & "CLI screen-width set to 132" & vbCrLf & "CLI terminal is 'vt100'" & vbCrLf & "CLI is operating in enhanced mode" & vbCrLf & "CLI timestamp disabled" & vbCrLf & "CLI working directory is '/var/home/regress'"
    End Sub
    ''' <summary>
    ''' Turns the path lines collected in cmds_show into one nested statement and overwrites
    ''' config_stmt.txt under gstrpath. Index 0 of cmds_show is never read, and index 1 must exist.
    ''' The cleanup loop writes the stripped text back into cmds_show itself, so callers see the
    ''' Begin/End words gone afterwards.
    ''' </summary>
    Public Sub create_current_config()
        Dim config_stmt As String
        Dim lscmds_show() As String
        Dim lM1 As Integer
        Dim lM2 As Integer
        Dim lM3 As Integer
        Dim lTabs As Integer
        Dim filenumber_temp_out As Integer = FreeFile()
        Dim contin As Boolean = False
        ReDim lscmds_show(0)
        For lM1 = 1 To UBound(cmds_show)
            ' Begin and End are removed in any letter case wherever they stand as whole words.
            cmds_show(lM1) = System.Text.RegularExpressions.Regex.Replace(cmds_show(lM1), "\bBegin\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            cmds_show(lM1) = System.Text.RegularExpressions.Regex.Replace(cmds_show(lM1), "\bEnd\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            cmds_show(lM1) = Trim(cmds_show(lM1))
        Next
        ' lscmds_show always keeps one empty slot at its end. Each accepted line fills that slot
        ' and then grows the array, so the valid entries run from 0 to UBound-1.
        lscmds_show(UBound(lscmds_show)) = cmds_show(1)
        ReDim Preserve lscmds_show(UBound(lscmds_show) + 1)
        ' Drops duplicates and the placeholder line 'description = description', keeping
        ' first-seen order. The loop starts at 1 again, so cmds_show(1) is compared with itself
        ' and is not added twice.
        For lM1 = 1 To UBound(cmds_show)
            contin = False
            For lM2 = 0 To UBound(lscmds_show) - 1
                If cmds_show(lM1) = lscmds_show(lM2) Then
                    contin = True
                    Exit For
                End If
                ' This check sits inside the inner loop, but that loop always runs at least once
                ' because lscmds_show holds at least one filled entry.
                If cmds_show(lM1) = "description = description" Then
                    contin = True
                    Exit For
                End If
            Next
            If Not contin Then
                lscmds_show(UBound(lscmds_show)) = cmds_show(lM1)
                ReDim Preserve lscmds_show(UBound(lscmds_show) + 1)
            End If
        Next
        ' Each entry after the first opens one level, and lTabs counts them for the closing
        ' braces. Example with entries a, b, c: 'a {', then 4 spaces and 'b {', then 8 spaces and
        ' 'c;', then '    }' and '}'.
        config_stmt = lscmds_show(0)
        lTabs = 0
        For lM1 = 1 To UBound(lscmds_show) - 1
            config_stmt = config_stmt & " {" & vbCrLf & Space(lM1 * 4) & lscmds_show(lM1)
            lTabs = lTabs + 1
        Next
        config_stmt = config_stmt & ";"
        ' Closing braces run from the deepest indent down to none, with (lTabs - lM1) * 4 spaces
        ' each.
        For lM1 = 1 To lTabs
            config_stmt = config_stmt & vbCrLf & Space((lTabs - lM1) * 4) & "}"
        Next
        ' OpenMode.Output replaces any earlier config_stmt.txt.
        FileOpen(filenumber_temp_out, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(filenumber_temp_out, config_stmt)
        FileClose(filenumber_temp_out)
    End Sub
    ''' <summary>
    ''' Checks a config-mode first word and resolves it to a full command by prefix. It returns True
    ''' for empty input or for a single match, with the full command in commands(0). It returns
    ''' False for yes/no (cmd_status echoes the word), for any character outside ASCII letters and
    ''' digits, for no match (cmd_status empty) and for several matches (cmd_status 'Ambigious
    ''' Command').
    ''' </summary>
    Public Function configmode_topcheck(ByVal top_cmd As String) As Boolean
        Dim i As Integer
        Dim lstrstmt As String
        Dim cmd_char_val As Integer
        Dim found As Boolean = False
        ' cmd_status is cleared first, so a stale reply never survives a rejected or unmatched
        ' word.
        cmd_status = ""
        If top_cmd = "" Then
            configmode_topcheck = True
            Exit Function
        End If
        If top_cmd = "yes" Then
            cmd_status = "yes"
            Exit Function
        End If
        If top_cmd = "no" Then
            cmd_status = "no"
            Exit Function
        End If
        lstrstmt = top_cmd
        ' Scans one character per pass by taking the leftmost character and then dropping it. A
        ' hyphen, space or any punctuation stops the scan with found False.
        For i = 1 To Len(top_cmd)
            cmd_char_val = Asc(Strings.Left(lstrstmt, 1))
            If (cmd_char_val >= 48 And cmd_char_val <= 57) Or (cmd_char_val >= 65 And cmd_char_val <= 90) Or (cmd_char_val >= 97 And cmd_char_val <= 122) Then
                found = True
            Else
                found = False
                Exit For
            End If
            lstrstmt = Strings.Right(lstrstmt, Len(lstrstmt) - 1)
        Next i
        If found = False Then
            configmode_topcheck = False
            Exit Function
        End If
        found = False
        ' Appending % turns the LIKE into a prefix match. top_cmd is ByVal, so the caller's string
        ' is unchanged. Example: if only one stored command starts with 'sh', then 'sh' resolves
        ' to that command.
        top_cmd = top_cmd & "%"
        Dim da As New OleDbCommand("SELECT * From configmode_cmds1 " & "WHERE command like ? ", con)
        da.Parameters.AddWithValue("?", top_cmd)
        Dim dr As System.Data.OleDb.OleDbDataReader = da.ExecuteReader
        Dim jj As Integer = 0
        ' Rows are only counted here. The query runs again below to read the single match, because
        ' this reader has already been consumed.
        While dr.Read()
            jj = jj + 1
        End While
        dr.Close()
        If jj > 1 Then
            cmd_status = "Ambigious Command"
        ElseIf jj = 1 Then
            Dim da2 As New OleDbCommand("SELECT * From configmode_cmds1 " & "WHERE command like ? ", con)
            da2.Parameters.AddWithValue("?", top_cmd)
            dr = da2.ExecuteReader
            dr.Read()
            commands(0) = dr.Item("command")
            configmode_topcheck = True
        End If
        dr.Close()
    End Function

    ''' <summary>
    ''' Rewrites jconfig_tmp.jcf so that the block named by search_string, inside the block 'Begin '
    ''' &amp; system_device, holds the setting router_vble. It streams the file to jconfig_tmp1.jcf
    ''' and then copies that back over the original. search_string is a space-separated path of
    ''' block names. Begin lines along that path are appended to cmds_show, and configured and
    ''' config_modified are set when a value is written.
    ''' </summary>
    Private Sub config_modify_exception_cmds(ByVal cmd_typed As String, ByVal search_string As String, ByVal router_vble As String)
        Dim stanza As String
        Dim filenumber_temp_in As Integer
        Dim filenumber_temp_out As Integer
        Dim temp_string As String
        Dim temp_string1 As String
        Dim temp_string2 As String
        Dim temp_string3 As String
        Dim temp_string_concat As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim arr() As String
        temp_string3 = ""
        filenumber_temp_in = FreeFile()
        FileOpen(filenumber_temp_in, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)
        filenumber_temp_out = FreeFile()
        FileOpen(filenumber_temp_out, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)
        ' cmd_typed is split on single spaces, and the new value uses its third-last and last
        ' tokens. Input ending '... hold-time up 100 down 200' gives 'up 100, down 200'.
        Dim array_user_input() As String = Split(cmd_typed, " ")
        stanza = system_device
        stanza = "Begin " & stanza
        ' Lines outside the device stanza are copied unchanged. If that exact stanza line never
        ' appears, the whole file is copied unchanged.
        While Not EOF(filenumber_temp_in)
            temp_string = LineInput(filenumber_temp_in)
            If temp_string = stanza Then

                PrintLine(filenumber_temp_out, temp_string)

                ' From here to the end of the file, j counts how deep the scan is inside blocks
                ' that are not on the search path. temp_string3 holds the part of the path matched
                ' so far.
                While Not EOF(filenumber_temp_in)
                    temp_string = LineInput(filenumber_temp_in)
                    If InStr(temp_string, "Begin") Then
                        ' The path for this Begin line is its words after 'Begin', prefixed by the
                        ' matched path when there is one. Example: with temp_string3 'interfaces',
                        ' the line 'Begin ge-0/0/0' gives 'interfaces ge-0/0/0'.
                        Dim arr1() As String = Split(Trim(temp_string))
                        If temp_string3 = "" Then
                            temp_string_concat = arr1(1)
                            For i = 2 To UBound(arr1)
                                temp_string_concat = temp_string_concat & " " & arr1(i)
                            Next
                        Else
                            temp_string_concat = temp_string3
                            For i = 1 To UBound(arr1)
                                temp_string_concat = temp_string_concat & " " & arr1(i)
                            Next
                        End If
                        ' A trailing space is added to both sides, so a name matches only where it
                        ' ends at a word boundary; 'ge-0' does not match inside 'ge-0/0/0 unit'.
                        ' The j = 0 test keeps blocks nested in unrelated blocks from matching.
                        If InStr(search_string & " ", temp_string_concat & " ") And j = 0 Then
                            temp_string3 = temp_string_concat
                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                            cmds_show(UBound(cmds_show)) = temp_string
                            ' An exact, case-insensitive path match marks the target block. The
                            ' loop below walks its body, with k as the nesting depth inside it.
                            If StrComp(search_string, temp_string_concat, CompareMethod.Text) = 0 Then
                                PrintLine(filenumber_temp_out, temp_string)
                                ' This loop has no end-of-file test. The target block must close
                                ' with an End at depth zero before the file ends, or LineInput
                                ' fails.
                                While 1
                                    temp_string = LineInput(filenumber_temp_in)
                                    If InStr(temp_string, "Begin") Then
                                        k = k + 1
                                        PrintLine(filenumber_temp_out, temp_string)
                                    ElseIf InStr(temp_string, "End") And k <> 0 Then
                                        k = k - 1
                                        PrintLine(filenumber_temp_out, temp_string)
                                    ElseIf InStr(temp_string, "Begin") = 0 And InStr(temp_string, "End") = 0 Then
                                        ' Setting lines look like 'name = value'. The trimmed text
                                        ' before '=' is the name, and l is the column where it
                                        ' starts, so the rewritten line keeps the same indentation
                                        ' of l - 1 spaces.
                                        arr = Split(temp_string, "=")
                                        arr(0) = Trim(arr(0))
                                        l = InStr(temp_string, arr(0))
                                        If arr(0) = router_vble Then
                                            config_modified = True
                                            ' Only hold-time gets a new value built from
                                            ' cmd_typed. For any other matching name, the line is
                                            ' written back unchanged while the flags are still
                                            ' set.
                                            If router_vble = "hold-time" Then
                                                temp_string = Space(l - 1) & arr(0) & " = up " & array_user_input(UBound(array_user_input) - 2) & ", down " & array_user_input(UBound(array_user_input))
                                            End If
                                            ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                            cmds_show(UBound(cmds_show)) = temp_string
                                            configured = True
                                            PrintLine(filenumber_temp_out, temp_string)
                                            ' Once the setting is written, the rest of the file is
                                            ' copied. The GoTo lands at the end of the outer loop
                                            ' body, whose EOF test then ends the scan.
                                            While Not EOF(filenumber_temp_in)
                                                temp_string = LineInput(filenumber_temp_in)
                                                PrintLine(filenumber_temp_out, temp_string)
                                            End While
                                            GoTo skipline
                                        Else
                                            PrintLine(filenumber_temp_out, temp_string)
                                        End If
                                    ElseIf InStr(temp_string, "End") And k = 0 Then
                                        Exit While
                                    End If
                                End While
                                ' No existing setting was found, so a hold-time line is inserted
                                ' just before the block's End. l is the 1-based column of 'End',
                                ' so an End at column 9 gives a line indented by 13 spaces.
                                l = InStr(temp_string, "End")
                                config_modified = True
                                temp_string2 = Space(l + 4) & "hold-time = up " & array_user_input(UBound(array_user_input) - 2) & ", down " & array_user_input(UBound(array_user_input))
                                configured = True
                                PrintLine(filenumber_temp_out, temp_string2)
                                PrintLine(filenumber_temp_out, temp_string)
                                While Not EOF(filenumber_temp_in)
                                    temp_string = LineInput(filenumber_temp_in)
                                    PrintLine(filenumber_temp_out, temp_string)
                                End While

                            Else
                                ' A Begin line on the path that is not the target is copied, and
                                ' the scan descends into it with j still at 0.
                                PrintLine(filenumber_temp_out, temp_string)
                            End If
                        Else
                            ' An unrelated block raises j, so nothing inside it can match until
                            ' its End lowers j again.
                            PrintLine(filenumber_temp_out, temp_string)
                            j = j + 1
                        End If
                    ElseIf InStr(temp_string, "End") Then
                        j = j - 1
                        PrintLine(filenumber_temp_out, temp_string)
                    Else
                        PrintLine(filenumber_temp_out, temp_string)
                    End If
skipline:
                End While
            Else
                PrintLine(filenumber_temp_out, temp_string)
            End If
        End While
        FileClose(filenumber_temp_in)
        FileClose(filenumber_temp_out)
        ' Both file numbers are reused with swapped modes to copy the result back over
        ' jconfig_tmp.jcf, so later reads see the edited file.
        FileOpen(filenumber_temp_in, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
        FileOpen(filenumber_temp_out, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Input)
        While Not EOF(filenumber_temp_out)
            temp_string = LineInput(filenumber_temp_out)
            PrintLine(filenumber_temp_in, temp_string)
        End While
        FileClose(filenumber_temp_in)
        FileClose(filenumber_temp_out)
    End Sub
    ''' <summary>
    ''' Replaces the export policies of group strGrpName on the current device with the list in
    ''' strPolicy, one gropus_temp row per policy.
    ''' </summary>
    Public Sub add_export_policy(ByVal strGrpName As String, ByVal strPolicy As String)
        Dim record_count_temp As Integer
        Dim l1 As Integer
        Dim larray() As String
        Dim lM4 As Integer
        Dim lM5 As Integer
        ' dev_names is searched with LIKE on system_device, and the dev_num of the first row is
        ' used. This lookup must return a row, or reading Item fails.
        Dim da1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        da1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dr1 As System.Data.OleDb.OleDbDataReader = da1.ExecuteReader
        dr1.Read()
        l1 = dr1.Item(0)
        dr1.Close()
        Dim da2 As New OleDbCommand("select group_name from gropus_temp where group_name = ? and dev_num = ?  ", con)
        da2.Parameters.AddWithValue("?", If(strGrpName, ""))
        da2.Parameters.AddWithValue("?", l1)
        Dim dr2 As System.Data.OleDb.OleDbDataReader = da2.ExecuteReader
        ' Existing rows for this group and device are deleted, so the new list replaces them
        ' instead of adding to them.
        If dr2.HasRows Then
            dr2.Read()
            Dim da5 As New OleDbCommand("DELETE * from gropus_temp where group_name = ? and dev_num = ?", con)
            da5.Parameters.AddWithValue("?", If(strGrpName, ""))
            da5.Parameters.AddWithValue("?", l1)
            da5.ExecuteNonQuery()
        End If
        dr2.Close()
        ' New indexes continue from the table-wide maximum, not a per-device one. On an empty
        ' table max is NULL and is read as 0, so the first index is 1.
        Dim da As New OleDbCommand("select max(groups_index) from gropus_temp ", con)
        Dim dr As System.Data.OleDb.OleDbDataReader = da.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            record_count_temp = IIf(IsDBNull(dr.GetValue(0)), 0, dr.GetValue(0))
        End If
        dr.Close()
        record_count_temp = record_count_temp + 1
        ' Brackets are stripped and the list is split on the literal, case-sensitive text SPACE.
        ' The appended SPACE leaves an empty last element, which the loop skips. Example:
        ' '[pASPACEpB]' becomes pA, pB and an empty piece, giving two rows indexed n+1 and n+2. An
        ' empty input gives one row with an empty policy.
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy & "SPACE"
        larray = Split(strPolicy, "SPACE")
        For lM5 = 0 To UBound(larray) - 1
            Dim da3 As New OleDbCommand("INSERT INTO gropus_temp " & "(groups_index,group_name,export_policy,dev_num) " & " VALUES (?, ?, ?, ?)", con)
            da3.Parameters.AddWithValue("?", record_count_temp)
            da3.Parameters.AddWithValue("?", If(strGrpName, ""))
            da3.Parameters.AddWithValue("?", larray(lM5))
            da3.Parameters.AddWithValue("?", l1)
            da3.ExecuteNonQuery()
            record_count_temp = record_count_temp + 1
        Next
        config_modified = True
    End Sub
    ''' <summary>
    ''' Follows the same steps as add_export_policy on neighbors_temp. The neighbor's import
    ''' policies are replaced by the list in strPolicy, indexed from max(neigh_index) + 1.
    ''' </summary>
    Private Sub add_import_policy(ByVal strNeigName As String, ByVal strPolicy As String)
        Dim record_count_temp As Integer
        Dim l1 As Integer
        Dim larray() As String
        Dim lM4 As Integer
        Dim lM5 As Integer
        Dim da1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        da1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dr1 As System.Data.OleDb.OleDbDataReader = da1.ExecuteReader
        dr1.Read()
        l1 = dr1.Item(0)
        dr1.Close()
        Dim da2 As New OleDbCommand("select neighbor_name from neighbors_temp where neighbor_name = ? and dev_num = ?", con)
        da2.Parameters.AddWithValue("?", If(strNeigName, ""))
        da2.Parameters.AddWithValue("?", l1)
        Dim dr2 As System.Data.OleDb.OleDbDataReader = da2.ExecuteReader
        If dr2.HasRows Then
            Dim da5 As New OleDbCommand("DELETE * from neighbors_temp where neighbor_name = ? and dev_num = ?", con)
            da5.Parameters.AddWithValue("?", If(strNeigName, ""))
            da5.Parameters.AddWithValue("?", l1)
            da5.ExecuteNonQuery()
        End If
        dr2.Close()
        Dim da As New OleDbCommand("select max(neigh_index) from neighbors_temp", con)
        Dim dr As System.Data.OleDb.OleDbDataReader = da.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            record_count_temp = IIf(IsDBNull(dr.GetValue(0)), 0, dr.GetValue(0))
        End If
        dr.Close()
        record_count_temp = record_count_temp + 1
        strPolicy = Replace(strPolicy, "[", "")
        strPolicy = Replace(strPolicy, "]", "")
        strPolicy = strPolicy & "SPACE"
        larray = Split(strPolicy, "SPACE")
        For lM5 = 0 To UBound(larray) - 1
            Dim da3 As New OleDbCommand("INSERT INTO neighbors_temp " & "(neigh_index,neighbor_name,import_policy,dev_num) " & " VALUES (?, ?, ?, ?)", con)
            da3.Parameters.AddWithValue("?", record_count_temp)
            da3.Parameters.AddWithValue("?", If(strNeigName, ""))
            da3.Parameters.AddWithValue("?", larray(lM5))
            da3.Parameters.AddWithValue("?", l1)
            da3.ExecuteNonQuery()
            record_count_temp = record_count_temp + 1
        Next
        config_modified = True
    End Sub
    ''' <summary>
    ''' Assigns interface strIFace on the current device to group strGroupName and sets its
    ''' interface_protocol to 'r'. If no row matches, the UPDATE changes nothing, but
    ''' config_modified is still set.
    ''' </summary>
    Private Sub add_group_name(ByVal strGroupName As String, ByVal strIFace As String)
        Dim l1 As Integer
        Dim da1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        da1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dr1 As System.Data.OleDb.OleDbDataReader = da1.ExecuteReader
        dr1.Read()
        l1 = dr1.Item("dev_num")
        dr1.Close()
        Dim da As New OleDbCommand("UPDATE interface_details_temp SET interface_group  = ?,interface_protocol = 'r' where interface_name = ? and dev_num = ?", con)
        da.Parameters.AddWithValue("?", If(strGroupName, ""))
        da.Parameters.AddWithValue("?", If(strIFace, ""))
        da.Parameters.AddWithValue("?", l1)
        da.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Stores one 'from' match condition for a policy term. The value is the second space-separated
    ''' word of strMatchCond, so the string needs at least two words, and commands(6) chooses the
    ''' column.
    ''' </summary>
    Private Sub add_from_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)
        Dim record_count_temp As Integer
        Dim l1 As Integer
        Dim larray() As String = Split(strMatchCond, " ")
        Dim da1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        da1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dr1 As System.Data.OleDb.OleDbDataReader = da1.ExecuteReader
        dr1.Read()
        l1 = dr1.Item("dev_num")
        dr1.Close()
        ' The delete filters on prefix_list when commands(6) is 'prefix-list' and on protocol
        ' otherwise. Adding the same value again therefore replaces its row instead of duplicating
        ' it.
        Dim da5 As New OleDbCommand("DELETE * from from_matchconditions_temp where policy_name = ? and term_name = ? and " & If(commands(6) = "prefix-list", "prefix_list", "protocol") & " = ? and dev_num = ?", con)
        da5.Parameters.AddWithValue("?", If(strPolicy, ""))
        da5.Parameters.AddWithValue("?", If(strTerm, ""))
        da5.Parameters.AddWithValue("?", larray(1))
        da5.Parameters.AddWithValue("?", l1)
        da5.ExecuteNonQuery()
        Dim da As New OleDbCommand("select max(match_index) from from_matchconditions_temp", con)
        Dim dr As System.Data.OleDb.OleDbDataReader = da.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            record_count_temp = IIf(IsDBNull(dr.GetValue(0)), 0, dr.GetValue(0))
        End If
        dr.Close()
        record_count_temp = record_count_temp + 1
        ' Only 'protocol' and 'prefix-list' insert a row. With any other commands(6), the matching
        ' protocol row is deleted, nothing is inserted, and config_modified is still set.
        If commands(6) = "protocol" Then
            Dim da2 As New OleDbCommand("INSERT INTO from_matchconditions_temp " & "(match_index,policy_name,term_name,protocol,dev_num) " & " VALUES (?, ?, ?, ?, ?)", con)
            da2.Parameters.AddWithValue("?", record_count_temp)
            da2.Parameters.AddWithValue("?", If(strPolicy, ""))
            da2.Parameters.AddWithValue("?", If(strTerm, ""))
            da2.Parameters.AddWithValue("?", larray(1))
            da2.Parameters.AddWithValue("?", l1)
            da2.ExecuteNonQuery()
        ElseIf commands(6) = "prefix-list" Then
            ' Parameters are positional ('?'), so they follow the column list, where dev_num comes
            ' before prefix_list.
            Dim da2 As New OleDbCommand("INSERT INTO from_matchconditions_temp " & "(match_index,policy_name,term_name,dev_num,prefix_list) " & " VALUES (?, ?, ?, ?, ?)", con)
            da2.Parameters.AddWithValue("?", record_count_temp)
            da2.Parameters.AddWithValue("?", If(strPolicy, ""))
            da2.Parameters.AddWithValue("?", If(strTerm, ""))
            da2.Parameters.AddWithValue("?", l1)
            da2.Parameters.AddWithValue("?", larray(1))
            da2.ExecuteNonQuery()
        End If
        config_modified = True
    End Sub
    ''' <summary>
    ''' Works like add_from_match_cond but always uses the protocol column of
    ''' to_matchconditions_temp, whatever commands holds. The value is again the second word of
    ''' strMatchCond.
    ''' </summary>
    Private Sub add_to_match_cond(ByVal strPolicy As String, ByVal strTerm As String, ByVal strMatchCond As String)
        Dim record_count_temp As Integer
        Dim l1 As Integer
        Dim larray() As String = Split(strMatchCond, " ")
        Dim da1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        da1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dr1 As System.Data.OleDb.OleDbDataReader = da1.ExecuteReader
        dr1.Read()
        l1 = dr1.Item(0)
        dr1.Close()
        Dim da5 As New OleDbCommand("DELETE * from to_matchconditions_temp where policy_name = ? and term_name = ? and protocol = ? and dev_num = ?", con)
        da5.Parameters.AddWithValue("?", If(strPolicy, ""))
        da5.Parameters.AddWithValue("?", If(strTerm, ""))
        da5.Parameters.AddWithValue("?", larray(1))
        da5.Parameters.AddWithValue("?", l1)
        da5.ExecuteNonQuery()
        Dim da As New OleDbCommand("select max(match_index) from to_matchconditions_temp", con)
        Dim dr As System.Data.OleDb.OleDbDataReader = da.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            record_count_temp = IIf(IsDBNull(dr.Item(0)), 0, dr.Item(0))
        End If
        dr.Close()
        record_count_temp = record_count_temp + 1
        Dim da2 As New OleDbCommand("INSERT INTO to_matchconditions_temp " & "(match_index,policy_name,term_name,protocol,dev_num) " & " VALUES (?, ?, ?, ?, ?)", con)
        da2.Parameters.AddWithValue("?", record_count_temp)
        da2.Parameters.AddWithValue("?", If(strPolicy, ""))
        da2.Parameters.AddWithValue("?", If(strTerm, ""))
        da2.Parameters.AddWithValue("?", larray(1))
        da2.Parameters.AddWithValue("?", l1)
        da2.ExecuteNonQuery()
        config_modified = True
    End Sub
    ''' <summary>
    ''' Sets the flow-control action of a policy term. The delete matches on policy, term and device
    ''' only, so each call removes every earlier action row of that term before inserting the new
    ''' one.
    ''' </summary>
    Private Sub add_then_action(ByVal strPolicy As String, ByVal strTerm As String, ByVal strAction As String)
        Dim record_count_temp As Integer
        Dim l1 As Integer
        Dim da1 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        da1.Parameters.AddWithValue("?", If(system_device, ""))
        Dim dr1 As System.Data.OleDb.OleDbDataReader = da1.ExecuteReader
        dr1.Read()
        l1 = dr1.Item(0)
        dr1.Close()
        Dim da5 As New OleDbCommand("DELETE * from then_actions_temp where policy_name = ? and term_name = ? and dev_num = ?", con)
        da5.Parameters.AddWithValue("?", If(strPolicy, ""))
        da5.Parameters.AddWithValue("?", If(strTerm, ""))
        da5.Parameters.AddWithValue("?", l1)
        da5.ExecuteNonQuery()
        Dim da As New OleDbCommand("select max(actions_index) from then_actions_temp ", con)
        Dim dr As System.Data.OleDb.OleDbDataReader = da.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            record_count_temp = IIf(IsDBNull(dr.GetValue(0)), 0, dr.GetValue(0))
        End If
        dr.Close()
        record_count_temp = record_count_temp + 1
        Dim da2 As New OleDbCommand("INSERT INTO then_actions_temp " & "(actions_index,policy_name,term_name,flowcontrol_action,dev_num) " & " VALUES (?, ?, ?, ?, ?)", con)
        da2.Parameters.AddWithValue("?", record_count_temp)
        da2.Parameters.AddWithValue("?", If(strPolicy, ""))
        da2.Parameters.AddWithValue("?", If(strTerm, ""))
        da2.Parameters.AddWithValue("?", If(strAction, ""))
        da2.Parameters.AddWithValue("?", l1)
        da2.ExecuteNonQuery()
        config_modified = True
    End Sub
End Class
