' Computes spanning-tree port summaries and traces a layer-3 path through the simulated network,
' using OleDb queries on the shared Connection and module-level state such as deviceused,
' dev_used_ind, path and the nexthop_* fields. The STP helpers count forwarding and blocked ports
' for the device in deviceused and format the results into display strings, some joined by '#'.
' path_find picks candidate source IPs, either NAT-mapped or taken from the source interfaces, and
' seeds path with each one in turn. It hands each candidate to fetch_therecords_forsrcip, which
' resolves the next hop and filters it through access-list, subnet, interface-state, area and AS
' checks. That call either reports the destination reached or passes the search on to
' fetch_otherips or condfor_l, and path_find runs calculatepath only after a True result.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Counts the PVST ports of the device in deviceused on VLAN spvlannum, split into forwarding
    ''' ports (the neighbour also has a pvst_info row for that VLAN) and blocked ports (it has
    ''' none), and returns "fwd#blk". For example, three ports with neighbours A, B and C, where
    ''' only A and B appear in pvst_info for the VLAN, give "2#1".
    ''' </summary>
    Private Function func_tofindfwdandblkedports(ByVal spvlannum As Integer) As String
        Dim spports As String
        Dim fwdports As Integer
        Dim nwdevid As Integer
        Dim blkedports As Integer
        Dim nextdevname As String
        Dim port As String
        Dim rdr2 As OleDb.OleDbDataReader
        Dim rdr3, rdr4 As OleDb.OleDbDataReader
        Dim cmd2, cmd3, cmd4 As OleDb.OleDbCommand
        Dim deviceid, countp As Integer
        deviceid = functofnddevid(deviceused)
        cmd2 = New OleDb.OleDbCommand("select ports from temppvst where devname=? and vlannum=?", Connection)
        cmd2.Parameters.AddWithValue("@devname", If(deviceused, ""))
        cmd2.Parameters.AddWithValue("@vlannum", spvlannum)
        rdr2 = cmd2.ExecuteReader
        While rdr2.Read = True
            port = rdr2.Item(0)
            cmd3 = New OleDb.OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=?", Connection)
            cmd3.Parameters.AddWithValue("@int_name", If(port, ""))
            cmd3.Parameters.AddWithValue("@ref", deviceid)
            rdr3 = cmd3.ExecuteReader
            ' A port with no temptbl row for this device has no known neighbour, so it is counted
            ' in neither total.
            If rdr3.HasRows Then
                rdr3.Read()
                nextdevname = rdr3.Item(0)
                cmd4 = New OleDb.OleDbCommand("select devname from pvst_info where devname=? and vlan_num=?", Connection)
                cmd4.Parameters.AddWithValue("@devname", If(nextdevname, ""))
                cmd4.Parameters.AddWithValue("@vlan_num", spvlannum)
                rdr4 = cmd4.ExecuteReader
                ' Only the presence of a pvst_info row decides forwarding; the value that is read
                ' is not used.
                If rdr4.HasRows Then
                    rdr4.Read()

                    fwdports = fwdports + 1

                Else
                    blkedports = blkedports + 1

                End If
                rdr4.Close()
            End If
            rdr3.Close()


        End While
        rdr2.Close()
        func_tofindfwdandblkedports = fwdports & "#" & blkedports

    End Function

    ''' <summary>
    ''' Builds one fixed-width row for VLAN1: the blocked count padded to 11 characters, two zero
    ''' columns, the STP port count padded to 13, then their sum. For example, 2 blocked and 5 STP
    ''' ports give "2" plus ten spaces, the zero columns, "5" plus twelve spaces, and then "7".
    ''' </summary>
    Private Function functoret_blkedandfwdport() As String
        Dim spports As String
        Dim sports As Integer
        Dim bports As Integer
        Dim countp As Integer
        Dim port As String
        Dim rdr1 As OleDb.OleDbDataReader
        Dim rdr2 As OleDb.OleDbDataReader
        Dim cmd1, cmd2 As OleDb.OleDbCommand
        cmd1 = New OleDb.OleDbCommand("select count(ports) from tempstp where devname=?", Connection)
        cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rdr1 = cmd1.ExecuteReader
        ' count() yields a row even when nothing matches, so sports becomes 0 in that case;
        ' spports stays Nothing only if no row comes back at all.
        If rdr1.HasRows Then
            rdr1.Read()
            sports = rdr1.Item(0)
            bports = func_tofindblockedport(deviceused)
            countp = sports + bports
            spports = "VLAN1     " & bports & Space(11 - Len(CStr(bports))) & "0           0         " & sports & Space(13 - Len(CStr(sports))) & countp
        End If
        rdr1.Close()
        functoret_blkedandfwdport = spports

    End Function

    ''' <summary>
    ''' Counts the interfaces that temptbl lists for the device in deviceused but that have no
    ''' matching tempstp row, treating those as blocked. Both lookups key on the module-level
    ''' deviceused.
    ''' </summary>
    Private Function func_tofindblockedport(ByVal devname As String) As Integer
        Dim deviceid As Integer
        Dim togetintinfo() As String
        ReDim togetintinfo(0)
        Dim port, portname As String
        Dim rdr As OleDb.OleDbDataReader
        Dim i, count As Integer
        Dim cmd, cmd1 As OleDb.OleDbCommand
        deviceid = functofnddevid(deviceused)
        cmd = New OleDb.OleDbCommand("select int_name from temptbl where ref=? order by int_name", Connection)
        cmd.Parameters.AddWithValue("@ref", deviceid)
        rdr = cmd.ExecuteReader
        ' Each read fills the last slot and then grows the array by one, so the array always ends
        ' with one empty slot. The loop below stops at UBound - 1 to skip that slot, and it runs
        ' zero times when there are no interfaces.
        While rdr.Read = True
            togetintinfo(UBound(togetintinfo)) = rdr.Item(0)
            ReDim Preserve togetintinfo(UBound(togetintinfo) + 1)
        End While
        rdr.Close()
        For i = 0 To UBound(togetintinfo) - 1
            cmd1 = New OleDb.OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
            cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmd1.Parameters.AddWithValue("@ports", If(togetintinfo(i), ""))
            rdr = cmd1.ExecuteReader
            ' A missing tempstp row for the interface is what marks it as blocked.
            If rdr.HasRows = False Then
                rdr.Read()
                count = count + 1
            End If
            rdr.Close()

        Next
        func_tofindblockedport = count
    End Function

    ''' <summary>
    ''' Returns the uplink_fast, backbone_fast and port_fast flags as "enabled" or "disabled",
    ''' joined by '#' in that column order whatever the variable names say. With no stp_info row the
    ''' result is "##".
    ''' </summary>
    Private Function fetch_fromstptable() As String
        Dim spports As String = ""
        Dim sports As String = ""
        Dim bports As String = ""
        Dim port As String
        Dim rdr1 As OleDb.OleDbDataReader
        Dim cmd1 As OleDb.OleDbCommand
        cmd1 = New OleDb.OleDbCommand("select uplink_fast,backbone_fast,port_fast from stp_info where devname=?", Connection)
        cmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        rdr1 = cmd1.ExecuteReader
        If rdr1.HasRows Then
            rdr1.Read()
            If rdr1.Item(0) = True Then
                spports = "enabled"
            Else
                spports = "disabled"
            End If
            If rdr1.Item(1) = True Then
                sports = "enabled"
            Else
                sports = "disabled"
            End If
            If rdr1.Item(2) = True Then
                bports = "enabled"
            Else
                bports = "disabled"
            End If
        End If
        rdr1.Close()
        fetch_fromstptable = spports & "#" & sports & "#" & bports
    End Function

    ''' <summary>
    ''' Stores in ndgmpath the diagram image path, made by replacing the last extension of fname
    ''' with "jpg" in the same folder. For example, "C:\n\net.v1.xml" gives "C:\n\net.v1.jpg", and a
    ''' file name with no dot just gets ".jpg" appended.
    ''' </summary>
    Private Sub netdgm_fromfile(ByVal fname As String)
        Dim leftspace As String
        Dim rightspace As String
        Dim fspace As Integer
        Dim adnm(), adnm1 As String
        Dim adnmi As Integer

        ' Holds the position of the last backslash (0 if there is none) in a String, which is
        ' converted back implicitly wherever it is used as a length.
        leftspace = InStrRev(fname, "\")
        rightspace = Strings.Left(fname, leftspace)
        adnm = Strings.Split(Strings.Right(fname, Strings.Len(fname) - leftspace), ".")
        adnm1 = adnm(0)
        ' Rejoins every dot-separated part except the last one, which is the extension being
        ' dropped.
        For adnmi = 1 To UBound(adnm) - 1
            adnm1 = adnm1 & "." & adnm(adnmi)

        Next
        adnm1 = adnm1 & "."
        ndgmpath = rightspace & adnm1 & "jpg"
    End Sub
    ''' <summary>
    ''' Tries each candidate source IP as the first hop and stops at the first one for which
    ''' fetch_therecords_forsrcip returns True, then runs calculatepath; if no candidate succeeds,
    ''' nothing further is done here.
    ''' </summary>
    Private Sub path_find()
        Dim nat_ip() As String
        Dim des_int_ip As String
        Dim src_int_num As Integer
        Dim id As Integer
        Dim int_types() As String
        Dim path_prev As Boolean
        Dim path_index As Integer = 0
        ReDim path(0)
        Dim used_ip() As String
        Dim j As Integer
        Dim var As String
        ReDim used_ip(0)
        ReDim current_dev_int(0)
        des_int_ip = funct_toret_sourceprot()
        current_dev_int = functoret_curdevinterfacedet()
        ' With NAT on the source device the NAT-mapped addresses are the candidates; otherwise
        ' they come from the source interfaces, and the search ends at once when
        ' fetch_srcinterfacesdet returns less than 1.
        If nat_status_check(src_dev) = True Then
            nat_ip = get_natmapped_ip(src_dev)
        Else
            src_int_num = fetch_srcinterfacesdet(des_int_ip)
            If src_int_num < 1 Then
                Exit Sub

            End If
            nat_ip = fetch_sourceipaddresses(src_int_num, des_int_ip)
        End If
        path_index = 0
        For j = 0 To UBound(nat_ip)
            var = nat_ip(j)
            ' When dev_used_ind is 1, each candidate becomes source_ip before its checks run, so
            ' source_ip ends up as the last candidate that was tried.
            If dev_used_ind = 1 Then
                source_ip = nat_ip(j)

            End If
            'the function to check permitting access list applied on interfaces is checked using
            'this block of code
            in_check = True
            in_check1 = True
            incheckforname = True
            ' The three shared flags default to True and are checked against inbound access lists
            ' only when dev_used_ind is not 1; fetch_therecords_forsrcip later reads them in its
            ' destination test.
            If dev_used_ind <> 1 Then
                in_check = False
                in_check1 = False
                in_check = in_out_bound_check(var, "inbound_check")
                in_check1 = in_out_bound_check1(var, DestinationIp, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(var, DestinationIp, "inbound_check")

            End If
            If src_prot = "" Then

                checkfor_srcprotocol(var)
            End If
            'cond to check whether interface ip pres in path already
            Dim id_str() As String
            Dim id1 As Integer
            Dim sub_int_check As Boolean
            id = 0
            path_prev = False
            ' path_index never advances in this loop, so used_ip and path shrink back to one slot
            ' for every candidate, and the duplicate check compares only against whatever
            ' used_ip(0) still holds.
            ReDim Preserve used_ip(path_index)
            ReDim Preserve path(id)
            Dim k As Integer
            For k = 0 To UBound(used_ip)
                If var = used_ip(k) Then
                    path_prev = True
                    Exit For
                End If
            Next
            ' l2_routechecking returns "flag#number". The flag must be True for the candidate to
            ' be used, and the number goes on as eiasnum, which every next hop must match.
            id_str = Strings.Split(l2_routechecking(var, deviceused), "#")
            sub_int_check = id_str(0)
            id1 = id_str(1)
            ' Only in_check gates the first hop here; in_check1 and incheckforname take part in
            ' the destination test of fetch_therecords_forsrcip.
            If path_prev = False And sub_int_check = True And in_check = True Then

                used_ip(path_index) = var
                path(id) = var
                If fetch_therecords_forsrcip(var, id1, path_index, id, used_ip) = True Then
                    calculatepath()
                    Exit Sub

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Resolves the next hop from srcint_ip into the shared nexthop_ip, nexthop_mask,
    ''' next_hop_devid and current_dev. It returns True only when that hop meets the destination
    ''' test below; every other route through the code, including a hop that fails the filters,
    ''' returns the default False.
    ''' </summary>
    Private Function fetch_therecords_forsrcip(ByVal srcint_ip As String, ByVal eiasnum As Integer, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String) As Boolean

        Dim nxt_hopintip, eigrpcheckvar As String
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim nxt_hopdevname As String = ""
        Dim rtype() As String
        Dim act As Boolean
        Dim routetype As String
        Dim interfaceupstate As Boolean
        routetype = funct_toret_sourceprot1()
        ' These shared fields are cleared first, so a failed lookup leaves nexthop_ip empty, and
        ' the checks below treat an empty value as no hop.
        nexthop_ip = ""
        nexthop_mask = ""
        next_hop_devid = 0
        ' With dev_used_ind = 1 the hop comes from the interface row's next_hop columns; otherwise
        ' srcint_ip itself is the hop, and its owning device serves as the next device.
        If dev_used_ind = 1 Then
            cmd = New OleDb.OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl & "].[next_hopmask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))

            rdr = cmd.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                nxt_hopdevname = rdr.Item(3)
                nexthop_ip = rdr.Item(2)
                nexthop_mask = rdr.Item(6)
                current_dev = rdr.Item(0)
                ' The placeholder hops "NA" and "UA" are replaced by the switch's own address and
                ' mask only when fetch_deviceid returns 2; otherwise they stay and fail the later
                ' tests.
                If nexthop_ip = "NA" Or nexthop_ip = "UA" Then
                    next_hop_devid = fetch_deviceid(nxt_hopdevname)
                    If next_hop_devid = 2 Then
                        nexthop_ip = functo_ret_switchipaddress(nxt_hopdevname)
                        nexthop_mask = functo_ret_switchmaskaddress(nxt_hopdevname)

                    End If

                End If
                ' part to check the src access list
                in_check = False
                in_check1 = False
                incheckforname = False
                in_check = in_out_bound_check(nexthop_ip, "inbound_check")
                in_check1 = in_out_bound_check1(nexthop_ip, DestinationIp, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(nexthop_ip, DestinationIp, "inbound_check")
            End If
            rdr.Close()
        ElseIf dev_used_ind <> 1 Then
            cmd = New OleDb.OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[mask] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            rdr = cmd.ExecuteReader
            If rdr.HasRows Then
                rdr.Read()
                nxt_hopdevname = rdr.Item(0)
                nexthop_ip = srcint_ip
                nexthop_mask = rdr.Item(1)
                current_dev = rdr.Item(0)

            End If
            rdr.Close()

        End If

        Dim osubnetcheckvar As Boolean
        interfaceupstate = False
        ' The protocol, interface-state and subnet checks run only for a usable hop; otherwise
        ' interfaceupstate stays False, and that alone fails the main condition.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            ' The routetype from funct_toret_sourceprot1 is replaced here by the routing-table
            ' protocol, and it stays empty unless src_prot is "r", "o" or "e".
            routetype = ""
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                cmd = New OleDb.OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", Connection)
                cmd.Parameters.AddWithValue("@ip", nexthop_ip)
                rdr = cmd.ExecuteReader()
                If rdr.HasRows Then
                    rdr.Read()
                    routetype = rdr.Item(0)
                End If
                rdr.Close()
            End If
            Dim nexth As String
            nexth = nexthop_ip
            interfaceupstate = interfaceup_check(nexth)
            osubnetcheckvar = True
            ' The subnet check applies only when dev_used_ind is 1, and it uses route_subnetcall1
            ' with the source IP when next_hop_devid is 2; otherwise osubnetcheckvar stays True.
            If dev_used_ind = 1 Then
                osubnetcheckvar = False
                If next_hop_devid <> 2 Then
                    osubnetcheckvar = route_subnetcal(nexth)
                ElseIf next_hop_devid = 2 Then
                    osubnetcheckvar = route_subnetcall1(nexth, srcint_ip)
                End If
            End If
        End If
        Dim i As Integer
        Dim con_int_bool As Boolean = False
        ' A hop matching one of the current device's or the source device's own interface
        ' addresses is rejected, but both tests count only when dev_used_ind is 1.
        For i = 0 To UBound(current_dev_int)
            If nexthop_ip = current_dev_int(i) And dev_used_ind = 1 Then
                con_int_bool = True
                Exit For
            End If
        Next
        Dim nexthop_int_bool As Boolean = False
        For i = 0 To UBound(source_dev_int)
            If nexthop_ip = source_dev_int(i) And dev_used_ind = 1 Then
                nexthop_int_bool = True
                Exit For
            End If
        Next
        Dim sub_int_check As Boolean = True
        Dim id_str() As String
        Dim sub_id, id1 As Integer
        id_str = Strings.Split(l2_routechecking(srcint_ip, nxt_hopdevname), "#")
        sub_int_check = id_str(0)
        id1 = id_str(1)
        ' The hop is accepted only when it is usable, differs from ip_current and ip_prev, is not
        ' local, passes the subnet check, is up, passes l2_routechecking, is in the same area
        ' (int_area_num = nxt_int_area_num) and carries an id1 equal to eiasnum.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" And nexthop_ip <> ip_current And nexthop_ip <> ip_prev And Not con_int_bool And Not nexthop_int_bool And osubnetcheckvar And interfaceupstate = True And sub_int_check = True And int_area_num = nxt_int_area_num And eiasnum = id1 Then
            uip_index = uip_index + 1
            uip_index1 = uip_index1 + 1
            uip_index1 = uip_index1
            ' used_ip is this call's own copy of the array reference, so the grown array is passed
            ' on to later calls but the caller never sees it, while path is shared and keeps the
            ' appended hop.
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip
            Dim destnat_bool As Boolean = True
            ' With destination NAT on the next device, reaching the destination means the hop lies
            ' in the destination's subnet, as decided by same_subnet_check.
            If check_dest_nat(nxt_hopdevname) Then

                destnat_bool = False
                If nexthop_ip <> "UA" And nexthop_ip <> "" Then

                    destnat_bool = same_subnet_check(nexthop_ip, nexthop_mask, DestinationIp, nxt_hopdevname)
                End If
            End If
            Dim sbool, instd, outstd As Boolean
            Dim st1, st2 As Boolean

            ' And binds tighter than Or, so this is three alternatives, each needing all three
            ' access-list flags: the hop is DestinationIp with no NAT on either side, or
            ' destination NAT applies and destnat_bool holds, or the hop is DestinationIp with
            ' out_glob_des set.
            If (nexthop_ip = DestinationIp And dest_nat = False And src_nat = False) And (in_check = True And in_check1 = True And incheckforname = True) Or
           (dest_nat = True And destnat_bool = True And (in_check = True And in_check1 = True And incheckforname = True)) Or ((nexthop_ip = DestinationIp) And (out_glob_des = True) And (in_check = True And in_check1 = True And incheckforname = True)) Then
                fetch_therecords_forsrcip = True
                Exit Function
            Else

                ' Otherwise the search continues from the next device; when fetch_otherips
                ' succeeds the area state advances to the nxt_* values, yet this call still
                ' returns False.
                sbool = fetch_otherips(nxt_hopdevname, int_area_num, int_area_type, con_to_backbone, id1, in_check, in_check1, incheckforname, routetype)
                If sbool = True Then
                    int_area_num = nxt_int_area_num
                    int_area_type = nxt_int_area_type
                    con_to_backbone = nxt_con_to_backbone


                ElseIf sbool = False Then
                    Dim l As Integer

                    ' When fetch_otherips fails, the route level and the default-gateway and
                    ' static-route checks decide how condfor_l carries the search on, using the
                    ' current indices and used_ip.
                    l = function_toreturn_levels(routetype, id1, nxt_hopdevname)
                    instd = condtocheck_defaultgateway(used_ip, nxt_hopdevname, current_dev)
                    outstd = condtocheck_staticrouting(nxt_hopdevname, current_dev_int, current_dev, used_ip)
                    condfor_l(l, routetype, id1, instd, outstd, nxt_hopdevname, uip_index, uip_index1, used_ip)

                End If

            End If

        End If
    End Function


End Module
