' Builds the eth_iplist table of (master_ip, sub_ip) address pairs, linking the interfaces of
' devices whose dev_index is not 1 to the addresses of dev_index 1 devices reachable from them
' through the interface table. ip_router_populate_new drives the work: it reads every interface
' from the join of SwitchDeviceTable and swiptbl, finds the device's own address and its next hop,
' and passes the pair on. When the next hop has dev_index 1 the pair goes to
' insert_etheriplist_table; otherwise insert_etheriplist_table_notrouter looks one hop further and
' then hands over to condfor_nextroutercheck to keep walking. Each of the three insert paths first
' scans eth_iplist for the same pair, and writes only when both addresses share a network address
' under their masks. All helpers share Connection and the table-name fields SwitchDeviceTable,
' swiptbl and swvblestbl.
Partial Module modswitchsim
    ' *************** This procedure is used for populating the eth_iplist table *********** '
    Public Sub ip_router_populate_new(ByVal ip_add As String, ByVal mask_add As String)
        Dim rd, rd1 As System.Data.OleDb.OleDbDataReader
        Dim c As Integer = 0
        Dim dev_ip(,) As String
        Dim dev_index As Integer
        Dim dev_name, int_name As String
        Dim next_hop As String
        Dim master_ip As String = ""
        Dim master_mask As String = ""
        Dim next_hop_mask As String
        Dim next_hop_ip As String = ""
        Dim next_hop_dev(0) As String
        Dim realip(0) As String

        ' First pass: the join yields one row per interface of each switch device. Only the device
        ' name and interface name are kept here; the address columns are read again for each pair
        ' in the second pass.
        Dim cmd1 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT [" + SwitchDeviceTable + "].[dev_name], [" + swiptbl + "].[int_name],[" + swiptbl + "].[ip], [" + swiptbl + "].[mask] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref]", Connection)
        rd = cmd1.ExecuteReader
        c = 0
        ' dev_ip is a 2 x (c+1) array: row 0 holds device names and row 1 holds interface names.
        ' The column at index c is always an empty spare, which is why the second pass stops at c
        ' - 1.
        ReDim Preserve dev_ip(1, c)
        While rd.Read = True
            dev_name = rd(0)
            Dim cmd51 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT dev_index FROM device where Device_Name = ? ", Connection)
            cmd51.Parameters.AddWithValue("@Device_Name", dev_name)
            rd1 = cmd51.ExecuteReader
            ' dev_index keeps its previous value when the device table has no row for this name,
            ' so an unknown device inherits the index of the device read before it; before any
            ' lookup it is 0.
            If rd1.HasRows Then
                rd1.Read()
                dev_index = rd1(0)
            End If
            rd1.Close()
            ' Devices with dev_index 1 are not stored; they only take part later as next hops.
            ' Example: rows for devices with indexes 1, 2 and 0 give c = 2, with the index 2 and
            ' index 0 devices in columns 0 and 1.
            If dev_index <> 1 Then
                dev_ip(0, c) = rd(0)
                dev_ip(1, c) = rd(1)
                c = c + 1
                ReDim Preserve dev_ip(1, c)
            End If
        End While
        rd.Close()
        For i = 0 To c - 1
            dev_name = dev_ip(0, i)
            int_name = dev_ip(1, i)
            ' The index is looked up again because dev_index still holds the value from the last
            ' row of the first pass.
            Dim cmd21 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
            cmd21.Parameters.AddWithValue("@Device_Name", dev_name)
            rd = cmd21.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                dev_index = rd(0)
            End If
            rd.Close()
            ' For dev_index 2, the device's own address and mask come from the FastEthernet1
            ' entries in the variables table instead of the interface row. An empty result from
            ' those lookups is passed on as an empty string.
            If dev_index = 2 Then
                master_ip = fetch_ipaddressfor_devind2(dev_name)
                master_mask = fetch_subnetmaskfor_devind2(dev_name)
            End If
            ' Reads the same interface row again. The columns are next-hop device name, own ip,
            ' next-hop ip, next-hop mask and own mask, in that order.
            Dim cmd6 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT [" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[ip],[" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hopmask],[" + swiptbl + "].[mask] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where dev_name = ? and int_name = ? ", Connection)
            cmd6.Parameters.AddWithValue("@dev_name", dev_name)
            cmd6.Parameters.AddWithValue("@int_name", int_name)
            rd = cmd6.ExecuteReader
            ' The result of Read is not checked; a row is expected because the pair came from the
            ' same join in the first pass.
            rd.Read()
            next_hop_ip = rd(2)
            next_hop_mask = rd(3)
            ' Index 2 devices keep the address fetched above; all others take column 1 as the
            ' address and column 4 as the mask.
            If dev_index <> 2 Then
                master_ip = rd(1)
                master_mask = rd(4)
            End If
            next_hop = rd(0)
            rd.Close()
            ' From here on, dev_index describes the next-hop device. It is 0 when the next-hop
            ' name has no device row.
            dev_index = find_devind_fornexthopdev(next_hop)
            If dev_index = 1 And next_hop <> "UA" And next_hop <> "NA" Then
                ' The arguments cross over relative to the local names. The next hop's address
                ' becomes eth_iplist.master_ip and this device's address becomes sub_ip, with the
                ' masks in the same order.
                insert_etheriplist_table(next_hop_ip, master_ip, next_hop_mask, master_mask)
            Else
                ' Any other next hop, including UA or NA, goes through
                ' insert_etheriplist_table_notrouter, which looks at the next hop's own neighbours
                ' for a dev_index 1 device.
                insert_etheriplist_table_notrouter(next_hop_ip, master_ip, next_hop_mask, master_mask, next_hop)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the dev_index stored in the device table for the given name, or 0 when no row
    ''' matches. Only the first matching row is read.
    ''' </summary>
    Private Function find_devind_fornexthopdev(ByVal next_dev_name As String) As Integer
        Dim rd As System.Data.OleDb.OleDbDataReader
        Dim dev_index As Integer = 0

        Dim cmd21 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
        cmd21.Parameters.AddWithValue("@Device_Name", next_dev_name)
        rd = cmd21.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            dev_index = rd(0)
        End If
        rd.Close()
        find_devind_fornexthopdev = dev_index
    End Function

    ''' <summary>
    ''' Inserts (master_ip, sub_ip) into eth_iplist when the pair is not already there and both
    ''' addresses fall in the same network. Once past the placeholder checks, each address and mask
    ''' must be a dotted string of at least four numeric parts, because every part goes through
    ''' CLng.
    ''' </summary>
    Private Sub insert_etheriplist_table(ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, ByVal sub_mask As String)
        Dim ip1(), ip2() As String
        Dim mask1(), mask2() As String
        Dim net_add1 As String
        Dim rd As System.Data.OleDb.OleDbDataReader
        Dim match As Boolean
        Dim ip0 As String
        Dim ip As String
        Dim sub_net_add As String = ""


        ' The duplicate check reads the whole table and compares column 0 with master_ip and
        ' column 1 with sub_ip as plain strings. The first matching row stops the scan.
        Dim cmd1 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", Connection)
        rd = cmd1.ExecuteReader
        match = False
        While rd.Read = True
            ip0 = rd(0)
            ip = rd(1)
            If (master_ip = ip0 And sub_ip = ip) Then
                match = True
                Exit While
            End If
        End While
        rd.Close()

        ' Nothing is written when the first address or mask is a placeholder (UA, NA or
        ' Unassigned).
        If master_ip <> "UA" And master_ip <> "NA" And master_ip <> "Unassigned" And master_mask <> "UA" And master_mask <> "NA" And master_mask <> "Unassigned" Then
            ip1 = Split(master_ip, ".")
            mask1 = Split(master_mask, ".")
            net_add1 = (CLng(ip1(0)) And CLng(mask1(0)))
            For i = 1 To 3
                net_add1 = net_add1 & "." & (CLng(ip1(i)) And CLng(mask1(i)))
            Next
            ' When the second address or mask is empty or a placeholder, sub_net_add stays empty.
            ' It can then never equal the four-part net_add1, so no row is inserted.
            If sub_ip <> "" And sub_mask <> "" And sub_ip <> "UA" And sub_ip <> "Unassigned" And (sub_mask <> "UA" And sub_mask <> "Unassigned") Then
                ip2 = Split(sub_ip, ".")
                mask2 = Split(sub_mask, ".")
                sub_net_add = (CLng(ip2(0)) And CLng(mask2(0)))
                For i = 1 To 3
                    sub_net_add = sub_net_add & "." & (CLng(ip2(i)) And CLng(mask2(i)))
                Next
            End If

            Dim compare_Res As Boolean = False
            If StrComp(net_add1, sub_net_add, vbTextCompare) = 0 Then
                compare_Res = True
            End If

            If match = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And compare_Res = True Then
                Dim cmd11 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                cmd11.Parameters.AddWithValue("@master_ip", master_ip)
                cmd11.Parameters.AddWithValue("@sub_ip", sub_ip)
                cmd11.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles a next hop that is not dev_index 1. It reads every interface row of that next-hop
    ''' device, and for each row whose own next hop has dev_index 1 it pairs that row's next-hop
    ''' address with the original sub_ip. master_ip and master_mask are replaced by each qualifying
    ''' row, so condfor_nextroutercheck receives the last qualifying row's values, or the incoming
    ''' ones when no row qualified.
    ''' </summary>
    Private Sub insert_etheriplist_table_notrouter(ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, ByVal sub_mask As String, ByVal next_dev_name As String)
        Dim ip1(), ip2() As String
        Dim mask1(), mask2() As String
        Dim sub_net_add1 As String
        Dim ip0 As String
        Dim ip As String
        Dim rd, rd1 As System.Data.OleDb.OleDbDataReader
        Dim match As Boolean = False
        Dim sub_net_add As String = ""
        Dim dev_index As Integer = 0
        Dim next_router_check As Boolean
        ' indicate_next_dev keeps the original next-hop name, because next_dev_name is reused for
        ' each row's next-hop name inside the loop.
        Dim indicate_next_dev As String = next_dev_name

        Dim cmd1 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT [" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hopmask] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
        cmd1.Parameters.AddWithValue("@dev_name", indicate_next_dev)
        rd = cmd1.ExecuteReader
        next_router_check = False
        While rd.Read = True
            next_dev_name = rd(0)
            ' rd stays open while this lookup and the eth_iplist scan run on the same Connection.
            ' dev_index starts at 0 and keeps the previous row's value when a name has no device
            ' row.
            Dim cmd21 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
            cmd21.Parameters.AddWithValue("@Device_Name", next_dev_name)
            rd1 = cmd21.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                dev_index = rd1(0)
            End If
            rd1.Close()
            If dev_index = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then
                ' next_router_check records that at least one neighbour of the next hop has
                ' dev_index 1. It decides whether condfor_nextroutercheck walks any further.
                next_router_check = True
                master_ip = rd(1)
                master_mask = rd(2)

                Dim cmd31 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", Connection)
                rd1 = cmd31.ExecuteReader
                match = False
                While rd1.Read = True
                    ip0 = rd1(0)
                    ip = rd1(1)
                    ' Unlike insert_etheriplist_table, a stored pair counts as a duplicate here
                    ' only when neither address is UA or NA.
                    If (master_ip = ip0 And master_ip <> "UA" And master_ip <> "NA" And sub_ip = ip And sub_ip <> "UA" And sub_ip <> "NA") Then
                        match = True
                        Exit While
                    End If
                End While
                rd1.Close()

                If master_ip <> "UA" And master_ip <> "NA" And master_ip <> "Unassigned" And master_mask <> "UA" And master_mask <> "NA" And master_mask <> "Unassigned" Then
                    ip1 = Split(master_ip, ".")
                    mask1 = Split(master_mask, ".")
                    sub_net_add1 = (CLng(ip1(0)) And CLng(mask1(0)))
                    For i = 1 To 3
                        sub_net_add1 = sub_net_add1 & "." & (CLng(ip1(i)) And CLng(mask1(i)))
                    Next
                    ' The subnet comparison and the insert both sit inside this branch, so an
                    ' empty or placeholder sub address ends the work for this row.
                    If sub_ip <> "" And sub_mask <> "" And sub_ip <> "UA" And sub_ip <> "Unassigned" And (sub_mask <> "UA" And sub_mask <> "Unassigned") Then
                        ip2 = Split(sub_ip, ".")
                        mask2 = Split(sub_mask, ".")
                        sub_net_add = (CLng(ip2(0)) And CLng(mask2(0)))
                        For i = 1 To 3
                            sub_net_add = sub_net_add & "." & (CLng(ip2(i)) And CLng(mask2(i)))
                        Next

                        Dim com_res1 As Boolean = False
                        If StrComp(sub_net_add1, sub_net_add, vbTextCompare) = 0 Then
                            com_res1 = True
                        End If

                        If match = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And com_res1 = True Then
                            Dim cmd41 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                            cmd41.Parameters.AddWithValue("@master_ip", master_ip)
                            cmd41.Parameters.AddWithValue("@sub_ip", sub_ip)
                            cmd41.ExecuteNonQuery()
                        End If
                    End If
                End If
            End If
        End While
        rd.Close()
        '********************************* For Next Hop **********************************'

        Call condfor_nextroutercheck(next_router_check, indicate_next_dev, master_ip, sub_ip, master_mask, sub_mask)

    End Sub

    ''' <summary>
    ''' Runs only when next_router_check is True. It walks outward from next_hop_dev's neighbours
    ''' and stops at the first examined device that has a dev_index 1 neighbour. That neighbour's
    ''' next-hop address is then paired with sub_ip under the same duplicate and subnet rules.
    ''' </summary>
    Private Sub condfor_nextroutercheck(ByVal next_router_check As Boolean, ByVal next_hop_dev As String, ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, ByVal sub_mask As String)
        Dim ip1() As String
        Dim mask1() As String
        Dim sub_net_add1 As String
        Dim rd As System.Data.OleDb.OleDbDataReader
        Dim match As Boolean
        Dim ip0 As String
        Dim ip As String
        Dim next_hop_list() As String
        Dim next_dev_name As String
        Dim indicate_next_dev As String
        Dim i As Integer
        Dim rd1 As System.Data.OleDb.OleDbDataReader
        Dim dev_index As Integer
        Dim ip2() As String
        Dim mask2() As String
        Dim sub_net_add As String = ""
        Dim t_names() As String
        Dim ok1 As Boolean = False
        Dim com_res As Boolean = False
        Dim cmd9 As System.Data.OleDb.OleDbCommand
        Dim cmd31 As System.Data.OleDb.OleDbCommand
        Dim cmd1 As System.Data.OleDb.OleDbCommand
        Dim j As Integer
        Dim k As Integer

        If next_router_check = True Then
            ' next_hop_list holds the names already walked, starting with next_hop_dev. Like
            ' t_names, it always keeps one empty spare slot at its end.
            ReDim next_hop_list(0)
            next_hop_list(UBound(next_hop_list)) = next_hop_dev
            ReDim Preserve next_hop_list(UBound(next_hop_list) + 1)

            cmd9 = New System.Data.OleDb.OleDbCommand("SELECT [" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hopmask] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
            cmd9.Parameters.AddWithValue("@dev_name", next_hop_dev)
            rd = cmd9.ExecuteReader
            ' t_names collects candidate device names: first the next hops of next_hop_dev, later
            ' the next hops of each device walked without success, appended at the end.
            ReDim t_names(0)
            While rd.Read()
                t_names(UBound(t_names)) = rd(0)
                ReDim Preserve t_names(UBound(t_names) + 1)
            End While
            rd.Close()
            ' The scan runs backwards from the last filled entry. Example: next hops A, B, C give
            ' t_names (A, B, C, empty) and i = 2, so C is examined first.
            i = UBound(t_names) - 1
            Do
                ' ok1 is True when t_names(i) is already in next_hop_list. In that case the entry
                ' is skipped and i moves down one more place.
                If i >= 0 And ok1 = False Then
                    indicate_next_dev = t_names(i)
                    cmd31 = New System.Data.OleDb.OleDbCommand("SELECT [" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hopmask] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
                    cmd31.Parameters.AddWithValue("@dev_name", indicate_next_dev)
                    rd = cmd31.ExecuteReader
                    next_router_check = False

                    While rd.Read
                        next_dev_name = rd(0)
                        cmd1 = New System.Data.OleDb.OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
                        cmd1.Parameters.AddWithValue("@Device_Name", next_dev_name)
                        rd1 = cmd1.ExecuteReader
                        ' A name without a device row leaves dev_index as it was; dev_index is 0
                        ' only before the first lookup.
                        rd1.Read()
                        If rd1.HasRows Then
                            dev_index = rd1(0)
                        End If
                        rd1.Close()

                        If dev_index = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then
                            next_router_check = True
                            ' Setting i to 0 makes the decrement below reach -1, so finding a
                            ' dev_index 1 neighbour ends the whole walk after this device.
                            i = 0
                            master_ip = rd(1)
                            master_mask = rd(2)
                            ' *************** Third condition to check , whether the combination of Device & Device contains or not. ******************* '

                            Dim cmd3 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("SELECT * FROM  eth_iplist  ", Connection)
                            rd1 = cmd3.ExecuteReader
                            match = False
                            While rd1.Read = True
                                ip0 = rd1(0)
                                ip = rd1(1)
                                If (master_ip = ip0 And master_ip <> "UA" And master_ip <> "NA" And sub_ip = ip And sub_ip <> "UA" And sub_ip <> "NA") Then
                                    match = True
                                    Exit While
                                End If
                            End While
                            rd1.Close()

                            If master_ip <> "UA" And master_ip <> "NA" And master_ip <> "Unassigned" And master_mask <> "UA" And master_mask <> "NA" And master_mask <> "Unassigned" Then
                                ip1 = Split(master_ip, ".")
                                mask1 = Split(master_mask, ".")
                                sub_net_add1 = (CLng(ip1(0)) And CLng(mask1(0)))
                                For k = 1 To 3
                                    sub_net_add1 = sub_net_add1 & "." & (CLng(ip1(k)) And CLng(mask1(k)))
                                Next
                                If sub_ip <> "" And sub_mask <> "" And sub_ip <> "UA" And sub_ip <> "Unassigned" And (sub_mask <> "UA" And sub_mask <> "Unassigned") Then
                                    ip2 = Split(sub_ip, ".")
                                    mask2 = Split(sub_mask, ".")
                                    sub_net_add = (CLng(ip2(0)) And CLng(mask2(0)))
                                    For k = 1 To 3
                                        sub_net_add = sub_net_add & "." & (CLng(ip2(k)) And CLng(mask2(k)))
                                    Next

                                    com_res = False
                                    If StrComp(sub_net_add1, sub_net_add, vbTextCompare) = 0 Then
                                        com_res = True
                                    End If

                                    If match = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And com_res = True Then
                                        Dim cmd4 As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                                        cmd4.Parameters.AddWithValue("@master_ip", master_ip)
                                        cmd4.Parameters.AddWithValue("@sub_ip", sub_ip)
                                        cmd4.ExecuteNonQuery()
                                    End If
                                End If
                            End If
                            ' Only the first dev_index 1 neighbour of the device is used; the
                            ' remaining rows are not read.
                            Exit While

                        End If
                    End While
                    rd.Close()

                    ' Example: t_names (A, B, C, empty), where C has no dev_index 1 neighbour and
                    ' C's next hops are D and E, becomes (A, B, C, D, E, empty), and C is added to
                    ' next_hop_list.
                    If next_router_check = False Then
                        cmd9 = New System.Data.OleDb.OleDbCommand("SELECT [" + swiptbl + "].[next_hop_devname],[" + swiptbl + "].[next_hopip],[" + swiptbl + "].[next_hopmask] FROM " + SwitchDeviceTable + " INNER JOIN " + swiptbl + " ON [" + SwitchDeviceTable + "].[dev_no]=[" + swiptbl + "].[ref] where [" + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
                        cmd9.Parameters.AddWithValue("@dev_name", indicate_next_dev)
                        rd = cmd9.ExecuteReader
                        next_hop_list(UBound(next_hop_list)) = indicate_next_dev
                        ReDim Preserve next_hop_list(UBound(next_hop_list) + 1)

                        While rd.Read = True
                            t_names(UBound(t_names)) = rd(0)
                            ReDim Preserve t_names(UBound(t_names) + 1)
                        End While
                        rd.Close()
                        ' Entries already walked are in next_hop_list and are skipped, so the
                        ' scan restarts from the newly appended next hops at the end.
                        i = UBound(t_names)
                    End If
                End If

                ' The loop ends when i drops below 0, either after a match or after every
                ' candidate has been tried. The membership check against next_hop_list below keeps
                ' a device from being walked twice.
                i = i - 1
                If i < 0 Then Exit Do
                ok1 = False
                For j = 0 To UBound(next_hop_list)
                    If t_names(i) = next_hop_list(j) Then
                        ok1 = True
                        Exit For
                    End If
                Next
            Loop

        End If

    End Sub


    ' *************************************************************************************** '
    ' ******* fetch_ipaddressfor_devind2 function get the ip-address for router . ********* '
    ' ****** The dev_index is 2. The destination device can be router or UA,NA ,Will fail ***** '
    ' ********************* when all are Unassigned and Not available. ********************* '
    ' ************************************************************************************** '

    Private Function fetch_ipaddressfor_devind2(ByVal dev_name As String) As String
        Dim dt As New DataTable
        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim match_val As String = ""

        ' The variables table keeps one row per configuration variable and one column per device,
        ' so the device's value is the cell in the column named dev_name.
        da = New System.Data.OleDb.OleDbDataAdapter("SELECT * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        da.Fill(dt)

        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If (col.ColumnName = dev_name) Then
                    match_val = row(col)
                    GoTo exit_loop
                End If
            Next
            ' Only the first returned row is examined. If there is no such row, or no column with
            ' that name, the empty default is returned.
            GoTo exit_loop
        Next
exit_loop:

        fetch_ipaddressfor_devind2 = match_val
    End Function

    ' *************************************************************************************** '
    ' ******* fetch_subnetmaskfor_devind2 function get the subnet mask for router . ********* '
    ' ****** The dev_index is 2. The destination device can be router or UA,NA ,Will fail ***** '
    ' ********************* when all are Unassigned and Not available. ********************* '
    ' ************************************************************************************** '

    Private Function fetch_subnetmaskfor_devind2(ByVal dev_name As String) As String
        Dim dt As New DataTable
        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim match_val As String = ""

        ' Uses the same column-per-device lookup as fetch_ipaddressfor_devind2, applied to the
        ' FastEthernet1_dec_mask row and likewise limited to the first returned row.
        da = New System.Data.OleDb.OleDbDataAdapter("SELECT * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_dec_mask' or Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        da.Fill(dt)

        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If (col.ColumnName = dev_name) Then
                    match_val = row(col)
                    GoTo exit_loop
                End If
            Next
            GoTo exit_loop
        Next
exit_loop:

        fetch_subnetmaskfor_devind2 = match_val
    End Function
End Module
