' Works out, for a simulated network, whether two hops share a subnet, whether NAT or interface
' state lets traffic reach a destination, whether serial or ISDN links between devices are
' compatible, and which complete paths have been found. Every subnet test splits a dotted address
' and its mask into four octets, ANDs each pair, joins the results with dots and compares the
' strings. The functions query the shared Connection with positional ? parameters and use only the
' first row returned. Many read or write module-level state (src_prot, next_hop_devid,
' DestinationIp, src_dev, dest_nat, src_nat, out_glob_des, all_paths, all_paths_ind), so callers
' must set that state before calling.
Imports System.Data.OleDb
Partial Module modswitchsim
    'all_paths stores any/all paths converging to the same destination

    Public Function same_subnet_check(ByVal nexthop_ip As String, ByVal nexthop_mask As String, ByVal des_ip As String, ByVal dest_dev As String) As Boolean
        ' Result starts False and can be set by three stages: a subnet match, a NAT chain lookup
        ' that runs only after a match, and a fallback flag lookup whenever the result is still
        ' False.
        Dim return_val As Boolean
        return_val = False
        Dim nexthop_subnt As String
        Dim com_add_num(), com_mask_num() As String
        com_add_num = Split(nexthop_ip, ".")
        com_mask_num = Split(nexthop_mask, ".")
        nexthop_subnt = CLng(com_add_num(0)) And CLng(com_mask_num(0))
        For i As Integer = 1 To 3
            nexthop_subnt = nexthop_subnt & "." & (CLng(com_add_num(i)) And CLng(com_mask_num(i)))
        Next
        Dim com_des_num(), des_subnt As String
        com_des_num = Split(des_ip, ".")
        com_mask_num = Split(nexthop_mask, ".")
        des_subnt = CLng(com_des_num(0)) And CLng(com_mask_num(0))
        For i As Integer = 1 To 3
            des_subnt = des_subnt & "." & (CLng(com_des_num(i)) And CLng(com_mask_num(i)))
        Next
        If StrComp(nexthop_subnt, des_subnt, CompareMethod.Text) = 0 Then
            return_val = True
        End If
        If return_val Then
            Dim dr1 As OleDbDataReader
            Dim dr2 As OleDbDataReader
            Dim dr3 As OleDbDataReader
            Dim com1 As OleDbCommand
            Dim int_local_ip As String
            ' A subnet match alone is not enough. The result is reset, and the destination counts
            ' only if it can be traced through NAT back to an address that dest_dev owns.
            return_val = False
            ' Finds the outside_local addresses that dest_dev's NAT entries map to des_ip when
            ' des_ip is used as the outside_global address.
            com1 = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[outside_local] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[outside_global] = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(dest_dev, ""))
            com1.Parameters.AddWithValue("?", If(des_ip, ""))
            dr1 = com1.ExecuteReader
            While dr1.Read
                int_local_ip = dr1(0)
                ' Maps each outside_local address (as sub_ip) to its master_ip. Rows whose sub_ip
                ' is the marker 'UA' are skipped.
                com1 = New OleDbCommand("SELECT master_ip FROM eth_iplist where sub_ip = ? and sub_ip <> 'UA'  ", Connection)
                com1.Parameters.AddWithValue("?", If(int_local_ip, ""))
                dr2 = com1.ExecuteReader
                While dr2.Read
                    int_local_ip = dr2(0)
                    ' The chain succeeds only if dest_dev has an interface with that master_ip.
                    com1 = New OleDbCommand("SELECT * FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and  [" & swiptbl & "].[ip] = ? ", Connection)
                    com1.Parameters.AddWithValue("?", If(dest_dev, ""))
                    com1.Parameters.AddWithValue("?", If(int_local_ip, ""))
                    dr3 = com1.ExecuteReader
                    If dr3.HasRows Then
                        dr3.Read()
                        dr3.Close()
                        return_val = True
                        ' Exit While leaves only the inner dr2 loop. The check after dr2.Close
                        ' then leaves the outer dr1 loop.
                        Exit While
                    End If
                    dr3.Close()
                End While
                dr2.Close()
                If return_val Then
                    Exit While
                End If
            End While
            dr1.Close()
        End If
        ' Runs when the subnets differ or the NAT chain found nothing. The interface's
        ' nat_outside_int column then becomes the result.
        If return_val = False Then
            Dim dr As OleDbDataReader
            Dim com1 As OleDbCommand
            com1 = New OleDbCommand("SELECT [" & swiptbl & "].[nat_outside_int] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and  [" & swiptbl & "].[ip] = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(dest_dev, ""))
            com1.Parameters.AddWithValue("?", If(des_ip, ""))
            dr = com1.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                ' The column value is converted to Boolean. With no matching row, the result stays
                ' False.
                return_val = dr(0)
            End If
            dr.Close()
        End If
        Return return_val
    End Function
    'Subroutine To Calculate If The Switch & End Device Are In The Same Subnet
    Public Function route_subnetcal(ByVal ipadd As String) As Boolean
        Dim com1 As OleDbCommand
        Dim rdr As OleDbDataReader
        ' Reads the interface's own mask and its configured next hop address and mask. If ipadd
        ' has no row, nothing is assigned and the function returns its default, False.
        com1 = New OleDbCommand("SELECT mask,next_hopip, next_hopmask  from " & swiptbl & " where ip = ?", Connection)
        com1.Parameters.AddWithValue("?", If(ipadd, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            Dim src_mask As String
            src_mask = rdr(0)
            Dim com_add_num(), com_mask_num() As String
            com_add_num = Split(ipadd, ".")
            com_mask_num = Split(src_mask, ".")
            Dim src_subnt As String
            Dim temp As Integer
            ' The source subnet uses the interface's own mask, while the next hop subnet below
            ' uses next_hopmask, so the two masks may differ.
            src_subnt = CLng(com_add_num(0)) And CLng(com_mask_num(0))
            For i As Integer = 1 To 3
                src_subnt = src_subnt & "." & (CLng(com_add_num(i)) And CLng(com_mask_num(i)))
            Next
            ' The comparison is skipped (result False) only when both fields are "", both are
            ' "UA", or both are "NA". Any other pairing goes on to the subnet comparison.
            If ((rdr(1) <> "" Or rdr(2) <> "") And (rdr(1) <> "UA" Or rdr(2) <> "UA")) And (rdr(1) <> "NA" Or rdr(2) <> "NA") Then
                Dim next_hopip, next_hopmask, com_nexthop_num(), com_mask_num1(), nexthop_subnt As String
                next_hopip = rdr(1)
                next_hopmask = rdr(2)
                com_nexthop_num = Split(next_hopip, ".")
                com_mask_num1 = Split(next_hopmask, ".")
                nexthop_subnt = CLng(com_nexthop_num(0)) And CLng(com_mask_num1(0))
                For i As Integer = 1 To 3
                    nexthop_subnt = nexthop_subnt & "." & (CLng(com_nexthop_num(i)) And CLng(com_mask_num1(i)))
                Next
                temp = StrComp(src_subnt, nexthop_subnt, CompareMethod.Text)
                If temp = 0 Then
                    route_subnetcal = True
                Else : route_subnetcal = False
                End If
            Else
                route_subnetcal = False
            End If
        End If
        rdr.Close()
    End Function
    'This subroutine determines whether the switch & the End Device are in the same Supernet
    Private Function route_subnetcall1(ByVal nextdevip As String, ByVal srcdevip As String) As Boolean
        ' Compares nextdevip, masked by the mask of the device selected by next_hop_devid, with
        ' srcdevip, masked by its own interface mask.
        Dim com1 As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim nextdevname As String = ""
        Dim nextdevmask As String
        Dim srcdevmask As String = ""
        com1 = New OleDbCommand("select Device_Name from Device where dev_index=?", Connection)
        ' The device is found from the module-level next_hop_devid, not from either argument. If
        ' there is no row, nextdevname stays "" when it is passed on.
        com1.Parameters.AddWithValue("?", next_hop_devid)
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            nextdevname = rdr(0)
        End If
        rdr.Close()
        ' The next device's mask comes from functo_ret_switchmaskaddress for that device name, not
        ' from swiptbl.
        nextdevmask = functo_ret_switchmaskaddress(nextdevname)
        com1 = New OleDbCommand("select mask from " & swiptbl & " where ip=?", Connection)
        com1.Parameters.AddWithValue("?", If(srcdevip, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ' If srcdevip has no row in swiptbl, srcdevmask stays "", and the Split below yields a
            ' single element.
            srcdevmask = rdr(0)
        End If
        rdr.Close()
        Dim comp_nextdev_add(), comp_srcdev_add() As String
        Dim comp_nextdev_mask(), comp_srcdev_mask() As String
        Dim nextdev_subnt, srcdev_subnt As String
        Dim temp As Integer
        comp_nextdev_add = Split(nextdevip, ".")
        comp_nextdev_mask = Split(nextdevmask, ".")
        nextdev_subnt = CLng(comp_nextdev_add(0)) And CLng(comp_nextdev_mask(0))
        For i As Integer = 1 To 3
            nextdev_subnt = nextdev_subnt & "." & (CLng(comp_nextdev_add(i)) And CLng(comp_nextdev_mask(i)))
        Next
        'Get the SwitchDevice Subnet Address
        comp_srcdev_add = Split(srcdevip, ".")
        comp_srcdev_mask = Split(srcdevmask, ".")
        srcdev_subnt = CLng(comp_srcdev_add(0)) And CLng(comp_srcdev_mask(0))
        For i As Integer = 1 To 3
            srcdev_subnt = srcdev_subnt & "." & (CLng(comp_srcdev_add(i)) And CLng(comp_srcdev_mask(i)))
        Next
        ' Both subnet strings are built the same way as in same_subnet_check, so True means equal
        ' masked octets in all four positions.
        temp = StrComp(srcdev_subnt, nextdev_subnt, CompareMethod.Text)
        If temp = 0 Then
            route_subnetcall1 = True
        Else
            route_subnetcall1 = False
        End If
    End Function
    'Subroutine To Check If The Next Hop Is Enabled For NAT Or Not
    Private Function check_dest_nat(ByVal nexthop_dev As String) As Boolean
        Dim com1 As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim return_val As Boolean
        return_val = False
        ' dest_nat is cleared first, so it stays False when the next hop device has no NAT row.
        ' The return value is tied to the same column.
        dest_nat = False
        'Check If The Destination Device Is The Last Device/Have A NAT Out Statement
        com1 = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", Connection)
        com1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            dest_nat = rdr(0)
            return_val = rdr(0)
        End If
        rdr.Close()
        'Check If The Source Device Has A NAT Statement
        com1 = New OleDbCommand("SELECT [" & tbl_nat_dev & "].[nat_status]  FROM " & tbl_nat_dev & " where [" & tbl_nat_dev & "].[dev_name] = ? ", Connection)
        ' src_dev is module-level. src_nat is updated only when a row exists; otherwise it keeps
        ' whatever value an earlier call left.
        com1.Parameters.AddWithValue("?", If(src_dev, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            src_nat = rdr(0)
        End If
        rdr.Close()
        ' Looks for NAT entries on the next hop device whose outside_local differs from
        ' DestinationIp.
        com1 = New OleDbCommand("SELECT * FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[outside_local] <> ?  ", Connection)
        com1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        com1.Parameters.AddWithValue("?", If(DestinationIp, ""))
        rdr = com1.ExecuteReader
        ' When no such entry exists, out_glob_des is set True. This function never sets it back to
        ' False, so it stays True across later calls until other code resets it.
        If Not rdr.HasRows Then
            rdr.Read()
            out_glob_des = True
        End If
        rdr.Close()
        Return return_val
    End Function
    'Subroutine To Check If The Interface Is Up Or Administratively Down
    Public Function interfaceup_check(ByVal ip_add As String) As Boolean
        Dim interfc_stat As Boolean
        Dim com1 As OleDbCommand
        Dim rdr As OleDbDataReader
        ' devname starts as deviceused and is replaced only if the device lookup below finds a
        ' row.
        Dim devname As String = deviceused
        ' For any next_hop_devid other than 2, the state is the int_status of the interface
        ' holding ip_add, and False if that address has no row. For 2, ip_add is ignored and a
        ' device-wide state is used.
        If next_hop_devid <> 2 Then
            com1 = New OleDbCommand("SELECT int_status from " & swiptbl & " where ip = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(ip_add, ""))
            rdr = com1.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                interfc_stat = rdr(0)
            End If
            rdr.Close()
        ElseIf next_hop_devid = 2 Then
            com1 = New OleDbCommand("select Device_Name from device where dev_index=?", Connection)
            com1.Parameters.AddWithValue("?", next_hop_devid)
            rdr = com1.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                devname = rdr(0)
            End If
            ' The state comes from functo_ret_switch_interfacestate for the name of device index
            ' 2.
            interfc_stat = functo_ret_switch_interfacestate(devname)
            rdr.Close()
        End If
        Return interfc_stat
    End Function
    'Subroutine To Return The Source Protocol
    Private Function funct_toret_sourceprot1() As String
        Dim com1 As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim dev_name As String = ""
        ' Only the protocol codes "r", "o" and "e" trigger the lookup. Any other src_prot returns
        ' "".
        If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
            com1 = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", Connection)
            ' Keyed on the module-level nexthop_ip, and returns its nw_protocol column from
            ' rout_tabl.
            com1.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            rdr = com1.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                dev_name = rdr(0)
            End If
            rdr.Close()
        End If
        Return dev_name
    End Function
    'Subroutine To Calculate The Current Path
    Private Sub calculatepath()
        Dim temp_index, temp_ctr, temp_index1, cmp_index As Integer
        Dim path_doesnot_exists As Boolean
        Dim copy_path As String
        Dim new_index As Integer
        ' Sized for the prefix entries (path_intiindex to currentip_index - 1) plus every element
        ' of path. Prefix entries equal to DestinationIp are skipped, so that many trailing slots
        ' stay unfilled.
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        temp_ctr = 0
        ' The prefix is copied from the module-level all_paths, dropping destination entries so
        ' the destination appears only via path.
        For temp_index = path_intiindex To currentip_index - 1
            If all_paths(temp_index) <> DestinationIp Then
                temp_path(temp_ctr) = all_paths(temp_index)
                temp_ctr = temp_ctr + 1
            End If
        Next
        For temp_index = 0 To UBound(path)
            temp_path(temp_ctr) = path(temp_index)
            temp_ctr = temp_ctr + 1
        Next
        'Check If The Same Path Exists In The Same List
        copy_path = temp_path(0)
        path_exists = False
        For temp_index = 0 To UBound(all_paths)
            If copy_path = all_paths(temp_index) Then
                cmp_index = temp_index + 1
                ' If temp_path has a single element, this loop does not run and path_exists stays
                ' False for that match.
                For temp_index1 = 1 To UBound(temp_path)
                    If cmp_index <= UBound(all_paths) AndAlso temp_path(temp_index1) = all_paths(cmp_index) Then
                        path_exists = True
                        cmp_index = cmp_index + 1
                    Else
                        path_exists = False
                        Exit For
                    End If
                Next
                If path_exists Then
                    Exit For
                End If
            End If
        Next

        ' Becomes True when any non-destination prefix entry also appears in path. Either flag
        ' being True stops the append.
        path_doesnot_exists = False
        For temp_index = path_intiindex To currentip_index - 1
            If all_paths(temp_index) <> DestinationIp Then
                For temp_index1 = 0 To UBound(path)
                    If path(temp_index1) = all_paths(temp_index) Then
                        path_doesnot_exists = True
                        Exit For
                    End If
                Next
            End If
        Next
        If path_doesnot_exists = False And path_exists = False Then
            ' Writing starts at the current last index of all_paths, so the element already in
            ' that slot is overwritten by the first copied entry.
            new_index = UBound(all_paths)
            ' New upper bound is UBound(path) + old UBound + 1 + prefix length. Example: old
            ' UBound 4, prefix indices 2..3, path of 3: new UBound 9, with writes at 4 to 8 and
            ' slot 9 left empty.
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex))
            For temp_index = path_intiindex To currentip_index - 1
                If all_paths(temp_index) <> DestinationIp Then
                    all_paths(new_index) = all_paths(temp_index)
                    new_index = new_index + 1
                End If
            Next
            For temp_index = 0 To UBound(path)
                all_paths(new_index) = path(temp_index)
                new_index = new_index + 1
            Next
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            ' Records the new upper bound of all_paths (9 in the example above) as the end marker
            ' of the block just appended.
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)
        End If
    End Sub
    'Subroutine To Check If The Same Subnet Device Is Pingable & The Protocol That Can Be Used To Ping
    Private Function l2_routechecking(ByVal srcint_ip As String, ByVal strdev As String) As String
        ' The result is built as a string like "True#100": a link-compatibility flag, then the AS
        ' number, which stays 0 unless src_prot is "e".
        Dim intname As String = ""
        Dim asnum As Integer
        Dim devname As String = ""
        Dim nxt_area_type, com_text As String
        Dim resultval, eigrpresultval As Boolean
        resultval = True
        Dim com1 As OleDbCommand
        Dim rdr As OleDbDataReader
        'Check If The Next Hop Is The Last Hop & Can Be Pinged Directly
        Dim vir_link As Boolean
        If src_prot = "r" Then
            ' com_text holds the same query that is executed, so it can be run again below to read
            ' the four shared columns, whichever table family was chosen.
            com_text = "SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name],[" & swiptbl & "].[l2_isdn],[" & swiptbl & "].[l2_frame] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? "
            com1 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name],[" & swiptbl & "].[l2_isdn],[" & swiptbl & "].[l2_frame] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(srcint_ip, ""))
            rdr = com1.ExecuteReader
        ElseIf src_prot = "e" Then
            com_text = "SELECT [" & eidevtble & "].[dev_name],[" & EigrpIpTable & "].[int_name],[" & EigrpIpTable & "].[l2_isdn],[" & EigrpIpTable & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & EigrpIpTable & "].[ip] = ? "
            com1 = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name],[" & EigrpIpTable & "].[int_name],[" & EigrpIpTable & "].[l2_isdn],[" & EigrpIpTable & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & EigrpIpTable & "].[ip] = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(srcint_ip, ""))
            rdr = com1.ExecuteReader
            ' fetchasnum uses strdev, not the device found for srcint_ip.
            asnum = fetchasnum(strdev)
        Else
            com_text = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            com1 = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(srcint_ip, ""))
            rdr = com1.ExecuteReader
            ' OSPF branch: stores the area fields in module-level variables for other code.
            ' nxt_area_type and vir_link are local only.
            If rdr.HasRows Then
                rdr.Read()
                int_area_num = rdr(4)
                int_area_type = rdr(5)
                con_to_backbone = rdr(6)
                vir_link = rdr(10)
                nxt_int_area_num = rdr(7)
                nxt_area_type = rdr(8)
                nxt_con_to_backbone = rdr(9)
            End If
            rdr.Close()
        End If
        rdr.Close()
        Dim last_hop_isdn As Boolean
        ' Runs the saved query again and reads columns 0 to 3, which all three table families
        ' share.
        com1 = New OleDbCommand(com_text, Connection)
        com1.Parameters.AddWithValue("?", If(srcint_ip, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            intname = rdr(1)
            devname = rdr(0)
            ' The l2_frame column goes into last_hop_isdn, and l2_isdn into eigrpresultval.
            last_hop_isdn = rdr(3)
            eigrpresultval = rdr(2)
        End If
        rdr.Close()
        'Check If The Connection Between The 2 Devices Is ISDN
        If InStr(intname, "Serial") <> 0 Then
            com1 = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            com1.Parameters.AddWithValue("?", If(devname, ""))
            com1.Parameters.AddWithValue("?", If(intname, ""))
            rdr = com1.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                Dim lmi_type_src As String
                lmi_type_src = rdr(1)
                Dim lmi_type_des, encap_des As String
                ' Both helpers look up the interface that owns DestinationIp, so the source is
                ' compared with the destination end rather than with strdev.
                lmi_type_des = finddestlmityp()
                encap_des = finddestencaptype()
                If (rdr(0) = "framerelay") And (encap_des = "framerelay") Then
                    resultval = False
                    If last_hop_isdn And (lmi_type_src = lmi_type_des) Then
                        resultval = True
                    End If
                ElseIf (rdr(0) = "framerelay") And (encap_des <> "framerelay") Then
                    resultval = False
                ElseIf (rdr(0) <> "framerelay") And (encap_des = "framerelay") Then
                    resultval = False
                End If
            End If
            rdr.Close()
        ElseIf InStr(intname, "IsdnBri") <> 0 Then
            resultval = False
            If eigrpresultval Then
                resultval = True
            End If
        End If
        Return resultval & "#" & asnum
    End Function
    'This Subroutine Finds The Destination Encap Type
    Private Function finddestencaptype() As String
        Dim rdr As OleDbDataReader
        Dim com1 As OleDbCommand
        Dim int_eth, devname As String
        Dim return_var As String
        devname = ""
        int_eth = ""
        ' Finds the interface name and device that own DestinationIp, for the int_det lookup that
        ' follows.
        com1 = New OleDbCommand("SELECT int_name,dev_no,dev_name FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ?", Connection)
        com1.Parameters.AddWithValue("?", If(DestinationIp, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            int_eth = rdr(0)
            devname = rdr(2)
        End If
        rdr.Close()
        com1 = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        com1.Parameters.AddWithValue("?", If(devname, ""))
        com1.Parameters.AddWithValue("?", If(int_eth, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ' Returns the encap_short column. Without a matching int_det row, return_var is never
            ' assigned and Nothing is returned.
            return_var = rdr(0)
        End If
        rdr.Close()
        Return return_var
    End Function
    'This Subroutine Finds The Destination LMI Type Between The 2 Connected Devices
    Private Function finddestlmityp() As String
        Dim rdr As OleDbDataReader
        Dim com1 As OleDbCommand
        Dim int_eth, devname As String
        Dim return_var As String
        devname = ""
        int_eth = ""
        ' Same two-step lookup as finddestencaptype, but this one returns the lmi_type column.
        com1 = New OleDbCommand("SELECT int_name,dev_no,dev_name FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ?", Connection)
        com1.Parameters.AddWithValue("?", If(DestinationIp, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows = True Then
            rdr.Read()
            int_eth = rdr(0)
            devname = rdr(2)
        End If
        rdr.Close()
        com1 = New OleDbCommand("SELECT int_det.encap_short,int_det.lmi_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        com1.Parameters.AddWithValue("?", If(devname, ""))
        com1.Parameters.AddWithValue("?", If(int_eth, ""))
        rdr = com1.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ' lmi_type of the destination interface, or Nothing when no int_det row matches.
            return_var = rdr(1)
        End If
        rdr.Close()
        Return return_var
    End Function
    'This Subroutine Fetches The As Number
    Private Function fetchasnum(ByVal devname As String) As Integer
        Dim comm As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim devno, asnum As Integer
        comm = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
        comm.Parameters.AddWithValue("?", If(devname, ""))
        rdr = comm.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ' The first column of the device row is taken as its device number. If the device is
            ' missing, devno stays 0 and the next query runs with 0.
            devno = rdr(0)
        End If
        rdr.Close()
        comm = New OleDbCommand("select * from eigrp_asnum where dev_no=?", Connection)
        comm.Parameters.AddWithValue("?", devno)
        rdr = comm.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ' The second column of the first eigrp_asnum row for that device. With no row, 0 is
            ' returned.
            asnum = rdr(1)
        End If
        rdr.Close()
        Return asnum
    End Function
End Module
