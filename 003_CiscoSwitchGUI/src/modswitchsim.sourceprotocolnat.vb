' Works out which routing source a path trace follows from a device, and which interfaces of that
' device can carry the next hop. All lookups run against an OleDb database through the module's
' shared Connection. checkfor_srcprotocol sets the module-level src_prot and rout_tabl by trying
' the switch interface table, the OSPF table, a default gateway, static routes and the EIGRP
' table, in that order. check_routing and funct_toret_sourceprot then query whichever table
' rout_tabl names, so that call must come first. fetch_srcinterfacesdet counts the candidate
' interfaces of src_dev, and fetch_sourceipaddresses collects them into an array of that size
' using the same filter. nat_status_check and get_natmapped_ip read NAT settings and pick out the
' NAT device's outside interface addresses that an inside-local mapping leads to.
Imports System.Data.OleDb


Partial Module modswitchsim

    'Next hop device name for ping code

    'variables for routing

    'This function is used to check for the source protocol from which the next hop interface address and name is to be found 
    ''' <summary>
    ''' This function is used to check for the source protocol from which the 
    ''' next hop interface address and name is to be found
    ''' </summary>
    ''' <param name="srcint_ip">source interface ip address for which the protocol has to be determined</param>
    Private Sub checkfor_srcprotocol(srcint_ip As String)
        ' Each lookup below runs only while src_prot is still empty, so the first source that
        ' answers wins. A protocol value of "d" counts as no answer and the search goes on. Only
        ' the three table lookups set rout_tabl, so the "dr" and "sr" results leave it as it was.
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("SELECT nw_protocol from " + swiptbl + " where ip = ?  ", Connection)
        cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            If dr.Item(0) <> "d" Then
                src_prot = dr.Item(0)
                rout_tabl = swiptbl
            End If
        End If
        dr.Close()
        ' Because this sub never clears src_prot, a value left by an earlier call skips every
        ' lookup that follows.
        If src_prot = "" Then
            'check in ospf table
            cmd = New OleDbCommand("SELECT nw_protocol,int_area_num,int_area_type,con_to_backbone from " + osiptbl + " where ip = ?  ", Connection)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                If dr.Item(0) <> "d" Then
                    src_prot = dr.Item(0)
                    rout_tabl = osiptbl
                    Dim area_num As Integer = dr.Item(1)
                    Dim area_type As String = dr.Item(2)
                    Dim backbone_con As Boolean = dr.Item(3)
                End If
            End If
            dr.Close()
        End If
        If src_prot = "" Then
            ' The default gateway and static route checks use the module-level deviceused, not
            ' srcint_ip, so they answer for the device as a whole.
            src_prot = checkfor_defroute(deviceused)
        End If
        If src_prot = "" Then
            src_prot = checkfor_staroute(deviceused)
        End If
        If src_prot = "" Then
            cmd = New OleDbCommand("SELECT nw_protocol from " + EigrpIpTable + " where ip = ?  ", Connection)
            cmd.Parameters.AddWithValue("@ip", If(srcint_ip, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                If dr.Item(0) <> "d" Then
                    src_prot = dr.Item(0)
                    rout_tabl = EigrpIpTable
                End If
            End If
            dr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns "dr" when the default_gateway row holds a real value in the column named after
    ''' dev_use, and an empty string otherwise. The outer Exit For means only the first row returned
    ''' is examined. With no rows, or no column of that name, v stays empty and the result is empty.
    ''' </summary>
    Private Function checkfor_defroute(dev_use As String) As String
        Dim sw_da As OleDbDataAdapter
        Dim dTable As New DataTable
        Dim ret_prot As String: Dim v As String = ""

        sw_da = New OleDbDataAdapter(" SELECT * from " + swvblestbl + " where Config_Variable = 'default_gateway' ", Connection)
        sw_da.Fill(dTable)
        For Each r As DataRow In dTable.Rows
            For Each c As DataColumn In dTable.Columns
                If c.ColumnName = dev_use Then
                    ' A null cell becomes "UA" so that it fails the test below like the other
                    ' placeholder values.
                    v = IIf(IsDBNull(r(c)), "UA", r(c))
                    Exit For
                End If
            Next
            Exit For
        Next
        dTable.Rows.Clear()
        If v <> "UA" And v <> "NA" And v <> "" And v <> "Unassigned" And v <> "unassigned" Then
            ret_prot = "dr"
        Else
            ret_prot = ""
        End If

        Return ret_prot
    End Function

    Private Function checkfor_staroute(dev_use As String) As String
        Dim ret_prot As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        ' Returns "sr" when staticroutedet has at least one row whose refdev equals the device
        ' number found for dev_use, and an empty string otherwise.
        Dim dev_id As Integer
        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_no]  FROM " + SwitchDeviceTable + " where [" + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(dev_use, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            dev_id = dr.Item(0)
        End If
        ' If no device has that name, dev_id keeps its default of 0, and the static route query
        ' runs with refdev = 0.
        dr.Close()
        cmd = New OleDbCommand("SELECT * from staticroutedet where refdev =" + CStr(dev_id), Connection)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            ret_prot = "sr"
        Else
            ret_prot = ""
        End If
        dr.Close()

        Return ret_prot
    End Function

    Private Function fetch_sourceipaddresses(src_interfaces As Integer, protocol As String) As String()
        ' The array is sized from src_interfaces and filled with the same filter that
        ' fetch_srcinterfacesdet uses to count, so the two methods must be changed together. A
        ' count of 0 gives an empty array.
        Dim toret_ipadd(src_interfaces - 1) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ip_check As Boolean
        Dim toret_nxthopip As String
        Dim cnt As Integer
        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip], [" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hop_intname],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        dr = cmd.ExecuteReader
        While dr.Read
            ' Once a previous hop exists, an interface qualifies only if check_routing finds its
            ' address under the same protocol in rout_tabl. If protocol differs from src_prot, or
            ' src_prot is empty, ip_check stays False and no interface qualifies.
            If ip_prev <> "" Then
                ip_check = False
                ' This holds the interface's own address from column 1, not the next_hopip column.
                toret_nxthopip = dr.Item(1)
                If protocol = src_prot And src_prot <> "" Then
                    'checks if the destination ip is in the networks that the source interface is configured with 
                    ip_check = check_routing(protocol, toret_nxthopip)
                End If
                ' An interface is a candidate when it belongs to src_dev, has an assigned address,
                ' is neither the current nor the previous hop address, and has int_status True.
                If (dr.Item(0) = src_dev) And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And dr.Item(5) = True And ip_check = True Then
                    Dim flag_path As Boolean = False
                    ' On the starting device, addresses already recorded in all_paths are skipped,
                    ' so a path leaving from there does not reuse them.
                    For p As Integer = 0 To UBound(all_paths)
                        If dr.Item(1) = all_paths(p) And start_dev = src_dev Then
                            flag_path = True
                            Exit For
                        End If
                    Next
                    If flag_path = False Then
                        ' cnt advances only on a match, so the array is packed from index 0.
                        toret_ipadd(cnt) = dr.Item(1)
                        cnt = cnt + 1
                    End If
                End If
            Else
                ' With no previous hop the protocol check is skipped, and any qualifying interface
                ' of src_dev is kept.
                If (dr.Item(0) = src_dev) And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And dr.Item(5) = True Then
                    Dim flag_path As Boolean = False
                    For p As Integer = 0 To UBound(all_paths)
                        If dr.Item(1) = all_paths(p) And start_dev = src_dev Then
                            flag_path = True
                            Exit For
                        End If
                    Next
                    If flag_path = False Then
                        toret_ipadd(cnt) = dr.Item(1)
                        cnt = cnt + 1
                    End If
                End If
            End If
        End While
        dr.Close()
        Return toret_ipadd
    End Function

    ''' <summary>
    ''' Counts the interfaces of src_dev that fetch_sourceipaddresses would return, using the
    ''' identical filter, so its result can size that method's array.
    ''' </summary>
    Private Function fetch_srcinterfacesdet(protocol As String) As Integer
        Dim no_src_inter As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ip_check As Boolean
        Dim toret_nxthopip As String
        Dim cnt As Integer
        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip], [" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hop_intname],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        dr = cmd.ExecuteReader
        While dr.Read
            If ip_prev <> "" Then
                ip_check = False
                toret_nxthopip = dr.Item(1)
                If protocol = src_prot And src_prot <> "" Then
                    'checks if the destination ip is in the networks that the source interface is configured with 
                    ip_check = check_routing(protocol, toret_nxthopip)
                End If
                If (dr.Item(0) = src_dev) And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And dr.Item(5) = True And ip_check = True Then
                    Dim flag_path As Boolean = False
                    ' cnt serves only as the loop index here; the count itself is kept in
                    ' no_src_inter.
                    For cnt = 0 To UBound(all_paths)
                        If dr.Item(1) = all_paths(cnt) And start_dev = src_dev Then
                            flag_path = True
                            Exit For
                        End If
                    Next
                    If flag_path = False Then
                        no_src_inter = no_src_inter + 1
                    End If
                End If
            Else
                If (dr.Item(0) = src_dev) And (dr.Item(1) <> "UA" And dr.Item(1) <> "") And dr.Item(1) <> ip_current And dr.Item(1) <> ip_prev And dr.Item(5) = True Then
                    Dim flag_path As Boolean = False
                    For cnt = 0 To UBound(all_paths)
                        If dr.Item(1) = all_paths(cnt) And start_dev = src_dev Then
                            flag_path = True
                            Exit For
                        End If
                    Next
                    If flag_path = False Then
                        no_src_inter = no_src_inter + 1
                    End If
                End If
            End If
        End While
        dr.Close()
        Return no_src_inter
    End Function

    'This function is to check if the ipaddress is in the same network as the interface ipaddress
    Public Function check_routing(prot As String, ipadd As String) As Boolean
        ' rout_tabl is spliced into the query as the table name, so checkfor_srcprotocol must have
        ' set it first. Only the first matching row is compared with prot.
        Dim tst_prot As Boolean
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        ' An ipadd with no row in rout_tabl gives False.
        ' rout_tabl is set only when the protocol came from one of the interface tables.
        cmd = New OleDbCommand("SELECT nw_protocol from " + rout_tabl + " where ip = ? ", Connection)
        cmd.Parameters.AddWithValue("@ip", If(ipadd, ""))
        dr = cmd.ExecuteReader
        If dr.Read() AndAlso dr.Item(0) = prot Then
            tst_prot = True
        End If
        dr.Close()
        Return tst_prot
    End Function

    Private Function funct_toret_sourceprot() As String
        ' Returns the nw_protocol that rout_tabl lists for nexthop_ip, or an empty string. The
        ' lookup runs only after a previous hop exists and only when src_prot is "r", "o" or "e".
        ' The "dr" and "sr" results do not come with a table of their own, so they give an empty
        ' result.
        Dim ret_prot As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        If ip_prev <> "" Then
            'source protocol is found from the sub network of the prev interface ip
            ret_prot = ""

            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                cmd = New OleDbCommand("SELECT nw_protocol from " + rout_tabl + " where ip = ? ", Connection)
                cmd.Parameters.AddWithValue("@ip", If(nexthop_ip, ""))
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    ret_prot = dr.Item(0)
                End If
                dr.Close()
            End If
        End If
        Return ret_prot
    End Function

    Private Function functoret_curdevinterfacedet() As String()
        ' Returns every assigned address of src_dev, regardless of int_status, in two passes over
        ' the same join: the first counts matches to size the array, the second fills it. With no
        ' matches the array keeps its single slot, left as Nothing.
        Dim cnt, l As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim toret_curdet(0) As String
        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip], [" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hop_intname],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        dr = cmd.ExecuteReader
        While dr.Read
            If (dr.Item(0) = src_dev) And (dr.Item(1) <> "" And dr.Item(1) <> "UA") Then
                cnt = cnt + 1
            End If
        End While
        dr.Close()
        If cnt > 0 Then
            ReDim toret_curdet(cnt - 1)
        End If
        l = 0
        ' This second pass must apply exactly the filter of the first, or the index l would run
        ' past the array.
        cmd = New OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[ip], [" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hop_intname],[" + swiptbl + "].[int_status] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        dr = cmd.ExecuteReader
        While dr.Read
            If (dr.Item(0) = src_dev) And (dr.Item(1) <> "" And dr.Item(1) <> "UA") Then
                toret_curdet(l) = dr.Item(1)
                l = l + 1
            End If
        End While
        dr.Close()
        Return toret_curdet
    End Function

    Public Function nat_status_check(nat_device As String) As Boolean
        ' Returns the nat_status flag stored for nat_device. It returns False when no row exists,
        ' or when the module-level dev_used_ind equals 1, in which case the stored value is
        ' ignored.
        Dim nat_yesorno As Boolean = False
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("SELECT [" + tbl_nat_dev + "].[nat_status] FROM " + tbl_nat_dev + " where [" + tbl_nat_dev + "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(nat_device, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows And dev_used_ind <> 1 Then
            dr.Read()
            nat_yesorno = dr.Item(0)
        End If
        dr.Close()
        Return nat_yesorno
    End Function

    Private Function get_natmapped_ip(nat_device As String) As String()
        ' Lists the NAT device's outside interface addresses that an inside-local mapping leads
        ' to. fetch_interface_iponnatdev runs first. The database search happens only when its
        ' result has exactly one slot; otherwise that result is returned unchanged.
        Dim cmd As OleDbCommand
        Dim dr, dr1 As OleDbDataReader
        Dim dev_id As Integer
        Dim nattoret_ip As String
        Dim toret_ipadd(0) As String
        Dim brk_cond As Boolean
        Dim natdev_outint_nw, natdev_outint_mask As String
        Dim natdev_outint_nw_split(), natdev_outint_mask_split() As String
        Dim natdev_outint_nw_split_or, destin_mask, out_loc_mskarr As String
        Dim pat_dev_ip_split() As String
        Dim dev_src_nwadprot, pat_dev_ip_split_or As String
        Dim itr_addfir_octet() As String
        Dim itr_add_cal As String
        Dim itr_addfir_ip(), itr_addfir_nw() As String
        Dim toret_type, nat_ip, itr_add_cal_ip, in_loc_oth_det As String
        Dim in_loc_oth_det_toret() As String
        Dim inout_local_nattruefalse As Boolean = False
        toret_ipadd = fetch_interface_iponnatdev(nat_device, toret_ipadd)
        If UBound(toret_ipadd) = 0 Then
            dev_id = functoret_devidfrom_routerdevtable(nat_device)
            ' The interfaces scanned belong to deviceused, while the NAT settings are taken from
            ' nat_device.
            cmd = New OleDbCommand("SELECT [" + swiptbl + "].[ip]  FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? and [" + swiptbl + "].[ip] <> 'UA' ", Connection)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

            dr = cmd.ExecuteReader
            While dr.Read
                nattoret_ip = dr.Item(0)
                ' Only interfaces that IsNatInsideInterface accepts for nat_device go on to the
                ' inside-local check.
                If IsNatInsideInterface(nattoret_ip, nat_device) Then
                    'check if the ip address belongs to the inside local 
                    in_loc_oth_det = in_local_check(dev_id, nattoret_ip)
                    ' in_local_check answers with '#'-separated fields. Field 0 is where the
                    ' address walk starts, field 1 is its upper limit, field 2 is compared with an
                    ' outside interface's nw_protocol, field 3 is the flag tested next, and field
                    ' 4 is ANDed octet by octet with each candidate address.
                    in_loc_oth_det_toret = Split(in_loc_oth_det, "#")
                    destin_mask = in_loc_oth_det_toret(0)
                    dev_src_nwadprot = in_loc_oth_det_toret(1)
                    toret_type = in_loc_oth_det_toret(2)
                    inout_local_nattruefalse = in_loc_oth_det_toret(3)
                    nat_ip = in_loc_oth_det_toret(4)
                    ' Outside interfaces of nat_device are searched only when that flag is True.
                    If inout_local_nattruefalse = True Then
                        cmd = New OleDbCommand("SELECT [" + swiptbl + "].[ip],[" + swiptbl + "].[mask],[" + swiptbl + "].[nw_protocol] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? and [" + swiptbl + "].[ip] <> 'UA' and [" + swiptbl + "].[nat_outside_int] = yes", Connection)
                        cmd.Parameters.AddWithValue("@dev_name", If(nat_device, ""))
                        dr1 = cmd.ExecuteReader
                        While dr1.Read
                            natdev_outint_nw = dr1.Item(0)
                            natdev_outint_mask = dr1.Item(1)
                            natdev_outint_nw_split = Split(natdev_outint_nw, ".")
                            natdev_outint_mask_split = Split(natdev_outint_mask, ".")
                            natdev_outint_nw_split_or = natdev_outint_nw_split(0) And natdev_outint_mask_split(0)
                            For i As Integer = 1 To 3
                                natdev_outint_nw_split_or = natdev_outint_nw_split_or & "." & (natdev_outint_nw_split(i) And natdev_outint_mask_split(i))
                            Next
                            out_loc_mskarr = destin_mask
                            pat_dev_ip_split = Split(dev_src_nwadprot, ".")
                            pat_dev_ip_split_or = Format(CInt(pat_dev_ip_split(0)), "000")
                            For i As Integer = 1 To 3
                                pat_dev_ip_split_or = pat_dev_ip_split_or & Format(CInt(pat_dev_ip_split(i)), "000")
                            Next
                            ' brk_cond makes the first pass test the starting address itself;
                            ' every later pass first adds one to the address.
                            brk_cond = True
                            Do
                                If brk_cond = False Then
                                    itr_addfir_octet = Split(out_loc_mskarr, ".")
                                    If itr_addfir_octet(3) + 1 > 255 Then
                                        itr_addfir_octet(3) = 0
                                        If itr_addfir_octet(2) + 1 > 255 Then
                                            itr_addfir_octet(2) = 0
                                            If itr_addfir_octet(1) + 1 > 255 Then
                                                itr_addfir_octet(1) = 0
                                                itr_addfir_octet(0) = itr_addfir_octet(0) + 1
                                            Else
                                                itr_addfir_octet(1) = itr_addfir_octet(1) + 1
                                            End If
                                        Else
                                            itr_addfir_octet(2) = itr_addfir_octet(2) + 1
                                        End If
                                    Else
                                        itr_addfir_octet(3) = itr_addfir_octet(3) + 1
                                    End If
                                    itr_add_cal = Format(CInt(itr_addfir_octet(0)), "000")
                                    For i As Integer = 1 To 3
                                        itr_add_cal = itr_add_cal & Format(CInt(itr_addfir_octet(i)), "000")
                                    Next
                                    ' Both sides are Strings of three-digit octets, so the text
                                    ' comparison follows numeric order.
                                    If itr_add_cal > pat_dev_ip_split_or Then
                                        Exit Do
                                    End If
                                    ' The incremented address is written back in dotted form, so
                                    ' the next pass increments from it.
                                    out_loc_mskarr = itr_addfir_octet(0)
                                    For i As Integer = 1 To 3
                                        out_loc_mskarr = out_loc_mskarr + "." + itr_addfir_octet(i)
                                    Next
                                End If
                                brk_cond = False
                                itr_addfir_ip = Split(out_loc_mskarr, ".")
                                itr_addfir_nw = Split(nat_ip, ".")
                                ' The candidate is masked octet by octet with field 4 of
                                ' in_local_check, and the result is compared as text with the
                                ' outside network.
                                itr_add_cal_ip = (itr_addfir_ip(0) And itr_addfir_nw(0))
                                For i As Integer = 1 To 3
                                    itr_add_cal_ip = itr_add_cal_ip & "." & (itr_addfir_ip(i) And itr_addfir_nw(i))
                                Next
                                If (StrComp(natdev_outint_nw_split_or, itr_add_cal_ip, CompareMethod.Text) = 0) Then
                                    ' A match stores the outside interface's address in the last
                                    ' slot and then grows the array by one, so a non-empty result
                                    ' always ends with an unfilled slot. The first match
                                    ' overwrites the slot that came from
                                    ' fetch_interface_iponnatdev.
                                    toret_ipadd(UBound(toret_ipadd)) = natdev_outint_nw
                                    ReDim Preserve toret_ipadd(UBound(toret_ipadd) + 1)
                                    ' Exit Do means each outside interface is added at most once.
                                    Exit Do
                                ElseIf (dr1.Item(2) = toret_type And toret_type <> "d") Then
                                    toret_ipadd(UBound(toret_ipadd)) = natdev_outint_nw
                                    ReDim Preserve toret_ipadd(UBound(toret_ipadd) + 1)
                                    Exit Do
                                End If
                            Loop
                        End While
                        dr1.Close()
                    End If
                End If
            End While
            dr.Close()
            ' When nothing matched, this is still the one-slot array from
            ' fetch_interface_iponnatdev.
            Return toret_ipadd
        Else
            Return toret_ipadd
        End If
    End Function

End Module
