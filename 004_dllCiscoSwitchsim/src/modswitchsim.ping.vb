' Simulates the switch CLI `ping` command, plus a telnet reachability check, by looking up
' devices, interface addresses, routing rows and NAT settings in the OleDb database instead of
' sending packets. checkforping splits the typed command and sends it down one of three paths: a
' typed IP address, a switch host name, or another device's host name. Each path picks starting
' devices into the shared src_dev and start_dev, expands the destination into candidate addresses
' with mast_lookup and tries each with route_ping until one succeeds. The outcome is left in the
' shared ping_success and response, with canned Cisco-style output, and src_dev and start_dev are
' cleared afterwards.
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.IO
Imports System.Math
Imports System.Threading
Imports System.Windows.Forms
Partial Module modswitchsim

    ''' <summary>
    ''' The destination as first resolved, stored before mast_lookup replaces the working address
    ''' with candidate addresses; only the typed-IP and non-switch host-name ping paths assign it
    ''' here.
    ''' </summary>
    Private DestinationIpAddress As String


    ''' <summary>
    ''' Checks whether a switch named host_name can be reached for telnet, using the same routing
    ''' search as ping. On failure it sets the "Unrecognized host" response and a prompt that
    ''' depends on dev_used_ind.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_istwo(ByVal host_name As String)
        Dim source_ip As String
        Dim ipfound As Boolean
        Dim dpath_start(0) As String
        Dim dpath_end(0) As String

        ' The switch's address comes from its own column in the switch variables table, so an
        ' empty result means no column matched host_name.
        source_ip = functo_ret_switchipaddress(host_name)
        ' Empty, "UA" and "Unassigned" (case-insensitive) all count as no address, and the routing
        ' search is skipped.
        If source_ip <> "" And source_ip <> "UA" And StrComp(source_ip, "Unassigned", CompareMethod.Text) <> 0 Then
            ipfound = True
            ' When dev_used_ind is not 1, every device returned by mast_rout_lookup is tried as a
            ' start in turn; when it is 1, only the current device is used.
            If dev_used_ind <> 1 Then
                dpath_start = mast_rout_lookup()
                If UBound(dpath_start) > 0 Then
                    For j = 1 To UBound(dpath_start)
                        src_dev = dpath_start(j)
                        start_dev = dpath_start(j)
                        ' Index 0 of the returned array is a blank placeholder, so UBound > 0
                        ' means at least one candidate. Unlike the ping paths, this path has no
                        ' direct route_ping when there are no candidates.
                        dpath_end = mast_lookup(source_ip) 'finds synchronous source ip
                        If UBound(dpath_end) > 0 Then
                            For k = 1 To UBound(dpath_end)
                                source_ip = dpath_end(k)
                                ping_success = route_ping(source_ip)
                                If ping_success = True Then Exit For
                            Next
                        End If
                        If ping_success = True Then Exit For
                    Next
                End If
            Else
                ' With dev_used_ind 1 the current device is both source and start of the path
                ' search.
                src_dev = deviceused
                start_dev = deviceused
                dpath_end = mast_lookup(source_ip)
                If UBound(dpath_end) > 0 Then
                    For k = 1 To UBound(dpath_end)
                        source_ip = dpath_end(k)
                        ping_success = route_ping(source_ip)
                        If ping_success = True Then Exit For
                    Next
                End If

            End If
        End If
        ' Either no address was found or every candidate failed; the prompt becomes "#" for
        ' dev_used_ind 1 and ":" for 3, and is left unchanged otherwise.
        If ipfound = False Or ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If
        ' src_dev and start_dev are shared with mast_lookup, route_ping and glob_ip_dest, so they
        ' are cleared once the check is over.
        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Returns column 3 of every sw_riplist row whose sub_dev is the current device. Slot 0 is
    ''' always "", and matches fill slots 1 upward, so callers loop from 1 to UBound.
    ''' </summary>
    Private Function mast_rout_lookup() As String()
        Dim dpath_start(0) As String

        dpath_start(0) = ""
        Dim cmd As New OleDbCommand("SELECT * from sw_riplist where sub_dev = ? ", Connection)
        ' A Nothing deviceused is sent as "", which matches only rows with an empty sub_dev.
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Dim i As Integer = 1

        While (rdr.Read())
            ReDim Preserve dpath_start(i)
            ' ReDim Preserve grows the array by one per row, e.g. two matching rows give {"", r1,
            ' r2} with UBound 2.
            dpath_start(i) = rdr(3)
            i += 1
        End While
        rdr.Close()
        mast_rout_lookup = dpath_start

    End Function
    ''' <summary>
    ''' Reads the FastEthernet1 address of a switch. Switches are stored as columns of the switch
    ''' variables table, so the value is taken from the column whose name equals host_name.
    ''' </summary>
    Private Function functo_ret_switchipaddress(ByVal host_name As String) As String
        Dim source_ip As String = ""
        Dim ds As New DataTable
        Dim adpchk As New OleDbDataAdapter("SELECT * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        adpchk.Fill(ds)
        ' Only the first returned row is inspected: the Exit For after the column scan ends the
        ' row loop. The GoTo leaves both loops as soon as the column is found; with no match the
        ' result stays "".
        For Each row As DataRow In ds.Rows
            For Each col As DataColumn In ds.Columns
                If col.ColumnName = host_name Then
                    source_ip = row(col)
                    GoTo 1
                End If
            Next
            Exit For
        Next
1:
        functo_ret_switchipaddress = source_ip
    End Function
    ''' <summary>
    ''' Same column lookup as functo_ret_switchipaddress, reading the FastEthernet1_dec_mask row
    ''' instead of the address row.
    ''' </summary>
    Private Function functo_ret_switchmaskaddress(ByVal host_name As String) As String
        Dim source_ip As String = ""
        Dim ds As New DataTable
        Dim adpchk As New OleDbDataAdapter("SELECT * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        adpchk.Fill(ds)
        For Each row As DataRow In ds.Rows
            For Each col As DataColumn In ds.Columns
                If col.ColumnName = host_name Then
                    source_ip = row(col)
                    GoTo 1
                End If
            Next
            Exit For
        Next
1:
        functo_ret_switchmaskaddress = source_ip
    End Function
    ''' <summary>
    ''' Returns True only when the switch's FastEthernet1_shutdown value is exactly "up". A missing
    ''' column, a missing row or any other value gives False.
    ''' </summary>
    Private Function functo_ret_switch_interfacestate(ByVal host_name As String) As Boolean
        Dim ifstate As String = ""
        Dim ds As New DataTable
        functo_ret_switch_interfacestate = False
        Dim adpchk As New OleDbDataAdapter("SELECT * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_shutdown' ", Connection)
        adpchk.Fill(ds)
        For Each row As DataRow In ds.Rows
            For Each col As DataColumn In ds.Columns
                If col.ColumnName = host_name Then
                    ifstate = row(col)
                    GoTo 1
                End If
            Next
            Exit For
        Next
1:
        If ifstate = "up" Then
            functo_ret_switch_interfacestate = True
        End If
    End Function
    ''' <summary>
    ''' Expands an address into candidate addresses: each eth_iplist entry whose sub_ip equals
    ''' ip_add, keeping it only if its owning device has NAT off or is src_dev. src_dev must
    ''' therefore be set before the call. Slot 0 is a "" placeholder.
    ''' </summary>
    Private Function mast_lookup(ByVal ip_add As String) As String()

        Dim dpath_end(0) As String
        dpath_end(0) = ""
        Dim cmd As New OleDbCommand("SELECT * from eth_iplist where sub_ip = ? ", Connection)
        ' The outer reader stays open while two more commands run on the same Connection for each
        ' row.
        cmd.Parameters.AddWithValue("?", If(ip_add, ""))

        Dim rdr As OleDbDataReader = cmd.ExecuteReader

        Dim i As Integer = 1
        Dim rdp As OleDbDataReader
        While (rdr.Read())
            ' Column 0 of an eth_iplist row is the candidate address that is checked and, if kept,
            ' returned.
            Dim ip As String = rdr(0)

            ' Finds the name of the device that owns the candidate address. It stays "" if no
            ' interface row has that address.
            Dim cmp As New OleDbCommand("SELECT [" + DeviceTable + "].[dev_name] FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + swiptbl + "].[ip] = ?  ", Connection)
            cmp.Parameters.AddWithValue("?", If(ip, ""))

            rdp = cmp.ExecuteReader
            Dim dev_r As String = ""
            If rdp.HasRows = True Then
                rdp.Read()
                dev_r = rdp(0)

            End If
            rdp.Close()

            ' nat_status of the owning device. A device with no row in the NAT table counts as NAT
            ' off.
            Dim cmloc As New OleDbCommand("SELECT nat_status FROM " + tbl_nat_dev + " where dev_name = ?  ", Connection)
            cmloc.Parameters.AddWithValue("?", If(dev_r, ""))

            rdp = cmloc.ExecuteReader
            Dim dev_locnat As Boolean = False
            If rdp.HasRows = True Then
                rdp.Read()
                dev_locnat = rdp(0)

            End If
            rdp.Close()
            If dev_locnat = False Or dev_r = src_dev Then
                ReDim Preserve dpath_end(i)
                dpath_end(i) = rdr(0)
                i += 1
            End If
        End While
        rdr.Close()
        mast_lookup = dpath_end

    End Function

    ''' <summary>
    ''' Maps a typed host name to a column name by finding which column of the first 'hostname' row
    ''' holds that name. The result is Nothing when no column matches.
    ''' </summary>
    Private Function hostname_resolve(ByVal host_name1 As String) As String
        Dim cmd As New OleDbCommand("select * from " + swvblestbl + " where Config_Variable = 'hostname'  ", Connection)
        Dim loc As String
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        rdr.Read()
        Dim field_cnt As Integer = rdr.FieldCount
        ' For the "switchvariables" table every column after the first is compared.
        If swvblestbl = "switchvariables" Then
            For n As Integer = 1 To field_cnt - 1
                If rdr.Item(n) = host_name1 Then
                    loc = rdr.GetName(n)
                    GoTo 11
                End If
            Next
        Else
            ' For any other table only every second column from 2 is compared, e.g. seven fields
            ' means columns 2, 4 and 6.
            For n As Integer = 2 To field_cnt - 1 Step 2
                If rdr.Item(n) = host_name1 Then
                    loc = rdr.GetName(n)
                    GoTo 11
                End If
            Next
        End If
