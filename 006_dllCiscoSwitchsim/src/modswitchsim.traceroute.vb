' Simulates a router traceroute to a typed address or host name and puts canned console-style
' output in the module-level response. The entry routines choose starting devices, either
' deviceused or each router from mast_rout_lookup. They expand the target through mast_lookup into
' candidate interface addresses and call route_trace on each until one succeeds. route_trace
' either finds the target on the start device itself, or builds candidate paths in all_paths
' through path_find, picks the lowest summed metric with find_shortpath and writes one trace line
' per hop. Module fields such as src_dev, start_dev, ping_success, ping_same and the path arrays
' carry state between these calls, so each entry routine sets src_dev and start_dev first and
' clears them at the end.
Imports System.Data.OleDb
Partial Module modswitchsim

    '===============================================start of code for trace route===============================
    Private Sub procfor_traceroute_whenipaddresstyped_forrouter(ByVal ip_add As String)
        ' Traces from the device in use to a typed address. src_dev is where path building starts,
        ' and start_dev is the device checked for a same-device match.
        src_dev = deviceused
        start_dev = deviceused
        Dim ip_add_actual As String
        Dim int_ips(0) As String
        src_dev = deviceused
        start_dev = deviceused
        ' ip_add_actual keeps the typed address, so route_trace can add a final hop line for it
        ' when the traced interface address differs.
        ip_add_actual = ip_add
        ' This code reads candidate addresses from slots 1 to UBound of the result and ignores
        ' slot 0. An upper bound of 0 means there are no alternatives, so the typed address is
        ' traced as it is.
        int_ips = mast_lookup(ip_add)
        If UBound(int_ips) > 0 Then
            ' Candidates are tried in order, and the first one that yields a route ends the loop;
            ' later candidates are not traced.
            For j As Integer = 1 To UBound(int_ips)
                ip_add = int_ips(j)
                ping_success = route_trace(ip_add, ip_add_actual)
                If ping_success = True Then
                    Exit For
                End If
            Next
        Else
            ping_success = route_trace(ip_add, ip_add_actual)
        End If
        ' Only failure writes response here; on success response already holds the trace text that
        ' route_trace built.
        If ping_success = False Then
            response = vbCrLf & "Trying " & ip_add_actual & vbCrLf & "% Destination unreachable; gateway or host down"
        End If
        ' Clearing the shared start fields keeps a later command from starting at this device.
        src_dev = ""
        start_dev = ""
    End Sub

    '==================================================End of code fortrace route===========================

    Private Sub condfor_tracerout_when_devind_isnot_two(ByVal host_name As String, ByVal strquerysplit As String)
        ' Traces to a named host by reading its interface addresses through the device and address
        ' table join. Rows are read in order, and each row whose address is neither empty nor "UA"
        ' is traced; reading stops as soon as ping_success becomes True. dev_used_ind decides
        ' whether every router from mast_rout_lookup is tried as a starting point or only
        ' deviceused.
        Dim int_dev_names, rip_dev_names As OleDbDataReader
        Dim cmdip As OleDbCommand
        Dim address_from_table As String
        Dim add_exists_in_table As Boolean
        Dim rip_mast(0), int_ips(0) As String
        cmdip = New OleDbCommand("SELECT [" & _
            SwitchDeviceTable & "].[dev_name], [" & _
            swiptbl & "].[ip] FROM " & _
            SwitchDeviceTable & " INNER JOIN " & _
            swiptbl & " ON [" & _
            SwitchDeviceTable & "].[dev_no]=[" & _
            swiptbl & "].[ref] where [" & _
            SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        ' If() sends a Nothing host name as an empty string.
        cmdip.Parameters.AddWithValue("?", If(host_name, ""))
        int_dev_names = cmdip.ExecuteReader
        ' The flag separates "host has no usable address" from a failed trace; both end with the
        ' unreachable message below.
        add_exists_in_table = False
        While int_dev_names.Read()
            If int_dev_names.Item(1) <> "" And int_dev_names.Item(1) <> "UA" Then
                address_from_table = int_dev_names.Item(1)
                add_exists_in_table = True
                ' For any dev_used_ind other than 1, each listed router is tried as the source in
                ' turn, and the first one that reaches the host wins.
                If dev_used_ind <> 1 Then
                    ' ping_same is reset here because function_for_pingsame_device sets it to True
                    ' and does not clear it.
                    ping_same = False
                    rip_mast = mast_rout_lookup()
                    If UBound(rip_mast) > 0 Then
                        For i As Integer = 1 To UBound(rip_mast)
                            src_dev = rip_mast(i)
                            start_dev = rip_mast(i)
                            Dim ip_add_actual As String
                            ip_add_actual = address_from_table
                            int_ips = mast_lookup(address_from_table)
                            If UBound(int_ips) > 0 Then
                                For j As Integer = 1 To UBound(int_ips)
                                    ping_success = route_trace(int_ips(j), ip_add_actual)
                                    If ping_success = True Then
                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_trace(address_from_table, ip_add_actual)
                            End If
                            If ping_success = True Then

                                ' When the winning source is another device and the target was not
                                ' on the source itself, a simulated successful ping to that
                                ' source's mast_ip from sw_riplist is placed before the trace
                                ' text. src_dev is compared as route_trace left it, and the path
                                ' walk there may have reassigned it. With no sw_riplist row, the
                                ' ping line names an empty address.
                                If src_dev <> deviceused And ping_same = False Then
                                    Dim rip_mast_ip As String = ""
                                    Dim com_int_dev_names As New OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", Connection)
                                    com_int_dev_names.Parameters.AddWithValue("?", If(src_dev, ""))
                                    rip_dev_names = com_int_dev_names.ExecuteReader()
                                    If rip_dev_names.HasRows Then
                                        rip_dev_names.Read()
                                        rip_mast_ip = rip_dev_names.Item(0)
                                    End If
                                    rip_dev_names.Close()
                                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & rip_mast_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" & vbCrLf & vbCrLf & response & vbCrLf

                                End If
                                ' Exit For stops at the first source that succeeds, and the Exit
                                ' While further down then stops reading host rows.
                                Exit For
                            End If
                        Next
                    End If
                Else
                    ' With dev_used_ind equal to 1, only the device in use is the source, the same
                    ' as in procfor_traceroute_whenipaddresstyped_forrouter.
                    src_dev = deviceused
                    start_dev = deviceused
                    Dim ip_add_actual As String
                    ip_add_actual = address_from_table
                    int_ips = mast_lookup(address_from_table)
                    If UBound(int_ips) > 0 Then
                        For j As Integer = 1 To UBound(int_ips)
                            address_from_table = int_ips(j)
                            ping_success = route_trace(address_from_table, ip_add_actual)
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_trace(address_from_table, ip_add_actual)
                    End If

                End If
            End If
            If ping_success = True Then
                Exit While
            End If
        End While
        int_dev_names.Close()
        ' strquerysplit, the text the user typed, is echoed instead of the table address.
        If add_exists_in_table = False Or ping_success = False Then
            response = vbCrLf & "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        End If
        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Same flow as condfor_tracerout_when_devind_isnot_two, but the host's single address comes
    ''' from functo_ret_switchipaddress instead of a table join. An address that is empty, "UA" or
    ''' "Unassigned" in any letter case counts as unassigned and leads straight to the unreachable
    ''' message.
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_istwo(ByVal host_name As String, ByVal strquerysplit As String)
        Dim avd_task_completed As Boolean
        Dim rip_mast(0), int_ips(0) As String
        Dim address_from_table, ip_add_actual As String
        address_from_table = functo_ret_switchipaddress(host_name)
        If address_from_table <> "" And address_from_table <> "UA" And StrComp(address_from_table, "Unassigned", CompareMethod.Text) <> 0 Then
            ' avd_task_completed only records that a usable address was found; whether the trace
            ' succeeded is judged by ping_success.
            avd_task_completed = True
            If dev_used_ind <> 1 Then
                ping_same = False
                rip_mast = mast_rout_lookup()
                If UBound(rip_mast) > 0 Then
                    For i As Integer = 1 To UBound(rip_mast)
                        src_dev = rip_mast(i)
                        start_dev = rip_mast(i)
                        ip_add_actual = address_from_table
                        int_ips = mast_lookup(address_from_table)
                        If UBound(int_ips) > 0 Then
                            For j As Integer = 1 To UBound(int_ips)
                                ping_success = route_trace(int_ips(j), ip_add_actual)
                                If ping_success = True Then
                                    Exit For
                                End If
                            Next
                        Else
                            ping_success = route_trace(address_from_table, ip_add_actual)
                        End If
                        If ping_success = True Then
                            ' Places a simulated ping to the source router's mast_ip before the
                            ' trace, as in the other host-name routine.
                            If src_dev <> deviceused And ping_same = False Then
                                Dim int_dev_names As OleDbDataReader
                                Dim rip_mast_ip As String = ""
                                Dim com_int_dev_names As New OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", Connection)
                                com_int_dev_names.Parameters.AddWithValue("?", If(src_dev, ""))
                                int_dev_names = com_int_dev_names.ExecuteReader()
                                If int_dev_names.HasRows Then
                                    int_dev_names.Read()
                                    rip_mast_ip = int_dev_names.Item(0)
                                End If
                                int_dev_names.Close()
                                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & rip_mast_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" & vbCrLf & vbCrLf & response & vbCrLf
                            End If
                            Exit For
                        End If
                    Next
                End If
            Else
                ' With dev_used_ind equal to 1, the device in use is the only source tried.
                src_dev = deviceused
                start_dev = deviceused
                ip_add_actual = address_from_table
                int_ips = mast_lookup(address_from_table)
                If UBound(int_ips) > 0 Then
                    For j As Integer = 1 To UBound(int_ips)
                        address_from_table = int_ips(j)
                        ping_success = route_trace(address_from_table, ip_add_actual)
                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                Else
                    ping_success = route_trace(address_from_table, ip_add_actual)
                End If

            End If
        End If
        ' An unusable address and a failed trace give the same unreachable reply, echoing what the
        ' user typed.
        If avd_task_completed = False Or ping_success = False Then
            response = vbCrLf & "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        End If
        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Returns True when a route to ip_add is found, and leaves its text in response. ip_add is the
    ''' interface address to reach and ip_add1 is the address the user asked for; when they differ,
    ''' a last hop line for ip_add1 is added. It works with path_find and find_shortpath through
    ''' module fields: DestinationIp, src_dev, all_paths, all_paths_ind and leaset_path_end.
    ''' </summary>
    Private Function route_trace(ByVal ip_add As String, ByVal ip_add1 As String) As Boolean
        Dim paths_find_complete As Boolean
        Dim leaset_path_start As Integer
        Dim path_prevend As String
        Dim dt As OleDbDataReader
        Dim total_intrec, rec_itr, ik, j, paths_count As Integer
        path_prevend = ""
        ' Hop indexes are reset and DestinationIp is set before the same-device check, because
        ' that check and path_find both compare against DestinationIp.
        currentip_index = 0
        path_intiindex = 0
        DestinationIp = ip_add
        ' A destination on start_dev itself needs no path search; the one-line trace written by
        ' function_for_pingsame_device is the whole answer.
        If function_for_pingsame_device(ip_add, ip_add1) = True Then
            paths_find_complete = True
        Else
            Dim cmddt3 As New OleDbCommand("SELECT [" & _
            SwitchDeviceTable & "].[dev_name], [" & _
            swiptbl & "].[ip],[" & _
            swiptbl & "].[int_status] FROM " & _
            SwitchDeviceTable & " INNER JOIN " & _
            swiptbl & " ON [" & _
            SwitchDeviceTable & "].[dev_no]=[" & _
            swiptbl & "].[ref]", Connection)
            ' This first pass only counts src_dev's interface rows, so source_dev_int can be sized
            ' before the second, identical query fills it. When the count is 0, source_dev_int is
            ' not resized and keeps its earlier contents.
            dt = cmddt3.ExecuteReader()
            total_intrec = 0
            While dt.Read
                If dt(0) = src_dev And (dt(1) <> "UA" Or dt(1) <> "") Then
                    total_intrec = total_intrec + 1
                End If
            End While
            dt.Close()
            If total_intrec > 0 Then
                ReDim source_dev_int(total_intrec - 1)
            End If
            total_intrec = 0
            Dim dbComm As New OleDbCommand("SELECT [" & _
             SwitchDeviceTable & "].[dev_name], [" & _
             swiptbl & "].[ip],[" & _
             swiptbl & "].[int_status] FROM " & _
             SwitchDeviceTable & " INNER JOIN " & _
             swiptbl & " ON [" & _
             SwitchDeviceTable & "].[dev_no]=[" & _
             swiptbl & "].[ref]", Connection)
            dt = dbComm.ExecuteReader()
            While dt.Read
                If dt(0) = src_dev And (dt(1) <> "UA" Or dt(1) <> "") Then
                    source_dev_int(total_intrec) = dt(1)
                    total_intrec = total_intrec + 1
                End If
            End While
            dt.Close()

            ' all_paths_ind holds path start offsets into all_paths, plus a trailing entry that
            ' marks the end of the last path. Starting it as {0} and all_paths as one slot makes
            ' the first path begin at offset 0. find_src_dev_category runs before path_find so
            ' rout_tabl is set for the metric lookups in find_shortpath.
            rec_itr = 0
            ReDim all_paths_ind(rec_itr)
            all_paths_ind(rec_itr) = 0
            ReDim all_paths(0)
            find_src_dev_category()
            path_find()
            ik = 1
            paths_count = UBound(all_paths_ind)
            ' Path ik spans all_paths_ind(ik - 1) to all_paths_ind(ik) - 1 and is walked backwards
            ' in steps of 2. Each even offset from the path start holds a hop address, and the
            ' entry after it holds that hop's next address. Example: with all_paths_ind = {0, 4,
            ' 10}, ik = 1 visits j = 2, 0 and ik = 2 visits j = 8, 6, 4.
            While ik <= paths_count
                For j = all_paths_ind(ik) - 2 To all_paths_ind(ik - 1) Step -2
                    ip_prev = ""
                    path_intiindex = all_paths_ind(ik - 1)
                    ' The destination entry itself is not expanded further.
                    If all_paths(j) <> DestinationIp Then
                        ip_current = all_paths(j)
                        currentip_index = j
                        ip_next = all_paths(j + 1)
                        ' ip_prev is set only when j is past the start of its path, so the first
                        ' hop of each path has no previous address.
                        If j > all_paths_ind(ik - 1) And j > 0 Then
                            If all_paths(j - 1) <> DestinationIp Then
                                ip_prev = all_paths(j - 1)
                            End If
                        End If
                        ' The device that owns ip_next becomes the new src_dev, so the next
                        ' path_find continues from that hop. With no matching row, src_dev keeps
                        ' its previous device.
                        Dim cmddt5 As New OleDbCommand("SELECT next_hop_devname from " & _
                            swiptbl & " where ip = ? ", Connection)
                        cmddt5.Parameters.AddWithValue("?", If(ip_next, ""))
                        dt = cmddt5.ExecuteReader()
                        If dt.HasRows() Then
                            dt.Read()
                            src_dev = dt(0)
                        End If
                        dt.Close()
                        path_find()
                    End If
                Next
                ' Reading the bound again lets the loop also visit entries added to all_paths_ind
                ' during this pass.
                paths_count = UBound(all_paths_ind)
                ik = ik + 1
            End While
            ' Hop fields and response are cleared so that only the chosen path's lines reach the
            ' output.
            ip_next = ""
            ip_prev = ""
            ip_current = ""
            response = ""
            leaset_path_start = find_shortpath()
            ' leaset_path_end is a module field set by find_shortpath; a value of 0 or less means
            ' no path and is reported as failure.
            If leaset_path_end <= 0 Then
                paths_find_complete = False
            Else
                For j = leaset_path_start To leaset_path_end
                    ' path_prevend remembers the last printed address, so consecutive equal
                    ' entries print only one line.
                    If all_paths(j) <> path_prevend Then
                        response = response & vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & all_paths(j) & " 1000 msec 8 msec 4 msec "
                        path_prevend = all_paths(j)
                    End If
                    paths_find_complete = True
                Next
                If paths_find_complete = True Then
                    ' After the For loop, j is leaset_path_end + 1, so all_paths(j - 1) is the
                    ' chosen path's last entry. ip_add gets its own line only when the path did
                    ' not already end there.
                    If all_paths(j - 1) <> ip_add Then
                        response = response & vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add & " 1000 msec 8 msec 4 msec"
                    End If
                End If
                ' ip_add1 differs from ip_add when mast_lookup substituted an interface address,
                ' so the address the user typed is shown as the final hop.
                If ip_add <> ip_add1 Then
                    response = response & vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add1 & " 1000 msec 8 msec 4 msec"
                End If
            End If
        End If
        Return paths_find_complete
    End Function
    ''' <summary>
    ''' Sets src_prot and rout_tabl from the routing protocol on the next hop of deviceused's
    ''' Ethernet0 interface. Only a device whose fetch_deviceid result is 3 is examined; for any
    ''' other device, src_prot is left empty and rout_tabl keeps its previous table.
    ''' </summary>
    Private Sub find_src_dev_category()
        Dim cmdtable1 As OleDbCommand
        Dim dt As OleDbDataReader
        Dim int_ip As String
        int_ip = ""
        Dim src_dev_id As Integer
        src_dev_id = fetch_deviceid(deviceused)
        src_prot = ""
        If src_dev_id = 3 Then
            cmdtable1 = New OleDbCommand("SELECT [" & _
                            SwitchDeviceTable & "].[dev_name], [" & _
                            swiptbl & "].[int_name],[" & _
                            swiptbl & "].[next_hopip] FROM " & _
                            SwitchDeviceTable & " INNER JOIN " & _
                            swiptbl & " ON [" & _
                            SwitchDeviceTable & "].[dev_no]=[" & _
                            swiptbl & "].[ref] where [" & _
                            SwitchDeviceTable & "].[dev_name]= ? and [" & _
                            swiptbl & "].[int_name] = 'Ethernet0' ", Connection)
            cmdtable1.Parameters.AddWithValue("?", If(deviceused, ""))

            dt = cmdtable1.ExecuteReader()
            If dt.HasRows Then
                dt.Read()
                ' If deviceused has no Ethernet0 row, int_ip stays empty and the lookups below
                ' search for an empty address.
                int_ip = CStr(dt(2))
            End If
            dt.Close()

            ' The next-hop address of Ethernet0 is looked up in swiptbl, then osiptbl, then
            ' EigrpIpTable. The first table whose nw_protocol is not "d" sets src_prot and
            ' rout_tabl, so this order decides which metrics find_shortpath uses for every path.
            cmdtable1 = New OleDbCommand("SELECT nw_protocol from " & swiptbl & " where ip = ? ", Connection)
            cmdtable1.Parameters.AddWithValue("?", If(int_ip, ""))
            dt = cmdtable1.ExecuteReader()
            If dt.HasRows Then
                dt.Read()
                If dt(0) <> "d" Then
                    src_prot = dt(0)
                    rout_tabl = swiptbl
                End If
            End If
            dt.Close()
            If src_prot = "" Then
                cmdtable1 = New OleDbCommand("SELECT nw_protocol from " & osiptbl & " where ip = ? ", Connection)
                cmdtable1.Parameters.AddWithValue("?", If(int_ip, ""))
                dt = cmdtable1.ExecuteReader()
                If dt.HasRows Then
                    dt.Read()
                    If dt(0) <> "d" Then
                        src_prot = dt(0)
                        rout_tabl = osiptbl
                    End If
                End If
                dt.Close()

            End If
            If src_prot = "" Then
                cmdtable1 = New OleDbCommand("SELECT nw_protocol from " & EigrpIpTable & " where ip = ? ", Connection)
                cmdtable1.Parameters.AddWithValue("?", If(int_ip, ""))
                dt = cmdtable1.ExecuteReader()
                If dt.HasRows Then
                    dt.Read()
                    If dt(0) <> "d" Then
                        src_prot = dt(0)
                        rout_tabl = EigrpIpTable
                    End If
                End If
                dt.Close()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Scans every interface row. Returns True and writes a single hop line to response when
    ''' DestinationIp is an interface of start_dev with int_status True. route_trace sets
    ''' DestinationIp to ip_add before calling this.
    ''' </summary>
    Private Function function_for_pingsame_device(ByVal ip_add As String, ByVal ip_add1 As String) As Boolean
        Dim task_completed As Boolean
        task_completed = False
        Dim cmddt3 As New OleDbCommand("SELECT [" & _
                        SwitchDeviceTable & "].[dev_name], [" & _
                        swiptbl & "].[ip],[" & _
                        swiptbl & "].[int_status] FROM " & _
                        SwitchDeviceTable & " INNER JOIN " & _
                        swiptbl & " ON [" & _
                        SwitchDeviceTable & "].[dev_no]=[" & _
                        swiptbl & "].[ref]", Connection)
        Dim dt As OleDbDataReader
        dt = cmddt3.ExecuteReader()
        While dt.Read
            ' Matches only when the destination is an interface of start_dev itself with
            ' int_status true. ping_same stays True afterwards, until one of the two
            ' condfor_tracerout_when_devind_ routines resets it.
            If dt(1) = DestinationIp And dt(0) = start_dev And dt(1) <> "UA" And dt(2) = True Then
                ping_same = True
                task_completed = True
                ' When the typed address differs from the interface address, the typed one is
                ' printed.
                If ip_add <> ip_add1 Then
                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add1 & " 1000 msec 8 msec 4 msec"
                Else
                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Tracing route to  " & ip_add & " 1000 msec 8 msec 4 msec"
                End If
                Exit While
            End If
        End While
        Return task_completed
    End Function
    ''' <summary>
    ''' Returns the start offset in all_paths of the path with the lowest total metric and stores
    ''' its last offset in leaset_path_end. Metrics come from rout_tabl for every second entry of
    ''' each path, counted from the path start. Example: paths totalling 30, 20 and 20 select the
    ''' second path, because a later path replaces the best only when it is strictly lower. When
    ''' all_paths has no slot beyond 0, the function returns 0 and leaset_path_end stays 0.
    ''' </summary>
    Private Function find_shortpath() As Integer
        Dim short_metric, start_rec, i As Integer
        Dim tmp_path As String
        leaset_path_end = 0
        If UBound(all_paths) > 0 Then
            Dim dt As OleDbDataReader
            Dim tmp_metric, k As Integer
            ' The first path's sum is the baseline. short_metric tracks the running total, so
            ' after the loop it equals that path's full metric.
            For k = all_paths_ind(0) To all_paths_ind(1) - 1 Step 2
                tmp_path = all_paths(k)
                Dim cmddt2 As New OleDbCommand("SELECT metric from " & rout_tabl & " where ip = ? ", Connection)
                cmddt2.Parameters.AddWithValue("?", If(tmp_path, ""))
                dt = cmddt2.ExecuteReader()
                dt.Read()
                tmp_metric = tmp_metric + dt(0)
                short_metric = tmp_metric
                dt.Close()
            Next
            start_rec = all_paths_ind(0)
            leaset_path_end = all_paths_ind(1) - 1
            ' Paths 2 onward run from all_paths_ind(i) to all_paths_ind(i + 1) - 1, so the last
            ' element of all_paths_ind serves only as an end marker.
            For i = 1 To UBound(all_paths_ind) - 1
                Dim start_i, end_i As Integer
                start_i = all_paths_ind(i)
                end_i = all_paths_ind(i + 1) - 1
                tmp_metric = 0
                For k = start_i To end_i Step 2
                    tmp_path = all_paths(k)
                    Dim cmddt2 As New OleDbCommand("SELECT metric from " & rout_tabl & " where ip = ? ", Connection)
                    cmddt2.Parameters.AddWithValue("?", If(tmp_path, ""))
                    dt = cmddt2.ExecuteReader()
                    dt.Read()
                    tmp_metric = tmp_metric + dt(0)
                    dt.Close()
                Next
                If tmp_metric < short_metric Then
                    short_metric = tmp_metric
                    start_rec = start_i
                    leaset_path_end = end_i
                End If
            Next
            Return start_rec
        End If

    End Function
End Module
