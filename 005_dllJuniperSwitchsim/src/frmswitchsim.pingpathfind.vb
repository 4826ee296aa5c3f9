' Edits a block-structured device configuration file and simulates finding a route for a ping over
' interface tables held in an OLE DB database. AddStatement rewrites jconfig_tmp.jcf through the
' scratch file jconfig_tmp1.jcf, inserting a named Begin/End block under a statement path inside
' the current device's section. route_ping first looks for des_ip on an active interface of
' system_device itself, and otherwise resets all_paths and runs path_find_dynamic.
' path_find_dynamic seeds a path from each source address, takes one hop along next_interface_ip,
' and passes deeper search to helpers that grow and truncate the shared path and used_ip arrays
' and walk IpAddress by index. A hop is taken only when the next address is present, is not a
' source, is up, is in subnet, and passes the import/export checks for protocol "r" or the OSPF
' check for "o"; reaching des_ip calls calculate_path and ends the search.
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the line "Begin strStmtToSearch" and a matching "End" as the last child of a block
    ''' inside the "Begin system_device" section of jconfig_tmp.jcf. The block is the one whose
    ''' nested Begin names, joined by spaces, equal search_string. If that child already exists, or
    ''' no block matches, every line is copied through unchanged. Each Begin line along the matched
    ''' path is also appended to cmds_show, which must already be an allocated array because UBound
    ''' is taken before it grows.
    ''' </summary>
    Public Sub AddStatement(ByVal search_string As String, ByVal strStmtToSearch As String)
        Dim search_words() As String
        Dim dev_begin As String
        Dim line_read As String
        Dim matched_stmt As String = ""
        Dim line_words() As String
        Dim stmt_words() As String
        Dim word_index As Integer
        Dim nest_level As Integer
        Dim stmt As String = ""
        Dim inner_level As Integer
        Dim trimmed_line As String = ""
        ' search_words is indexed by the position of a statement's last word, to check that a
        ' substring match ends on a whole path word.
        Dim search_with_space As String = search_string + " "

        ' For an empty search, Split of a single space gives two empty words and search_string
        ' goes back to "". InStr on an empty first string returns 0, so no block matches and the
        ' file is copied through without an insertion.
        If search_string <> "" Then
            search_words = Split(search_with_space, " ")
        Else
            search_string = " "
            search_words = Split(search_string, " ")
            search_string = ""
        End If
        ' The device marker must match a whole line exactly, untrimmed, while lines inside the
        ' target block are compared with strStmtToSearch after Trim.
        strStmtToSearch = "Begin " + strStmtToSearch
        dev_begin = system_device
        dev_begin = "Begin " + dev_begin
        line_read = ""

        Dim file_in As Integer = FreeFile()
        FileOpen(file_in, gstrpath + "\jconfig_tmp.jcf", OpenMode.Input)
        Dim file_out As Integer = FreeFile()
        FileOpen(file_out, gstrpath + "\jconfig_tmp1.jcf", OpenMode.Output)

        ' Lines are copied until the device's Begin line. After that the inner loop consumes the
        ' rest of the file, so every later line goes through the Begin/End tracking, including
        ' lines past the device section.
        Do While Not EOF(file_in)
            line_read = LineInput(file_in)
            If line_read = dev_begin Then
                PrintLine(file_out, line_read)
                Do While Not EOF(file_in)
                    line_read = LineInput(file_in)
                    ' A line counts as an opener if "Begin" appears anywhere in it and as a closer
                    ' if "End" appears anywhere in it; both are plain substring tests.
                    If InStr(line_read, "Begin") <> 0 Then
                        line_words = Split(Trim(line_read), " ")
                        ' stmt is the path so far. With nothing matched yet it is the words after
                        ' "Begin". After a partial match it is matched_stmt plus this line's
                        ' words, so matched_stmt "protocols" and the line "  Begin ospf" give
                        ' "protocols ospf".
                        If matched_stmt = "" Then
                            If UBound(line_words) > 0 Then
                                stmt = line_words(1)
                            End If
                            For word_index = 2 To UBound(line_words)
                                stmt = stmt + " " + line_words(word_index)
                            Next
                        Else
                            stmt = matched_stmt
                            For word_index = 1 To UBound(line_words)
                                stmt = stmt + " " + line_words(word_index)
                            Next
                        End If
                        stmt_words = Split(stmt, " ")
                        ' A match needs stmt to occur inside search_string while no unrelated
                        ' block is open. The word check then requires stmt's last word to sit at
                        ' the same index in search_words. For the search "protocols ospf", a stmt
                        ' of "ospf" is rejected: it is a substring, but search_words(0) is
                        ' "protocols".
                        If InStr(search_string, stmt) <> 0 And nest_level = 0 Then
                            If search_words(UBound(stmt_words)) = stmt_words(UBound(stmt_words)) Then
                                matched_stmt = stmt
                                ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                cmds_show(UBound(cmds_show)) = line_read
                                ' CompareMethod.Text ignores letter case. Only the full path
                                ' enters the insertion loop; shorter prefixes just extend
                                ' matched_stmt.
                                If StrComp(search_string, stmt, CompareMethod.Text) = 0 Then
                                    PrintLine(file_out, line_read)
                                    ' inner_level counts blocks opened inside the target, so their
                                    ' End lines are not taken for the target's own End.
                                    inner_level = 0
                                    Do While Not EOF(file_in)
                                        line_read = LineInput(file_in)
                                        trimmed_line = Trim(line_read)
                                        ' An existing child with the same trimmed Begin line means
                                        ' nothing is inserted; the rest of the file is copied and
                                        ' the scan stops.
                                        If trimmed_line = strStmtToSearch Then
                                            PrintLine(file_out, line_read)
                                            Do While Not EOF(file_in)
                                                line_read = LineInput(file_in)
                                                PrintLine(file_out, line_read)
                                            Loop
                                            Exit Do
                                        End If
                                        If InStr(trimmed_line, "Begin") <> 0 Then
                                            PrintLine(file_out, line_read)
                                            inner_level = inner_level + 1
                                        ElseIf InStr(trimmed_line, "End") <> 0 And inner_level <> 0 Then
                                            PrintLine(file_out, line_read)
                                            inner_level = inner_level - 1
                                        ElseIf InStr(trimmed_line, "End") <> 0 And inner_level = 0 Then
                                            ' At the target's own End, at depth 0, the new block
                                            ' is written just before it. The indent is InStr's
                                            ' 1-based column of "End" plus 4, so an End after 4
                                            ' spaces (column 5) puts the new lines at 9 spaces.
                                            PrintLine(file_out, Space(InStr(line_read, "End") + 4) + strStmtToSearch)
                                            PrintLine(file_out, Space(InStr(line_read, "End") + 4) + "End")
                                            PrintLine(file_out, line_read)
                                            Do While Not EOF(file_in)
                                                line_read = LineInput(file_in)
                                                PrintLine(file_out, line_read)
                                            Loop
                                            Exit Do
                                        Else
                                            PrintLine(file_out, line_read)
                                        End If
                                    Loop
                                Else
                                    PrintLine(file_out, line_read)
                                End If
                            Else
                                ' A Begin whose path is a substring but ends on the wrong word is
                                ' handled as an unrelated block, and its depth is counted.
                                PrintLine(file_out, line_read)
                                nest_level = nest_level + 1
                            End If
                        Else
                            ' Unrelated blocks raise nest_level, so Begin lines nested inside them
                            ' are not matched against the search path until their End brings the
                            ' level back to 0.
                            PrintLine(file_out, line_read)
                            nest_level = nest_level + 1
                        End If
                    ElseIf InStr(line_read, "End") <> 0 And nest_level <> 0 Then
                        nest_level = nest_level - 1
                        PrintLine(file_out, line_read)
                    ElseIf InStr(line_read, "End") <> 0 And nest_level = 0 Then
                        PrintLine(file_out, line_read)
                    Else
                        PrintLine(file_out, line_read)
                    End If
                Loop
            Else
                PrintLine(file_out, line_read)
            End If
        Loop
        FileClose(file_in)
        FileClose(file_out)

        file_in = FreeFile()
        ' The scratch file is copied back over jconfig_tmp.jcf line by line. The handle names are
        ' swapped here: file_in is the output and file_out the input.
        FileOpen(file_in, gstrpath + "\jconfig_tmp.jcf", OpenMode.Output)
        file_out = FreeFile()
        FileOpen(file_out, gstrpath + "\jconfig_tmp1.jcf", OpenMode.Input)
        Do While Not EOF(file_out)
            line_read = LineInput(file_out)
            PrintLine(file_in, line_read)
        Loop
        FileClose(file_in)
        FileClose(file_out)
        ' config_modified is raised on every call, whether or not a block was inserted.
        config_modified = True
    End Sub

    ''' <summary>
    ''' Returns True in two cases. One is when des_ip is an active interface address on
    ''' system_device itself; cmd_status then gets a fixed five-reply success text, and the function
    ''' returns before the hop fields are cleared. The other is when path_find_dynamic leaves
    ''' all_paths with more than one element.
    ''' </summary>
    Private Function route_ping() As Boolean
        Dim ocmd As OleDbCommand
        Dim oReader As OleDbDataReader
        Dim path_index As Integer

        route_ping = False
        ocmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        oReader = ocmd.ExecuteReader()
        While oReader.Read()
            ' Columns are 0 dev_name, 1 interface_ip and 2 int_status. Every joined row is scanned
            ' here rather than filtered in SQL.
            If oReader.Item(1) = des_ip And oReader.Item(0) = system_device And oReader.Item(1) <> "UA" And oReader.Item(2) = True Then
                cmd_status = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " + des_ip + " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                route_ping = True
                oReader.Close()
                Exit Function
            End If
        End While
        oReader.Close()

        ' all_paths_ind and all_paths are reset to a single element, so the UBound test afterwards
        ' reflects only this search.
        path_index = 0
        ReDim all_paths_ind(path_index)
        all_paths_ind(path_index) = 0
        ReDim all_paths(0)
        path_find_dynamic()
        If UBound(all_paths) <= 0 Then
            route_ping = False
        Else
            route_ping = True
        End If
        ' Cleared after each search, so the next ping starts with empty hop fields.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
    End Function

    ''' <summary>
    ''' Returns interface_protocol from interface_details_temp for the given address, using only the
    ''' first matching row. The address must have a row, because Item is read right after Read
    ''' without checking its result. A Nothing address is sent as "".
    ''' </summary>
    Private Function functo_retsourceprotocol(ByVal srcint_ip As String) As String
        Dim ocmd As OleDbCommand
        Dim oReader As OleDbDataReader
        Dim src_protocol As String

        ocmd = New OleDbCommand("SELECT interface_protocol from interface_details_temp where interface_ip = ?  ", con)
        ocmd.Parameters.AddWithValue("@interface_ip", If(srcint_ip, ""))
        oReader = ocmd.ExecuteReader()
        oReader.Read()
        src_protocol = oReader.Item("interface_protocol")
        oReader.Close()
        functo_retsourceprotocol = src_protocol
    End Function

    Public Sub path_find_dynamic()
        'path_find_dynamic handles the search for all the paths from the source interfaces.
        Dim src_count As Integer
        Dim src_iface_pro As String
        Dim sucess_flag As Boolean
        Dim counter As Integer
        Dim z As Integer
        Dim bool_up_uarray As Boolean
        Dim next_ip As String = ""
        Dim bool_ucheck As Boolean
        Dim bool_up_route As Boolean
        Dim bool_export_check As Boolean
        Dim oReader As OleDbDataReader
        Dim src_device As String = ""
        Dim int_protocol As String = ""
        Dim route_src_int_protocol As String = ""
        Dim nxt_ifacename As String = ""
        Dim ocmd As OleDbCommand
        Dim uip_index As Integer
        Dim pip_index As Integer
        Dim pat_z As Integer
        Dim i As Integer

        ' path and used_ip start as one empty element. used_ip gathers every address visited
        ' across all sources, so no address is entered twice, while path restarts for each source.
        ReDim path(0)
        ReDim used_ip(0)

        ' Only the count is tested; the loop below walks src_ipaddress by its own bounds.
        src_count = functo_ret_srcipaddress()

        If src_count > 0 Then
            Dim bool_ospf As Boolean
            Dim src_ip As String
            For i = 0 To UBound(src_ipaddress)
                src_ip = src_ipaddress(i)

                src_iface_pro = ""
                src_iface_pro = functo_retsourceprotocol(src_ip)

                z = 0

                sucess_flag = False
                ' counter is the last used slot of used_ip. If this source was already visited
                ' from an earlier one, next_ip stays "" and the hop tests below fail, so the
                ' source is skipped.
                ReDim Preserve used_ip(counter)
                ReDim path(z)
                For uip_index = 0 To UBound(used_ip)
                    If src_ip = used_ip(uip_index) Then
                        sucess_flag = True
                        Exit For
                    End If
                Next
                next_ip = ""
                If Not sucess_flag Then
                    ' Slot 0 starts empty, so the first source fills it without advancing counter;
                    ' later sources append.
                    If used_ip(counter) <> "" Then
                        counter = counter + 1
                        ReDim Preserve used_ip(counter)
                    End If
                    used_ip(counter) = src_ip
                    path(z) = src_ip
                    ' Only interfaces with int_status true can start a path.
                    ocmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? and interface_details_pmt.int_status = true", con)
                    ocmd.Parameters.AddWithValue("@interface_ip", If(src_ip, ""))
                    oReader = ocmd.ExecuteReader()
                    src_device = ""
                    If oReader.HasRows Then
                        oReader.Read()
                        ' Columns are read by position: 3 is next_dev (kept in int_protocol), 2
                        ' next_interface_ip, 6 interface_group (kept in src_device), 4
                        ' interface_name (kept in route_src_int_protocol) and 7
                        ' next_interface_name. With no row, src_device and next_ip stay reset, but
                        ' the other values keep the previous source's data.
                        int_protocol = oReader.Item(3)
                        next_ip = oReader.Item(2)
                        src_device = oReader.Item(6)
                        route_src_int_protocol = oReader.Item(4)
                        nxt_ifacename = oReader.Item(7)
                    End If
                    oReader.Close()
                End If
                bool_up_uarray = False

                ' "UA", "NA" and "" mark a missing next hop; only a real address is checked for
                ' being up and for its subnet.
                If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" Then
                    bool_up_uarray = interfaceup_check(next_ip)
                    bool_ucheck = route_subnetcal(next_ip)
                End If
                sucess_flag = False

                ' A hop onto any source address is refused, so a walk never returns to a starting
                ' point.
                For pip_index = 0 To UBound(src_ipaddress)
                    If next_ip = src_ipaddress(pip_index) Then
                        sucess_flag = True
                        Exit For
                    End If
                Next
                bool_up_route = True

                ' For protocol "r", import_check runs on the source interface name only when
                ' interface_group is set, and export_check runs on the next hop with next_dev.
                ' Protocol "o" needs ospf_cond_check. Any other protocol passes all three checks.
                If src_iface_pro = "r" Then
                    bool_up_route = False
                    If src_device <> "" Then
                        bool_up_route = import_check(route_src_int_protocol)
                    End If
                End If
                bool_export_check = True
                If src_iface_pro = "r" Then
                    bool_export_check = False
                    If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" Then
                        bool_export_check = export_check(next_ip, int_protocol)
                    End If
                End If

                bool_ospf = True
                If src_iface_pro = "o" Then
                    bool_ospf = False
                    bool_ospf = ospf_cond_check(src_ip, next_ip, route_src_int_protocol, nxt_ifacename)
                End If

                ' When every condition holds, the hop is appended to used_ip and to path at index
                ' z = 1.
                If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" And Not sucess_flag And bool_ucheck And bool_up_uarray And bool_up_route And bool_export_check And bool_ospf Then
                    counter = counter + 1
                    z = z + 1
                    z = z
                    ReDim Preserve used_ip(counter)
                    ReDim Preserve path(z)
                    used_ip(counter) = next_ip
                    path(z) = next_ip

                    ' A direct hit on des_ip, or a True from fetch_otheripdet, calls
                    ' calculate_path and ends the whole search, including any remaining sources.
                    If next_ip = des_ip Then
                        calculate_path()
                        Exit Sub
                    End If
                    If fetch_otheripdet(int_protocol, next_ip, src_iface_pro, nxt_ifacename) Then
                        calculate_path()
                        Exit Sub
                    End If

                    ' Otherwise the search goes deeper through condtocheckfor_l and condfor_l with
                    ' the current indices.
                    pat_z = condtocheckfor_l(int_protocol, next_ip, src_iface_pro, nxt_ifacename)

                    condfor_l(int_protocol, next_ip, src_iface_pro, nxt_ifacename, pat_z, z, counter)
                End If
            Next
        Else
            ' Reached when functo_ret_srcipaddress reports no sources.
            cmd_status = "Configuration is not committed to the database"
        End If
    End Sub

    ''' <summary>
    ''' Backtracks over the candidate list IpAddress from index k downward. A candidate already in
    ''' used_ip is cut from path together with everything after it, and skipped. The first new
    ''' candidate is appended to used_ip and path and expanded by fetch_otheripdet1, whose "flag#k"
    ''' reply gives a success flag and the index to resume from. A True flag calls calculate_path
    ''' and returns; falling below index 0 resets IpAddress to one element.
    ''' </summary>
    Private Sub condfor_k(ByVal k As Integer, ByVal uip_index As Integer, ByVal strSrcIFaceProt As String)
        Dim src_ip As String
        Dim sucess_flag As Boolean
        Dim uip_index2 As Integer
        Dim used_index As Integer
        Dim path_index As Integer

        Dim otheripdet1 As Boolean = False
        Do While k >= 0
            src_ip = IpAddress(k)
            sucess_flag = False
            Do While k >= 0
                src_ip = IpAddress(k)
                For used_index = 0 To UBound(used_ip)
                    If src_ip = used_ip(used_index) Then
                        sucess_flag = True
                        Exit For
                    End If
                Next
                If sucess_flag Then
                    sucess_flag = False
                    ' When the candidate is path's first element, path is reset to one empty
                    ' element instead of being cut at index -1.
                    If path(0) = src_ip Then
                        ReDim path(0)
                    Else
                        For path_index = 0 To UBound(path)
                            If path(path_index) = src_ip Then
                                ReDim Preserve path(path_index - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1
                Else

                    uip_index = uip_index + 1
                    ' A new element is appended after the last one unless the last slot is empty,
                    ' as after a reset; that slot is then reused.
                    If path(UBound(path)) <> "" Then
                        uip_index2 = UBound(path) + 1
                    Else
                        uip_index2 = UBound(path)
                    End If

                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(uip_index2)
                    used_ip(uip_index) = src_ip
                    path(uip_index2) = src_ip
                    Exit Do
                End If
            Loop
            If k < 0 Then Exit Do

            Dim k_str() As String
            ' The reply is read by position: "True#3" sets otheripdet1 to True and k to 3. If
            ' fetch_otheripdet1 returns without assigning, Split gives one element and k is
            ' unchanged. The next pass then finds IpAddress(k) already in used_ip, trims path and
            ' steps k down.
            k_str = Split(fetch_otheripdet1(src_ip, strSrcIFaceProt, uip_index, uip_index2, k), "#")
            If UBound(k_str) >= 1 Then
                otheripdet1 = k_str(0)
                k = k_str(1)
            End If
            If otheripdet1 Then
                calculate_path()
                Exit Sub
            End If
        Loop
        ReDim IpAddress(0)
        uip_index = uip_index + 1
    End Sub

    ''' <summary>
    ''' Tries to extend the path from src1_ip by one hop, then searches the interfaces of the device
    ''' that hop lands on. It returns "True#k" once des_ip is reached, and "False#" with k minus one
    ''' after dropping path's last element when the hop exists but fails a check. While searching
    ''' on, it returns condfor_l1's reply for the last interface row read. It returns Nothing when
    ''' src1_ip has no usable next hop. uip_index and uip_index2 are ByVal, so the indices it
    ''' computes stay local.
    ''' </summary>
    Private Function fetch_otheripdet1(ByVal src1_ip As String, ByVal strSrcIFaceProt As String, ByVal uip_index As Integer, ByVal uip_index2 As Integer, ByVal k As Integer) As String
        ' THIS FETCHES ROUTE DETAILS FOR THE PREVIOUS IP WE USED.
        Dim src_device As String = ""
        Dim next_ip As String = ""
        Dim pnd_z As String
        Dim next_int_ip As String
        Dim route_src_int_ip As String = ""
        Dim nxt_ifacename As String = ""
        Dim preip_int_status As Boolean
        Dim bool_ucheck As Boolean
        Dim bool_up_route As Boolean
        Dim bool_export_check As Boolean
        Dim bool_ospf_nk As Boolean
        Dim sucess_flag As Boolean
        Dim nxt_intname As String
        Dim pip_index As Integer

        Dim oReader As OleDbDataReader
        Dim pnd_cr_z As Integer = 0
        Dim preip_sucess_flag As Boolean = False

        pnd_z = ""
        Dim ocmd As OleDbCommand

        ' This lookup does not filter on int_status; the next hop's state is checked with
        ' interfaceup_check instead.
        ocmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? ", con)
        ocmd.Parameters.AddWithValue("@interface_ip", If(src1_ip, ""))

        oReader = ocmd.ExecuteReader()

        If oReader.HasRows Then
            oReader.Read()
            preip_int_status = False
            ' Columns are read by position: 3 is next_dev (kept in src_device), 2
            ' next_interface_ip, 6 interface_group (pnd_z), 4 interface_name (route_src_int_ip)
            ' and 7 next_interface_name.
            src_device = oReader.Item(3)
            next_ip = oReader.Item(2)
            pnd_z = oReader.Item(6)
            route_src_int_ip = oReader.Item(4)
            nxt_ifacename = oReader.Item(7)
            If next_ip <> "" And next_ip <> "UA" Then
                next_int_ip = next_ip
                preip_int_status = interfaceup_check(next_int_ip)
            End If
        End If
        oReader.Close()
        sucess_flag = False
        For pip_index = 0 To UBound(src_ipaddress)
            If next_ip = src_ipaddress(pip_index) Then
                sucess_flag = True
                Exit For
            End If
        Next

        ' Here route_subnetcal is run on src1_ip, the address being expanded.
        If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" Then
            bool_ucheck = route_subnetcal(src1_ip)
        End If

        bool_up_route = True
        If strSrcIFaceProt = "r" Then
            bool_up_route = False
            If pnd_z <> "" Then
                bool_up_route = import_check(route_src_int_ip)
            End If
        End If

        bool_export_check = True
        If strSrcIFaceProt = "r" Then
            bool_export_check = False
            If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" Then
                bool_export_check = export_check(next_ip, src_device)
            End If
        End If

        bool_ospf_nk = True
        If strSrcIFaceProt = "o" Then
            bool_ospf_nk = False
            bool_ospf_nk = ospf_cond_check(src1_ip, next_ip, route_src_int_ip, nxt_ifacename)
        End If

        If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" And Not sucess_flag And bool_ucheck And preip_int_status And bool_up_route And bool_export_check And bool_ospf_nk Then

            ' Same append rule as in condfor_k: a trailing empty slot of path is reused, otherwise
            ' path grows by one.
            uip_index = uip_index + 1
            If path(UBound(path)) <> "" Then

                uip_index2 = UBound(path) + 1
            Else
                uip_index2 = UBound(path)
            End If

            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index2)
            used_ip(uip_index) = next_ip
            path(uip_index2) = next_ip
            ' CONDITION TO CHECK IF THE DESTINATION IP IS MATCHED.
            If next_ip = des_ip And preip_int_status And bool_ospf_nk Then
                preip_sucess_flag = True
                fetch_otheripdet1 = preip_sucess_flag & "#" & k
                Exit Function
            End If

            Dim ocmd_pnd As OleDbCommand

            ' Lists every interface on the device whose name equals next_dev, so des_ip can be
            ' found on another interface of the device the hop reaches.
            ocmd_pnd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
            ocmd_pnd.Parameters.AddWithValue("@dev_name", If(src_device, ""))
            oReader = ocmd_pnd.ExecuteReader()

            While oReader.Read()
                ' preip_int_status is reset for each row. Only an interface that is up, is not the
                ' arriving interface, and for protocol "o" passes ospf_area_cond_check can match
                ' des_ip.
                preip_int_status = False
                If oReader.Item(1) <> "" And oReader.Item(1) <> "UA" And oReader.Item(1) <> next_ip Then
                    next_int_ip = oReader.Item(1)
                    nxt_intname = oReader.Item(3)
                    preip_int_status = interfaceup_check(next_int_ip)
                    bool_ospf_nk = True
                    If strSrcIFaceProt = "o" Then
                        bool_ospf_nk = False
                        bool_ospf_nk = ospf_area_cond_check(next_ip, next_int_ip, nxt_ifacename, nxt_intname)
                    End If
                End If
                If oReader.Item(1) = des_ip And preip_int_status And bool_ospf_nk Then

                    preip_sucess_flag = True
                    fetch_otheripdet1 = preip_sucess_flag & "#" & k
                    oReader.Close()
                    Exit Function
                End If
                ' Each non-destination row recurses through condtocheckfor_l1 and condfor_l1 and
                ' overwrites the return value, so the reply reflects the last row.
                pnd_cr_z = condtocheckfor_l1(src_device, strSrcIFaceProt, next_ip, nxt_ifacename)
                fetch_otheripdet1 = condfor_l1(src_device, next_ip, strSrcIFaceProt, nxt_ifacename, pnd_cr_z, k)
            End While
            oReader.Close()

        ElseIf next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" Then

            ' Backing off: k moves to the previous candidate and path loses its last element. When
            ' called from condfor_k, that element is src1_ip itself.
            k = k - 1
            uip_index2 = UBound(path) - 1
            ReDim Preserve path(uip_index2)

            fetch_otheripdet1 = preip_sucess_flag & "#" & k
        End If

    End Function

    ''' <summary>
    ''' Returns True only when nexthop_ip1 is des_ip and interfaceup_check reports it up. Otherwise
    ''' it takes IpAddress(k), cuts path just before the first element equal to it, and returns
    ''' False; k is ByVal, so its decrement stays local.
    ''' </summary>
    Private Function condfor_liszero(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal k As Integer) As Boolean
        Dim int_status As Boolean
        Dim sp_intname As String

        int_status = False
        sp_intname = nexthop_ip1
        If sp_intname <> "" And sp_intname <> "UA" Then

            int_status = interfaceup_check(sp_intname)

        End If

        If nexthop_ip1 = des_ip And int_status Then

            condfor_liszero = True

        Else
            Dim src_ip1 As String
            ' GOTO PREVIOUS IP ADDRESS
            src_ip1 = IpAddress(k)

            k = k - 1
            Dim i As Integer
            ' If IpAddress(k) equals path(0), the cut to index -1 leaves path with no elements.
            For i = 0 To UBound(path)
                If path(i) = src_ip1 Then
                    ReDim Preserve path(i - 1)
                    Exit For
                End If
            Next
        End If

    End Function

End Class
