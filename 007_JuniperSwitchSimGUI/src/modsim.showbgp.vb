' Builds text blocks that imitate switch CLI output for the simulated device named in the
' module-level system_device: a spanning-tree "protocols" configuration block, a VLAN
' configuration block, and BGP neighbor, summary and group reports. Each builder first resolves
' the device's dev_num from dev_names, then reads the matching rows through the shared
' module-level Connection, which must already be open. The BGP builders rely on the small helpers
' at the end for the local AS and for group and peer counts. Across these tables, the text "UA"
' marks an unset value and a numeric 0 means "use the default". Several builders open an inner
' reader while an outer reader is still being read.
Imports System.Data.OleDb

Partial Module modsim

    'Variable declarations

    Private Function functoret_stpprotocoldet() As String
        'local variable declaration
        Dim bridge_prio As Long
        ' Builds a nested "protocols{ stp{ ... } }" block for the current device. Per-interface
        ' blocks are collected first into stp_string_int, then the global bridge settings are
        ' read, and both are joined in one final string.
        Dim hello_time, forward_delay, max_age As Integer
        Dim STPenable As Boolean
        Dim stp_setting As String
        Dim int_name, stp_string As String
        ' Starts empty, so a device with no interfaces still gets a complete stp block that holds
        ' only the global lines.
        Dim stp_string_int As String = ""
        Dim devnum1 As Integer
        Dim edge_flag As String = ""
        Dim mode_flag As String = ""
        Dim no_rootport_flag As String = ""
        Dim port_prio As Long

        'strvariable to get the all interfaces 
        Dim intName As String = "all"
        Dim cmd1 As OleDbCommand
        'OleDbDataReader objects
        Dim dr1 As OleDbDataReader

        'to retrieve the device number of the node
        cmd1 = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        ' A null system_device is sent as "" so the parameter always has a value. The lookup
        ' expects a matching dev_names row, because dev_num is read without checking what Read()
        ' returned.
        cmd1.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr1 = cmd1.ExecuteReader()
        dr1.Read()
        devnum1 = dr1.Item("dev_num")
        dr1.Close()
        'to retrieve the interfaces of the device

        cmd1 = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devnum1, Connection)
        ' Interfaces are visited in the order the table returns them, and each one adds exactly
        ' one interface block to the output.
        Dim cmd As OleDbCommand
        'OleDbDataReader objects
        Dim dr As OleDbDataReader
        dr1 = cmd1.ExecuteReader()
        While (dr1.Read())
            int_name = dr1.Item(0)
            ' to get the edge value from the stp interface detailedtable
            cmd = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name=?", Connection)
            ' OLE DB parameters are bound by position, so the two AddWithValue calls must stay in
            ' the same order as the two "?" marks.
            cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
            cmd.Parameters.AddWithValue("@int_name", int_name)
            Dim dr4 As OleDbDataReader
            dr4 = cmd.ExecuteReader()
            If dr4.HasRows Then
                dr4.Read()
                ' Columns are read by position: 1 edge, 2 mode, 3 no-root-port flag (boolean), 4
                ' port priority. Reordering the table's columns would change what is shown.
                edge_flag = dr4.Item(1)
                mode_flag = dr4.Item(2)
                ' "UA" means the value was never set, and it is displayed as "unassigned".
                If edge_flag = "UA" Then
                    edge_flag = "unassigned"
                End If
                If mode_flag = "UA" Then
                    mode_flag = "unassigned"
                End If
                If dr4.Item(3) = True Then
                    no_rootport_flag = "no-root-port"
                Else
                    no_rootport_flag = "unassigned"
                End If
                ' A stored priority of 0 is treated as unset and shown as 128. For example, 0
                ' gives "priority = 128" and 64 gives "priority = 64".
                If dr4.Item(4) = 0 Then
                    port_prio = 128
                Else
                    port_prio = dr4.Item(4)
                End If
            ElseIf dr4.HasRows = False Then ' if the interface has no own settings, use those for all interfaces
                ' Fallback to the "all" row, read with the same column layout and the same UA and
                ' 0 rules as the interface's own row.
                cmd = New OleDbCommand("select * from stp_interfacedet_pmt where dev_name=? and int_name = ?", Connection)
                cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd.Parameters.AddWithValue("@int_name", intName)
                Dim dr5 As OleDbDataReader
                dr5 = cmd.ExecuteReader()
                If dr5.HasRows Then
                    dr5.Read()
                    edge_flag = dr5.Item(1)
                    mode_flag = dr5.Item(2)
                    If edge_flag = "UA" Then
                        edge_flag = "unassigned"
                    End If
                    If mode_flag = "UA" Then
                        mode_flag = "unassigned"
                    End If
                    If dr5.Item(3) = True Then
                        no_rootport_flag = "no-root-port"
                    Else
                        no_rootport_flag = "unassigned"
                    End If
                    If dr5.Item(4) = 0 Then
                        port_prio = 128
                    Else
                        port_prio = dr5.Item(4)
                    End If
                Else
                    ' Neither an interface row nor an "all" row exists, so every field takes its
                    ' default text and the priority becomes 128.
                    edge_flag = "unassigned"
                    mode_flag = "unassigned"
                    no_rootport_flag = "unassigned"
                    port_prio = 128
                End If
                dr5.Close()
            End If
            dr4.Close()
            ' Each interface block opens with a header line indented by 16 characters (15 spaces
            ' plus one), holds four key lines indented by 20 spaces, and ends with a closing brace
            ' at 15 spaces.
            stp_string_int = stp_string_int & Space(15) & " interface " & int_name & "{" & vbCrLf & Space(20) & "edge = " & edge_flag & vbCrLf & Space(20) & "mode = " & mode_flag & vbCrLf & Space(20) & "no-root-port = " & no_rootport_flag & vbCrLf & Space(20) & "priority = " + CStr(port_prio) + vbCrLf & Space(15) & "}" & vbCrLf
        End While
        dr1.Close()
        'to retrieve the STP details from the stp details table
        cmd = New OleDbCommand("select * from stp_details_pmt where dev_name=?", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            bridge_prio = dr.Item(5)
            hello_time = dr.Item(2)
            ' A 0 timer means unset and is replaced with the usual STP defaults: hello 2, forward
            ' delay 15, max age 20. Bridge priority is copied without a zero check, so a stored 0
            ' prints as 0.
            If hello_time = 0 Then
                hello_time = 2
            End If
            forward_delay = dr.Item(3)
            If forward_delay = 0 Then
                forward_delay = 15
            End If
            max_age = dr.Item(4)
            If max_age = 0 Then
                max_age = 20
            End If
            STPenable = dr.Item(7)
            If STPenable = True Then
                stp_setting = "disable"
            Else
                stp_setting = "enable"
            End If
        Else ' to choose default settings
            ' With no stp_details_pmt row for the device, the block shows default bridge priority
            ' 32768 with status enable.
            bridge_prio = 32768
            hello_time = 2
            stp_setting = "enable"
            forward_delay = 15
            max_age = 20
        End If
        dr.Close()
        'creating stp string
        stp_string = "      protocols{" & vbCrLf & Space(10) & " stp{" & vbCrLf & Space(15) & "bridge-priority = " + CStr(bridge_prio) + vbCrLf & Space(15) & "stp-status = " + stp_setting + vbCrLf & Space(15) + "forward-delay = " + CStr(forward_delay) + vbCrLf & Space(15) & "hello-time = " + CStr(hello_time) + vbCrLf & Space(15) & "max-age = " + CStr(max_age) + vbCrLf & stp_string_int & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

        Return stp_string
    End Function

    Private Function functo_retvlanconfdet() As String
        ' Returns one "vlans{ name{ ... } }" block per VLAN row of the device. Each VLAN gets its
        ' own enclosing vlans block, and the result is "" when the device has no VLANs.
        Dim dev_num As Integer
        Dim vlan_info As String = ""
        'creating and initialising the OleDBCommand object
        Dim cmd_vlan As OleDbCommand
        'OleDBDataReader object
        Dim dr_vlan As OleDbDataReader
        'obtaining the dev_num for given system
        cmd_vlan = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        ' Same device lookup as the other builders. A dev_names row for system_device must exist.
        cmd_vlan.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr_vlan = cmd_vlan.ExecuteReader()
        dr_vlan.Read()
        dev_num = dr_vlan.Item("dev_num")
        dr_vlan.Close()
        'creating the command object for selecting the vlanid and the vlanname
        cmd_vlan = New OleDbCommand("select vlan_id,vlan_name,primary_vlanname,vlan_range,description,mac_table_aging,l3interface from vlan_details_pmt where dev_ref=" & dev_num, Connection)
        'again executing dr_vlan object
        dr_vlan = cmd_vlan.ExecuteReader()
        'iterating through each vlan
        While (dr_vlan.Read())
            ' Items follow the select list order: 0 vlan_id, 1 vlan_name (used as the block name),
            ' 2 primary_vlanname, 3 vlan_range, 4 description, 5 mac_table_aging, 6 l3interface.
            ' The keys are written in alphabetical order, not in column order.
            vlan_info = vlan_info & Space(6) & "vlans{" & vbCrLf & Space(11) & dr_vlan.Item(1) & "{" & vbCrLf & Space(15) & "description = " & dr_vlan.Item(4) & vbCrLf & Space(15) & "l3-interface = " & dr_vlan.Item(6) & vbCrLf & Space(15) & "mac-table-aging-time = " & dr_vlan.Item(5) & vbCrLf & Space(15) & "primary-vlan = " & dr_vlan.Item(2) & vbCrLf & Space(15) & "vlan-id = " & dr_vlan.Item(0) & vbCrLf & Space(15) & "vlan-range = " & dr_vlan.Item(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}" & vbCrLf
        End While
        dr_vlan.Close()
        Return vlan_info
    End Function

    Private Function functo_retBGPneighbordet() As String
        ' Produces one neighbor-detail paragraph per row of BGP_negdetails_pmt for the device.
        ' Most state, option and prefix lines are fixed text, and only addresses, AS numbers,
        ' group type, hold time, keepalive and local interface come from the data.
        Dim dev_num As Integer
        Dim neigh_details As String = ""
        Dim cmd_bgp As OleDbCommand
        Dim dr_bgp As OleDbDataReader
        Dim local_as As Long
        Dim peer_add, group_type, local_add, local_int As String
        Dim peer_as, hold_time, last_peer_up As Long
        cmd_bgp = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd_bgp.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr_bgp = cmd_bgp.ExecuteReader()
        dr_bgp.Read()
        dev_num = dr_bgp.Item("dev_num")
        dr_bgp.Close()
        ' The local AS is looked up once and repeated in every paragraph. It is 0 when the device
        ' has no BGP_details_pmt row.
        local_as = functoret_localas(dev_num)
        cmd_bgp = New OleDbCommand("select * from BGP_negdetails_pmt where dev_num=" & dev_num, Connection)
        dr_bgp = cmd_bgp.ExecuteReader()
        While (dr_bgp.Read())
            ' Positional columns: 1 group type, 3 peer address, 4 peer_as, 6 hold time. The AS
            ' printed after the peer and in the 4-byte AS line comes from column 2.
            group_type = dr_bgp.Item(1)
            peer_add = dr_bgp.Item(3)
            peer_as = dr_bgp.Item(4)
            hold_time = dr_bgp.Item(6)
            ' A hold time of 0 means unset and becomes 90.
            If hold_time = 0 Then
                hold_time = 90
            End If
            ' The keepalive is shown as one third of the hold time. 90 gives 30, and 100 gives
            ' 33.33, which is rounded to 33 when stored in the Long.
            last_peer_up = hold_time / 3
            ' Local address and local interface come from the device interface whose
            ' next_interface_ip equals this peer's address. Both are empty text when no interface
            ' matches.
            local_add = functo_retlocaladdr(dev_num, peer_add)
            local_int = functo_retlocalint(dev_num, peer_add)
            ' The local interface is printed with a ".0" unit suffix appended. Each paragraph ends
            ' with CR LF, so consecutive peers follow each other directly.
            neigh_details = neigh_details & "Peer: " & dr_bgp.Item(3) & " AS " & dr_bgp.Item(2) & " Local: " & local_add & " AS " & local_as & Chr(13) & Chr(10) & "  Type:" & group_type & " State: Established " & "Flags: <sync> " & Chr(13) & Chr(10) & "  Last State: Idle          Last Event: Start " & Chr(13) & Chr(10) & "  Last Error: None" & Chr(13) & Chr(10) & "  Options: <Preference PeerAS Refresh>" & Chr(13) & Chr(10) & "  Holdtime: " & hold_time & " Preference: 170" & Chr(13) & Chr(10) & "  Number of flaps: NA" & Chr(13) & Chr(10) & "  Peer ID: " & dr_bgp.Item(3) & " Local ID: " & local_add & " Active Holdtime: " & hold_time & Chr(13) & Chr(10) & "  Keepalive Interval: " & last_peer_up & " Peer index: 0" & Chr(13) & Chr(10) & "  BFD: disabled, down" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "  Local Interface: " & local_int & ".0" & Chr(13) & Chr(10) & "  output omitted for brevity" & Chr(13) & Chr(10) & "  Peer supports  4 byte AS extension (peer-as " & dr_bgp.Item(2) & ")" & Chr(13) & Chr(10) & "  RIB State: BGP restart is complete" & Chr(13) & Chr(10) & "  Send state: in sync" & Chr(13) & Chr(10) & "  Active prefixes: 0 " & Chr(13) & Chr(10) & "  Received prefixes: 0" & Chr(13) & Chr(10) & "  Accepted prefixes 0 " & Chr(13) & Chr(10) & "  Suppressed due to damping: 0" & Chr(13) & Chr(10) & "  Advertised prefixes: 0" & Chr(13) & Chr(10)
        End While
        dr_bgp.Close()
        If (neigh_details <> "") Then
            neigh_details = neigh_details
        End If
        Return neigh_details
    End Function

    ''' <summary>
    ''' Finds the device's own IP facing a given peer by matching next_interface_ip, skipping
    ''' interfaces whose interface_ip is "UA". The device is matched by system_device through the
    ''' join. If no row matches, lac stays Nothing, which &amp; concatenation renders as empty text.
    ''' </summary>
    Private Function functo_retlocaladdr(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim lac As String
        Dim cmd_ladd As OleDbCommand
        Dim dr_ladd As OleDbDataReader
        cmd_ladd = New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_ip<> 'UA' and interface_details_pmt.next_interface_ip=?", Connection)
        cmd_ladd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        ' This must remain the second parameter to match the second "?" in the query.
        cmd_ladd.Parameters.AddWithValue("@next_interface_ip", If(peeradd, ""))
        dr_ladd = cmd_ladd.ExecuteReader()
        If dr_ladd.HasRows = True Then
            dr_ladd.Read()
            lac = dr_ladd.Item(0)
        End If
        dr_ladd.Close()
        Return lac
    End Function

    ''' <summary>
    ''' Same lookup as functo_retlocaladdr, but returns interface_name and skips interfaces whose
    ''' name is "UA". If several interfaces face the same peer, only the first row returned is used.
    ''' </summary>
    Private Function functo_retlocalint(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim lint As String
        Dim cmd_ladd As OleDbCommand
        Dim dr_ladd As OleDbDataReader
        cmd_ladd = New OleDbCommand("select interface_details_pmt.interface_name,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_name<> 'UA' and interface_details_pmt.next_interface_ip=?", Connection)
        cmd_ladd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmd_ladd.Parameters.AddWithValue("@next_interface_ip", If(peeradd, ""))
        dr_ladd = cmd_ladd.ExecuteReader()
        If dr_ladd.HasRows = True Then
            dr_ladd.Read()
            lint = dr_ladd.Item(0)
        End If
        dr_ladd.Close()
        Return lint
    End Function

    Private Function functo_retBGPsummarydet() As String
        ' Builds a summary report: group and peer counts, a fixed routing-table line, then one
        ' aligned row per configured peer. The traffic columns are filled with "NA".
        Dim dev_num, totgroups, totneigh As Integer
        Dim cmd_bgp_sum As OleDbCommand
        Dim dr_bgp_sum As OleDbDataReader
        Dim summary_info As String
        Dim peer_as As Long
        Dim peer_add As String
        'to retrieve the dev_num for the given system
        cmd_bgp_sum = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        ' The device lookup again assumes a dev_names row exists for system_device.
        cmd_bgp_sum.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr_bgp_sum = cmd_bgp_sum.ExecuteReader()
        dr_bgp_sum.Read()
        dev_num = dr_bgp_sum.Item("dev_num")
        dr_bgp_sum.Close()
        'to get the number of BGP groups and neighbours configured
        totgroups = functo_rettotalgroups(dev_num)
        totneigh = functo_rettotalpeers(dev_num)
        summary_info = "Groups: " & totgroups & " Peers: " & totneigh & " Down peers: NA" & Chr(13) & Chr(10) & "Table Tot Paths Act Paths Suppressed History Samp State Pending" & Chr(13) & Chr(10) & "inet. 0 0 0 0 0 0"
        ' Column header for the per-peer rows appended below. The padding there keeps the AS
        ' values aligned under "AS".
        summary_info = summary_info & Chr(13) & Chr(10) & "peer              AS     InPkt  OutPkt  OutQ  Flaps  "
        'selects the peer_ip and peer_as from BGP_negdetails_pmt
        cmd_bgp_sum = New OleDbCommand("select peer_as,peer_address from BGP_negdetails_pmt where dev_num=" & dev_num, Connection)
        dr_bgp_sum = cmd_bgp_sum.ExecuteReader()
        While (dr_bgp_sum.Read())
            peer_as = dr_bgp_sum.Item(0)
            peer_add = dr_bgp_sum.Item(1)
            summary_info = summary_info & Chr(13) & Chr(10) & dr_bgp_sum.Item(1) & Space(18 - Len(peer_add)) & peer_as & Space(Math.Max(0, 7 - Len(CStr(peer_as)))) & "NA     " & "NA      " & "NA    " & "NA"
        End While
        dr_bgp_sum.Close()
        If summary_info <> "" Then
            summary_info = summary_info & Chr(13) & Chr(10) & "Output omitted for brevity"
        End If
        Return summary_info
    End Function

    Private Function functo_retBGPgroupdet() As String
        ' Builds one block per distinct (group name, type, hold time) combination that has no "UA"
        ' name or type, listing its peers, then appends a totals footer.
        Dim dev_num, totgroups, totneighposgroup, totneigh, totinternalneg, totexternalneg As Integer
        Dim group_name, group_type, bgp_group_info As String
        Dim local_as As Long
        Dim cmd_bgp_group As OleDbCommand
        Dim dr_bgp_group As OleDbDataReader
        Dim hold_time As Long
        bgp_group_info = ""
        'to retrieve the dev num of the device
        cmd_bgp_group = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd_bgp_group.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr_bgp_group = cmd_bgp_group.ExecuteReader()
        dr_bgp_group.Read()
        dev_num = dr_bgp_group.Item("dev_num")
        dr_bgp_group.Close()
        'to retrieve the as number
        local_as = functoret_localas(dev_num)
        'to get the total groups and total neighbours
        totgroups = functo_rettotalgroups(dev_num)
        totneigh = functo_rettotalpeers(dev_num)
        'to get the number of internal and external neighbours
        totinternalneg = functo_rettotalinternalneg(dev_num)
        totexternalneg = functo_rettotalexternalneg(dev_num)
        'to get the group name and type
        cmd_bgp_group = New OleDbCommand("select distinct(group_name),type_name,hold_time from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name<>'UA' and type_name<>'UA'", Connection)
        dr_bgp_group = cmd_bgp_group.ExecuteReader()
        While (dr_bgp_group.Read())
            group_name = dr_bgp_group.Item(0)
            group_type = dr_bgp_group.Item(1)
            hold_time = dr_bgp_group.Item(2)
            ' A hold time of 0 means unset and is shown as 90, as in the neighbor report.
            If hold_time = 0 Then
                hold_time = 90
            End If
            'get the total number of neighbours in each group
            cmd_bgp_group = New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name=? and peer_address <>'UA'", Connection)
            cmd_bgp_group.Parameters.AddWithValue("@group_name", group_name)
            Dim dr1 As OleDbDataReader
            dr1 = cmd_bgp_group.ExecuteReader()
            If dr1.HasRows Then
                dr1.Read()
                ' The per-group count of non-"UA" peers is printed as both the total and the
                ' established figure.
                totneighposgroup = dr1.Item(0)
            End If
            dr1.Close()
            bgp_group_info = bgp_group_info & Chr(13) & Chr(10) & "Group Type: " & group_type & " Local AS: " & local_as & Chr(13) & Chr(10) & "Name: " & group_name & " Index: 0 Flags: NA" & Chr(13) & Chr(10) & "Holdtime: " & hold_time & Chr(13) & Chr(10) & "Total peers: " & totneighposgroup & " Established: " & totneighposgroup
            'get the peer_ip for the group
            cmd_bgp_group = New OleDbCommand("select peer_address from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name=?", Connection)
            cmd_bgp_group.Parameters.AddWithValue("@group_name", group_name)
            dr1 = cmd_bgp_group.ExecuteReader()
            While (dr1.Read())
                bgp_group_info = bgp_group_info & Chr(13) & Chr(10) & dr1.Item(0)
            End While
            dr1.Close()
        End While
        dr_bgp_group.Close()
        ' The footer is added only when at least one group block was written, so a device without
        ' groups returns "".
        If bgp_group_info <> "" Then
            bgp_group_info = bgp_group_info & Chr(13) & Chr(10) & "inet. 0: 0/0/0/0" & Chr(13) & Chr(10) & "Groups: " & totgroups & " Peers: " & totneigh & " External: " & totexternalneg & " Internal: " & totinternalneg & " Down peers: 0  Flaps: 0" & Chr(13) & Chr(10) & "Table Tot Paths Act Paths Suppressed History Damp State Pending" & Chr(13) & Chr(10) & "inet. 0 0 0 0 0 0"
        End If
        Return bgp_group_info
    End Function

    ''' <summary>
    ''' Returns the as_number from the device's first BGP_details_pmt row, or 0 when no row exists.
    ''' </summary>
    Private Function functoret_localas(ByVal dev_num As Integer) As Long
        Dim bgp_local_as As Long
        Dim cmd_bgp_loc_as As OleDbCommand
        Dim dr_bgp_loc_as As OleDbDataReader
        cmd_bgp_loc_as = New OleDbCommand("select as_number from BGP_details_pmt where dev_num=" & dev_num, Connection)
        dr_bgp_loc_as = cmd_bgp_loc_as.ExecuteReader()
        If dr_bgp_loc_as.HasRows = True Then
            dr_bgp_loc_as.Read()
            bgp_local_as = dr_bgp_loc_as.Item("as_number")
        End If
        dr_bgp_loc_as.Close()
        Return bgp_local_as
    End Function

    ''' <summary>
    ''' Counts distinct non-"UA" group names by stepping through the result rows instead of using
    ''' COUNT. A device with no groups gives 0.
    ''' </summary>
    Private Function functo_rettotalgroups(ByVal dev_num As Integer) As Integer
        Dim totalgroups As Integer = 0
        Dim cmd_tg As OleDbCommand
        Dim dr_tg As OleDbDataReader
        cmd_tg = New OleDbCommand("select distinct group_name from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name<>'UA'", Connection)
        dr_tg = cmd_tg.ExecuteReader()
        While (dr_tg.Read())
            totalgroups = totalgroups + 1
        End While
        ' Assigning the function name sets the return value without leaving the function, so the
        ' reader is still closed on the next line.
        functo_rettotalgroups = totalgroups
        dr_tg.Close()
    End Function

    ''' <summary>
    ''' COUNT over peer_address with "UA" excluded. COUNT also skips null addresses, and an
    ''' aggregate query returns a row even when no rows match.
    ''' </summary>
    Private Function functo_rettotalpeers(ByVal dev_num As Integer) As Integer
        Dim totalpeers As Integer
        Dim cmd_tp As OleDbCommand
        Dim dr_tp As OleDbDataReader
        cmd_tp = New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & dev_num & " and peer_address<>'UA'", Connection)
        dr_tp = cmd_tp.ExecuteReader()
        If dr_tp.HasRows Then
            dr_tp.Read()
            totalpeers = dr_tp.Item(0)
        End If
        dr_tp.Close()
        Return totalpeers
    End Function

    ''' <summary>
    ''' Counts every row whose type_name is exactly 'internal'. Unlike the peer count, rows with a
    ''' "UA" address are included.
    ''' </summary>
    Private Function functo_rettotalinternalneg(ByVal dev_num As Integer) As Integer
        Dim totintneg As Integer
        Dim cmd_tint As OleDbCommand
        Dim dr_tint As OleDbDataReader
        cmd_tint = New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='internal'", Connection)
        dr_tint = cmd_tint.ExecuteReader()
        If dr_tint.HasRows = True Then
            dr_tint.Read()
            totintneg = dr_tint.Item(0)
        End If
        dr_tint.Close()
        Return totintneg
    End Function

    ''' <summary>
    ''' Counts every row whose type_name is exactly 'external', under the same rules as the internal
    ''' count. The two figures appear in the group report footer.
    ''' </summary>
    Private Function functo_rettotalexternalneg(ByVal dev_num As Integer) As Integer
        Dim totexneg As Integer
        Dim cmd_tex As OleDbCommand
        Dim dr_tex As OleDbDataReader
        cmd_tex = New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='external'", Connection)
        dr_tex = cmd_tex.ExecuteReader()
        If dr_tex.HasRows = True Then
            dr_tex.Read()
            totexneg = dr_tex.Item(0)
        End If
        dr_tex.Close()
        Return totexneg
    End Function

End Module
