' Searches a stored network configuration for an IPv6 route from the addresses of system_device to
' DestinationIp, building the hop list in path and recording every visited address in used_ip so
' no address is entered twice. path_find_dynamic_foripv6 is the entry point:
' functo_ret_srcipv6address loads the source addresses, then each source's first next hop is
' checked directly. If the destination is not reached there, the next-hop device's other addresses
' are stacked in IpAddress and walked by condforipv6_k. condforipv6_k calls
' fetch_otheripdet1_foripv6, which follows each address's next hop and may push more candidates
' through condforipv6_l1, giving a depth-first search. Helpers talk back through
' "True#k"/"False#k" strings and the shared ipv6_path_found flag, and calculate_path is called
' once when the destination is reached.
Partial Module modsim

    ''' <summary>
    ''' Set to True only by condforipv6_k when the depth-first walk reaches the destination; the
    ''' entry routine reads it to stop trying further source addresses.
    ''' </summary>
    Private ipv6_path_found As Boolean


    ''' <summary>
    ''' Tries each source address of system_device in turn and stops at the first one whose chain of
    ''' next hops reaches DestinationIp; otherwise it leaves path and used_ip as the last attempt
    ''' left them.
    ''' </summary>
    Private Sub path_find_dynamic_foripv6()
        Dim src1_ip As String
        Dim nexthop_ip As String = ""
        Dim nexthop_dev As String = ""
        Dim ifaceName As String = ""
        Dim strNxtIFaceName As String = ""
        Dim cond As Boolean
        Dim condition_r As Boolean
        Dim bl_neigh As Boolean
        Dim no_found As Integer
        Dim i As Integer
        Dim k As Integer
        Dim uip_index As Integer
        Dim z As Integer
        Dim x As Integer
        Dim help As Boolean
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim sql2 As OleDb.OleDbCommand
        Dim temp1 As String = ""
        ' Both arrays are cleared here, so path and used_ip from an earlier search cannot leak
        ' into this one.
        ReDim path(0)
        ReDim used_ip(0)
        ipv6_path_found = False
        ' Fills src_ipaddress and returns how many usable source addresses it holds; with zero the
        ' loop below is skipped.
        no_found = functo_ret_srcipv6address()

        If no_found > 0 Then
            For i = 0 To UBound(src_ipaddress)
                src1_ip = src_ipaddress(i)
                k = 0
                cond = False
                nexthop_ip = ""
                ' For the first source uip_index is still 0, so it reuses used_ip(0); later
                ' sources get a fresh slot after the last used entry.
                If i > 0 Then uip_index = UBound(used_ip) + 1
                ReDim Preserve used_ip(uip_index)
                ReDim path(k)
                ' A source address already reached as a hop of an earlier source is skipped;
                ' nexthop_ip stays "" so the hop test below fails.
                For x = 0 To UBound(used_ip)
                    If src1_ip = used_ip(x) Then
                        cond = True
                        Exit For
                    End If
                Next
                ' Each new source starts a fresh path with itself in path(0); its table row gives
                ' next hop address, next hop device and both interface names.
                If cond = False Then
                    used_ip(uip_index) = src1_ip
                    path(k) = src1_ip
                    sql2 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.int_name,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where IPV6_Info_pmt.ip_fulladd = ?", Connection)
                    sql2.Parameters.AddWithValue("?", If(src1_ip, ""))
                    DataReader1 = sql2.ExecuteReader
                    temp1 = ""
                    If DataReader1.HasRows Then
                        DataReader1.Read()
                        nexthop_dev = DataReader1.Item(3)
                        nexthop_ip = DataReader1.Item(2)
                        strNxtIFaceName = DataReader1.Item(4)
                        ifaceName = DataReader1.Item(5)
                    End If
                    DataReader1.Close()
                End If
                bl_neigh = False
                ' "UA", "NA" and "" mark a missing next hop; only a real address is passed to
                ' route_subnetcal_foripv6, whose result must be True to continue.
                If nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA" Then
                    bl_neigh = True
                    cond = route_subnetcal_foripv6(nexthop_ip)
                End If
                help = False
                ' A next hop that is one of the system device's own addresses would loop back to
                ' the start, so it is rejected through help.
                For z = 0 To UBound(src_ipaddress)
                    If nexthop_ip = src_ipaddress(z) Then
                        help = True
                        Exit For
                    End If
                Next
                condition_r = True ' for this part since we will be having only single interface so not writing separate function this one is used for avoiding the repetition in next hop address and incoming ip address
                ' These two flags are fixed at True here, so in the test below they never reject a
                ' hop.
                Dim def_gateway As Boolean = True
                Dim bl_int As Boolean = True
                ' Example: source A with next hop B that passes the checks gives path = [A, B], k
                ' = 1 and used_ip ending with B.
                If (nexthop_ip <> "UA" And nexthop_ip <> "" And nexthop_ip <> "NA") And help = False And cond = True And bl_neigh = True And condition_r = True And def_gateway = True And bl_int = True Then

                    uip_index = uip_index + 1
                    k = k + 1
                    k = k
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(k)
                    used_ip(uip_index) = nexthop_ip
                    path(k) = nexthop_ip
                    If nexthop_ip = DestinationIp Then ' to check whether the ip address of next hop device is same as destination ip address
                        calculate_path() ' function to display the path from source to destination 
                        Exit Sub
                    End If
                    ' Even if B is not the destination, its device may own DestinationIp on
                    ' another interface; in that case the path is already complete.
                    help = fetch_otheripv6det(nexthop_dev, nexthop_ip, ifaceName) ' function being called to check whether the destination ip address is in the routing tbl of the device
                    If help = True Then
                        calculate_path()
                        Exit Sub
                    End If
                    ' Counts the other usable addresses on the next-hop device; condforipv6_l then
                    ' loads exactly that many into IpAddress and starts the walk.
                    no_found = condtocheckforipv6_l(nexthop_dev, nexthop_ip, ifaceName)
                    Call condforipv6_l(nexthop_dev, nexthop_ip, ifaceName, no_found, k, uip_index) ' calling the function will have all the subinterface present in the pll device 
                    ' When the walk fails, the loop goes on to the next source address, which
                    ' restarts path at index 0.
                    If ipv6_path_found Then Exit Sub
                End If
            Next

        Else
            ' Reached when no address of system_device was found, not only when a search fails.
            cmd_status = "Configuration is not committed to the database"
        End If
    End Sub

    ''' <summary>
    ''' Counts addresses on a device other than the one the path arrived on, skipping "", "UA" and
    ''' "Unassigned" (case-insensitive); it does not check used_ip.
    ''' </summary>
    Private Function condtocheckforipv6_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strNxtIFaceName As String) As Integer
        Dim sql1 As OleDb.OleDbCommand
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim i As Integer
        Dim nexthop_dev1 As String
        Dim boolsubico As Boolean
        Dim strNxtIFaceName1 As String
        Dim bl_neigh As Boolean
        i = 0
        sql1 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ?", Connection) ' fetching all ip address of next hop device on which the ip address is present
        sql1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        DataReader1 = sql1.ExecuteReader
        While DataReader1.Read
            boolsubico = False
            ' Rows with "" or "UA" set neither flag, so they can never be counted by the test
            ' below.
            If DataReader1.Item(1) <> "" And DataReader1.Item(1) <> "UA" Then
                nexthop_dev1 = DataReader1.Item(1)
                strNxtIFaceName1 = DataReader1.Item(2)
                boolsubico = True
                bl_neigh = True
            End If
            If DataReader1.Item(1) <> nexthop_ip And DataReader1.Item(1) <> "UA" And DataReader1.Item(1) <> "" And StrComp(DataReader1.Item(1), "Unassigned", vbTextCompare) <> 0 And boolsubico = True And bl_neigh = True Then
                'destination is not the same as the ip address of the next hop device to connect all the src and dest will be done in condforpll function
                ' two condition above is for checking the device has more than one subinterfaces where all the subinterface can have conection
                i = i + 1 ' to store the no of ip address
            End If
        End While
        DataReader1.Close()
        Return (i)
    End Function

    ''' <summary>
    ''' Loads the next-hop device's other addresses into IpAddress, or with none clears path, then
    ''' starts condforipv6_k at the highest filled index.
    ''' </summary>
    Private Function condforipv6_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal uip_index1 As Integer, ByVal uip_index As Integer)
        Dim sql1 As OleDb.OleDbCommand
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim i As Integer
        Dim j As Integer
        Dim nexthop_dev1 As String
        Dim boolsubico As Boolean
        Dim strNxtIFaceName1 As String
        Dim bl_neigh As Boolean
        ' The query and filter repeat those of condtocheckforipv6_l, so j ends at l; if the two
        ' filters stop matching, IpAddress could overflow or keep empty slots.
        If l > 0 Then
            sql1 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ?", Connection) ' fetching all ip address of the device where src ip address is present 
            sql1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            DataReader1 = sql1.ExecuteReader
            ' IpAddress is resized to exactly l slots, indices 0 to l - 1.
            ReDim Preserve IpAddress(l - 1)
            j = 0 'to store ip address
            While DataReader1.Read
                boolsubico = False
                If DataReader1.Item(1) <> "" And DataReader1.Item(1) <> "UA" Then
                    nexthop_dev1 = DataReader1.Item(1)
                    strNxtIFaceName1 = DataReader1.Item(2)
                    boolsubico = True
                    bl_neigh = True
                End If
                If DataReader1.Item(1) <> nexthop_ip And DataReader1.Item(1) <> "UA" And DataReader1.Item(1) <> "" And StrComp(DataReader1.Item(1), "Unassigned", vbTextCompare) <> 0 And boolsubico = True And bl_neigh = True Then
                    IpAddress(j) = DataReader1.Item(1)
                    j = j + 1
                End If ' Getting all ip address of the present device to find out the path
            End While
            DataReader1.Close()
            ' With three addresses stored, j = 3 and i = 2, the index condforipv6_k starts from.
            i = j - 1 ' to store the number of ip address
        Else
            ' k = -1 makes condforipv6_k skip its loop and just reset IpAddress.
            i = -1
            ReDim path(0)
            uip_index1 = 0
        End If
        Call condforipv6_k(i, uip_index)

    End Function

    ''' <summary>
    ''' Walks IpAddress from index k down to 0 as a stack, so the newest candidates are tried first.
    ''' </summary>
    Private Sub condforipv6_k(ByVal k As Integer, ByVal uip_index As Integer)
        Dim uar_ip As String ' holds user provided subnet amd interface IP address converted into IP address
        Dim condition As Boolean
        Dim uar_ip_index As Integer
        Dim tempstr As String = ""
        Dim arr() As String
        Dim oufrot As Boolean = False

        While k >= 0
            uar_ip = IpAddress(k)
            condition = False
            ' Skips candidates already visited; for each one the path is cut back at that address,
            ' which drops it and every hop after it.
            While k >= 0
                uar_ip = IpAddress(k)
                For i = 0 To UBound(used_ip)
                    If uar_ip = used_ip(i) Then
                        condition = True
                        Exit For
                    End If
                Next
                If condition = True Then
                    condition = False
                    ' When the visited address is the first hop, the whole path is reset to one
                    ' empty slot, which the append step later overwrites.
                    If path(0) = uar_ip Then
                        ReDim path(0)
                    Else
                        For v = 0 To UBound(path)
                            If path(v) = uar_ip Then
                                ReDim Preserve path(v - 1)
                                Exit For
                            End If
                        Next
                    End If
                    k = k - 1
                Else
                    ' The first unvisited candidate is appended to used_ip and path, and the inner
                    ' loop ends so it can be followed.
                    uip_index = uip_index + 1
                    ' Example: after ReDim path(0), path(0) is "", so the candidate goes into slot
                    ' 0 rather than slot 1.
                    If path(UBound(path)) <> "" Then
                        uar_ip_index = UBound(path) + 1
                    Else
                        uar_ip_index = UBound(path)
                    End If
                    ReDim Preserve used_ip(uip_index)
                    ReDim Preserve path(uar_ip_index)
                    used_ip(uip_index) = uar_ip
                    path(uar_ip_index) = uar_ip
                    Exit While
                End If
            End While
            ' All candidates are used up, so the walk ends without finding the destination.
            If k < 0 Then
                Exit While
            End If
            ' The reply "True#3" splits into arr(0) = "True" and arr(1) = "3"; k then becomes the
            ' helper's stack position.
            tempstr = fetch_otheripdet1_foripv6(uar_ip, uip_index, uar_ip_index, k)
            arr = Split(tempstr, "#")
            ' An empty reply leaves k unchanged; the same candidate is now in used_ip, so the next
            ' pass cuts it off the path and moves down.
            If tempstr <> "" Then
                oufrot = CType(arr(0), Boolean)
                k = CType(arr(1), Integer)
            End If
            If oufrot = True Then
                ipv6_path_found = True
                calculate_path()
                Exit Sub
            End If
        End While
        ' Clears the candidate stack so a later source address starts with an empty one.
        ReDim IpAddress(0)
        uip_index = uip_index + 1
    End Sub

    ''' <summary>
    ''' Follows one candidate address to its next hop and returns "True#k" when the destination is
    ''' reached, "False#k" with an updated stack position, or an empty result when the next hop is
    ''' missing.
    ''' </summary>
    Private Function fetch_otheripdet1_foripv6(ByVal src1_ip As String, ByVal uip_index As Integer, ByVal uip_index2 As Integer, ByVal k As Integer) As String
        Dim sql2 As OleDb.OleDbCommand
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim nexthop_dev1 As String = ""
        Dim nexthop_ip1 As String = ""
        Dim nexthop_dev As String
        Dim ifaceName1 As String = ""
        Dim nexthop_intname As String = ""
        Dim bl_neigh As Boolean
        Dim bl_subnet As Boolean
        Dim def_gateway As Boolean
        Dim i As Integer = 0
        Dim flag1 As Boolean = False
        Dim str_n_h As String
        Dim help As Boolean
        Dim condition As Boolean
        Dim cond As Boolean
        Dim z As Integer
        ' Assigning Nothing makes help False; it becomes True only when a table row exists for
        ' src1_ip.
        help = Nothing
        Dim tempstr As String = ""
        sql2 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.int_name,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where IPV6_Info_pmt.ip_fulladd = ? ", Connection)
        sql2.Parameters.AddWithValue("?", If(src1_ip, ""))
        DataReader1 = sql2.ExecuteReader
        If DataReader1.HasRows Then
            DataReader1.Read()
            help = False
            nexthop_dev1 = DataReader1.Item(3)
            nexthop_ip1 = DataReader1.Item(2)
            nexthop_intname = DataReader1.Item(4)
            ifaceName1 = DataReader1.Item(5)
            help = True
        End If
        DataReader1.Close()
        condition = False
        ' Rejects a next hop that is one of system_device's own addresses, as the entry routine
        ' does for the first hop.
        For z = 0 To UBound(src_ipaddress)
            If nexthop_ip1 = src_ipaddress(z) Then
                condition = True
                Exit For
            End If
        Next
        ' For the next hop address the ip address is checked against the subnet calculation 
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" Then
            cond = route_subnetcal_foripv6(nexthop_ip1)
        End If
        bl_neigh = True 'To check whether the interface is up or down.
        bl_subnet = True ' To check whether the ip address come under subnet.
        def_gateway = True
        ' Only a valid next hop that passes the route check, does not loop back and exists in the
        ' table is appended and followed.
        If nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" And condition = False And cond = True And help = True And bl_neigh = True And bl_subnet = True And def_gateway = True Then
            uip_index = uip_index + 1
            If path(UBound(path)) <> "" Then

                uip_index2 = UBound(path) + 1
            Else
                uip_index2 = UBound(path)
            End If
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(uip_index2)
            used_ip(uip_index) = nexthop_ip1
            path(uip_index2) = nexthop_ip1
            ' Reaching the destination as the next hop itself ends the search; k is sent back
            ' unchanged.
            If nexthop_ip1 = DestinationIp And help = True And def_gateway = True Then
                flag1 = True
                tempstr = CType(flag1, String) & "#" & k ' true is present and u is the position of the device in the interface
                fetch_otheripdet1_foripv6 = tempstr
                Exit Function
            End If
            ' Scans the next-hop device's interface table; an interface holding DestinationIp
            ' counts only if interfaceup_check returns True for that address.
            sql2 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", Connection)
            sql2.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            DataReader1 = sql2.ExecuteReader
            While DataReader1.Read
                help = False
                ' help is reset on each row, so an up result from an earlier interface cannot mark
                ' a later row as up.
                If DataReader1.Item(1) <> "" And DataReader1.Item(1) <> "UA" And DataReader1.Item(1) <> nexthop_ip1 Then
                    nexthop_dev = DataReader1.Item(1)
                    str_n_h = DataReader1.Item(3)
                    help = interfaceup_check(nexthop_dev)
                    def_gateway = True
                End If
                If DataReader1.Item(1) = DestinationIp And help = True And def_gateway = True Then 'in condition for  checking next hop device and destination ip address is not in interface table becoz since it can be case a destination ip address is same as in neighbour table so it will go into infinitive loop
                    flag1 = True
                    tempstr = CType(flag1, String) & "#" & k 'true is present and u is the position of the device in the path
                    fetch_otheripdet1_foripv6 = tempstr
                    DataReader1.Close()
                    Exit Function
                End If
            End While
            DataReader1.Close()
            ' Counts and then stacks the device's addresses not yet in used_ip; the stack position
            ' from condforipv6_l1 goes back to condforipv6_k.
            i = condtocheckforipv6_l1(nexthop_dev1, nexthop_ip1, ifaceName1)
            tempstr = condforipv6_l1(nexthop_dev1, nexthop_ip1, ifaceName1, i, k) ' all the subinterface are checked
            fetch_otheripdet1_foripv6 = tempstr
        ElseIf nexthop_ip1 <> "UA" And nexthop_ip1 <> "" And nexthop_ip1 <> "NA" Then
            k = k - 1
            uip_index2 = UBound(path) - 1
            ReDim Preserve path(uip_index2)
            tempstr = CType(flag1, String) & "#" & k
            fetch_otheripdet1_foripv6 = tempstr
        End If
    End Function

    ''' <summary>
    ''' Like condtocheckforipv6_l but also leaves out addresses already in used_ip, so the walk
    ''' cannot revisit them.
    ''' </summary>
    Private Function condtocheckforipv6_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String) As Integer
        Dim sql1 As OleDb.OleDbCommand
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim i As Integer
        Dim nexthop_dev As String
        Dim boolsubico As Boolean
        Dim strNxtIFaceName1 As String
        Dim bl_neigh As Boolean
        Dim cond As Boolean
        i = 0
        sql1 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ? ", Connection)
        sql1.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
        DataReader1 = sql1.ExecuteReader
        ' all the ip address present in the next hop device are fetched and checked but only that ip address is counted where the ip address is not previously in used_ip array and if the boolsubico and bl_neigh variable are also true
        While DataReader1.Read
            boolsubico = False
            If DataReader1.Item(1) <> "" And DataReader1.Item(1) <> "UA" Then
                nexthop_dev = DataReader1.Item(1)
                strNxtIFaceName1 = DataReader1.Item(2)
                boolsubico = True
                bl_neigh = True
            End If
            If DataReader1.Item(1) <> nexthop_ip1 And DataReader1.Item(1) <> "UA" And DataReader1.Item(1) <> "" And StrComp(DataReader1.Item(1), "Unassigned", vbTextCompare) <> 0 And boolsubico = True And bl_neigh = True Then
                cond = False
                ' Linear scan over every visited address for each row; the count must match what
                ' condforipv6_l1 stores.
                For xyz = 0 To UBound(used_ip)
                    If DataReader1.Item(1) = used_ip(xyz) Then
                        cond = True
                        Exit For
                    End If
                Next
                If cond = False Then
                    i = i + 1
                End If
            End If
        End While
        DataReader1.Close()
        Return (i)
    End Function

    ''' <summary>
    ''' Pushes the unvisited addresses of a next-hop device onto the IpAddress stack, or backtracks
    ''' when there are none, and replies "True#k"/"False#k".
    ''' </summary>
    Private Function condforipv6_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal k As Integer) As String
        Dim sql1 As OleDb.OleDbCommand
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim i As Integer
        Dim j As Integer
        Dim nexthop_dev As String
        Dim boolsubico As Boolean
        Dim strNxtIFaceName1 As String
        Dim bl_neigh As Boolean
        Dim cond As Boolean
        Dim z As Integer
        Dim tempstr As String = ""
        Dim flag1 As Boolean = False
        If l > 0 Then
            sql1 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ? ", Connection)
            sql1.Parameters.AddWithValue("?", If(nexthop_dev1, ""))
            DataReader1 = sql1.ExecuteReader
            ' New entries go after the current top: with UBound(IpAddress) = 2 and l = 2, the
            ' array grows to index 4 and filling starts at j = 3.
            i = l + UBound(IpAddress)
            j = UBound(IpAddress) + 1
            ReDim Preserve IpAddress(i)
            While DataReader1.Read
                boolsubico = False
                If DataReader1.Item(1) <> "" And DataReader1.Item(1) <> "UA" Then
                    nexthop_dev = DataReader1.Item(1)
                    strNxtIFaceName1 = DataReader1.Item(2)
                    boolsubico = True
                    bl_neigh = True
                End If
                If DataReader1.Item(1) <> nexthop_ip1 And DataReader1.Item(1) <> "UA" And DataReader1.Item(1) <> "" And StrComp(DataReader1.Item(1), "Unassigned", vbTextCompare) <> 0 And boolsubico = True And bl_neigh = True Then
                    cond = False
                    For xyz = 0 To UBound(used_ip)
                        If DataReader1.Item(1) = used_ip(xyz) Then
                            cond = True
                            Exit For
                        End If
                    Next
                    ' The used_ip test must stay the same as in condtocheckforipv6_l1, or j will
                    ' not end at i.
                    If cond = False Then
                        IpAddress(j) = DataReader1.Item(1)
                        j = j + 1
                    End If ' like in all condfor functions all ip address will be stored into the array
                End If
            End While
            DataReader1.Close()
            ' k now points at the newest candidate, so condforipv6_k follows this device's
            ' addresses before returning to older entries.
            k = j - 1  ' to store the number of the ip address

        ElseIf l = 0 Then
            ' With no unvisited addresses left, the next hop can still succeed if it is the
            ' destination and interfaceup_check returns True for it.
            boolsubico = False
            nexthop_dev = nexthop_ip1
            If nexthop_dev <> "" And nexthop_dev <> "UA" Then
                boolsubico = interfaceup_check(nexthop_dev)
            End If
            If nexthop_ip1 = DestinationIp And boolsubico = True Then
                flag1 = True
                tempstr = CType(flag1, String) & "#" & k 'true is present and u is the position of the device in the path
                condforipv6_l1 = tempstr
                Exit Function
            End If
            ' Backtracks: the candidate at k is dropped, along with every hop after it in path,
            ' and the stack position moves down one.
            Dim uar_ip1 As String = IpAddress(k)
            k = k - 1
            For z = 0 To UBound(path)
                If path(z) = uar_ip1 Then
                    ReDim Preserve path(z - 1)
                    Exit For
                End If
            Next
        End If
        ' Reached after stacking new candidates or after backtracking; flag1 is still False here.
        tempstr = CType(flag1, String) & "#" & k
        condforipv6_l1 = tempstr
    End Function

    ''' <summary>
    ''' Returns True when the device owns DestinationIp on an address other than the one the path
    ''' arrived on; with no match the result stays at the Boolean default, False.
    ''' </summary>
    Private Function fetch_otheripv6det(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strNxtIFaceName As String) As Boolean
        Dim sql1 As OleDb.OleDbCommand
        Dim DataReader1 As OleDb.OleDbDataReader
        Dim nexthop_dev1 As String
        Dim boolsubico As Boolean
        Dim strNxtIFaceName1 As String
        Dim bl_neigh As Boolean
        sql1 = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.int_name FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ?", Connection)
        sql1.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        DataReader1 = sql1.ExecuteReader
        While DataReader1.Read
            ' Rows with "", "UA" or the arrival address never set the flags, but once set they
            ' stay True for later rows.
            If DataReader1.Item(1) <> "" And DataReader1.Item(1) <> "UA" And DataReader1.Item(1) <> nexthop_ip Then
                nexthop_dev1 = DataReader1.Item(1)
                strNxtIFaceName1 = DataReader1.Item(2)
                boolsubico = False
                boolsubico = True
                bl_neigh = True
            End If
            If DataReader1.Item(1) = DestinationIp And boolsubico = True And bl_neigh = True Then
                fetch_otheripv6det = True
                DataReader1.Close()
                Exit Function ' true for present and false for not present
            End If
        End While
        DataReader1.Close()
    End Function

    ''' <summary>
    ''' Fills src_ipaddress with every IPv6 address of system_device other than "" and "UA" and
    ''' returns the count.
    ''' </summary>
    Private Function functo_ret_srcipv6address() As Integer
        Dim sql_var As OleDb.OleDbCommand
        Dim DataReader As OleDb.OleDbDataReader
        ' The query has no WHERE clause; the device and address filter is applied in code, so the
        ' counting and filling passes must use the same test.
        sql_var = New OleDb.OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref", Connection)
        DataReader = sql_var.ExecuteReader
        Dim no1 As Integer = 0
        While DataReader.Read
            If DataReader.Item(0) = system_device And DataReader.Item(1) <> "" And DataReader.Item(1) <> "UA" Then
                no1 = no1 + 1 ' to store the number of ip address
            End If
        End While
        DataReader.Close()
        ' With zero matches src_ipaddress is not resized, but the caller checks the count before
        ' using it.
        If no1 > 0 Then
            ReDim src_ipaddress(no1 - 1)
        End If
        ' Second pass over the same rows; no1 restarts at 0 and is used as the write index into
        ' the array sized above.
        sql_var = New OleDb.OleDbCommand("SELECT dev_names.dev_name, IPV6_Info_pmt.ip_fulladd,IPV6_Info_pmt.next_hopip,IPV6_Info_pmt.next_hop_dev,IPV6_Info_pmt.next_hop_intname FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num=IPV6_Info_pmt.ref", Connection) 'when first hop is device itself
        DataReader = sql_var.ExecuteReader
        no1 = 0
        While DataReader.Read
            If DataReader.Item(0) = system_device And DataReader.Item(1) <> "" And DataReader.Item(1) <> "UA" Then
                src_ipaddress(no1) = DataReader.Item(1)
                no1 = no1 + 1
            End If
        End While
        DataReader.Close()
        ' Equals the first pass's count as long as the table does not change between the two
        ' queries.
        Return (no1)
    End Function
End Module
