' Simulates router traceroute and ping replies against an OleDb database of devices and interface
' addresses, resolves typed command words, and saves a finished lab's state. For tracing, the
' entry procedures choose one or more source devices and the candidate destination addresses, then
' call route_trace per candidate until one succeeds. route_trace either answers a hit on the start
' device itself or builds paths with path_find and picks the cheapest one with find_shortpath. All
' of them share module state (src_dev, start_dev, DestinationIp, all_paths, all_paths_ind,
' rout_tabl, ping_same, ping_success and response), which callers set before each trace and clear
' afterwards. Lab saving updates completion flags on the exercise row and then writes a text
' configuration file made of sections in a fixed order.
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbException
Imports System.Math


Partial Module modswitchsim

    ''' <summary>
    ''' Traces from the device in use to a typed address. Candidates from mast_lookup are tried from
    ''' index 1 upward, so index 0 is skipped, and the first route_trace success stops the search.
    ''' With no candidates the typed address itself is traced. temp_add keeps the typed form so
    ''' route_trace can print it as the final hop.
    ''' </summary>
    Private Sub procfor_traceroute_whenipaddresstyped_forrouter(ip_add As String)
        src_dev = deviceused
        start_dev = deviceused
        Dim temp_add As String
        Dim source_mast(0) As String
        src_dev = deviceused
        start_dev = deviceused
        temp_add = ip_add
        ' An upper bound of 0 means there are no alternative addresses; a three-element result
        ' gives two tries, elements 1 and 2.
        source_mast = mast_lookup(ip_add)
        If UBound(source_mast) > 0 Then
            For i = 1 To UBound(source_mast)
                ip_add = source_mast(i)
                ping_success = route_trace(ip_add, temp_add)
                If ping_success = True Then
                    Exit For
                End If
            Next
        Else
            ping_success = route_trace(ip_add, temp_add)
        End If

        ' On success route_trace has already filled response. Only a failure overwrites it, with
        ' the unreachable text quoting the address as typed.
        If ping_success = False Then
            response = vbCrLf + "Trying " + temp_add + vbCrLf + "% Destination unreachable; gateway or host down"
        End If
        ' route_trace reads src_dev and function_for_pingsame_device reads start_dev; both are
        ' blanked once the trace ends.
        src_dev = ""
        start_dev = ""

    End Sub

    ''' <summary>
    ''' Traces to a named host when the device index is not two. Each interface IP of host_name that
    ''' is neither empty nor "UA" is tried in turn, and the first success ends the search. When
    ''' dev_used_ind is not 1, every source device from mast_rout_lookup (from index 1) is tried as
    ''' the starting point; otherwise the trace starts at deviceused.
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_isnot_two(host_name As String, strquerysplit As String)
        Dim cmd As OleDbCommand
        Dim rd, rd1 As OleDbDataReader
        Dim add As String
        Dim passed As Boolean
        Dim src_dev_mast(0) As String
        Dim ip_add, temp_add, temp_add1, dst_swname, next_hop_ip As String
        Dim ip_mast(0) As String
        ' The join yields one row per interface of host_name, so a device with three addressed
        ' interfaces gives up to three destination attempts.
        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))
        rd = cmd.ExecuteReader()
        passed = False
        Do While rd.Read
            If rd(1) <> "" And rd(1) <> "UA" Then
                add = rd(1)
                passed = True
                ' ping_same is reset so that function_for_pingsame_device can flag a hit on the
                ' start device itself; that flag later suppresses the ping block.
                If dev_used_ind <> 1 Then
                    ping_same = False
                    src_dev_mast = mast_rout_lookup()
                    If UBound(src_dev_mast) > 0 Then
                        For j = 1 To UBound(src_dev_mast)
                            src_dev = src_dev_mast(j)
                            start_dev = src_dev_mast(j)
                            temp_add = add

                            ' Within one source device the alternative addresses are tried in
                            ' order. add itself is traced only when mast_lookup reports none.
                            ip_mast = mast_lookup(add)
                            If UBound(ip_mast) > 0 Then
                                For k = 1 To UBound(ip_mast)
                                    ip_add = ip_mast(k)
                                    ping_success = route_trace(ip_add, temp_add)
                                    If ping_success = True Then
                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_trace(add, temp_add)
                            End If
                            If ping_success = True Then
                                ' When the winning source is not the device in use and the hit was
                                ' not on the start device, a successful ping block addressed to
                                ' that source's mast_ip from sw_riplist is placed before the trace
                                ' text already in response. The ping figures are fixed text.
                                If src_dev <> deviceused And ping_same = False Then
                                    cmd = New OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", Connection)
                                    cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                                    rd1 = cmd.ExecuteReader()
                                    If rd1.HasRows Then
                                        rd1.Read()
                                        temp_add1 = rd1(0)
                                    End If
                                    rd1.Close()
                                    response = vbCrLf + "Type escape sequence to abort." + vbCrLf + _
                                                                      "Sending 5,100-byte ICMP Echos to  " & temp_add1 & " ," + vbCrLf + _
                                                                      "Timeout is 2 seconds:" + vbCrLf + _
                                                                      " !!!!! " + vbCrLf + _
                                                                      "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" + vbCrLf + vbCrLf + response + vbCrLf

                                End If
                                ' A success on any source device ends the source loop, and the
                                ' outer read loop then stops too.
                                Exit For
                            End If

                        Next
                    End If
                Else
                    ' With dev_used_ind equal to 1, only the device in use serves as the source.
                    src_dev = deviceused
                    start_dev = deviceused
                    temp_add = add
                    ip_mast = mast_lookup(add)
                    If UBound(ip_mast) > 0 Then
                        For i = 1 To UBound(ip_mast)
                            add = ip_mast(i)
                            ping_success = route_trace(add, temp_add)
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_trace(add, temp_add)
                    End If
                End If

            End If

            ' ping_success is module state, so this test sees the result of the last trace made
            ' for this row.
            If ping_success = True Then
                Exit Do
            End If
        Loop
        rd.Close()

        ' Either no usable IP was found for the host or every attempt failed. The reply quotes the
        ' command argument rather than a resolved address.
        If passed = False Or ping_success = False Then

            response = vbCrLf + "Trying " + strquerysplit + vbCrLf + "% Destination unreachable; gateway or host down"

        End If
        src_dev = ""
        start_dev = ""


    End Sub

    ''' <summary>
    ''' Runs the same search as the other host variant, but the destination is the single address
    ''' returned by functo_ret_switchipaddress instead of a table scan. "Unassigned" in any letter
    ''' case is rejected along with empty and "UA".
    ''' </summary>
    Private Sub condfor_tracerout_when_devind_istwo(host_name As String, strquerysplit As String)
        Dim cmd As OleDbCommand
        Dim rd1 As OleDbDataReader
        Dim add As String
        Dim passed As Boolean
        Dim src_dev_mast(0) As String
        Dim ip_add, temp_add, temp_add1, dst_swname, next_hop_ip As String
        Dim ip_mast(0) As String

        add = functo_ret_switchipaddress(host_name)
        If add <> "" And add <> "UA" And StrComp(add, "Unassigned", CompareMethod.Text) <> 0 Then
            passed = True
            If dev_used_ind <> 1 Then
                ping_same = False
                src_dev_mast = mast_rout_lookup()
                If UBound(src_dev_mast) > 0 Then
                    For j = 1 To UBound(src_dev_mast)
                        src_dev = src_dev_mast(j)
                        start_dev = src_dev_mast(j)
                        temp_add = add

                        ip_mast = mast_lookup(add)
                        If UBound(ip_mast) > 0 Then
                            For k = 1 To UBound(ip_mast)
                                ip_add = ip_mast(k)
                                ping_success = route_trace(ip_add, temp_add)
                                If ping_success = True Then
                                    Exit For
                                End If
                            Next
                        Else
                            ping_success = route_trace(add, temp_add)
                        End If
                        If ping_success = True Then
                            If src_dev <> deviceused And ping_same = False Then
                                cmd = New OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", Connection)
                                cmd.Parameters.AddWithValue("?", If(src_dev, ""))
                                rd1 = cmd.ExecuteReader()
                                If rd1.HasRows Then
                                    rd1.Read()
                                    temp_add1 = rd1(0)
                                End If
                                rd1.Close()
                                response = vbCrLf + "Type escape sequence to abort." + vbCrLf + _
                                                                  "Sending 5,100-byte ICMP Echos to  " & temp_add1 & " ," + vbCrLf + _
                                                                  "Timeout is 2 seconds:" + vbCrLf + _
                                                                  " !!!!! " + vbCrLf + _
                                                                  "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" + vbCrLf + vbCrLf + response + vbCrLf

                            End If
                            Exit For
                        End If

                    Next
                End If
            Else
                src_dev = deviceused
                start_dev = deviceused
                temp_add = add
                ip_mast = mast_lookup(add)
                If UBound(ip_mast) > 0 Then
                    For i = 1 To UBound(ip_mast)
                        add = ip_mast(i)
                        ping_success = route_trace(add, temp_add)
                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                Else
                    ping_success = route_trace(add, temp_add)
                End If
            End If
        End If


        ' passed stays False when the address is rejected, so the unreachable reply is given
        ' without any trace.
        If passed = False Or ping_success = False Then

            response = vbCrLf + "Trying " + strquerysplit + vbCrLf + "% Destination unreachable; gateway or host down"

        End If
        src_dev = ""
        start_dev = ""

    End Sub

    ''' <summary>
    ''' Returns True and fills response with hop lines when ip_add is reachable from src_dev.
    ''' ip_add1 is the address the caller started from and is printed as the last hop when it
    ''' differs.
    ''' </summary>
    Private Function route_trace(ip_add As String, ip_add1 As String) As Boolean
        Dim leastindex As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim i, j, K1 As Integer
        Dim last_path_end As String = ""
        currentip_index = 0
        path_intiindex = 0
        ' function_for_pingsame_device compares against DestinationIp, not its arguments, so this
        ' assignment must stay before the call.
        DestinationIp = ip_add
        If function_for_pingsame_device(ip_add, ip_add1) = True Then
            Return True
        Else
            ' Makes two passes over the same join. The first counts src_dev's rows to size
            ' source_dev_int, and the second fills it in the same row order.
            cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)

            rd = cmd.ExecuteReader()

            K1 = 0
            Do While rd.Read()

                If rd(0) = src_dev And (rd(1) <> "UA" Or rd(1) <> "") Then

                    K1 = K1 + 1

                End If


            Loop
            rd.Close()

            ' With no matching rows, source_dev_int keeps its earlier size and contents.
            If K1 > 0 Then
                ReDim source_dev_int(K1 - 1)
            End If

            K1 = 0
            cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)

            rd = cmd.ExecuteReader()


            Do While rd.Read()

                If rd(0) = src_dev And (rd(1) <> "UA" Or rd(1) <> "") Then
                    source_dev_int(K1) = rd(1)
                    K1 = K1 + 1
                End If


            Loop
            rd.Close()

            K1 = 0


            ' all_paths_ind starts as {0} and all_paths as a single element. find_src_dev_category
            ' must run before find_shortpath, which queries the rout_tabl it chooses.
            ReDim all_paths_ind(K1)
            all_paths_ind(K1) = 0
            ReDim all_paths(0)
            find_src_dev_category()

            path_find()

            ' Each path i occupies all_paths from all_paths_ind(i-1) to all_paths_ind(i)-1 as
            ' pairs of current and next address. Pairs are walked from last to first; boundaries
            ' {0, 4} give j = 2 then j = 0. For every pair not at the destination, the next hop's
            ' device becomes src_dev and path_find runs again from there. The Do While bound is
            ' re-read on each pass, so any segments added meanwhile are walked as well.
            i = 1
            Do While i <= UBound(all_paths_ind)
                For j = (all_paths_ind(i) - 2) To all_paths_ind(i - 1) Step -2
                    ip_prev = ""
                    path_intiindex = all_paths_ind(i - 1)
                    If all_paths(j) <> DestinationIp Then
                        ip_current = all_paths(j)
                        currentip_index = j

                        ip_next = all_paths(j + 1)
                        ' ip_prev is the address just before the pair, set only when it lies in
                        ' the same path and is not the destination.
                        If j > all_paths_ind(i - 1) And j > 0 Then
                            If all_paths(j - 1) <> DestinationIp Then
                                ip_prev = all_paths(j - 1)
                            End If
                        End If
                        ' If ip_next has no row, src_dev keeps its previous value for the next
                        ' path_find call.
                        cmd = New OleDbCommand("SELECT next_hop_devname from " + swiptbl + " where ip = ? ", Connection)
                        cmd.Parameters.AddWithValue("?", If(ip_next, ""))
                        rd = cmd.ExecuteReader()
                        If rd.HasRows Then
                            rd.Read()
                            src_dev = rd(0)
                        End If
                        rd.Close()
                        path_find()

                    End If

                Next

                i = i + 1
            Loop
            ' The hop fields and response are cleared so the reply holds only the chosen path.
            ip_next = ""
            ip_prev = ""
            ip_current = ""
            response = ""

            ' leaset_path_end is set by find_shortpath and stays 0 when all_paths holds a single
            ' element, which makes the trace fail.
            leastindex = find_shortpath()
            If leaset_path_end > 0 Then

                ' Each address of the chosen path becomes one hop line. An address equal to the
                ' previous one is skipped, so the shared end of one pair and start of the next
                ' prints once: A, B, B, C prints A, B, C.
                For j = leastindex To leaset_path_end
                    If all_paths(j) <> last_path_end Then
                        response = response + vbCrLf + "Type escape sequence to abort." + vbCrLf + "Tracing route to  " + all_paths(j) + " 1000 msec 8 msec 4 msec "
                        last_path_end = all_paths(j)
                    End If

                    route_trace = True

                Next

                ' After the loop j is leaset_path_end + 1, so all_paths(j - 1) is the path's last
                ' address. The destination is appended only if the path did not already end on it.
                If route_trace = True Then
                    If all_paths(j - 1) <> ip_add Then
                        response = response + vbCrLf + "Type escape sequence to abort." + vbCrLf + "Tracing route to  " + ip_add + " 1000 msec 8 msec 4 msec"
                    End If
                End If

                ' When the caller's address differs from the traced candidate, it is added as the
                ' final hop.
                If ip_add <> ip_add1 Then
                    response = response + vbCrLf + "Type escape sequence to abort." + vbCrLf + "Tracing route to  " + ip_add1 + " 1000 msec 8 msec 4 msec"
                End If

            Else
                route_trace = False

            End If
        End If


    End Function

    ''' <summary>
    ''' Sets src_prot and rout_tabl from the next hop of the device in use. Only a device whose
    ''' fetch_deviceid is 3 is examined: the next_hopip of its Ethernet0 interface is looked up in
    ''' swiptbl, then osiptbl, then EigrpIpTable. The first table whose nw_protocol is not "d"
    ''' supplies both values. Otherwise src_prot is "" and rout_tabl keeps whatever it held, which
    ''' find_shortpath then queries.
    ''' </summary>
    Private Sub find_src_dev_category()
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim nxt_add As String = ""
        Dim devind As Integer

        devind = fetch_deviceid(deviceused)
        src_prot = ""
        If devind = 3 Then
            cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[int_name],[" + swiptbl + "].[next_hopip] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name]= ? and [" + swiptbl + "].[int_name] = 'Ethernet0' ", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))

            rd = cmd.ExecuteReader()

            If rd.HasRows Then
                rd.Read()
                nxt_add = rd(2)
            End If
            rd.Close()
            cmd = New OleDbCommand("SELECT nw_protocol from " + swiptbl + " where ip = ? ", Connection)
            cmd.Parameters.AddWithValue("?", If(nxt_add, ""))
            rd = cmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                If rd(0) <> "d" Then
                    src_prot = rd(0)
                    rout_tabl = swiptbl
                End If

            End If
            rd.Close()
            ' Later tables are consulted only while no protocol has been found. So swiptbl wins
            ' over osiptbl, and osiptbl over EigrpIpTable.
            If src_prot = "" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " + osiptbl + " where ip = ? ", Connection)
                cmd.Parameters.AddWithValue("?", If(nxt_add, ""))
                rd = cmd.ExecuteReader()
                If rd.HasRows Then
                    rd.Read()
                    If rd(0) <> "d" Then
                        src_prot = rd(0)
                        rout_tabl = osiptbl
                    End If

                End If
                rd.Close()

            End If
            If src_prot = "" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " + EigrpIpTable + " where ip = ? ", Connection)
                cmd.Parameters.AddWithValue("?", If(nxt_add, ""))
                rd = cmd.ExecuteReader()
                If rd.HasRows Then
                    rd.Read()
                    If rd(0) <> "d" Then
                        src_prot = rd(0)
                        rout_tabl = EigrpIpTable
                    End If

                End If
                rd.Close()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Detects a destination that is one of start_dev's own interfaces. A row must match
    ''' DestinationIp and start_dev, not be "UA", and have int_status true. On a hit it sets the
    ''' module flag ping_same and writes a single-hop reply, printing ip_add1 when it differs from
    ''' ip_add. Without a hit, response is untouched and False is returned.
    ''' </summary>
    Private Function function_for_pingsame_device(ip_add As String, ip_add1 As String) As Boolean
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim ping_same_devicse As Boolean = False

        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)

        rd = cmd.ExecuteReader()
        Do While rd.Read()
            ' Only the first matching row is used.
            If rd(1) = DestinationIp And rd(0) = start_dev And rd(1) <> "UA" And rd(2) = True Then
                ping_same = True
                ping_same_devicse = True
                If ip_add <> ip_add1 Then
                    response = vbCrLf + "Type escape sequence to abort." + vbCrLf + _
                                                              "Tracing route to  " + ip_add1 + " 1000 msec 8 msec 4 msec"
                Else
                    response = vbCrLf + "Type escape sequence to abort." + vbCrLf + _
                                                              "Tracing route to  " + ip_add + " 1000 msec 8 msec 4 msec"
                End If

                Exit Do
            End If

        Loop
        Return ping_same_devicse
    End Function

    ''' <summary>
    ''' Picks the path with the lowest total metric, returns its start index in all_paths and sets
    ''' leaset_path_end to its last index. Path i spans all_paths_ind(i) to all_paths_ind(i+1)-1,
    ''' and only the first entry of each pair is priced from rout_tabl. Boundaries {0, 4, 8} with
    ''' metrics 2+3 for path 0 and 1+1 for path 1 choose path 1, returning 4 with end 7. A tie keeps
    ''' the earlier path.
    ''' </summary>
    Private Function find_shortpath() As Integer
        Dim leastindex As Integer
        Dim path_end As Integer
        Dim path_met As String
        Dim lastpath_end_metric As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim metric As Integer
        Dim last_metric As Integer
        leaset_path_end = 0
        Dim i, j, k As Integer
        If UBound(all_paths) > 0 Then

            ' metric starts at 0 as a fresh local, so this first loop sums path 0 as the baseline
            ' the later paths must beat.
            For k = all_paths_ind(0) To (all_paths_ind(1) - 1) Step 2
                path_met = all_paths(k)
                cmd = New OleDbCommand("SELECT metric from " + rout_tabl + " where ip = ? ", Connection)
                cmd.Parameters.AddWithValue("?", If(path_met, ""))
                rd = cmd.ExecuteReader()
                rd.Read()
                metric = metric + rd(0)
                last_metric = metric
                rd.Close()
            Next
            path_end = all_paths_ind(0)
            leaset_path_end = all_paths_ind(1) - 1

            For i = 1 To UBound(all_paths_ind) - 1
                metric = 0
                For k = all_paths_ind(i) To (all_paths_ind(i + 1) - 1) Step 2

                    path_met = all_paths(k)
                    cmd = New OleDbCommand("SELECT metric from " + rout_tabl + " where ip = ? ", Connection)
                    cmd.Parameters.AddWithValue("?", If(path_met, ""))
                    rd = cmd.ExecuteReader()
                    rd.Read()
                    metric = metric + rd(0)

                    rd.Close()
                Next
                If metric < last_metric Then
                    last_metric = metric
                    path_end = all_paths_ind(i)
                    leaset_path_end = all_paths_ind(i + 1) - 1
                End If
            Next

            Return path_end
        End If


    End Function

    ''' <summary>
    ''' Resolves the first typed word into a tblsublabcmds row for the current prompt and device
    ''' type, storing its column 0 in tblind(0) and its column 3 in CommandWords(0). A prefix
    ''' matching several commands resolves only when the word is exactly ip, dial or dialer; a
    ''' unique prefix always resolves. When more words follow, check_ambigouscommandin_seclevel
    ''' handles the second level, and for a unique match only when column 13 is true.
    ''' </summary>
    Public Sub proctolist_availablecmds1(ByVal cmdtyped As String)

        Dim Strcmdquery, strinputcmd As String


        Dim i, l As Integer

        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim choosencmd As String

        Dim ipcmd As Boolean
        ' Both arrays are cleared first so nothing from the previous command line survives; tblind
        ' is cleared for slots 0 to 9 only.
        For i = 0 To UBound(CommandWords)
            CommandWords(i) = ""
        Next
        For i = 0 To 9
            tblind(i) = 0
        Next
        CommandTokens = Split(cmdtyped, " ")
        CommandTokens = Split(cmdtyped, " ")
        l = UBound(CommandTokens)
        ' cmdlevel is the word count minus two. "ip address" gives 0 and a single word gives -1,
        ' so a second level exists only when cmdlevel is at least 0.
        cmdlevel = UBound(CommandTokens) - 1
        Dim nt As Integer
        ' Appending % makes the LIKE a prefix match, so "sh" matches every command starting with
        ' sh.
        Strcmdquery = CommandTokens(0) + "%"
        cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", Connection)
        cmd.Parameters.AddWithValue("?", If(Strcmdquery, ""))
        cmd.Parameters.AddWithValue("?", If(prompt, ""))
        rd = cmd.ExecuteReader()
        nt = 0
        Do While rd.Read
            nt = nt + 1
        Loop
        rd.Close()
        ' No match leaves the arrays empty.
        If nt = 0 Then
        ElseIf nt >= 2 Then
            If CommandTokens(0) = "ip" Or CommandTokens(0) = "dial" Or CommandTokens(0) = "dialer" Then
                ipcmd = True
                ' This is an exact lookup on the first word, since the prefix query found more
                ' than one command.
                cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command = ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", Connection)
                cmd.Parameters.AddWithValue("?", If(CommandTokens(0), ""))
                cmd.Parameters.AddWithValue("?", If(prompt, ""))
                rd = cmd.ExecuteReader()
                rd.Read()

                tblind(0) = rd(0)
                CommandWords(0) = rd(3)
                rd.Close()

                If cmdlevel >= 0 Then
                    check_ambigouscommandin_seclevel()
                End If

            End If
        ElseIf nt = 1 Then


            cmd = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? and ref = " & dev_used_ind & " order by command ", Connection)
            cmd.Parameters.AddWithValue("?", If(Strcmdquery, ""))
            cmd.Parameters.AddWithValue("?", If(prompt, ""))
            rd = cmd.ExecuteReader()

            rd.Read()
            ipcmd = True

            CommandWords(0) = rd(3)

            tblind(0) = rd(0)


            If rd(13) = True And cmdlevel >= 0 Then
                check_ambigouscommandin_seclevel()
            End If
            rd.Close()


        End If






    End Sub

    ''' <summary>
    ''' Records the outcome of the current lab, but only when both a lab index and an exercise file
    ''' path are set; otherwise nothing is written.
    ''' </summary>
    Public Sub save_labcompleted()
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim actual_validity, expected_validity As Integer
        Dim labst, rptbool As Boolean
        If gintlabind <> 0 And expfilepath <> "" Then
            cmd = New OleDbCommand("select * from Lab_DemoGUIExercises where labind=" & gintlabind, Connection)
            rd = cmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                rptbool = rd(6)
            End If
            rd.Close()
            ' When column 6 of the exercise row is true, the only action is to clear lab_reset on
            ' this lab's row. No configuration file is written in that branch.
            If rptbool = False Then
                ' The lab counts as completed only when it has at least one success and every
                ' answer row for it is marked labsuccess. For example, 3 rows with 3 successes
                ' completes it, 3 with 2 does not, and 0 rows never does.
                cmd = New OleDbCommand("select count(*) from Lab_DemoGUIAnswers where labind=" & gintlabind, Connection)
                rd = cmd.ExecuteReader()
                If rd.HasRows Then
                    rd.Read()
                    expected_validity = rd(0)
                End If
                rd.Close()
                cmd = New OleDbCommand("select count(*) from Lab_DemoGUIAnswers where labind=" & gintlabind & " and labsuccess=yes", Connection)
                rd = cmd.ExecuteReader()
                If rd.HasRows Then
                    rd.Read()
                    actual_validity = rd(0)
                End If
                rd.Close()
                If actual_validity <> 0 Then
                    If expected_validity = actual_validity Then
                        labst = True
                    End If
                End If
                If labst = True Then
                    Cmd = New OleDbCommand("update Lab_DemoGUIExercises set last_attempted=yes,lab_completed=yes where labind=" & gintlabind, Connection)
                    Cmd.ExecuteNonQuery()

                Else
                    Cmd = New OleDbCommand("update Lab_DemoGUIExercises set last_attempted=yes,lab_completed=No where labind=" & gintlabind, Connection)
                    Cmd.ExecuteNonQuery()
                End If
                ' The configuration file is written whether or not the lab was completed.
                save_labattempted_configurationfile()
            Else

                Cmd = New OleDbCommand("update Lab_DemoGUIExercises set lab_reset=no where labind=?", Connection)
                Cmd.Parameters.AddWithValue("?", gintlabind)
                Cmd.ExecuteNonQuery()

            End If


        End If


    End Sub

    Private Sub save_labattempted_configurationfile()
        Dim k1 As Integer
        Dim tempfilename, tempfilename2, labfileconffoldername As String
        Dim labfilenamea() As String
        If expfilepath <> "" Then
            k1 = InStrRev(expfilepath, "\")
            tempfilename = Mid(expfilepath, k1 + 1)
            labfilenamea = Split(tempfilename, ".")
            tempfilename = labfilenamea(0)
            tempfilename = tempfilename + "_cguitemp_" & gintlabind & ".con"
            Dim Cmd As OleDbCommand
            Dim conffilepath As String

            Cmd = New OleDbCommand("update Lab_DemoGUIExercises set lab_conf_filename=? where labind=" & gintlabind, Connection)
            Cmd.Parameters.AddWithValue("?", If(tempfilename, ""))
            Cmd.ExecuteNonQuery()

            labfileconffoldername = "\user_guiconf"

            conffilepath = gstrpath + labfileconffoldername + "\" + tempfilename


            ' An existing file of that name is deleted first, so each save replaces the previous
            ' attempt's file.
            If System.IO.File.Exists(conffilepath) Then
                System.IO.File.Delete(conffilepath)
            End If

            ' Every writer receives the same open writer and appends its own section. Reordering
            ' these calls changes the file layout.
            Using sw As StreamWriter = File.CreateText(conffilepath)

                save_deviceinfotofile(sw)


                save_netdgmpath(sw)

                Saveriprouting_tblinfo(sw)
                save_networkdescription(sw)

                save_vlaninfotofile(sw)
                save_macaddtofile(sw)
                save_portsecuritytblinfo(sw)
                save_int_deviceinfotofile(sw)
                save_intdetinfotofile(sw)
                save_spanningtree_switchmacadd_tofile(sw)
                save_imagecoordinatestofile(sw)

                sw.Close()
            End Using

        End If
    End Sub

    ''' <summary>
    ''' This section holds just its header and the exercise file path, one line each.
    ''' </summary>
    Private Sub save_imagecoordinatestofile(sw As StreamWriter)
        sw.WriteLine("image_coordinates")
        sw.WriteLine(expfilepath)



    End Sub

    ''' <summary>
    ''' Dumps every row of switch_macaddr as one line per column in column order, with DBNull
    ''' written as an empty line, then "EOR". A three-column row (a, null, c) becomes a, blank, c,
    ''' EOR.
    ''' </summary>
    Private Sub save_spanningtree_switchmacadd_tofile(sw As StreamWriter)
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim j As Integer
        Dim tempval As String
        sw.WriteLine("STP-Switchmac")
        cmd = New OleDbCommand("SELECT * FROM  switch_macaddr ", Connection)
        rd = cmd.ExecuteReader()
        Do While rd.Read()

            Dim k = rd.FieldCount
            Dim i As Integer = 0
            For j = 0 To k - 1
                tempval = ""
                tempval = IIf(IsDBNull(rd(j)) = True, "", rd(j))

                sw.WriteLine(tempval)

            Next

            sw.WriteLine("EOR")


        Loop
        rd.Close()
    End Sub

    ''' <summary>
    ''' Uses the same row format as the switch MAC section, for int_det under the "intdet" header. A
    ''' value is written only when it converts to a non-empty string; otherwise a blank line keeps
    ''' the column position.
    ''' </summary>
    Private Sub save_intdetinfotofile(sw As StreamWriter)
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim tempval As String
        Dim i, j As Integer
        sw.WriteLine("intdet")
        cmd = New OleDbCommand("SELECT * FROM  int_det ", Connection)
        rd = cmd.ExecuteReader()
        Do While rd.Read()
            Dim k = rd.FieldCount
            i = 0

            For j = 0 To k - 1
                tempval = ""
                If CStr(IIf(IsDBNull(rd(j)) = True, "", rd(j))) <> "" Then
                    tempval = rd(j)
                End If
                sw.WriteLine(tempval)

            Next

            sw.WriteLine("EOR")


        Loop
        rd.Close()
    End Sub
End Module
