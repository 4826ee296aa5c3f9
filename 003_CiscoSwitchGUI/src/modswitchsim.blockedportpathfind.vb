' Reads a simulator's topology tables over a shared OleDb Connection to build spanning-tree port
' summaries and to trace a packet path from a source device toward DestinationIp. The STP helpers
' key their queries on the module-level deviceused. They count ports as forwarding or blocked and
' format the results as '#'-separated or fixed-width strings. path_find picks candidate source IPs
' and hands each accepted one to fetch_therecords_forsrcip, which resolves the next hop, applies
' interface, subnet, ACL and area checks, appends the hop to the module-level path array, and
' either reports the destination or continues through fetch_otherips or condfor_l. Much state (the
' in_check flags, nexthop_ip, int_area_num, path) lives at module level and is shared between
' these calls, so their order matters.
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Image
Imports System.Drawing.Drawing2D
Partial Module modswitchsim

    ''' <summary>
    ''' Counts the PVST ports of deviceused in VLAN spvlannum whose neighbour also has a pvst_info
    ''' row for that VLAN (forwarding) and those whose neighbour does not (blocked), and returns
    ''' them as "forwarding#blocked", e.g. "3#1".
    ''' </summary>
    Private Function func_tofindfwdandblkedports(ByVal spvlannum As Integer) As String
        Dim funcommand As OleDbCommand
        Dim fundatareader As OleDbDataReader
        ' numrec is the device's ref key in temptbl, used to match each port to its interface row.
        Dim numrec As Integer = functofnddevid(deviceused)
        Dim portname As String
        Dim fndeviceinpvsttable As String

        funcommand = New OleDbCommand("select ports from temppvst where devname=? and vlannum=?", Connection)
        funcommand.Parameters.AddWithValue("@devname", deviceused & "")
        funcommand.Parameters.AddWithValue("@vlannum", spvlannum)

        fundatareader = funcommand.ExecuteReader

        Dim noofports As Integer
        Dim no_blockports As Integer

        While fundatareader.Read
            portname = fundatareader(0)
            funcommand = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=?", Connection)
            funcommand.Parameters.AddWithValue("@int_name", portname & "")
            funcommand.Parameters.AddWithValue("@ref", numrec)
            Dim infundatareader As OleDbDataReader = funcommand.ExecuteReader
            ' A port with no temptbl row has no known neighbour and is counted in neither total.
            If infundatareader.HasRows Then
                infundatareader.Read()
                fndeviceinpvsttable = infundatareader(0)
                funcommand = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=?", Connection)
                funcommand.Parameters.AddWithValue("@devname", fndeviceinpvsttable & "")
                funcommand.Parameters.AddWithValue("@vlan_num", spvlannum)
                Dim nesteddatareader As OleDbDataReader = funcommand.ExecuteReader
                ' Only the presence of a row matters; the value read is not used.
                If nesteddatareader.HasRows Then
                    nesteddatareader.Read()
                    noofports = noofports + 1
                Else
                    no_blockports = no_blockports + 1
                End If
                nesteddatareader.Close()
            End If
            infundatareader.Close()
        End While
        fundatareader.Close()

        Dim ret_valu As String = noofports & "#" & no_blockports
        Return ret_valu

    End Function
    ''' <summary>
    ''' Builds one fixed-width row for VLAN1: blocked count, two zero columns, forwarding count and
    ''' their total.
    ''' </summary>
    Private Function functoret_blkedandfwdport() As String
        Dim funcommand As OleDbCommand
        Dim fundatareader As OleDbDataReader
        Dim outstring As String

        ' Every tempstp row for the device counts as a forwarding port.
        funcommand = New OleDbCommand("select count(ports) from tempstp where devname=?", Connection)
        funcommand.Parameters.AddWithValue("@devname", deviceused & "")

        fundatareader = funcommand.ExecuteReader

        If fundatareader.HasRows Then
            fundatareader.Read()
            Dim num_fwdport As Integer = fundatareader(0)
            Dim num_blkport As Integer = func_tofindblockedport(deviceused)

            Dim totalnum_port As Integer = num_fwdport + num_blkport

            ' Space pads each number to its column width; with num_blkport = 3, "3" is followed by
            ' 10 spaces so the next column starts at the same offset. With 2 blocked and 5
            ' forwarding the total column reads 7.
            outstring = "VLAN1     " & num_blkport & Space(11 - Len(CStr(num_blkport))) & "0           0         " & num_fwdport & Space(13 - Len(CStr(num_fwdport))) & totalnum_port

        End If

        fundatareader.Close()
        ' If the reader has no rows, outstring is returned unassigned.
        Return outstring

    End Function
    ''' <summary>
    ''' Counts the interfaces of deviceused (not of the devname argument) that have no tempstp row;
    ''' those are treated as blocked.
    ''' </summary>
    Private Function func_tofindblockedport(ByVal devname As String) As Integer
        Dim funcommand As OleDbCommand
        Dim fundatareader As OleDbDataReader
        Dim dev_numref As Integer = functofnddevid(deviceused)
        Dim blocked_port As Integer
        Dim allportname(0) As String

        funcommand = New OleDbCommand("select int_name from temptbl where ref=? order by int_name", Connection)
        funcommand.Parameters.AddWithValue("@ref", dev_numref)

        fundatareader = funcommand.ExecuteReader

        ' Each read fills the last slot and then grows the array, so it ends with one unused
        ' trailing slot: three interfaces give indices 0 to 3 with 0 to 2 filled.
        While fundatareader.Read
            allportname(UBound(allportname)) = fundatareader(0)
            ReDim Preserve allportname(UBound(allportname) + 1)
        End While
        fundatareader.Close()

        Dim count As Integer
        ' Stopping at UBound - 1 skips that trailing slot; with no interfaces UBound is 0 and the
        ' loop does not run.
        For count = 0 To UBound(allportname) - 1
            funcommand = New OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
            funcommand.Parameters.AddWithValue("@devname", deviceused & "")
            funcommand.Parameters.AddWithValue("@ports", allportname(count) & "")
            fundatareader = funcommand.ExecuteReader
            If Not fundatareader.HasRows Then
                fundatareader.Read()
                blocked_port = blocked_port + 1
            End If
            fundatareader.Close()
        Next

        Return blocked_port

    End Function
    ''' <summary>
    ''' Returns the uplink fast, backbone fast and port fast settings as "enabled" or "disabled"
    ''' joined by '#', e.g. "enabled#disabled#disabled"; with no stp_info row for the device it
    ''' returns "##".
    ''' </summary>
    Private Function fetch_fromstptable() As String
        Dim retvalue As String = ""
        Dim funcommand As OleDbCommand
        Dim fundatareader As OleDbDataReader
        Dim up_fast As String = ""
        Dim bkbn_fast As String = ""
        Dim port_fast As String = ""

        funcommand = New OleDbCommand("select uplink_fast,backbone_fast,port_fast from stp_info where devname=?", Connection)
        funcommand.Parameters.AddWithValue("@devname", deviceused & "")

        fundatareader = funcommand.ExecuteReader

        If fundatareader.HasRows Then
            fundatareader.Read()
            ' The column order in the select fixes which index holds which flag.
            If fundatareader(0) = True Then
                up_fast = "enabled"
            Else
                up_fast = "disabled"
            End If

            If fundatareader(1) = True Then
                bkbn_fast = "enabled"
            Else
                bkbn_fast = "disabled"
            End If

            If fundatareader(2) = True Then
                port_fast = "enabled"
            Else
                port_fast = "disabled"
            End If

        End If
        fundatareader.Close()

        retvalue = up_fast & "#" & bkbn_fast & "#" & port_fast

        Return retvalue

    End Function
    ''' <summary>
    ''' Derives the diagram image path by swapping the file's last extension for jpg and keeping the
    ''' folder; "C:\nets\lab.v2.net" gives "C:\nets\lab.v2.jpg" in ndgmpath.
    ''' </summary>
    Public Sub netdgm_fromfile(ByVal fname As String)

        ' InStrRev gives the position of the last backslash, or 0 when there is none, in which
        ' case the folder part is empty and the whole name is kept.
        Dim pathnamelen As String = InStrRev(fname, "\")
        Dim tempfilepath As String = Left(fname, pathnamelen)


        Dim tempfilename As String = Right(fname, Len(fname) - pathnamelen)
        Dim fnames() As String = Split(tempfilename, ".")
        Dim general_name As String = fnames(0)

        Dim ctr As Integer
        ' Rejoins every dot-separated part but the last; a name with no dot keeps its whole name
        ' and just gains ".jpg".
        For ctr = 1 To UBound(fnames) - 1
            general_name = general_name & "." & fnames(ctr)
        Next
        general_name = general_name & "."

        ndgmpath = tempfilepath & general_name & "jpg"

    End Sub
    ''' <summary>
    ''' Entry point of the path trace: path and current_dev_int are reset, candidate source IPs are
    ''' gathered, and each is tried in order until fetch_therecords_forsrcip reports the destination
    ''' reached, at which point calculatepath runs and the loop stops.
    ''' </summary>
    Private Sub path_find()

        Dim add_in_list, protconnected As Boolean
        Dim sec_srcconnected As Integer
        Dim ip_add() As String
        Dim num_intfound As Integer
        Dim count As Integer = 0
        ReDim path(0)

        Dim all_used_ip(0) As String
        ReDim current_dev_int(0)

        Dim i As Integer
        Dim srcprot As String
        srcprot = funct_toret_sourceprot
        current_dev_int = functoret_curdevinterfacedet()
        ' A NAT-enabled source device uses its mapped addresses, otherwise its own interface
        ' addresses; with no interfaces the trace ends with path left as a single empty slot.
        If nat_status_check(src_dev) = True Then
            ip_add = get_natmapped_ip(src_dev)
        Else
            num_intfound = fetch_srcinterfacesdet(srcprot)
            If num_intfound < 1 Then
                Exit Sub
            End If
            ip_add = fetch_sourceipaddresses(num_intfound, srcprot)
        End If
        count = 0
        For i = 0 To UBound(ip_add)

            Dim currentip As String = ip_add(i)

            If dev_used_ind = 1 Then
                source_ip = ip_add(i)
            End If
            ' The three ACL flags are module-level; they default to True here, are evaluated only
            ' when dev_used_ind is not 1, and are read later by the destination test in
            ' fetch_therecords_forsrcip.
            in_check = True
            in_check1 = True
            incheckforname = True
            If Not dev_used_ind = 1 Then
                in_check = False
                in_check1 = False
                in_check = in_out_bound_check(currentip, "inbound_check")
                in_check1 = in_out_bound_check1(currentip, DestinationIp, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(currentip, DestinationIp, "inbound_check")

            End If
            If src_prot = "" Then
                checkfor_srcprotocol(currentip)
            End If



            Dim index As Integer = 0

            add_in_list = False

            ' count stays 0 in this loop, so all_used_ip keeps one slot holding the last IP passed
            ' on, and the duplicate check compares against that slot only.
            ReDim Preserve all_used_ip(count)
            ReDim Preserve path(index)
            Dim u As Integer
            For u = 0 To UBound(all_used_ip)
                If currentip = all_used_ip(u) Then
                    add_in_list = True
                    Exit For
                End If
            Next

            ' l2_routechecking returns "connected#number"; the number is passed on as eiasnum and
            ' must match the next hop's own value for that hop to be accepted.
            Dim temmp As String = l2_routechecking(currentip, deviceused)
            Dim dvlink_temp() As String = Split(temmp, "#")
            protconnected = CBool(dvlink_temp(0))
            sec_srcconnected = CInt(dvlink_temp(1))

            ' Only in_check gates this step; in_check1 and incheckforname take effect later, at
            ' the destination test.
            If add_in_list = False And protconnected = True And in_check = True Then

                all_used_ip(count) = currentip
                path(index) = currentip
                Dim res As Boolean = fetch_therecords_forsrcip(currentip, sec_srcconnected, count, index, all_used_ip)
                If res = True Then
                    calculatepath()
                    Exit For
                End If

            End If
        Next

    End Sub
    ''' <summary>
    ''' Resolves the next hop for srcint_ip, validates it, appends it to path, and returns True only
    ''' if this call itself reaches DestinationIp; results of the fetch_otherips or condfor_l
    ''' branches do not change the return value.
    ''' </summary>
    Private Function fetch_therecords_forsrcip(ByVal srcint_ip As String, ByVal eiasnum As Integer, ByVal uip_index As Integer, ByVal uip_index1 As Integer, ByVal used_ip() As String) As Boolean

        Dim notfound As Boolean
        Dim funcommand As OleDbCommand
        Dim fundatareader As OleDbDataReader
        Dim next_hop_dev As String = ""

        Dim next_route_up As Boolean


        Dim staticout_default As Boolean
        Dim sourceprot As String = funct_toret_sourceprot1()
        ' These module-level next-hop values are cleared first, so a missing row leaves nexthop_ip
        ' empty and every later test fails.
        nexthop_ip = ""
        nexthop_mask = ""
        next_hop_devid = 0


        ' When dev_used_ind is 1 the row's recorded next hop is followed; otherwise the source IP
        ' itself is treated as the hop and only its device name and mask are read.
        If dev_used_ind = 1 Then
            funcommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
        Else
            funcommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
        End If
        funcommand.Parameters.AddWithValue("@ip", srcint_ip & "")

        fundatareader = funcommand.ExecuteReader

        If dev_used_ind = 1 Then
            If fundatareader.HasRows Then
                fundatareader.Read()
                next_hop_dev = fundatareader(3)
                nexthop_ip = fundatareader(2)
                nexthop_mask = fundatareader(6)
                current_dev = fundatareader(0)
                ' "NA" and "UA" mark a missing next-hop address; when the neighbour's device id is
                ' 2, its switch address and mask are used instead.
                If nexthop_ip = "NA" Or nexthop_ip = "UA" Then
                    next_hop_devid = fetch_deviceid(next_hop_dev)
                    If next_hop_devid = 2 Then
                        nexthop_ip = functo_ret_switchipaddress(next_hop_dev)
                        nexthop_mask = functo_ret_switchmaskaddress(next_hop_dev)
                    End If
                End If
                in_check = False
                in_check1 = False
                incheckforname = False
                ' The ACL flags are re-evaluated against the resolved next hop, replacing the
                ' values set by path_find.
                in_check = in_out_bound_check(nexthop_ip, "inbound_check")
                in_check1 = in_out_bound_check1(nexthop_ip, DestinationIp, "inbound_check")
                incheckforname = inoutboundcheckfornamedaclist(nexthop_ip, DestinationIp, "inbound_check")

            End If
        ElseIf dev_used_ind <> 1 Then
            If fundatareader.HasRows Then

                fundatareader.Read()

                next_hop_dev = fundatareader(0)
                nexthop_ip = srcint_ip
                nexthop_mask = fundatareader(1)
                current_dev = fundatareader(0)

            End If
        End If
        fundatareader.Close()
        next_route_up = False
        Dim bool_val As Boolean

        ' For an empty, "NA" or "UA" hop, bool_val and next_route_up stay False, so the acceptance
        ' test below fails.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
            ' The sourceprot value from funct_toret_sourceprot1 is discarded here and is refilled
            ' from rout_tabl only when src_prot is "r", "o" or "e".
            sourceprot = ""

            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                funcommand = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", Connection)
                funcommand.Parameters.AddWithValue("@ip", nexthop_ip)
                fundatareader = funcommand.ExecuteReader
                If fundatareader.HasRows Then
                    fundatareader.Read()
                    sourceprot = fundatareader(0)
                End If
                fundatareader.Close()
            End If

            Dim temp_nexthop_ip As String = nexthop_ip

            next_route_up = interfaceup_check(temp_nexthop_ip)
            bool_val = True

            ' bool_val stays True for other device types; for dev_used_ind 1 it comes from the
            ' subnet check that matches how the next hop was resolved.
            If dev_used_ind = 1 Then
                bool_val = False

                ' next_hop_devid is reset for each call and reassigned only when next_hopip was NA
                ' or UA.
                If Not next_hop_devid = 2 Then
                    bool_val = route_subnetcal(temp_nexthop_ip)
                ElseIf next_hop_devid = 2 Then

                    bool_val = route_subnetcall1(temp_nexthop_ip, srcint_ip)
                End If

            End If

        End If

        Dim matchfound As Boolean = False
        Dim l As Integer
        ' matchfound and srcmatch stop the trace from stepping back onto an interface of the
        ' current or source device; both stay False unless dev_used_ind is 1.
        For l = 0 To UBound(current_dev_int)
            If nexthop_ip = current_dev_int(l) And dev_used_ind = 1 Then
                matchfound = True
                Exit For
            End If
        Next

        Dim srcmatch As Boolean = False
        For l = 0 To UBound(source_dev_int)
            If nexthop_ip = source_dev_int(l) And dev_used_ind = 1 Then
                srcmatch = True
                Exit For
            End If
        Next

        Dim l2_int_find As Boolean = True
        Dim l2_int_protconnected As String = l2_routechecking(srcint_ip, next_hop_dev)
        Dim ds_value() As String = Split(l2_int_protconnected, "#")
        l2_int_find = CBool(ds_value(0))
        Dim sec_srcconnect As Integer = CInt(ds_value(1))

        ' Every condition must hold: a real address that is neither ip_current nor ip_prev, not a
        ' current or source interface, a reachable subnet, interface up, a layer-2 link, the same
        ' area as nxt_int_area_num, and a matching eiasnum.
        If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" And nexthop_ip <> ip_current And nexthop_ip <> ip_prev And matchfound = False And srcmatch = False And bool_val = True And next_route_up = True And l2_int_find = True And int_area_num = nxt_int_area_num And eiasnum = sec_srcconnect Then

            uip_index = uip_index + 1
            uip_index1 = uip_index1 + 1
            uip_index1 = uip_index1
            ' used_ip and uip_index are passed ByVal, so growing them here is local to this call,
            ' while path is module-level and keeps the new hop.
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index1)
            used_ip(uip_index) = nexthop_ip
            path(uip_index1) = nexthop_ip

            Dim dest_nat_possible As Boolean = True

            ' When the next-hop device does destination NAT, reaching the destination is possible
            ' only if the hop shares a subnet with DestinationIp.
            If check_dest_nat(next_hop_dev) Then
                dest_nat_possible = False
                If nexthop_ip <> "UA" And nexthop_ip <> "" Then
                    dest_nat_possible = same_subnet_check(nexthop_ip, nexthop_mask, DestinationIp, next_hop_dev)
                End If
            End If

            ' And binds tighter than Or, so this is three alternatives, each requiring all three
            ' ACL flags: the hop equals DestinationIp with no NAT, destination NAT is set and
            ' possible, or the hop equals DestinationIp with out_glob_des set.
            If (nexthop_ip = DestinationIp And dest_nat = False And src_nat = False And in_check = True And in_check1 = True And incheckforname = True) Or (dest_nat = True And dest_nat_possible = True And in_check = True And in_check1 = True And incheckforname = True Or nexthop_ip = DestinationIp And out_glob_des = True And in_check = True And in_check1 = True And incheckforname = True) Then
                notfound = True
            Else

                ' A True result means another address on the next-hop device was taken, so the
                ' area state advances to the nxt_ values.
                If fetch_otherips(next_hop_dev, int_area_num, int_area_type, con_to_backbone, sec_srcconnect, in_check, in_check1, incheckforname, sourceprot) Then
                    int_area_num = nxt_int_area_num
                    int_area_type = nxt_int_area_type
                    con_to_backbone = nxt_con_to_backbone

                Else

                    ' Otherwise condfor_l chooses the next step from the routing level and the
                    ' default-gateway and static-route checks.
                    Dim levl As Integer = function_toreturn_levels(sourceprot, sec_srcconnect, next_hop_dev)
                    Dim def_gate As Boolean = condtocheck_defaultgateway(used_ip, next_hop_dev, current_dev)
                    staticout_default = condtocheck_staticrouting(next_hop_dev, current_dev_int, current_dev, used_ip)
                    condfor_l(levl, sourceprot, sec_srcconnect, def_gate, staticout_default, next_hop_dev, uip_index, uip_index1, used_ip)

                End If

            End If
        End If
        Return notfound

    End Function

End Module
