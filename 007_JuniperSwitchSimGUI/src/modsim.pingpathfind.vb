' Inserts a configuration statement into a nested Begin/End config file on disk, and answers ping
' requests by searching for a hop-by-hop route through interface tables read over the shared OLE
' DB Connection. AddStatement edits jconfig_tmp.jcf through jconfig_tmp1.jcf and then copies the
' result back. route_ping and route_ping_foripv6 succeed at once when the destination is one of
' the current device's own addresses; otherwise they reset all_paths and run the path search.
' path_find_dynamic takes the first hop from each source address, and condfor_k and
' fetch_otheripdet1 go deeper by passing "flag#k" strings between them. All of these share
' module-level state, including path, used_ip, IpAddress, in_check, cmd_status and DestinationIp,
' and a successful search ends in calculate_path.
Imports System.IO
Imports System.IO.File
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Net
Imports System.Net.Sockets

Partial Module modsim
    'oledb stuff

    Public Sub AddStatement(ByVal search_string As String, ByVal strStmtToSearch As String)
        ' Copies jconfig_tmp.jcf to jconfig_tmp1.jcf line by line. Inside the "Begin
        ' <system_device>" block it tracks nested Begin/End blocks to find the block whose
        ' space-joined tag path equals search_string, ignoring case. If that block has no "Begin
        ' <strStmtToSearch>" line, it inserts a Begin/End pair for it just before the block's
        ' closing End. The copy then replaces jconfig_tmp.jcf and config_modified is set.
        Dim i As Integer
        Dim j As Integer
        Dim arrStr() As String
        Dim strsSplit() As String

        'find the part of the config from "Begin statement in the search string" till the top most level "Begin statement in the search string"
        Dim search_string_first_level As String = ""
        Dim search_string_first_level_arr() As String

        Dim search_split As Integer
        Dim search_split1 As Integer
        Dim strLine As String
        Dim strBufferedLines As String = ""
        Dim arrLines() As String
        Dim search_begin As Integer
        Dim nestedbegin As Integer
        Dim currtag As String = ""
        Dim Lvl_config As Integer
        Dim nested_Lvl_config As Integer
        Dim bufferedtag As String = ""
        Dim search_string_arr() As String
        Dim search_string_spaced As String = search_string & " "
        Dim loop_count As Integer

        ' An empty search string still yields a two-element array of empty strings, so indexing
        ' search_string_arr later cannot fail. search_string goes back to empty, and InStr on an
        ' empty string returns 0, so no block ever matches and the file is rewritten unchanged.
        If search_string = "" Then
            search_string = " "
            search_string_arr = Split(search_string, " ")
            search_string = ""

        Else
            ' Example: "interfaces ge-0/0/0" plus the trailing space splits to ("interfaces",
            ' "ge-0/0/0", ""), one word per nesting depth.
            search_string_arr = Split(search_string_spaced, " ")
        End If

        ' Both targets are turned into whole lines so they can be compared with trimmed config
        ' lines.
        strStmtToSearch = "Begin " & strStmtToSearch
        Dim start_begin As String = system_device
        start_begin = "Begin " & start_begin

        strLine = ""
        ' Input and output go to separate temp files; the output is copied back over the input
        ' after the scan.
        Dim intFile1 As Integer = FreeFile()
        FileOpen(intFile1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        Dim intFile2 As Integer = FreeFile()
        FileOpen(intFile2, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)

        Do While Not EOF(intFile1)
            strLine = LineInput(intFile1) ' Read line into variable.

            ' Lines before the device's top-level Begin line are copied as they are; once it is
            ' found, the inner loop consumes the rest of the file.
            If strLine = start_begin Then
                PrintLine(intFile2, strLine)

                Do While Not EOF(intFile1)
                    strLine = LineInput(intFile1) ' Read line into variable.

                    If InStr(strLine, "Begin") Then ' Check value of variable.
                        strsSplit = Split(Trim(strLine), " ")

                        ' The tag for a Begin line is the words after "Begin", prefixed by the
                        ' path matched so far. At top level, "  Begin interfaces" gives
                        ' "interfaces"; once that matches, "  Begin ge-0/0/0" gives "interfaces
                        ' ge-0/0/0".
                        If search_string_first_level = "" Then

                            If UBound(strsSplit) > 0 Then
                                bufferedtag = strsSplit(1)
                            End If

                            For i = 2 To UBound(strsSplit)
                                bufferedtag = bufferedtag & " " & strsSplit(i)

                            Next i
                        Else
                            bufferedtag = search_string_first_level
                            For i = 1 To UBound(strsSplit)
                                bufferedtag = bufferedtag & " " & strsSplit(i)
                            Next i

                        End If

                        search_string_first_level_arr = Split(bufferedtag, " ")

                        ' Descends only outside any skipped block (search_begin = 0) and only when
                        ' the tag path is a substring of search_string. The next test compares the
                        ' last word at the same depth, so "interfaces ge-0/0" is not taken for
                        ' "interfaces ge-0/0/0" because "ge-0/0" differs from "ge-0/0/0".
                        If InStr(search_string, bufferedtag) <> 0 And search_begin = 0 Then

                            If search_string_arr(UBound(search_string_first_level_arr)) = search_string_first_level_arr(UBound(search_string_first_level_arr)) Then
                                ' A matched level becomes the new path prefix, and its opening
                                ' line is appended to the module-level cmds_show array.
                                search_string_first_level = bufferedtag

                                ReDim Preserve cmds_show(UBound(cmds_show) + 1)
                                cmds_show(UBound(cmds_show)) = strLine

                                ' Only a full match with the search path starts the insertion
                                ' scan; a partial match just prints the line and keeps descending.
                                If StrComp(search_string, bufferedtag, vbTextCompare) = 0 Then
                                    PrintLine(intFile2, strLine)
                                    ' Lvl_config counts blocks opened inside the target block, so
                                    ' only the End at depth 0 is treated as the target block's own
                                    ' End.
                                    Lvl_config = 0
                                    nested_Lvl_config = 0

                                    Do While Not EOF(intFile1)
                                        strLine = LineInput(intFile1) ' Read line into variable.

                                        currtag = Trim(strLine)
                                        ' When the statement already exists at any depth inside
                                        ' the target block, the rest is copied verbatim and
                                        ' nothing is inserted, so repeated calls do not duplicate
                                        ' it.
                                        If currtag = strStmtToSearch Then
                                            PrintLine(intFile2, strLine)
                                            Do While Not EOF(intFile1)
                                                strLine = LineInput(intFile1)
                                                PrintLine(intFile2, strLine)
                                            Loop
                                            ' Exit Do leaves only this scan loop; the enclosing
                                            ' loops then end because the input is at EOF.
                                            Exit Do
                                        ElseIf InStr(currtag, "Begin") Then
                                            PrintLine(intFile2, strLine)
                                            Lvl_config = Lvl_config + 1
                                        ElseIf InStr(currtag, "End") <> 0 And Lvl_config <> 0 Then
                                            PrintLine(intFile2, strLine)
                                            Lvl_config = Lvl_config - 1

                                        ElseIf InStr(currtag, "End") <> 0 And Lvl_config = 0 Then
                                            ' The new pair is indented to the End line's 1-based
                                            ' position plus 4. An End after 4 spaces gives InStr
                                            ' 5, so the inserted lines get 9 spaces.
                                            PrintLine(intFile2, Space(InStr(strLine, "End") + 4) & strStmtToSearch)
                                            PrintLine(intFile2, Space(InStr(strLine, "End") + 4) & "End")
                                            PrintLine(intFile2, strLine)
                                            Do While Not EOF(intFile1)
                                                strLine = LineInput(intFile1)
                                                PrintLine(intFile2, strLine)
                                            Loop
                                            Exit Do
                                        Else

                                            PrintLine(intFile2, strLine)

                                        End If

                                    Loop

                                Else
                                    PrintLine(intFile2, strLine)


                                End If

                            Else
                                ' The tag is a substring of the search path but the word at its
                                ' depth differs, so the block is skipped; search_begin counts the
                                ' open skipped blocks.
                                PrintLine(intFile2, strLine)
                                search_begin = search_begin + 1

                            End If

                        Else
                            ' Tags off the search path, and every Begin inside a skipped block,
                            ' raise search_begin so their End lines are balanced below.
                            PrintLine(intFile2, strLine)
                            search_begin = search_begin + 1

                        End If

                    ElseIf InStr(strLine, "End") <> 0 And search_begin <> 0 Then
                        search_begin = search_begin - 1
                        PrintLine(intFile2, strLine)

                    ElseIf InStr(strLine, "End") <> 0 And search_begin = 0 Then
                        PrintLine(intFile2, strLine)

                    Else

                        PrintLine(intFile2, strLine)

                    End If


                Loop

            Else
                PrintLine(intFile2, strLine)
            End If

        Loop

        FileClose(intFile1)
        FileClose(intFile2)

        'don't write to  the True config , to avoid missing part of config

        intFile1 = FreeFile()
        ' Copies jconfig_tmp1.jcf back over jconfig_tmp.jcf line by line, so readers of
        ' jconfig_tmp.jcf see the insertion.
        FileOpen(intFile1, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        intFile2 = FreeFile()
        FileOpen(intFile2, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)

        Do While Not EOF(intFile2)
            strLine = LineInput(intFile2) ' Read line into variable.
            PrintLine(intFile1, strLine)


        Loop

        FileClose(intFile1)
        FileClose(intFile2)

        '***************************    
        config_modified = True


    End Sub

    '****************************************************
    Private Function route_ping() As Boolean
        ' Answers an IPv4 ping from system_device. It succeeds at once with canned success text
        ' when DestinationIp is one of the device's own interfaces with int_status true. Otherwise
        ' it runs path_find_dynamic and succeeds when all_paths grew past its single starting
        ' slot.
        Dim ret As Boolean = False
        Dim source_index, des_index, path_endsbutnextdevna_uaorna, path_in_out_interface, strbegindir_count As Integer
        source_index = 0
        des_index = 0

        'fetch the next device index for the selected source and destination index
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader()

        While reader.Read()

            ' Reader values are Objects compared through late binding; int_status must be True for
            ' the local interface to count.
            If reader(1) = DestinationIp And reader(0) = system_device And reader(1) <> "UA" And reader(2) = True Then

                cmd_status =
                    vbCrLf & "Type escape sequence to abort." & vbCrLf _
                    & "Sending 5,100-byte ICMP Echos to  " & DestinationIp & " ," & vbCrLf _
                    & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf _
                    & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                ret = True
                ' The reader is closed before returning so the shared Connection is free for the
                ' next command.
                reader.Close()
                Return ret

            End If

        End While

        reader.Close()
        Dim coun_index As Integer
        coun_index = 0

        ' all_paths_ind and all_paths are reset to one element each, so UBound(all_paths) > 0
        ' afterwards means the search added at least one path.
        ReDim all_paths_ind(coun_index)

        all_paths_ind(coun_index) = 0

        'find the list of all paths

        ReDim all_paths(0)
        path_find_dynamic()

        If UBound(all_paths) > 0 Then
            ret = True
        Else
            ret = False
        End If


        ' Clears the module-level hop variables after a search; the early local return leaves them
        ' unchanged.
        ip_next = ""
        ip_prev = ""
        ip_current = ""

        Return ret
    End Function

    '****************************************************
    Private Function route_ping_foripv6() As Boolean
        ' Same flow as route_ping for IPv6. Device addresses come from IPV6_Info_pmt joined on ref
        ' with no interface status check, and path_find_dynamic_foripv6 does the search.
        Dim ret As Boolean = False
        Dim source_index, des_index, path_endsbutnextdevna_uaorna, path_in_out_interface, strbegindir_count As Integer
        source_index = 0
        des_index = 0

        'fetch the next device index for the selected source and destination index
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref", Connection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader()

        While reader.Read()

            If reader(1) = DestinationIp And reader(0) = system_device And reader(1) <> "UA" Then

                cmd_status =
                    vbCrLf & "Type escape sequence to abort." & vbCrLf _
                    & "Sending 5,100-byte ICMP Echos to  " & DestinationIp & " ," & vbCrLf _
                    & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf _
                    & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                ret = True
                reader.Close()
                Return ret

            ElseIf (DestinationIp = "::1") Or (DestinationIp = "0000:0000:0000:0000:0000:0000:0000:0001") Or (DestinationIp = "0:0:0:0:0:0:0:1") Then
                cmd_status =
                    vbCrLf & "Type escape sequence to abort." & vbCrLf _
                    & "Sending 5,100-byte ICMP Echos to  " & DestinationIp & " ," & vbCrLf _
                    & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf _
                    & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                ret = True
                reader.Close()
                Return ret
            End If

        End While

        reader.Close()
        Dim coun_index As Integer
        coun_index = 0

        ReDim all_paths_ind(coun_index)

        all_paths_ind(coun_index) = 0

        ReDim all_paths(0)
        path_find_dynamic_foripv6()

        If UBound(all_paths) > 0 Then
            ret = True
        Else
            ret = False
        End If


        ip_next = ""
        ip_prev = ""
        ip_current = ""

        Return ret
    End Function

    ''' <summary>
    ''' Returns the interface_protocol code stored for an interface address in
    ''' interface_details_temp; callers compare it with "r" and "o". Only the first row is read, and
    ''' Read's result is not checked, so an address with no row raises an exception when the column
    ''' is accessed.
    ''' </summary>
    Private Function functo_retsourceprotocol(ByVal srcint_ip As String) As String

        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT interface_protocol from interface_details_temp where interface_ip = ?", Connection)
        ' If(x, "") passes an empty string in place of Nothing.
        cmd.Parameters.AddWithValue("@interface_ip", If(srcint_ip, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        functo_retsourceprotocol = reader("interface_protocol")
        reader.Close()

    End Function

    Public Sub path_find_dynamic()
        ' Starts a path at each address of the source device and follows that interface's
        ' next_interface_ip link one hop. When every check passes, the hop is appended to path and
        ' used_ip. The search stops at the destination; otherwise fetch_otheripdet, or
        ' condtocheckfor_l with condfor_l, continues from there. path is rebuilt for each source
        ' address, while used_ip keeps growing across them.
        Dim count_ipaddress As Integer
        Dim countrow_temp As Integer
        Dim src_ip As String
        Dim strSrcIFaceProt As String
        Dim used_ip_flag As Boolean
        Dim inc As Integer
        Dim count_2 As Integer
        Dim linklocal_ip As String
        Dim inbound_filter_check As Boolean
        Dim ip_used_check As Boolean
        Dim interface_up As Boolean
        Dim olddb_area As Boolean
        Dim i As Integer
        Dim oldb_import As Boolean
        Dim oldb_export As Boolean
        Dim oldb_ospf As Boolean
        ' This local ip_next hides the module-level one that route_ping clears.
        Dim ip_next As String = ""
        Dim strDestIFaceAddrFamW As String = ""
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim ip_next_interface_group As String = ""
        Dim ip_next_interface_import As String = ""
        Dim ip_next_interface_export As String = ""
        Dim ip_next_interface_ospf As String = ""
        Dim src_interface_name As String = ""

        Dim NewLI3 As Integer

        Dim strDestIFaceName As String = ""

        ReDim path(0)
        ReDim used_ip(0)
        'find the interface ip of the interfaces present in the source device
        count_ipaddress = functo_ret_srcipaddress()

        ' A count of zero or less from functo_ret_srcipaddress is reported as an uncommitted
        ' configuration, and nothing is searched.
        If count_ipaddress > 0 Then
            For src_ipaddress_inc As Integer = 0 To UBound(src_ipaddress)
                src_ip = src_ipaddress(src_ipaddress_inc)
                source_ip = src_ip

                strSrcIFaceProt = ""
                strSrcIFaceProt = functo_retsourceprotocol(src_ip)

                countrow_temp = 0
                used_ip_flag = False

                ' count_2 carries over between source addresses, so used_ip keeps earlier entries
                ' while path restarts with one slot.
                ReDim Preserve used_ip(count_2)
                ReDim path(countrow_temp)

                For used_ip_inc As Integer = 0 To UBound(used_ip)
                    If src_ip = used_ip(used_ip_inc) Then
                        used_ip_flag = True
                        Exit For
                    End If
                Next

                ip_next = ""
                strDestIFaceName = ""
                src_interface_name = ""
                strDestIFaceAddrFamW = ""

                'fetch the next device's interface ip of the source device from interface_ip database
                If used_ip_flag = False Then
                    ' An empty current slot is filled in place rather than appended after, so the
                    ' first source lands in used_ip(0) and the next unused source goes to count_2
                    ' + 1.
                    If used_ip(count_2) <> "" Then
                        count_2 = count_2 + 1
                        ReDim Preserve used_ip(count_2)
                    End If
                    used_ip(count_2) = src_ip
                    path(countrow_temp) = src_ip
                    ' Only interfaces with int_status true are read. Columns 2, 3, 4, 6 and 7 give
                    ' the neighbour address, neighbour device, this interface's name, its group
                    ' and the neighbour interface name. With no row, ip_next stays empty and the
                    ' hop is rejected below.
                    cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? and interface_details_pmt.int_status = true", Connection)
                    cmd.Parameters.AddWithValue("@interface_ip", If(src_ip, ""))
                    reader = cmd.ExecuteReader()
                    ip_next_interface_group = ""
                    If reader.HasRows = True Then

                        reader.Read()
                        strDestIFaceName = reader(3)
                        ip_next = reader(2)
                        ip_next_interface_group = reader(6)
                        src_interface_name = reader(4)

                        strDestIFaceAddrFamW = reader(7)

                    End If

                    reader.Close()

                End If


                interface_up = False

                ' "UA", "NA" and an empty string mark an interface with no usable neighbour; the
                ' up and area checks run only for a real address.
                If ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" Then
                    interface_up = interfaceup_check(ip_next)

                    olddb_area = route_subnetcal(ip_next)

                End If

                ip_used_check = False

                ' A neighbour that is one of the source device's own addresses is rejected.
                For src_ip_inc As Integer = 0 To UBound(src_ipaddress)
                    If ip_next = src_ipaddress(src_ip_inc) Then
                        ip_used_check = True
                        Exit For
                    End If
                Next

                ' For protocol "r", the import check starts false and passes only when the
                ' interface has a group and import_check accepts its name; for other protocols it
                ' is true.
                oldb_import = True
                If strSrcIFaceProt = "r" Then
                    oldb_import = False

                    If ip_next_interface_group <> "" Then
                        oldb_import = import_check(src_interface_name)
                    End If
                End If

                oldb_export = True
                ' Likewise, for "r" the export check passes only for a real neighbour that
                ' export_check accepts with the neighbour device name.
                If strSrcIFaceProt = "r" Then
                    oldb_export = False
                    If ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" Then
                        oldb_export = export_check(ip_next, strDestIFaceName)

                    End If
                End If

                oldb_ospf = True
                ' For "o", the hop also needs ospf_cond_check on both addresses and both interface
                ' names.
                If strSrcIFaceProt = "o" Then
                    oldb_ospf = False
                    oldb_ospf = ospf_cond_check(src_ip, ip_next, src_interface_name, strDestIFaceAddrFamW)

                End If

                in_check = True

                ' in_check holds the module-level result of the inbound filter check for the
                ' neighbour address.
                in_check = input_output_filtercheck(ip_next, "inbound_check")

                ' The hop is taken only if every check passes; a rejected source leaves path at
                ' its single entry and the loop moves on to the next source.
                If ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" And ip_used_check = False And olddb_area = True And interface_up = True And oldb_import = True And oldb_export = True And oldb_ospf = True And in_check = True Then

                    count_2 = count_2 + 1

                    countrow_temp = countrow_temp + 1

                    countrow_temp = countrow_temp
                    ReDim Preserve used_ip(count_2)
                    ReDim Preserve path(countrow_temp)

                    used_ip(count_2) = ip_next
                    path(countrow_temp) = ip_next

                    ' Reaching DestinationIp ends the whole search, including any source addresses
                    ' not yet tried.
                    If ip_next = DestinationIp Then
                        calculate_path()
                        Exit Sub
                    End If

                    ' A True result from fetch_otheripdet for this neighbour also ends the search
                    ' through calculate_path.
                    If fetch_otheripdet(strDestIFaceName, ip_next, strSrcIFaceProt, strDestIFaceAddrFamW) = True Then
                        calculate_path()
                        Exit Sub
                    End If

                    ' count_ipaddress is reused here; the For bounds were fixed from
                    ' src_ipaddress, so the loop is unaffected. The count and the current path and
                    ' used_ip indices go to condfor_l.
                    count_ipaddress = condtocheckfor_l(strDestIFaceName, ip_next, strSrcIFaceProt, strDestIFaceAddrFamW)
                    condfor_l(strDestIFaceName, ip_next, strSrcIFaceProt, strDestIFaceAddrFamW, count_ipaddress, countrow_temp, count_2)

                End If

            Next

        Else
            cmd_status = "Configuration is not committed to the database"
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Walks the candidate addresses in IpAddress from index k down to 0. Each candidate not yet in
    ''' used_ip is appended to path and used_ip, then explored by fetch_otheripdet1, which returns
    ''' "flag#k". A True flag ends the search through calculate_path. uip_index is ByVal, so its
    ''' increments stay local while used_ip and path grow at module level.
    ''' </summary>
    Private Sub condfor_k(k As Integer, uip_index As Integer, strSrcIFaceProt As String)
        Dim ip_next As String
        Dim used_ip_flag As Boolean
        Dim split_path_index As Integer
        Dim other_ip_details As String = ""
        Dim calculate_path_flag As Boolean = False


        '****************************************************************************************************************
        While k >= 0

            ip_next = IpAddress(k)

            used_ip_flag = False
            ' Skips down past used candidates, cutting path back to just before each one; path (A,
            ' B, C) with candidate B becomes (A).
            While k >= 0
                ip_next = IpAddress(k)

                For used_ip_inc As Integer = 0 To UBound(used_ip)
                    If ip_next = used_ip(used_ip_inc) Then
                        used_ip_flag = True
                        Exit For
                    End If
                Next

                'if the ip address is a part of source ip or used ip previously,then remove it from the path
                If used_ip_flag = True Then
                    used_ip_flag = False
                    ' A candidate at path(0) resets path to one empty slot instead of
                    ' redimensioning it to -1.
                    If path(0) = ip_next Then
                        ReDim path(0)
                    Else
                        For path_inc As Integer = 0 To UBound(path)
                            If path(path_inc) = ip_next Then
                                ReDim Preserve path(path_inc - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1

                Else
                    uip_index = uip_index + 1
                    ' A trailing empty slot, as left by ReDim path(0), is reused rather than
                    ' appended after.
                    If path(UBound(path)) <> "" Then
                        split_path_index = UBound(path) + 1
                    Else
                        split_path_index = UBound(path)
                    End If

                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(split_path_index)
                    used_ip(uip_index) = ip_next
                    path(split_path_index) = ip_next

                    Exit While
                End If


            End While

            ' Every candidate was already used, so nothing more is explored.
            If k < 0 Then
                Exit While
            End If

            other_ip_details = fetch_otheripdet1(ip_next, strSrcIFaceProt, uip_index, split_path_index, k)

            Dim other_ip_details_array() As String = Split(other_ip_details, "#")

            ' The result looks like "False#3", and the flag and new k are converted implicitly. A
            ' Nothing or empty result leaves k unchanged, so the next pass finds the same
            ' candidate in used_ip, cuts path before it and moves to k - 1.
            If other_ip_details <> "" Then
                calculate_path_flag = other_ip_details_array(0)
                k = other_ip_details_array(1)
            End If

            If calculate_path_flag = True Then
                calculate_path()
                Exit Sub
            End If


        End While

        ' IpAddress is reset to one slot when the walk ends without reaching the destination.
        ReDim IpAddress(0)
        uip_index = uip_index + 1

    End Sub


    ''' <summary>
    ''' Tries one hop from src1_ip, the candidate condfor_k just appended. It looks up src1_ip's
    ''' neighbour, applies the same checks as path_find_dynamic and, if they pass, appends the
    ''' neighbour. It returns "True#k" when the neighbour, or another up interface on the
    ''' neighbour's device, is DestinationIp; otherwise it returns condfor_l1's string. A real
    ''' neighbour that fails a check drops the last path entry and returns "False#" with k - 1, and
    ''' an empty, "UA" or "NA" neighbour returns Nothing.
    ''' </summary>
    Private Function fetch_otheripdet1(ByVal src1_ip As String, ByVal strSrcIFaceProt As String, ByVal uip_index As Integer, ByVal uip_index2 As Integer, ByVal k As Integer) As String
        Dim src_dev As String
        Dim ip_next As String = ""
        Dim interface_up As Boolean
        Dim used_ip_flag As Boolean
        Dim other_ipaddress As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim olddb_area As Boolean
        Dim src_dev_go As String
        Dim ip_to_other_dev As String
        Dim oldb_import As Boolean
        Dim oldb_export As Boolean
        Dim olddb_ospf As Boolean
        Dim dest_interface_name As String = ""
        Dim other_interface_name As String

        Dim next_dev As String = ""

        Dim ip_next_interface_group As String = ""
        Dim ip_next_interface_import As String = ""
        Dim ip_next_interface_export As String = ""
        Dim ip_next_interface_ospf As String = ""
        Dim src_interface_name As String = ""


        Dim other_dev_next_interface_group As String
        Dim used_ip_difdev_flag As Boolean
        Dim uip_index_difdev As Integer
        Dim loop_count As Integer = 0
        Dim calculate_path_difdev_flag As Boolean = False
        Dim calculate_path_difdev As String = ""
        Dim calculate_path_flag_difdev As Boolean = False
        Dim add_to_olddb As Boolean = False


        ' Unlike the first hop in path_find_dynamic, this lookup has no int_status filter;
        ' interfaceup_check is run on the neighbour address instead, when it is neither empty nor
        ' "UA".
        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.interface_name,interface_details_pmt.int_status,interface_details_pmt.interface_group,interface_details_pmt.next_interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", Connection)
        cmd.Parameters.AddWithValue("@interface_ip", If(src1_ip, ""))
        reader = cmd.ExecuteReader()

        If reader.HasRows Then

            reader.Read()

            interface_up = False

            next_dev = reader(3)
            ip_next = reader(2)
            ip_next_interface_group = reader(6)
            src_interface_name = reader(4)
            dest_interface_name = reader(7)

            If ip_next <> "" And ip_next <> "UA" Then
                other_ipaddress = ip_next
                interface_up = interfaceup_check(other_ipaddress)

            End If
        End If

        reader.Close()

        used_ip_flag = False

        ' The neighbour is rejected if it belongs to the source device.
        For count_2 As Integer = 0 To UBound(src_ipaddress)
            If ip_next = src_ipaddress(count_2) Then
                used_ip_flag = True
                Exit For
            End If
        Next

        If ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" Then
            ' Here the area check is run on src1_ip, not on the neighbour address.
            olddb_area = route_subnetcal(src1_ip)
        End If

        oldb_import = True
        If strSrcIFaceProt = "r" Then
            oldb_import = False
            If ip_next_interface_group <> "" Then
                oldb_import = import_check(src_interface_name)
            End If
        End If

        oldb_export = True
        If strSrcIFaceProt = "r" Then
            oldb_export = False
            If ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" Then
                oldb_export = export_check(ip_next, next_dev)
            End If
        End If


        in_check = input_output_filtercheck(ip_next, "inbound_check")

        olddb_ospf = True
        If strSrcIFaceProt = "o" Then
            olddb_ospf = False
            olddb_ospf = ospf_cond_check(src1_ip, ip_next, src_interface_name, dest_interface_name)

        End If

        If ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" And used_ip_flag = False And olddb_area = True And interface_up = True And oldb_import = True And oldb_export = True And olddb_ospf = True And in_check = True Then
            uip_index = uip_index + 1

            ' A trailing empty path slot is reused, as in condfor_k.
            If path(UBound(path)) <> "" Then
                uip_index2 = UBound(path) + 1
            Else
                uip_index2 = UBound(path)
            End If

            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index2)

            used_ip(uip_index) = ip_next
            path(uip_index2) = ip_next

            ' interface_up and olddb_ospf must already be true to get here, so this reduces to the
            ' destination test.
            If ip_next = DestinationIp And interface_up = True And olddb_ospf = True Then
                calculate_path_flag_difdev = True
                calculate_path_difdev = CStr(calculate_path_flag_difdev) & "#" & CStr(k)
                fetch_otheripdet1 = calculate_path_difdev
            Else
                ' Scans every interface of the neighbour's device. Any other address that is up,
                ' passes ospf_area_cond_check when the protocol is "o", and equals DestinationIp
                ' counts as reaching the destination.
                cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", Connection)
                cmd.Parameters.AddWithValue("@dev_name", If(next_dev, ""))
                reader = cmd.ExecuteReader()

                While reader.Read()

                    ' interface_up is reset for each row, so the row for ip_next itself and rows
                    ' skipped by the test below cannot match.
                    interface_up = False

                    If reader(1) <> "" And reader(1) <> "UA" And reader(1) <> ip_next Then
                        other_ipaddress = reader(1)
                        other_interface_name = reader(3)

                        interface_up = interfaceup_check(other_ipaddress)

                        olddb_ospf = True
                        If strSrcIFaceProt = "o" Then
                            olddb_ospf = False
                            olddb_ospf = ospf_area_cond_check(ip_next, other_ipaddress, dest_interface_name, other_interface_name)

                        End If
                    End If

                    If reader(1) = DestinationIp And interface_up = True And olddb_ospf = True Then
                        calculate_path_flag_difdev = True
                        calculate_path_difdev = CStr(calculate_path_flag_difdev) & "#" & CStr(k)
                        fetch_otheripdet1 = calculate_path_difdev
                        reader.Close()
                        Exit Function
                    End If

                End While

                reader.Close()

                ' No interface on the device matched; the count from condtocheckfor_l1 and k go to
                ' condfor_l1, whose "flag#k" string is returned unchanged.
                loop_count = condtocheckfor_l1(next_dev, strSrcIFaceProt, ip_next, dest_interface_name)

                calculate_path_difdev = condfor_l1(next_dev, ip_next, strSrcIFaceProt, dest_interface_name, loop_count, k)
                fetch_otheripdet1 = calculate_path_difdev

            End If

        ElseIf ip_next <> "UA" And ip_next <> "" And ip_next <> "NA" Then
            ' The hop is abandoned by dropping path's last entry, the src1_ip appended by
            ' condfor_k, and returning "False#" with k - 1; k = 3 gives "False#2". The entry stays
            ' in used_ip.
            k = k - 1

            uip_index2 = UBound(path) - 1
            ReDim Preserve path(uip_index2)

            calculate_path_difdev = CStr(calculate_path_flag_difdev) & "#" & CStr(k)
            fetch_otheripdet1 = calculate_path_difdev

        End If

    End Function

End Module