11:
        rdr.Close()
        hostname_resolve = loc

    End Function
    ''' <summary>
    ''' Entry point for `ping`: takes the second space-separated word of query_rec as the
    ''' destination and picks the IP, switch-name or device-name path. A command with no second word
    ''' makes strquerysplit(1) out of range.
    ''' </summary>
    Private Sub checkforping()
        Dim strquerysplit() As String
        Dim dest_ip As String
        Dim strquerysplit_1 As String
        Dim dot_find As Integer

        strquerysplit = Split(query_rec, " ") 'Splitbyspace
        dest_ip = strquerysplit(1)
        strquerysplit_1 = strquerysplit(1)
        ' InStr returns 0 when there is no dot, and that alone decides whether the word is treated
        ' as a host name rather than an address.
        dot_find = InStr(dest_ip, ".")
        pvt_net_dev = deviceused
        source_ip = ""
        source_ip = ""
        ' The source address is looked up for every dev_used_ind except 1; get_source_ip reads it
        ' from different tables for 2 and 3.
        If dev_used_ind <> 1 Then
            source_ip = get_source_ip()
        End If
        ' ping_success is reset only on the host-name path. The IP path sets it inside
        ' condforping_when_ipaddresstyped when dev_used_ind is not 1, and otherwise through
        ' route_ping.
        If dot_find = 0 Then
            strquerysplit_1 = hostname_resolve(strquerysplit_1)
            ping_success = False
            ' The resolved column name is passed to fetch_deviceid; a result of 2 sends it to the
            ' switch lookup, any other result to the device-table lookup. The raw typed word is
            ' passed too for the failure message.
            If fetch_deviceid(strquerysplit_1) = 2 Then
                condforping_when_devindistwo_fordotfindzero(strquerysplit_1, strquerysplit(1))
            Else
                condforping_when_devindisnottwo_fordotfindzero(strquerysplit_1, strquerysplit(1))
            End If
        Else
            condforping_when_ipaddresstyped(dest_ip)
        End If

    End Sub
    ''' <summary>
    ''' Pings a typed address. When dev_used_ind is not 1, each start device from mast_rout_lookup
    ''' is tried; otherwise the work goes to condforping_whenipaddresstyped_forrouter.
    ''' </summary>
    Private Sub condforping_when_ipaddresstyped(ByVal ip_add As String)
        Dim dpath_begin() As String
        Dim dpath_end() As String
        Dim empty As String = ""
        ReDim dpath_begin(0)
        ReDim dpath_end(0)
        ' For local source 
        If dev_used_ind <> 1 Then
            ping_success = False
            dpath_begin = mast_rout_lookup()
            If UBound(dpath_begin) > 0 Then
                For j = 1 To UBound(dpath_begin)
                    src_dev = dpath_begin(j)
                    start_dev = dpath_begin(j)
                    ' empty keeps the typed address for the success message, because ip_add is
                    ' overwritten below by candidate addresses.
                    empty = ip_add
                    DestinationIpAddress = ip_add
                    ' With candidates, each is tried until one succeeds. With none, the typed
                    ' address itself is passed to route_ping.
                    dpath_end = mast_lookup(ip_add) 'finds synchronous source ip if des ip is local and ethernet
                    If UBound(dpath_end) > 0 Then
                        For k = 1 To UBound(dpath_end)
                            ip_add = dpath_end(k)
                            ping_success = route_ping(ip_add)
                            If ping_success = True Then Exit For
                        Next
                    Else
                        ping_success = route_ping(ip_add)
                    End If
                    If ping_success = True Then Exit For
                Next
            End If
            ' If mast_rout_lookup returned no start devices, no ping is tried and ping_success
            ' stays False, giving the unreachable message with the last value of ip_add.
            If ping_success = False Then
                response = "Trying " + ip_add + vbCrLf + "% Destination unreachable; gateway or host down"
            Else
                response = vbCrLf + "Type escape sequence to abort." + vbCrLf + "Sending 5,100-byte ICMP Echos to  " + empty + " ," + vbCrLf + "Timeout is 2 seconds:" + vbCrLf + " !!!!! " + vbCrLf + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            End If
            src_dev = ""
            start_dev = ""

        Else
            condforping_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub
    ''' <summary>
    ''' Same candidate search as the typed-IP path, but with the current device as the single source
    ''' and start. It is used when dev_used_ind is 1.
    ''' </summary>
    Private Sub condforping_whenipaddresstyped_forrouter(ByVal ip_add As String)
        Dim dpath_end() As String
        src_dev = deviceused
        start_dev = deviceused
        Dim empty As String
        ReDim dpath_end(0)

        src_dev = deviceused
        start_dev = deviceused
        empty = ip_add

        ' A direct route_ping on the typed address is the fallback when mast_lookup yields no
        ' candidates.
        dpath_end = mast_lookup(ip_add) 'finds synchronous source ip if des ip is local and ethernet
        If UBound(dpath_end) > 0 Then
            For k = 1 To UBound(dpath_end)
                ip_add = dpath_end(k)
                ping_success = route_ping(ip_add)
                If ping_success = True Then Exit For
            Next
        Else
            ping_success = route_ping(ip_add)
        End If
        If ping_success = False Then
            response = "Trying " + ip_add + vbCrLf + "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf + "Type escape sequence to abort." + vbCrLf + "Sending 5,100-byte ICMP Echos to  " + empty + " ," + vbCrLf + "Timeout is 2 seconds:" + vbCrLf + " !!!!! " + vbCrLf + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Pings a non-switch device by name: reads each of its interface addresses from the device and
    ''' interface tables and runs the candidate search on each until a ping succeeds.
    ''' </summary>
    Private Sub condforping_when_devindisnottwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)
        Dim dest_ip As String
        Dim ipfound As Boolean
        Dim empty As String = ""
        Dim dpath_begin() As String
        Dim dpath_end() As String
        ReDim dpath_begin(0)
        ReDim dpath_end(0)
        ' One row per interface of the named device, so a device with several addresses is tried
        ' address by address.
        Dim cmd As New OleDbCommand("SELECT [" + DeviceTable + "].[dev_name], [" + swiptbl + "].[ip] FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + DeviceTable + "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(host_name, ""))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        Dim j As Integer
        ipfound = False
        While (rd.Read())

            ' Interfaces whose address is empty or "UA" are skipped, and ipfound stays False if
            ' every row is skipped.
            If rd(1) <> "" And rd(1) <> "UA" Then
                dest_ip = rd(1)
                DestinationIpAddress = dest_ip 'Used in atm dev
                ipfound = True
                If dev_used_ind <> 1 Then
                    dpath_begin = mast_rout_lookup()
                    If UBound(dpath_begin) > 0 Then
                        For j = 1 To UBound(dpath_begin)
                            src_dev = dpath_begin(j)
                            start_dev = dpath_begin(j)
                            empty = dest_ip
                            dpath_end = mast_lookup(dest_ip) 'finds synchronous source ip
                            If UBound(dpath_end) > 0 Then
                                For k = 1 To UBound(dpath_end)
                                    dest_ip = dpath_end(k)
                                    ping_success = route_ping(dest_ip)
                                    If ping_success = True Then Exit For
                                Next
                            Else
                                ping_success = route_ping(dest_ip)
                            End If
                            If ping_success = True Then Exit For
                        Next

                    End If
                Else
                    src_dev = deviceused
                    start_dev = deviceused
                    empty = dest_ip
                    dpath_end = mast_lookup(dest_ip)
                    If UBound(dpath_end) > 0 Then
                        For k = 1 To UBound(dpath_end)
                            dest_ip = dpath_end(k)
                            ping_success = route_ping(dest_ip)
                            If ping_success = True Then Exit For
                        Next
                    Else
                        ping_success = route_ping(dest_ip)
                    End If
                End If
            End If
            ' Stops at the first device address that succeeds, so later interfaces are not tried.
            If ping_success = True Then Exit While
        End While
        rd.Close()
        If ipfound = False Or ping_success = False Then
            ' The failure message echoes the word the user typed rather than any resolved address.
            response = "Trying " + strquerysplit + vbCrLf + "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf + "Type escape sequence to abort." + vbCrLf + "Sending 5,100-byte ICMP Echos to  " + empty + " ," + vbCrLf + "Timeout is 2 seconds:" + vbCrLf + " !!!!! " + vbCrLf + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If
        src_dev = ""
        start_dev = ""

    End Sub
    ''' <summary>
    ''' Pings a switch by name, using the single FastEthernet1 address stored in the switch
    ''' variables table instead of the device interface table.
    ''' </summary>
    Private Sub condforping_when_devindistwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)
        Dim dest_ip As String
        Dim ipfound As Boolean
        Dim empty As String = ""
        Dim dpath_begin() As String
        Dim dpath_end() As String
        ReDim dpath_begin(0)
        ReDim dpath_end(0)
        dest_ip = functo_ret_switchipaddress(host_name)
        ' Same "no address" test as the telnet check: "", "UA" or "Unassigned" in any case skips
        ' the search and reports unreachable.
        If dest_ip <> "" And dest_ip <> "UA" And StrComp(dest_ip, "Unassigned", CompareMethod.Text) <> 0 Then ' switch name translates to ip Id
            ipfound = True
            If dev_used_ind <> 1 Then

                dpath_begin = mast_rout_lookup()
                If UBound(dpath_begin) > 0 Then
                    For j = 1 To UBound(dpath_begin)
                        src_dev = dpath_begin(j)
                        start_dev = dpath_begin(j)
                        empty = dest_ip
                        dpath_end = mast_lookup(dest_ip) 'finds synchronous source ip
                        If UBound(dpath_end) > 0 Then
                            For k = 1 To UBound(dpath_end)
                                dest_ip = dpath_end(k)
                                ping_success = route_ping(dest_ip)
                                If ping_success = True Then Exit For
                            Next
                        Else
                            ping_success = route_ping(dest_ip)
                        End If
                        If ping_success = True Then Exit For
                    Next
                End If

            Else
                src_dev = deviceused
                start_dev = deviceused
                empty = dest_ip
                dpath_end = mast_lookup(dest_ip)
                If UBound(dpath_end) > 0 Then
                    For k = 1 To UBound(dpath_end)
                        dest_ip = dpath_end(k)
                        ping_success = route_ping(dest_ip)
                        If ping_success = True Then Exit For
                    Next
                Else
                    ping_success = route_ping(dest_ip)
                End If
            End If

        End If
        If ipfound = False Or ping_success = False Then
            response = "Trying " + strquerysplit + vbCrLf + "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf + "Type escape sequence to abort." + vbCrLf + "Sending 5,100-byte ICMP Echos to  " + empty + " ," + vbCrLf + "Timeout is 2 seconds:" + vbCrLf + " !!!!! " + vbCrLf + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
        End If

        src_dev = ""
        start_dev = ""

    End Sub
    ''' <summary>
    ''' Returns the current device's own address: for dev_used_ind 2 from the switch variables
    ''' column named deviceused, for 3 from the first interface row of the device. Any other value
    ''' returns Nothing.
    ''' </summary>
    Public Function get_source_ip() As String
        Dim source_ip As String
        Dim ds As New DataTable
        Dim rd As OleDbDataReader
        ' source dev is captured and ipid is extracted
        If dev_used_ind = 2 Then
            Dim adpchk As New OleDbDataAdapter("SELECT * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
            adpchk.Fill(ds)

            For Each row As DataRow In ds.Rows
                For Each col As DataColumn In ds.Columns
                    If col.ColumnName = deviceused Then
                        source_ip = row(col)
                        GoTo label1
                    End If
                Next
                Exit For
            Next
        ElseIf dev_used_ind = 3 Then
            ' Only the first interface row is read, so a device with several addresses reports
            ' whichever comes first.
            Dim cmd As New OleDbCommand("SELECT [" + swiptbl + "].[ip] FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + DeviceTable + "].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows = True Then
                rd.Read()
                source_ip = rd(0)
            End If
            rd.Close()
        End If
label1:
        get_source_ip = source_ip
    End Function

    ''' <summary>
    ''' Decides whether ip_add is reachable from the current src_dev and start_dev. It returns True
    ''' for a directly connected address, True for a NAT inside-global hit, and otherwise True when
    ''' path_find leaves at least one path in all_paths.
    ''' </summary>
    Private Function route_ping(ByVal ip_add As String) As Boolean
        DestinationIp = ip_add
        ' The path-search indices are reset so each call to path_find starts a fresh search.
        currentip_index = 0
        path_intiindex = 0
        Dim rd As OleDbDataReader
        Dim i As Integer = 0
        Dim rd1 As OleDbDataReader
        Dim cmd As New OleDbCommand("SELECT [" + DeviceTable + "].[dev_name], [" + swiptbl + "].[ip],[" + swiptbl + "].[int_status] FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        rd1 = cmd.ExecuteReader

        While rd1.Read()
            ' A row counts as directly connected when the address belongs to start_dev, is not
            ' "UA" and its int_status is True. The answer then rests only on checkforsubinterface.
            If rd1(1) = DestinationIp And rd1(0) = start_dev And rd1(1) <> "UA" And rd1(2) = True Then 'for sub interfaces in spokes - directly connected
                If checkforsubinterface() = True Then
                    response = vbCrLf + "Type escape sequence to abort." + vbCrLf + "Sending 5,100-byte ICMP Echos to  " + ip_add + " ," + vbCrLf + "Timeout is 2 seconds:" + vbCrLf + " !!!!! " + vbCrLf + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                    route_ping = True
                Else
                    route_ping = False
                End If

                Exit Function
            End If

        End While

        ' Before searching paths, a destination matching a NAT inside-global address on src_dev
        ' with NAT enabled counts as reached.
        If glob_ip_dest() = True Then
            response = vbCrLf + "Type escape sequence to abort." + vbCrLf + "Sending 5,100-byte ICMP Echos to  " + ip_add + " ," + vbCrLf + "Timeout is 2 seconds:" + vbCrLf + " !!!!! " + vbCrLf + "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            route_ping = True
            Exit Function
        End If

        ' Two passes over the same join: the first counts src_dev's assigned addresses to size
        ' source_dev_int, the second fills it in that order.
        i = 0
        Dim cmd1 As New OleDbCommand("SELECT [" + DeviceTable + "].[dev_name], [" + swiptbl + "].[ip],[" + swiptbl + "].[int_status] FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        rd = cmd1.ExecuteReader
        While rd.Read()
            If rd(0) = src_dev And (rd(1) <> "UA" And rd(1) <> "") Then
                i = i + 1
            End If
        End While

        rd.Close()
        If i > 0 Then
            ReDim source_dev_int(i - 1) ' two interfaces min in the device
        End If

        Dim cmd2 As New OleDbCommand("SELECT [" + DeviceTable + "].[dev_name], [" + swiptbl + "].[ip],[" + swiptbl + "].[int_status] FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        rd = cmd2.ExecuteReader
        i = 0
        While rd.Read()
            If rd(0) = src_dev And (rd(1) <> "UA" And rd(1) <> "") Then 'source dev taken from source_dev_int
                source_dev_int(i) = rd(1)
                i = i + 1
            End If
        End While
        rd.Close()
        Dim ij As Integer = 0
        ' all_paths_ind and all_paths are reset to one slot each, so after path_find a UBound of 0
        ' means no path was added.
        ReDim all_paths_ind(ij)
        all_paths_ind(ij) = 0 'used for ip address
        ReDim all_paths(0)
        ' find_src_dev_category runs before path_find and uses the same shared state set above.
        find_src_dev_category()
        path_find()

        If UBound(all_paths) <= 0 Then
            route_ping = False
        Else
            route_ping = True
        End If

        ' The per-hop addresses are cleared so the next call does not start from this search's
        ' values.
        ip_next = ""
        ip_prev = ""
        ip_current = "" 'must calculate the path for a pair of source and dest ip dev rectly connected  - ipforward
    End Function
    ''' <summary>
    ''' True when src_dev has nat_status 1 and a NAT inside_global entry equal to DestinationIp. It
    ''' reads both shared values as set by route_ping.
    ''' </summary>
    Public Function glob_ip_dest() As Boolean
        Dim rdr As OleDbDataReader
        ' The two "?" placeholders are positional, so the parameters must be added in this order:
        ' src_dev first, then DestinationIp.
        Dim cmp As New OleDbCommand("SELECT [" + tbl_nat_inout + "].[inside_global] FROM " + tbl_nat_dev + " INNER JOIN " + tbl_nat_inout + " ON [" + tbl_nat_dev + "].[dev_no]=[" + tbl_nat_inout + "].[ref] where [" + tbl_nat_dev + "].[dev_name] = ? and [" + tbl_nat_dev + "].[nat_status] = 1 and [" + tbl_nat_inout + "].[inside_global] = ? ", Connection)
        cmp.Parameters.AddWithValue("?", If(src_dev, ""))
        cmp.Parameters.AddWithValue("?", If(DestinationIp, ""))
        rdr = cmp.ExecuteReader
        If rdr.HasRows = True Then
            glob_ip_dest = True
        Else
            glob_ip_dest = False
        End If
        rdr.Close()
    End Function
    ''' <summary>
    ''' Decides whether a directly connected destination answers. When any dot1q frame_map entry
    ''' exists it checks whether the next-hop switch port is a trunk; otherwise it defers to
    ''' checkforsamevlan.
    ''' </summary>
    Private Function checkforsubinterface() As Boolean
        Dim rd_frm_map_sub As OleDbDataReader
        Dim rd2 As OleDbDataReader
        Dim nxtdev_used As String
        Dim nxtdev_usedsw As Integer
        Dim findtrunk As String
        Dim trunkmode As String = ""
        Dim trunkflag As Boolean
        Dim sameflag As Boolean

        ' This initial True is always overwritten by the final trunk/same-VLAN test.
        checkforsubinterface = True
        Dim cmp As New OleDbCommand("select * from frame_map inner join frame_ip on frame_ip.int_index = frame_map.ref where frame_map.encap_short ='dot1q'", Connection)
        rd_frm_map_sub = cmp.ExecuteReader   ' found in the oid table if no vlan config
        If rd_frm_map_sub.HasRows Then
            ' Next-hop rows for the interface that owns DestinationIp, ignoring those whose
            ' next-hop device is "UA".
            Dim cmd3 As New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " + DeviceTable + " INNER JOIN " + swiptbl + " ON [" + DeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + swiptbl + "].[ip] = ? and next_hop_devname <>'UA'", Connection)
            cmd3.Parameters.AddWithValue("?", If(DestinationIp, ""))
            rd2 = cmd3.ExecuteReader
            While rd2.Read()
                nxtdev_used = rd2(0)

                Dim nxtdev_usedip As String = rd2(1)
                Dim nxtdev_usedif As Integer = rd2(3)
                ' rd2(1) is next_hop_intname, so the key looked up is the next-hop interface name
                ' followed by "_trunk_opmode".
                findtrunk = nxtdev_usedip + "_trunk_opmode"
                Dim readichild As OleDbDataReader
                Dim cmp1 As New OleDbCommand("select * from device where Device_Name = ?", Connection)
                cmp1.Parameters.AddWithValue("?", If(nxtdev_used, ""))
                readichild = cmp1.ExecuteReader
                If readichild.HasRows Then
                    readichild.Read()
                    ' Column 0 of the device row for the next-hop device is the value compared
                    ' with 2 below.
                    nxtdev_usedsw = readichild(0)
                End If
                readichild.Close()
                ' The trunk mode is read only when that value is 2 and the dev_no column is 1.
                ' With several next hops, the last matching one decides trunkmode.
                If nxtdev_usedsw = 2 AndAlso nxtdev_usedif = 1 Then '(nxt dev is switch)
                    trunkmode = functoret_trunkmode_forswitch(findtrunk, nxtdev_used)
                End If
            End While
            rd2.Close()
            ' Only the exact value "trunk" counts; any other mode, or no lookup at all, leaves
            ' trunkflag False.
            If trunkmode = "trunk" Then
                trunkflag = True
            Else
                trunkflag = False
            End If

        Else
            ' Without dot1q entries the answer comes from checkforsamevlan, and trunkflag keeps
            ' its default of False.
            sameflag = checkforsamevlan()

        End If
        rd_frm_map_sub.Close()
        If trunkflag = True Or sameflag = True Then
            checkforsubinterface = True
        Else
            checkforsubinterface = False

        End If
    End Function
    ''' <summary>
    ''' Reads the value stored for config variable findtrunk in the switch's column, matching the
    ''' column name case-insensitively. It returns Nothing when there is no such row or column.
    ''' </summary>
    Private Function functoret_trunkmode_forswitch(ByVal findtrunk As String, ByVal nxtdev_used As String) As String
        Dim ds1 As New DataTable
        Dim trunkres As String
        ' findtrunk is passed as a parameter, but the table name is joined into the SQL text.
        Dim adptrunk As New OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable = ? ", Connection)
        adptrunk.SelectCommand.Parameters.AddWithValue("?", If(findtrunk, ""))

        adptrunk.Fill(ds1)
        Dim dr1 As DataRow
        Dim rowCount As Integer = ds1.Rows.Count
        If rowCount > 0 Then
            For Each dr1 In ds1.Rows
                Dim dc1 As DataColumn
                For Each dc1 In ds1.Columns
                    ' StrComp with CompareMethod.Text makes the column match ignore case, unlike
                    ' the plain = used in the other column lookups.
                    If StrComp(dc1.ColumnName, nxtdev_used, CompareMethod.Text) = 0 Then
                        trunkres = dr1(dc1)
                        GoTo 1 ' if the required field is found the for loop is exited 
                    End If
                Next
                Exit For
            Next
        End If
1:      ds1.Rows.Clear()
        ' Only the first row is ever scanned, because of the Exit For after the column loop.
        functoret_trunkmode_forswitch = trunkres
    End Function
End Module
