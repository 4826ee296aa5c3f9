' Searches a next-hop device's interfaces for where a simulated packet goes next.
' fetch_therecords_for_otherip picks the device's interface table by src_prot and scans its rows,
' calling calculatepath as soon as a row reaches DestinationIp under the routing, interface-up,
' area, access-list, NAT and AS-number rules. If no row matches, condfor_l_check1 counts the
' unused candidate interfaces and condfor_l_check2 appends them to ipaddress, hands off to
' condfor_l_check_forliszero, or backtracks. The three routines re-run the same SQL text and apply
' the same row filter, so the count from the first matches the slots the second fills. Area state
' is shared through module fields that every scan overwrites.
Imports System.Data.OleDb
Partial Module modswitchsim

    Private Function fetch_therecords_for_otherip(ByVal nexthop_ip1 As String, nexthop_dev1 As String, ByVal l2_route As Boolean, used_ip() As String, ByRef ipaddress() As String, ByVal k As Integer, ByVal nexthop_mask1 As String, ByVal uip_index As Integer, ByVal protocol As String) As String
        Dim dr As OleDbDataReader
        Dim dcmd As OleDbCommand
        Dim strsql As String
        Dim nxt_dev_as_num As Integer
        Dim current_dev_as_num As Integer
        Dim virtual_link As Boolean
        ' The next-hop area values left by the previous scan become the current area before this
        ' device's rows overwrite the nxt_ fields, so this copy must come first.
        int_area_num = nxt_int_area_num
        int_area_type = nxt_int_area_type
        con_to_backbone = nxt_con_to_backbone
        ' The three access-list flags are recomputed only for an assigned next-hop address; for
        ' "UA" or empty they keep their previous module values.
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" Then
            in_check = False
            in_check1 = False
            incheckforname = False
            in_check = in_out_bound_check(nexthop_ip1, "inbound_check")
            in_check1 = in_out_bound_check1(nexthop_ip1, DestinationIp, "inbound_check")
            incheckforname = inoutboundcheckfornamedaclist(nexthop_ip1, DestinationIp, "inbound_check")
        End If
        ' Doubling apostrophes keeps a device name such as O'Hara from ending the SQL string
        ' literal early.
        Dim nexthop_dev_sql As String = Replace(nexthop_dev1, "'", "''")
        ' Only the third query returns area columns, at ordinals 6 to 8, with virtual_link at 10;
        ' in all three queries ordinal 1 is the interface ip. Outside the "e" branch both AS
        ' numbers stay 0, so the AS comparison below always passes.
        If src_prot = "r" Then
            strsql = "SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl &
           "].[int_status],[" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = '" & nexthop_dev_sql & "' "
            dcmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl &
        "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = '" & nexthop_dev_sql & "' ", Connection)
            dr = dcmd.ExecuteReader
        ElseIf src_prot = "e" Then
            strsql = "SELECT [" & eidevtble & "].[dev_name], [" & EigrpIpTable & "].[ip], [" & EigrpIpTable & "].[next_hopip],[" & EigrpIpTable & "].[next_hop_devname],[" & EigrpIpTable & "].[next_hop_intname],[" & EigrpIpTable & "].[int_status],[" & EigrpIpTable &
        "].[mask] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & eidevtble & "].[dev_name] = '" & nexthop_dev_sql & "' "
            dcmd = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & EigrpIpTable & "].[ip], [" & EigrpIpTable & "].[next_hopip],[" & EigrpIpTable & "].[next_hop_devname],[" & EigrpIpTable & "].[next_hop_intname],[" & EigrpIpTable & "].[int_status],[" & EigrpIpTable &
      "].[mask] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & eidevtble & "].[dev_name] = '" & nexthop_dev_sql & "' ", Connection)
            dr = dcmd.ExecuteReader
            ' Reads the first row; the next-hop and current device AS numbers are then looked up.
            dr.Read()
            nxt_dev_as_num = fetchasnum(nexthop_dev1)
            current_dev_as_num = fetchasnum(current_dev)
        Else
            strsql = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl &
            "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & nexthop_dev_sql & "'  "
            dcmd = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl &
                "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[mask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = '" & nexthop_dev_sql & "'  ", Connection)
            dr = dcmd.ExecuteReader
        End If

        ' Re-executing the same strsql restarts at the first row, so the Read in the "e" branch
        ' does not cost the loop a row.
        dr.Close()
        dcmd = New OleDbCommand(strsql, Connection)
        dr = dcmd.ExecuteReader
        Dim dest_nat_for_backbone, l_empty, destnatcheck As Boolean
        Dim nxt_int_ip_addr As String
        While dr.Read()

            dest_nat_for_backbone = False
            l_empty = False

            ' Rows with an empty or "UA" address leave l_empty and dest_nat_for_backbone False and
            ' so can never match or be counted.
            If dr(1) <> "" And dr(1) <> "UA" Then
                nxt_int_ip_addr = dr(1)
                ' The routing check runs only when the requested protocol equals a non-empty
                ' src_prot; otherwise dest_nat_for_backbone stays False for the row.
                If protocol = src_prot And src_prot <> "" Then
                    dest_nat_for_backbone = check_routing(protocol, nxt_int_ip_addr)
                End If
                l_empty = interfaceup_check(nxt_int_ip_addr)
            End If

            If src_prot = "o" Then
                nxt_int_area_num = dr(6)
                nxt_int_area_type = dr(7)
                nxt_con_to_backbone = dr(8)
                virtual_link = dr(10)
            End If
            ' A different area number still counts as reachable when both areas are type N or S
            ' and both reach the backbone, when a type N or S area meets a type T area and both
            ' reach the backbone, or when either side lacks the backbone but a virtual link
            ' exists. Example: area 0 to area 1, types "S" and "N", both backbone flags True,
            ' gives True.
            Dim next_int_same_area = True
            If int_area_num <> nxt_int_area_num Then
                next_int_same_area = False
                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                    next_int_same_area = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then
                    next_int_same_area = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And virtual_link Then
                    next_int_same_area = True
                End If
            End If
            destnatcheck = True
            ' On a device with destination NAT a row passes only if its address and mask put
            ' DestinationIp in the same subnet; an unassigned address leaves destnatcheck False.
            If check_dest_nat(dr("dev_name")) Then
                destnatcheck = False
                If dr("ip") <> "UA" And dr("ip") <> "" Then
                    destnatcheck = same_subnet_check(dr("ip"), dr("Mask"), DestinationIp, dr("dev_name"))
                End If
            End If

            If dr(1) = DestinationIp Then
                Dim local_dest_int_name As String
                local_dest_int_name = functoret_destipintname(DestinationIp)

                ' A destination that sits on a loopback interface ends the search at once,
                ' skipping every other check.
                If InStr(UCase(local_dest_int_name), "LOOPBACK") > 0 Then
                    dr.Close()
                    calculatepath()
                    Exit Function
                End If

            End If
            ' A match needs one of three destination tests (exact address without NAT, NAT with
            ' the subnet check, or exact address with out_glob_des), plus routing, interface up
            ' and l2_route. And binds tighter than Or, so a different interface needs
            ' next_int_same_area while the arriving interface needs identical area numbers. The
            ' access-list flags are waived when the next hop is itself the destination.
            If ((dr(1) = DestinationIp And dest_nat = False And src_nat = False) Or (dest_nat = True And destnatcheck) Or (dr(1) = DestinationIp And out_glob_des = True)) And
                dest_nat_for_backbone And l_empty And l2_route = True And (nexthop_ip1 <> dr(1) And next_int_same_area = True Or
                nexthop_ip1 = dr(1) And nxt_int_area_num = int_area_num) And (in_check = True Or nexthop_ip1 = DestinationIp) And (in_check1 = True Or nexthop_ip1 = DestinationIp) And (incheckforname = True Or nexthop_ip1 = DestinationIp) And nxt_dev_as_num = current_dev_as_num Then
                dr.Close()
                calculatepath()
                Exit Function
            End If

        End While
        ' No row reached the destination, so the candidate interfaces are counted and then stored
        ' or backtracked.
        dr.Close()

        Dim l As Integer
        l = condfor_l_check1(strsql, nexthop_ip1, used_ip, protocol)
        Dim def_gate As Boolean
        def_gate = condtocheck_defaultgateway(used_ip, nexthop_dev1, current_dev)
        Dim ret_temp As String
        ret_temp = condfor_l_check2(l, strsql, ipaddress, nexthop_ip1, used_ip, k, nexthop_dev1, nexthop_mask1, def_gate, uip_index, protocol)
        fetch_therecords_for_otherip = ret_temp

    End Function

    ''' <summary>
    ''' Returns how many rows pass the candidate filter. A row is skipped if its address is the
    ''' arriving next hop, unassigned ("UA", empty, or "Unassigned" in any case), ip_current,
    ''' ip_prev, or already in used_ip. A row that fails routing, interface-up, area or access-list
    ''' checks is skipped too. Example: four rows, one the next hop, one in used_ip, two passing,
    ''' returns 2; an address repeated in two passing rows is counted twice.
    ''' </summary>
    Private Function condfor_l_check1(ByVal strsql As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal protocol As String) As Integer

        Dim dr As OleDbDataReader
        Dim dcmd As OleDbCommand
        dcmd = New OleDbCommand(strsql, Connection)
        dr = dcmd.ExecuteReader
        Dim guip_index As Integer
        Dim dest_nat_for_backbone, l_empty As Boolean
        Dim nxt_int_ip_addr As String
        Dim virtual_link As Boolean
        While dr.Read()

            l_empty = False
            dest_nat_for_backbone = False

            If dr(1) <> "" And dr(1) <> "UA" Then
                nxt_int_ip_addr = dr(1)
                If protocol = src_prot And src_prot <> "" Then
                    dest_nat_for_backbone = check_routing(protocol, nxt_int_ip_addr)
                End If
                l_empty = interfaceup_check(nxt_int_ip_addr)

            End If
            ' These per-row writes change module state, so after the loop the nxt_ area fields
            ' hold the last row's values.
            If src_prot = "o" Then
                nxt_int_area_num = dr(6)
                nxt_int_area_type = dr(7)
                nxt_con_to_backbone = dr(8)
                virtual_link = dr(10)
            End If
            Dim next_int_same_area = True
            If int_area_num <> nxt_int_area_num Then
                next_int_same_area = False

                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                    next_int_same_area = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then
                    next_int_same_area = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And virtual_link Then
                    next_int_same_area = True
                End If
            End If
            ' Unlike the destination test, all three access-list flags are required here, with no
            ' exemption for the destination.
            If dr(1) <> nexthop_ip1 And dr(1) <> "UA" And dr(1) <> "" And StrComp(dr(1), "Unassigned", CompareMethod.Text) <> 0 And dr(1) <> ip_current And dr(1) <> ip_prev And dest_nat_for_backbone And l_empty And
                next_int_same_area And in_check And in_check1 And incheckforname Then

                Dim bool_used_ip As Boolean = False
                Dim kj As Integer
                For kj = 0 To UBound(used_ip)
                    If dr(1) = used_ip(kj) Then
                        bool_used_ip = True
                        Exit For
                    End If
                Next
                If bool_used_ip <> True Then
                    guip_index = guip_index + 1
                End If
            End If
        End While
        dr.Close()
        condfor_l_check1 = guip_index

    End Function

    ''' <summary>
    ''' With l above 0, ipaddress grows by l slots and the candidates are appended after the old
    ''' last index, in the order condfor_l_check1 counted them. Example: UBound 3 and l = 2 gives
    ''' new UBound 5, fills indexes 4 and 5, and sets k to 5. With l = 0 the search hands off to
    ''' condfor_l_check_forliszero. The result packs k and ipaddress(k) as "k#address".
    ''' </summary>
    Private Function condfor_l_check2(ByVal l As Integer, ByVal strsql As String, ByRef ipaddress() As String, ByVal nexthop_ip1 As String, ByVal used_ip() As String, ByVal k As Integer, nexthop_dev1 As String, ByVal nexthop_mask1 As String,
                          ByVal def_gate As Boolean, ByVal uip_index As Integer, ByVal protocol As String) As String
        Dim l_empty As Boolean
        Dim dr As OleDbDataReader
        Dim dcmd As OleDbCommand
        If l > 0 Then

            dcmd = New OleDbCommand(strsql, Connection)
            dr = dcmd.ExecuteReader
            Dim arry As Integer
            ' The new upper bound is the old one plus l, so exactly l new slots open when both
            ' scans see the same rows.
            arry = l + UBound(ipaddress)
            Dim uip_index1 As Integer
            uip_index1 = UBound(ipaddress) + 1
            ReDim Preserve ipaddress(arry)
            Dim dest_nat_for_backbone As Boolean
            Dim nxt_int_ip_addr As String
            Dim virtual_link As Boolean
            While dr.Read()

                dest_nat_for_backbone = False
                l_empty = False

                If dr(1) <> "" And dr(1) <> "UA" Then
                    nxt_int_ip_addr = dr(1)
                    If protocol = src_prot And src_prot <> "" Then
                        dest_nat_for_backbone = check_routing(protocol, nxt_int_ip_addr)
                    End If
                    l_empty = interfaceup_check(nxt_int_ip_addr)

                End If
                If src_prot = "o" Then
                    nxt_int_area_num = dr(6)
                    nxt_int_area_type = dr(7)
                    nxt_con_to_backbone = dr(8)
                    virtual_link = dr(10)
                End If
                Dim next_int_same_area = True
                If int_area_num <> nxt_int_area_num Then
                    next_int_same_area = False

                    If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                        next_int_same_area = True
                    ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then
                        next_int_same_area = True
                    ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And virtual_link Then
                        next_int_same_area = True
                    End If
                End If

                ' This must stay identical to the filter in condfor_l_check1, or the appended
                ' count will not match the slots just reserved.
                If dr(1) <> nexthop_ip1 And dr(1) <> "UA" And dr(1) <> "" And StrComp(dr(1), "Unassigned", CompareMethod.Text) <> 0 And dr(1) <> ip_current And dr(1) <> ip_prev And dest_nat_for_backbone And l_empty And next_int_same_area And in_check And in_check1 And incheckforname Then
                    Dim ip_used As Boolean = False
                    Dim ju As Integer
                    For ju = 0 To UBound(used_ip)
                        If dr(1) = used_ip(ju) Then
                            ip_used = True
                            Exit For
                        End If
                    Next
                    If ip_used <> True Then
                        ipaddress(uip_index1) = dr(1)
                        uip_index1 = uip_index1 + 1
                    End If

                End If
            End While
            dr.Close()
            ' k points at the last slot actually filled, so it is one below uip_index1.
            k = uip_index1 - 1
        ElseIf l = 0 Then
            ' With no new candidates, k is left as the caller passed it, and the returned pair
            ' refers to that existing slot.
            condfor_l_check_forliszero(nexthop_ip1, nexthop_mask1, nexthop_dev1)
        Else
            ' When the default-gateway condition holds, default_gateway1 is tried with
            ' "all_int_down"; on a successful ping the function exits without assigning its
            ' result, so it returns Nothing.
            If def_gate = True Then
                ping_success = False
                def_called_from = "all_int_down"
                default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev1, k)
                If ping_success = True Then
                    Exit Function
                End If
            Else
                Dim ip_to_del As String
                ip_to_del = ipaddress(k)
                procto_elsecheckfor_l(ipaddress, k, used_ip, nexthop_dev1, uip_index)
            End If
        End If
        Dim temp_ip_add As String
        ' The index and the address are joined with "#" into a single return string.
        temp_ip_add = CStr(k) & "#" & ipaddress(k)

        condfor_l_check2 = temp_ip_add

    End Function

    ''' <summary>
    ''' Steps back one hop. It finds the device that owns ipaddress(k), decrements k, and truncates
    ''' path just before that address. It then compares the owner with the device of the new
    ''' ipaddress(k); when the two devices differ, the default gateway is tried with
    ''' "device_changed". Because k is ByRef, the caller sees the decremented index.
    ''' </summary>
    Private Sub procto_elsecheckfor_l(ByVal ipaddress() As String, ByRef k As Integer, ByVal used_ip() As String, ByVal nexthop_dev1 As String, ByVal uip_index As Integer)
        Dim asnum_current_ip As String
        Dim dr As OleDbDataReader
        Dim dcmd As OleDbCommand
        Dim nxt_ip_dev, cur_ip_dev, another_ip_dev, del_asnum_dev1 As String
        nxt_ip_dev = ""
        cur_ip_dev = ""
        del_asnum_dev1 = ""

        asnum_current_ip = ipaddress(k)
        dcmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = '" & CStr(asnum_current_ip) & "'", Connection)
        dr = dcmd.ExecuteReader
        ' When no interface row has this address, the device name stays empty.
        If dr.HasRows Then
            dr.Read()
            nxt_ip_dev = dr(0)
        End If
        dr.Close()
        Dim b As Integer
        ' The scan runs from k forward and takes the first address owned by another device.
        ' Example: entries at k and k+1 on device X and at k+2 on device Y give Y.
        For b = k To UBound(ipaddress)
            another_ip_dev = ipaddress(b)
            dcmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = '" & CStr(another_ip_dev) & "'", Connection)
            dr = dcmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                If nxt_ip_dev <> dr(0) Then
                    cur_ip_dev = dr(0)
                    dr.Close()
                    Exit For
                End If
            End If
            dr.Close()
        Next
        k = k - 1
        Dim j As Integer
        ' ReDim Preserve with j - 1 keeps elements 0 through j - 1, dropping the matched address
        ' and everything after it; a match at index 0 leaves path empty.
        For j = 0 To UBound(path)
            If path(j) = asnum_current_ip Then
                ReDim Preserve path(j - 1)
                Exit For
            End If
        Next

        dcmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = '" & CStr(ipaddress(k)) & "'", Connection)
        dr = dcmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            del_asnum_dev1 = dr(0)
        End If
        dr.Close()


        ' The default-gateway attempt happens only when stepping back moved to a different device.
        If nxt_ip_dev <> del_asnum_dev1 Then
            Dim def_gate As Boolean
            def_gate = condtocheck_defaultgateway1(used_ip, nxt_ip_dev, del_asnum_dev1, cur_ip_dev, nexthop_dev1)
            If def_gate = True Then
                def_gate = True
                ping_success = False

                def_called_from = "device_changed"

                default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev1, k)
                If ping_success = True Then
                    Exit Sub
                End If
            End If
        End If
    End Sub


End Module
