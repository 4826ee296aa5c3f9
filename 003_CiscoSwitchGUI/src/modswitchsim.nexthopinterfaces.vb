' Finds the next hops of a path through the simulated network, and offers two small lookups on the
' open Connection. condfor_l reads the interfaces of nexthop_dev from the tables that src_prot
' selects. It keeps those that pass the routing, interface-up, OSPF area, access-list and AS
' checks. It then walks them back to front, growing used_ip and path, and asks
' fetch_therecords_forsrc1_ip for the hop that follows. It reads and writes module state shared
' with its callees (nexthop_ip, ip_current, ip_prev, path, ping_success, the in/out check flags
' and the area fields), so that state must be set before it runs.
Imports System.Data.OleDb
' Members of the module that both CiscoSwitchGUI and dllCiscoSwitchsim compile, whose other
' members in their files of origin (modswitchsim.vb, .31.vb, .33.vb) dllCiscoSwitchsim holds itself.
Partial Module modswitchsim

    ''' <summary>
    ''' frmconsole sets it back to False after the network diagram closes with it True, so each
    ''' showing of the diagram starts from False.
    ''' </summary>
    Public gblnnetdgmclose As Boolean

    ''' <summary>
    ''' Returns the mac_addr of the first switch_macaddr row for the device, or Nothing when there
    ''' is no row; a Nothing name is searched as "".
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String
        Dim cmddet As OleDbCommand
        Dim readdet As OleDbDataReader
        Dim tmprtnstrg As String
        cmddet = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
        cmddet.Parameters.AddWithValue("@dev_name", If(tmpdevname, ""))
        readdet = cmddet.ExecuteReader
        If readdet.HasRows Then
            readdet.Read()
            tmprtnstrg = readdet(0)
        End If
        readdet.Close()
        functofndmacadd = tmprtnstrg
    End Function

    ''' <summary>
    ''' l is the size given to check_add, so at most l interfaces may pass the filter. When l is 0,
    ''' def_gate picks the default-gateway path and strout_def the static-route path; with neither,
    ''' the search starts from an empty path.
    ''' </summary>
    Private Sub condfor_l(ByVal l As Integer, ByVal protocol As String, ByVal nxtdevasnum As String, ByVal def_gate As Boolean, ByVal strout_def As Boolean, ByVal nexthop_dev As String, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String)

        Dim vasnum As Integer

        Dim listsize As Integer = 0

        Dim allfound As Boolean = False
        Dim check_add(0) As String
        Dim virtual_link As Boolean
        Dim start_index As Integer
        If l > 0 Then
            Dim funcommand As OleDbCommand
            Dim fundatareader As OleDbDataReader
            Dim level_command As String

            ' "r" reads the switch IP table, "e" the EIGRP tables and any other value the OSPF
            ' tables. Each query selects the device's interfaces other than nexthop_ip; only the
            ' OSPF one adds area, backbone and virtual-link columns.
            If src_prot = "r" Then
                level_command = "SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[ip] <> ? "
                funcommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[ip] <> ? ", Connection)
                funcommand.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
                funcommand.Parameters.AddWithValue("@ip", nexthop_ip & "")

                fundatareader = funcommand.ExecuteReader

            ElseIf src_prot = "e" Then
                level_command = "SELECT [" & eidevtble & "].[dev_name], [" & EigrpIpTable & "].[ip], [" & EigrpIpTable & "].[next_hopip],[" & EigrpIpTable & "].[next_hop_devname],[" & EigrpIpTable & "].[next_hop_intname],[" & EigrpIpTable & "].[int_status],[" & EigrpIpTable & "].[mask] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & EigrpIpTable & "].[ip] <> ? "
                funcommand = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & EigrpIpTable & "].[ip], [" & EigrpIpTable & "].[next_hopip],[" & EigrpIpTable & "].[next_hop_devname],[" & EigrpIpTable & "].[next_hop_intname],[" & EigrpIpTable & "].[int_status],[" & EigrpIpTable & "].[mask] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & EigrpIpTable & "].[ip] <> ? ", Connection)
                funcommand.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
                funcommand.Parameters.AddWithValue("@ip", nexthop_ip & "")
                fundatareader = funcommand.ExecuteReader

                ' For EIGRP the first row's device gives the AS number. For other protocols vasnum
                ' stays 0, and the filter below still compares it with nxtdevasnum.
                If fundatareader.HasRows Then
                    fundatareader.Read()
                    vasnum = fetchasnum(fundatareader(0))
                End If
                fundatareader.Close()
            Else
                level_command = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[ip] <> ? "
                funcommand = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & osiptbl & "].[ip] <> ? ", Connection)
                funcommand.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
                funcommand.Parameters.AddWithValue("@ip", nexthop_ip & "")

                fundatareader = funcommand.ExecuteReader
            End If


            fundatareader.Close()

            ReDim Preserve check_add(l - 1)

            Dim m As Integer = 0

            ' The query runs again so the loop reads every row from the start.
            funcommand = New OleDbCommand(level_command, Connection)
            funcommand.Parameters.AddWithValue("@dev_name", nexthop_dev & "")
            funcommand.Parameters.AddWithValue("@ip", nexthop_ip & "")
            fundatareader = funcommand.ExecuteReader

            While fundatareader.Read

                Dim protvalid As Boolean = False
                Dim nxt_intupcheck As Boolean = False

                If fundatareader(1) <> "" And fundatareader(1) <> "UA" Then
                    Dim nxt_hop_ip As String = fundatareader(1)
                    ' The routing check runs only when the caller's protocol matches src_prot;
                    ' otherwise protvalid stays False and the row is rejected.
                    If protocol = src_prot And src_prot <> "" Then
                        protvalid = check_routing(protocol, nxt_hop_ip)
                    End If

                    nxt_intupcheck = interfaceup_check(nxt_hop_ip)
                End If

                ' These area fields are module state, so for "r" and "e" the comparison below uses
                ' whatever values an earlier OSPF run left.
                If src_prot = "o" Then
                    nxt_int_area_num = fundatareader(6)
                    nxt_int_area_type = fundatareader(7)
                    nxt_con_to_backbone = fundatareader(8)
                    virtual_link = fundatareader(10)
                End If

                ' Different areas still link in three cases: both sides are "N" or "S" areas
                ' connected to the backbone; this side is N/S and the next is "T" with both
                ' connected; or either side lacks the backbone but the device has a virtual link.
                Dim int_areatrue As Boolean = True
                If int_area_num <> nxt_int_area_num Then
                    int_areatrue = False
                    If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                        int_areatrue = True
                    ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                        int_areatrue = True
                    ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And virtual_link Then
                        int_areatrue = True
                    End If
                End If

                ' An interface becomes a candidate only if it is a real address, not the hop it
                ' came in on, not the current or previous IP, and it passes every check, including
                ' the inbound access-list flags set earlier.
                If fundatareader(1) <> nexthop_ip And (fundatareader(1) <> "UA" And fundatareader(1) <> "") And StrComp(fundatareader(1), "Unassigned", CompareMethod.Text) <> 0 And fundatareader(1) <> ip_current And fundatareader(1) <> ip_prev And protvalid = True And nxt_intupcheck = True And int_areatrue = True And in_check = True And in_check1 = True And incheckforname = True And vasnum = nxtdevasnum Then

                    check_add(m) = fundatareader(1)
                    m = m + 1
                End If
            End While

            ' start_index points at the last candidate, or is -1 when none passed, which skips the
            ' walk.
            start_index = m - 1

            fundatareader.Close()

        ElseIf def_gate = True Then
            ping_success = False
            ' default_gateway gets the gateway address and device; a successful ping ends the
            ' search here.
            default_gateway(check_add, current_dev_int, defgateip_add, uip_index, uip_index1, used_ip, path, def_dev, nexthop_dev, start_index)
            If ping_success = True Then
                Exit Sub
            End If
        ElseIf strout_def = True Then
            ping_success = False
            default_gateway(check_add, current_dev_int, stnxthopip, uip_index, uip_index1, used_ip, path, sta_dev, nexthop_dev, start_index)
            If ping_success = True Then
                Exit Sub
            End If

        Else
            ' With neither a route nor a gateway, path restarts as one empty slot, which the first
            ' new IP fills.
            start_index = -1
            ReDim path(0)
            uip_index1 = 0
        End If

        Dim actual_ip As String
        Dim routcheckinout As Boolean
        Dim found As Boolean
        Dim fetched_value As String
        Dim fetched_arr() As String

        ' Candidates are taken from the end of check_add backwards.
        While start_index >= 0

            actual_ip = check_add(start_index)
            out_check = False
            out_check1 = False
            outcheckforname = False

            ' These calls set the outbound access-list flags for the candidate, which later checks
            ' read as module state.
            out_check = in_out_bound_check(actual_ip, "outbound_check")
            out_check1 = in_out_bound_check1(actual_ip, DestinationIp, "outbound_check")
            outcheckforname = inoutboundcheckfornamedaclist(actual_ip, DestinationIp, "outbound_check")
            routcheckinout = l2_routechecking1(actual_ip)

            While start_index >= 0

                actual_ip = check_add(start_index)

                Dim u As Integer
                ' An IP already in used_ip is not walked again. path is cut back to just before
                ' it, e.g. path {"A","B"} with B used becomes {"A"}, and the next earlier
                ' candidate is tried.
                For u = 0 To UBound(used_ip)
                    If actual_ip = used_ip(u) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = True Then
                    found = False
                    Dim e As Integer
                    For e = 0 To UBound(path)
                        If path(e) = actual_ip Then
                            ReDim Preserve path(e - 1)
                            Exit For
                        End If

                    Next
                    start_index = start_index - 1
                Else
                    ' path_i reuses a trailing empty slot. After ReDim path(0) the path is {""},
                    ' and the first IP lands in slot 0; otherwise the IP is appended.
                    uip_index = uip_index + 1
                    Dim path_i As Integer
                    If path(UBound(path)) <> "" Then
                        path_i = UBound(path) + 1
                    Else
                        path_i = UBound(path)
                    End If

                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(path_i)
                    used_ip(uip_index) = actual_ip
                    path(path_i) = actual_ip
                    ' A candidate that passes l2_routechecking1 leaves the inner loop to fetch its
                    ' next hop. One that fails is found in used_ip on the next pass, removed from
                    ' path, and the walk steps back.
                    If routcheckinout = True Then
                        Exit While
                    End If

                End If
            End While

            If start_index < 0 Then
                Exit While
            End If
            fetched_value = fetch_therecords_forsrc1_ip(actual_ip, vasnum, used_ip, uip_index, start_index, check_add)
            If fetched_value <> "" Then
                fetched_arr = Split(fetched_value, "#")
                start_index = fetched_arr(0)
                ReDim Preserve check_add(start_index)
                check_add(start_index) = fetched_arr(1)
            End If

        End While

        If start_index > 0 Then
            condfor_kgreaterthanzero(check_add, start_index, used_ip, nexthop_dev, uip_index)

        End If

        ReDim check_add(0)
        uip_index = uip_index + 1

    End Sub
    ''' <summary>
    ''' Returns the 1-based position of the first digit, e.g. 3 for "Fa0/1". With no digit it
    ''' returns the length, so "ab1" and "abc" both give 3, and "" gives 0.
    ''' </summary>
    Private Function funcfirstdigitpos(ByVal strtmp As String) As Integer
        Dim inttmpi As Integer
        For inttmpi = 1 To Len(strtmp)
            If Char.IsDigit(strtmp, inttmpi - 1) Then Return inttmpi
        Next
        Return Len(strtmp)
    End Function
End Module
