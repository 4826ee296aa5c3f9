Imports System.Data.OleDb
Partial Module modswitchsim

    'Variables to implement the PING function

    'For the case with OSPF configuration, we have variables that stores the area number, area type and contag to backbone for nexthoop interfaces

    'This variables are for the concept of default gateway - only one default gateway

    '################################# Function defined for Default Gateway #################################################

    'This function is to be used only when there is no network defined in a switch
    Private Function default_gateway1(ByRef ipaddress1() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal uip_index As Integer, ByVal used_ip() As String, ByRef path() As String, ByVal def_dev1 As String, ByVal current_dev1 As String, ByRef k As Integer)

        ' Walks from the default-gateway device def_dev1 toward DestinationIp. It records the path
        ' when the destination is reached, appends usable next hops to ipaddress1, or stops when
        ' there are none and the gateway is refused. Results leave through ping_success,
        ' calculatepath, module fields and the caller's ipaddress1, k and path.
        Dim a As String
        Dim nexthop_ip As String
        Dim interface_up_exists, loopcheck, condition_satisfied As Boolean
        Dim dev_n As Integer
        Dim dest_n, src_n As Integer
        Dim condition_forosp_dest As Boolean
        Dim cmdtmp4, cmdtmp5 As OleDbCommand
        Dim drcmdtmp4, drcmdtmp5 As OleDbDataReader
        Dim reader_protocol As String

        Dim current_dev2 As String
        current_dev2 = ""


        'Check if the IPAddress is same as destination IPAddress
        While True
            If ip_add1 = DestinationIp Then
                ping_success = True
                calculatepath()
                Exit While

            Else
                'Get the area number, area type and conection to backbone for present interface
                If (src_prot = "o") Then
                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone] FROM " & SwitchDeviceTable & " INNER JOIN " & osiptbl &
                                    " ON [" & SwitchDeviceTable & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", String.Concat(ip_add1))

                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                    If drcmdtmp4.HasRows Then
                        drcmdtmp4.Read()
                        int_area_num = drcmdtmp4.Item(2)
                        int_area_type = drcmdtmp4.Item(3)
                        con_to_backbone = drcmdtmp4.Item(4)
                    End If
                    drcmdtmp4.Close()
                End If

                If (src_prot <> "o") Then
                    ' The same query text is kept in a so the counting and filling passes below
                    ' can rerun it for the same device name.
                    a = "SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl &
                        " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? "

                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl &
                                    " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(def_dev1, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                Else
                    a = "SELECT [" & SwitchDeviceTable & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & SwitchDeviceTable & " INNER JOIN " & osiptbl &
                                " ON [" & SwitchDeviceTable & "].[dev_no]=[" & osiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? "

                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl &
                                "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & SwitchDeviceTable & " INNER JOIN " & osiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & osiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(def_dev1, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                End If

                ' The protocol is looked up only for "r", "o" and "e". For any other src_prot, or
                ' when ip_add1 has no row in rout_tabl, reader_protocol stays empty.
                reader_protocol = ""
                If (src_prot = "r" Or src_prot = "o" Or src_prot = "e") Then
                    cmdtmp5 = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", Connection)
                    cmdtmp5.Parameters.AddWithValue("?", If(ip_add1, ""))
                    drcmdtmp5 = cmdtmp5.ExecuteReader()
                    If drcmdtmp5.HasRows Then
                        drcmdtmp5.Read()
                        reader_protocol = drcmdtmp5.Item(0)
                    End If
                    drcmdtmp5.Close()
                End If

                While drcmdtmp4.Read()   'To get the next hop ip address
                    If drcmdtmp4.Item(1) <> "" And drcmdtmp4.Item(1) <> "UA" Then
                        nexthop_ip = drcmdtmp4.Item(1)
                        loopcheck = False
                        interface_up_exists = interfaceup_check(nexthop_ip)   'To check wether all the interfaces are up/down

                        ' check_routing runs only when the route table gives ip_add1 the same
                        ' protocol as src_prot. In every other case loopcheck stays False and the
                        ' row can never be chosen.
                        If reader_protocol = src_prot And src_prot <> "" Then
                            loopcheck = check_routing(reader_protocol, nexthop_ip)
                        End If
                    End If

                    'Check the destination addres statisfies the condition to be more specific
                    condition_forosp_dest = True
                    ' Columns 6 to 8 exist only in the osiptbl query, which is the one opened when
                    ' src_prot is "o". Different areas pass only when both backbone flags are True
                    ' and either both types are "N" or "S", or this side is "N" or "S" and the
                    ' next side is "T". Example: area 1 type "N" to area 2 type "T" passes, but
                    ' area 1 type "T" to area 2 type "N" fails.
                    If src_prot = "o" Then 'This code is to check the area is same for source and destination
                        nxt_int_area_num = drcmdtmp4.Item(6)
                        nxt_int_area_type = drcmdtmp4.Item(7)
                        nxt_con_to_backbone = drcmdtmp4.Item(8)
                        If int_area_num <> nxt_int_area_num Then
                            condition_forosp_dest = False
                            If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                condition_forosp_dest = True

                            ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                condition_forosp_dest = True
                            End If
                        End If


                    End If

                    ' A direct hit on the destination leaves both loops at once through point_1.
                    If drcmdtmp4.Item(1) = DestinationIp And loopcheck = True And interface_up_exists = True And condition_forosp_dest = True Then
                        ping_success = True
                        calculatepath()
                        drcmdtmp4.Close()
                        GoTo point_1
                    End If
                End While
                drcmdtmp4.Close()

                'Routing
                dev_n = 0
                cmdtmp4 = New OleDbCommand(a, Connection)
                cmdtmp4.Parameters.AddWithValue("?", If(def_dev1, ""))
                drcmdtmp4 = cmdtmp4.ExecuteReader()
                ' Counting pass. A data reader only moves forward, so the query text saved in a is
                ' run here and again to fill the array. That lets the array be grown once to its
                ' exact size.
                While drcmdtmp4.Read()   'To find the next hop ip address if no subnet route is found; count the number of matches
                    loopcheck = False
                    interface_up_exists = False
                    If drcmdtmp4.Item(1) <> "" And drcmdtmp4.Item(1) <> "UA" Then
                        nexthop_ip = drcmdtmp4.Item(1)
                        If reader_protocol = src_prot And src_prot <> "" Then
                            loopcheck = check_routing(reader_protocol, nexthop_ip)
                        End If
                        interface_up_exists = interfaceup_check(nexthop_ip)
                    End If

                    'Check the destination addres statisfies the condition to be more specific
                    condition_forosp_dest = True
                    If src_prot = "o" Then 'This code is to check the area is same for source and destination
                        nxt_int_area_num = drcmdtmp4.Item(6)
                        nxt_int_area_type = drcmdtmp4.Item(7)
                        nxt_con_to_backbone = drcmdtmp4.Item(8)
                        condition_forosp_dest = True
                        If int_area_num <> nxt_int_area_num Then
                            condition_forosp_dest = False
                            If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                condition_forosp_dest = True

                            ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                condition_forosp_dest = True
                            End If
                        End If


                    End If

                    If drcmdtmp4.Item(1) <> "UA" And drcmdtmp4.Item(1) <> "" And StrComp(drcmdtmp4.Item(1), "Unassigned", vbTextCompare) <> 0 And drcmdtmp4.Item(1) <> ip_current And drcmdtmp4.Item(1) <> ip_prev And loopcheck = True And interface_up_exists = True And condition_forosp_dest = True Then
                        dev_n = dev_n + 1
                    End If

                End While
                drcmdtmp4.Close()

                'Add the new count of nexthop_ips to the existing count of nexthop_ips
                condition_satisfied = condfor_defgatewayaddress1(def_dev1, used_ip, current_dev_int1, ip_add1, current_dev1)

                If dev_n > 0 Then
                    cmdtmp4 = New OleDbCommand(a, Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(def_dev1, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                    ' The array grows by exactly dev_n slots, and filling starts just past the old
                    ' end. With indices 0 to 2 already used and dev_n = 3, dest_n is 5, src_n
                    ' starts at 3, and slots 3 to 5 are filled.
                    dest_n = dev_n + UBound(ipaddress1)
                    src_n = UBound(ipaddress1) + 1
                    ReDim Preserve ipaddress1(dest_n)

                    While drcmdtmp4.Read() 'Assigning the nexthop_ips to next hop ip array
                        loopcheck = False
                        interface_up_exists = False
                        If drcmdtmp4.Item(1) <> "" And drcmdtmp4.Item(1) <> "UA" Then
                            nexthop_ip = drcmdtmp4.Item(1)
                            If reader_protocol = src_prot And src_prot <> "" Then
                                loopcheck = check_routing(reader_protocol, nexthop_ip)
                            End If
                            interface_up_exists = interfaceup_check(nexthop_ip)
                        End If

                        'Check the destination addres statisfies the condition to be more specific
                        condition_forosp_dest = True
                        If src_prot = "o" Then 'This code is to check the area is same for source and destination
                            nxt_int_area_num = drcmdtmp4.Item(6)
                            nxt_int_area_type = drcmdtmp4.Item(7)
                            nxt_con_to_backbone = drcmdtmp4.Item(8)
                            condition_forosp_dest = True
                            If int_area_num <> nxt_int_area_num Then
                                condition_forosp_dest = False
                                If ((nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                    condition_forosp_dest = True

                                ElseIf ((int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True) Then
                                    condition_forosp_dest = True
                                End If
                            End If


                        End If

                        ' This filter must stay identical to the counting pass above. If it
                        ' accepts one more row than was counted, ipaddress1(src_n) goes past
                        ' dest_n and throws IndexOutOfRangeException.
                        If drcmdtmp4.Item(1) <> "UA" And drcmdtmp4.Item(1) <> "" And StrComp(drcmdtmp4.Item(1), "Unassigned", vbTextCompare) <> 0 And drcmdtmp4.Item(1) <> ip_current And drcmdtmp4.Item(1) <> ip_prev And loopcheck = True And interface_up_exists = True And condition_forosp_dest = True Then
                            ipaddress1(src_n) = drcmdtmp4.Item(1)
                            src_n = src_n + 1
                        End If
                    End While
                    ' k now points at the last address filled in.
                    k = src_n - 1
                    drcmdtmp4.Close()
                    Exit While

                Else
                    If (condition_satisfied = True) Then
                        current_dev1 = current_dev
                        ip_add1 = defgateip_add
                        def_dev1 = def_dev
                    Else
                        ' This applies only for the "all_int_down" caller. The last collected
                        ' address is dropped, and path is cut just before its first occurrence. A
                        ' match at index 0 leaves path empty, since it is redimensioned to -1.
                        ' The cut and the lowered k reach the caller.
                        If def_called_from = "all_int_down" Then
                            a = ipaddress1(k)
                            k = k - 1
                            For dev_n = 0 To UBound(path)
                                If (path(dev_n) = a) Then
                                    ReDim Preserve path(dev_n - 1)
                                    Exit For
                                End If
                            Next
                        End If
                        Exit While
                    End If

                End If

            End If
        End While

point_1:


    End Function

    'This function is to check whether "Default Gateway" can be considered as a nexthop ip address for present device with ip address "ip_add1"
    'All the condition specified in the end of the function "Discussed Specification (3 Feb).txt" file to be satisfied if the "Default Gateway" is to be considered as a nexthop ip address

    Private Function condfor_defgatewayaddress1(ByVal def_dev1 As String, ByVal used_ip() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal def_dev_prev As String) As Boolean

        Dim b As String
        Dim ipused_exists, current_dev_intexists, sourcedev_int_exists As Boolean
        Dim cmdtmp4 As OleDbCommand
        Dim drcmdtmp4 As OleDbDataReader
        Dim subnet_route_exists As Boolean

        'Get the "Default Gateway" for the destination device next hop selection and check it is equal to sub
        Dim dt1 As New DataTable
        Dim da1 As New OleDbDataAdapter(" SELECT * from " & swvblestbl & " where Config_Variable = 'default_gateway' ", Connection)
        da1.Fill(dt1)

        ' Each default_gateway row is checked in turn, and Exit For only leaves the column loop.
        ' With several such rows, the last one that has the column decides the result. If no
        ' column matches, the result stays False.
        For Each dr1 As DataRow In dt1.Rows
            For Each col As DataColumn In dt1.Columns
                If col.ColumnName = def_dev1 Then
                    ' CStr throws on a null cell, so the device's column in the default_gateway
                    ' row needs a value.
                    b = CStr(dr1(col))
                    condfor_defgatewayaddress1 = False
                    ipused_exists = False
                    current_dev_intexists = False
                    sourcedev_int_exists = False
                    subnet_route_exists = False

                    'Checks whether "Default gateway" ip adress b is previously considered as next hop ip address
                    For i = 0 To UBound(used_ip)
                        If b = used_ip(i) Then
                            ipused_exists = True
                            Exit For
                        End If
                    Next

                    'Check whether "Default gateway" b is an ip address of the present (router if chose "Back" or "Radio button (current one)
                    For i = 0 To UBound(current_dev_int1)
                        If (b = current_dev_int1(i)) Then
                            current_dev_intexists = True
                            Exit For
                        End If
                    Next

                    'Check whether "Default gateway" b is an ip address of any device previously considered in the path - loop check
                    For i = 0 To UBound(source_dev_int)
                        If (b = source_dev_int(i)) Then
                            sourcedev_int_exists = True
                            Exit For
                        End If
                    Next

                    Dim interface_up_exists As Boolean

                    If StrComp(b, "Unassigned", vbTextCompare) <> 0 Then
                        interface_up_exists = interfaceup_check(b)
                    End If   'Ckeck the interface is up

                    ' current_dev is saved before def_dev1 is replaced by the gateway's owner, so
                    ' it names the device whose gateway column was read.
                    current_dev = def_dev1
                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl &
                                " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(b, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                    If drcmdtmp4.HasRows Then    'Check whether data reader has rows
                        drcmdtmp4.Read()
                        ' If no interface holds b, def_dev1 keeps the device passed in, and the
                        ' def_dev_prev test below compares that name.
                        def_dev1 = drcmdtmp4.Item(0)
                    End If
                    drcmdtmp4.Close()

                    'Check whether the default gateway exists in the next hop device routing table;

                    subnet_route_exists = False
                    ' Only the first interface whose next_hopip equals b is passed to
                    ' route_subnetcal. Later matches are not examined.
                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[next_hopip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl &
                                " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(def_dev1, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                    While drcmdtmp4.Read()
                        If drcmdtmp4.Item(2) = b And drcmdtmp4.Item(2) <> "UA" And (StrComp(b, "Unassigned", vbTextCompare) <> 0) Then
                            subnet_route_exists = route_subnetcal(b)
                            Exit While
                        End If
                    End While
                    drcmdtmp4.Close()

                    ' Every test must hold. The gateway is refused if it is "Unassigned" or "<>",
                    ' was already used, belongs to the current device or to the path so far, or
                    ' equals ip_current or ip_prev.
                    If (StrComp(b, "Unassigned", vbTextCompare) <> 0 And b <> "<>" And ipused_exists = False And def_dev1 <> def_dev_prev And current_dev_intexists = False And sourcedev_int_exists = False And interface_up_exists = True And b <> ip_current And b <> ip_prev And subnet_route_exists = True) Then
                        condfor_defgatewayaddress1 = True
                        defgateip_add = b
                        def_dev = def_dev1
                    End If

                    Exit For

                End If
            Next
        Next

    End Function

    ''' <summary>
    ''' This works like condfor_defgatewayaddress1, with three differences. It leaves the gateway
    ''' address in defgateip_add and its owning device in def_dev even when it refuses the gateway,
    ''' where condfor_defgatewayaddress1 leaves them only for a gateway it accepts. It checks against
    ''' the module array current_dev_int. It searches the routing table of nexthop_dev.
    ''' </summary>
    Private Function condtocheck_defaultgateway1(ByVal used_ip() As String, ByVal present_dev As String, ByVal previous_dev As String, ByVal next_dev As String, ByVal nexthop_dev As String) As Boolean

        Dim condtocheck_defaultgateway1_condition As Boolean

        Dim cmdtmp4 As OleDbCommand
        Dim drcmdtmp4 As OleDbDataReader
        condtocheck_defaultgateway1_condition = False

        'Get the "Default Gateway" for the destination device next hop selection and check it is equal to sub
        Dim dt1 As New DataTable
        Dim da1 As New OleDbDataAdapter(" SELECT * from " & swvblestbl & " where Config_Variable = 'default_gateway' ", Connection)
        da1.Fill(dt1)

        For Each dr1 As DataRow In dt1.Rows
            For Each col As DataColumn In dt1.Columns
                If col.ColumnName = present_dev Then
                    defgateip_add = CStr(dr1(col))
                    Dim ipused_exists As Boolean
                    ipused_exists = False
                    Dim current_dev_intexists As Boolean
                    current_dev_intexists = False
                    Dim sourcedev_int_exists As Boolean
                    sourcedev_int_exists = False
                    Dim subnet_route_exists As Boolean
                    subnet_route_exists = False

                    'Checks whether "Default gateway" ip adress b is previously considered as next hop ip address
                    For i = 0 To UBound(used_ip)
                        If defgateip_add = used_ip(i) Then
                            ipused_exists = True
                            Exit For
                        End If
                    Next

                    'Check whether "Default gateway" b is an ip address of the present (router if chose "Back" or "Radio button (current one)
                    For i = 0 To UBound(current_dev_int)
                        If defgateip_add = current_dev_int(i) Then
                            current_dev_intexists = True
                            Exit For
                        End If
                    Next

                    'Check whether "Default gateway" b is an ip address of any device previously considered in the path - loop check
                    For i = 0 To UBound(source_dev_int)
                        If defgateip_add = source_dev_int(i) Then
                            sourcedev_int_exists = True
                            Exit For
                        End If
                    Next

                    Dim interface_up_exists As Boolean

                    If StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0 Then
                        interface_up_exists = interfaceup_check(defgateip_add)
                    End If   'Ckeck the interface is up

                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl &
                                " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(defgateip_add, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                    If drcmdtmp4.HasRows Then    'Check whether data reader has rows
                        drcmdtmp4.Read()
                        ' With no owning interface found, def_dev keeps its value from an earlier
                        ' call.
                        def_dev = drcmdtmp4.Item(0)
                    End If
                    drcmdtmp4.Close()

                    'Check whether the default gateway exists in the next hop device routing table;

                    subnet_route_exists = False
                    cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[next_hopip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl &
                                " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    cmdtmp4.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                    drcmdtmp4 = cmdtmp4.ExecuteReader()
                    While drcmdtmp4.Read()
                        If (drcmdtmp4.Item(2) = defgateip_add And drcmdtmp4.Item(2) <> "UA" And (StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0)) Then
                            subnet_route_exists = route_subnetcal(defgateip_add)
                            Exit While
                        End If

                    End While
                    drcmdtmp4.Close()

                    ' The gateway's device must differ from both previous_dev and next_dev.
                    If (StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0 And ipused_exists = False And def_dev <> previous_dev And def_dev <> next_dev And current_dev_intexists = False And sourcedev_int_exists = False And interface_up_exists = True And subnet_route_exists = True) Then
                        condtocheck_defaultgateway1_condition = True

                    End If
                    Exit For

                End If
            Next
            ' Only the first default_gateway row is examined.
            Exit For

        Next

        Return condtocheck_defaultgateway1_condition

    End Function


    ''' <summary>
    ''' Final-hop check. On success it records the path through calculatepath, but it does not set
    ''' ping_success.
    ''' </summary>
    Private Sub condfor_l_check_forliszero(ByVal nexthop_ip1 As String, ByVal nexthop_mask1 As String, ByVal nexthop_dev1 As String)

        Dim condfor_l_check_forliszero_intface As Boolean
        Dim nexthop_intname As String = ""
        Dim nexter_dev_name As String = ""
        Dim nexthop_l2_isdn As Object = Nothing
        Dim nexthop_l2_frame As Object = Nothing
        Dim isdn_condition_valid, nat_condtocheck As Boolean
        Dim cmdtmp4 As OleDbCommand
        Dim drcmdtmp4 As OleDbDataReader

        condfor_l_check_forliszero_intface = False

        Dim nexthop_ip As String
        nexthop_ip = nexthop_ip1


        If nexthop_ip <> "" And nexthop_ip <> "UA" Then
            condfor_l_check_forliszero_intface = interfaceup_check(nexthop_ip)        'To check wether all the interfaces are up/down
        End If
        isdn_condition_valid = True
        cmdtmp4 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name],[" & swiptbl & "].[l2_isdn],[" & swiptbl & "].[l2_frame] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
        cmdtmp4.Parameters.AddWithValue("?", String.Concat(nexthop_ip1))
        drcmdtmp4 = cmdtmp4.ExecuteReader()

        If drcmdtmp4.HasRows Then
            drcmdtmp4.Read()
            nexthop_intname = drcmdtmp4.Item(1)
            nexter_dev_name = drcmdtmp4.Item(0)
            nexthop_l2_isdn = drcmdtmp4.Item(2)
            nexthop_l2_frame = drcmdtmp4.Item(3)
        End If
        drcmdtmp4.Close()

        ' A frame-relay serial interface needs l2_frame, and an IsdnBri interface needs l2_isdn.
        ' Any other interface passes this check, including one with no row for nexthop_ip1.
        If InStr(nexthop_intname, "Serial") <> 0 Then
            ' OleDb binds ? parameters by position, so the two values must be added in the order
            ' dev_name, then int_name.
            cmdtmp4 = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            cmdtmp4.Parameters.AddWithValue("?", If(nexter_dev_name, ""))
            cmdtmp4.Parameters.AddWithValue("?", If(nexthop_intname, ""))
            drcmdtmp4 = cmdtmp4.ExecuteReader()
            If drcmdtmp4.HasRows Then
                drcmdtmp4.Read()
                If drcmdtmp4.Item(0) = "framerelay" Then
                    isdn_condition_valid = False
                    If nexthop_l2_frame = True Then
                        isdn_condition_valid = True
                    End If
                End If
            End If
            drcmdtmp4.Close()

        ElseIf InStr(nexthop_intname, "IsdnBri") <> 0 Then
            isdn_condition_valid = False
            If nexthop_l2_isdn = True Then
                isdn_condition_valid = True
            End If
        End If

        ' When check_dest_nat holds for nexthop_dev1, the next hop only needs to share a subnet
        ' with DestinationIp rather than match it.
        nat_condtocheck = True
        If check_dest_nat(nexthop_dev1) = True Then
            nat_condtocheck = False
            If (nexthop_ip <> "UA" And nexthop_ip <> "") Then
                nat_condtocheck = same_subnet_check(nexthop_ip, nexthop_mask1, DestinationIp, nexthop_dev1)
            End If
        End If

        ' There are three ways to pass: the exact destination with neither NAT flag set, dest_nat
        ' with the subnet test passed, or the exact destination with out_glob_des. The interface
        ' and link checks must hold in every case.
        If ((nexthop_ip = DestinationIp And dest_nat = False And src_nat = False) Or (dest_nat = True And nat_condtocheck = True) Or (nexthop_ip = DestinationIp And out_glob_des = True)) And condfor_l_check_forliszero_intface = True And isdn_condition_valid = True Then
            calculatepath()
        Else
        End If
    End Sub
End Module
