Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module modswitchsim

    'This function is for doing all the layer 2 related traffic
    Private Function l2_routechecking2(ByVal nexthop_ip1 As String) As Boolean
        Dim enc_type As String = "" 'To store the interface name of the next hop
        Dim nexthop_devname1 As String = ""
        Dim mycommand As OleDbCommand 'Object for getting the sql statements
        Dim myreader As OleDbDataReader 'Object used to read the value from tables
        Dim l2_frame, l2_isdn As Boolean
        l2_frame = False
        l2_isdn = False
        ' The result starts True, so an address with no matching row, or an interface that is
        ' neither Serial nor IsdnBri, always passes.
        l2_routechecking2 = True
        'Query to get the dev_name, int_name, l2_isdn, l2_frame based on the ip as ehernet interfaces have all these columns
        mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name],[" & swiptbl & "].[l2_isdn],[" & swiptbl & "].[l2_frame] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
        mycommand.Parameters.AddWithValue("?", If(nexthop_ip1, ""))
        myreader = mycommand.ExecuteReader()
        'Reading each record from the result of the query
        If myreader.HasRows Then
            myreader.Read()
            ' enc_type holds the interface name. InStr below returns a position, and under Option
            ' Strict Off any nonzero position counts as True.
            enc_type = myreader(1)
            nexthop_devname1 = myreader(0)
            l2_isdn = myreader(2)
            l2_frame = myreader(3)
        End If
        myreader.Close()

        'If the interface is a serial interface then checking whether frame relay is used on it
        If InStr(enc_type, "Serial") Then
            'Query to get encap type from the serial interfaces
            mycommand = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            ' OleDb binds "?" parameters by position, not by name, so these two must stay in the
            ' order their placeholders appear in the query.
            mycommand.Parameters.AddWithValue("?", If(nexthop_devname1, ""))
            mycommand.Parameters.AddWithValue("?", If(enc_type, ""))
            myreader = mycommand.ExecuteReader()
            'Reading each record from the result of the query
            If myreader.HasRows Then
                myreader.Read()
                ' Only a serial interface encapsulated as framerelay depends on the l2_frame flag.
                ' Any other encapsulation, or no row, keeps the result True.
                If myreader(0) = "framerelay" Then
                    l2_routechecking2 = False
                    If l2_frame = True Then
                        l2_routechecking2 = True
                    End If
                End If
            End If
            myreader.Close()
        ElseIf InStr(enc_type, "IsdnBri") Then
            ' An IsdnBri interface passes only when l2_isdn is set for it.
            l2_routechecking2 = False
            If l2_isdn = True Then
                l2_routechecking2 = True
            End If
        End If
    End Function

    'This function finds the candidate interfaces or the default gateway for forwarding the packet
    'Handles the ospf to ospf forwarding by checking the areas
    Private Function default_gateway(ByRef ipaddress1() As String, ByVal current_dev_int1() As String, ByVal ip_add1 As String, ByVal uip_index As Integer, ByRef uip_index1 As Integer, ByVal used_ip() As String, ByRef path() As String, ByVal def_dev1 As String, ByVal current_dev As String, ByRef k As Integer)
        Dim mycommand As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim myreader1 As OleDbDataReader
        Dim ip As String
        Dim sh_cmd1, prev_dev, nxtcmd As String
        Dim is_used, is_active, check_same_area As Boolean
        Dim ipadd As String
        Dim isdefountd As Boolean

        ipadd = ""
        prev_dev = current_dev

        'This is used for Checking for "DESTINATION" reached ,if its not reached then finds a gateway for forwarding the packet by passing the ip address and all the information about the interface
        While True
            ' Reaching the destination address ends the search. calculatepath runs only on
            ' success.
            If ip_add1 = DestinationIp Then
                ping_success = True
                calculatepath()
                Exit While
            End If
            'This if condition will get the area number, area type and itca conntobackbone part for the ospf
            If src_prot = "o" Then
                mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone] FROM " & SwitchDeviceTable & " INNER JOIN " & osiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", Connection)
                mycommand.Parameters.AddWithValue("?", If(ip_add1, ""))
                myreader = mycommand.ExecuteReader()
                ' If no OSPF row matches ip_add1, the module-level area values keep whatever the
                ' previous lookup left in them.
                If myreader.HasRows Then
                    myreader.Read()
                    int_area_num = myreader(2)
                    int_area_type = myreader(3)
                    con_to_backbone = myreader(4)
                End If
                myreader.Close()
            End If
            'If condition for forming the query based on the source protocol
            If src_prot <> "o" Then
                ' The query text is kept in sh_cmd1 so the same device's interfaces can be read
                ' again in the counting and collecting passes below.
                sh_cmd1 = "SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? "
                mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                mycommand.Parameters.AddWithValue("?", If(def_dev1, ""))
                myreader = mycommand.ExecuteReader()
            Else
                sh_cmd1 = "SELECT [" & SwitchDeviceTable & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & SwitchDeviceTable & " INNER JOIN " & osiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & osiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? "
                mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & osiptbl & "].[ip],[" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone] FROM " & SwitchDeviceTable & " INNER JOIN " & osiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & osiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                mycommand.Parameters.AddWithValue("?", If(def_dev1, ""))
                myreader = mycommand.ExecuteReader()
            End If

            'if condition for getting the protocol name
            nxtcmd = ""
            ' nxtcmd is only filled for the source protocols r, o and e. For any other src_prot it
            ' stays "", so is_used can never become True, no interface qualifies as a candidate,
            ' and only the default gateway path is left.
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                mycommand = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", Connection)
                mycommand.Parameters.AddWithValue("?", If(ip_add1, ""))
                myreader1 = mycommand.ExecuteReader()
                If myreader1.HasRows Then
                    myreader1.Read()
                    nxtcmd = myreader1(0)
                End If
                myreader1.Close()
            End If

            'Getting the each record from table to get the information about the interface
            While (myreader.Read())
                'This if condition is  for checking the record whether refers to unassigned,"" and is used
                If myreader(1) <> "" And myreader(1) <> "UA" Then
                    ip = myreader(1)
                    is_used = False
                    is_active = interfaceup_check(ip)

                    'Checking the interface for static routing
                    If nxtcmd = src_prot And src_prot <> "" Then
                        is_used = check_routing(nxtcmd, ip)
                    End If
                End If

                'This condition checks for the area numbers and that two areas are in same area then it should be forwarded
                'otherwise it should not be forwarded
                check_same_area = True
                If src_prot = "o" Then
                    nxt_int_area_num = myreader(6)
                    nxt_int_area_type = myreader(7)
                    nxt_con_to_backbone = myreader(8)
                    'This if condition checks for the area numbers,if area numbers are not equal then false if not true
                    If int_area_num <> nxt_int_area_num Then
                        check_same_area = False
                        If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                            check_same_area = True
                        ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then 'Checking full condition area type for ospf routine to be routed
                            check_same_area = True
                        End If
                    End If
                End If

                'If condition for checking whether the interface holds the destination ip and can be reached
                If (myreader(1) = DestinationIp And is_active = True And check_same_area = True) Then
                    ping_success = True
                    calculatepath()
                    myreader.Close()
                    Exit Function
                End If
            End While
            'This part will be proceeded if the destination ip address is not on this device
            myreader.Close()
            mycommand = New OleDbCommand(sh_cmd1, Connection)
            mycommand.Parameters.AddWithValue("?", If(def_dev1, ""))
            myreader = mycommand.ExecuteReader()
            'Check for Eligible default gateway candidates 
            'Initialising variables
            Dim i As Integer = 0
            While (myreader.Read())
                'checking the each record of the interfaces which are active.
                is_used = False
                is_active = False

                'Another if for identify the static route whether it assigned to same protocol (staic route)  
                If myreader(1) <> "" And myreader(1) <> "UA" Then
                    'Getting the ip address the interface
                    ip = myreader(1)

                    'for here the check for the routing presence
                    If nxtcmd = src_prot And src_prot <> "" Then
                        is_used = check_routing(nxtcmd, ip)
                    End If

                    'storing the value of the interface status 
                    is_active = interfaceup_check(ip)
                End If

                'This condition checks for the area numbers and that two areas are in same area then it should be forwarded
                'otherwise it should not be forwarded
                check_same_area = True
                If src_prot = "o" Then
                    nxt_int_area_num = myreader(6)
                    nxt_int_area_type = myreader(7)
                    nxt_con_to_backbone = myreader(8)
                    'This if condition checks for the area numbers,if area numbers are not equal then false if not true
                    If int_area_num <> nxt_int_area_num Then
                        check_same_area = False
                        If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                            check_same_area = True
                        ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then
                            check_same_area = True
                        End If
                    End If
                End If

                'Passing all the retrieved values to the function for checking the eligible default gateway condition 
                If (myreader(1) <> "UA") And (myreader(1) <> "") And StrComp(myreader(1), "Unassigned", CompareMethod.Text) <> 0 And myreader(1) <> ip_current And myreader(1) <> ip_prev And is_used = True And (is_active = True) And (check_same_area = True) Then
                    i = i + 1
                End If

            End While
            myreader.Close()

            If i > 0 Then
                'cand= candidate 
                ReDim Preserve ipaddress1(i - 1)
                Dim cand As Integer
                cand = 0
                'get the command to read and load the values to the array 
                mycommand = New OleDbCommand(sh_cmd1, Connection)
                mycommand.Parameters.AddWithValue("?", If(def_dev1, ""))
                myreader = mycommand.ExecuteReader
                'Initialising the variables before usage 
                While (myreader.Read())
                    is_used = False
                    is_active = False

                    'it is checked to verify the availability of ip address 
                    If myreader(1) <> "" And myreader(1) <> "UA" Then
                        ip = myreader(1)

                        'when both source format and passing source is same and the is not null it is check for the presens of ip address for the static route option
                        If nxtcmd = src_prot And src_prot <> "" Then
                            is_used = check_routing(nxtcmd, ip)
                        End If
                        'The is active flag for the recived records
                        is_active = interfaceup_check(ip)

                    End If

                    'ipaddress array is getting added for available free value to be used for packtet forwarding 

                    'This condition checks for the area numbers and that two areas are in same area then it should be forwarded
                    'otherwise it should not be forwarded
                    check_same_area = True
                    If src_prot = "o" Then
                        nxt_int_area_num = myreader(6)
                        nxt_int_area_type = myreader(7)
                        nxt_con_to_backbone = myreader(8)
                        check_same_area = True
                        'This if condition checks for the area numbers,if area numbers are not equal then false if not true
                        If int_area_num <> nxt_int_area_num Then
                            check_same_area = False
                            If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone And con_to_backbone Then
                                check_same_area = True
                            ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone And con_to_backbone Then
                                check_same_area = True
                            End If
                        End If
                    End If

                    If (myreader(1) <> "UA") And (myreader(1) <> "") And StrComp(myreader(1), "Unassigned", CompareMethod.Text) <> 0 And myreader(1) <> ip_current And myreader(1) <> ip_prev And is_used = True And is_active = True And check_same_area = True Then
                        ipaddress1(cand) = myreader(1)
                        cand = cand + 1
                    End If
                End While
                myreader.Close()

                'Since arrays index value starts from zero 
                k = cand - 1
                Exit While
            ElseIf condfor_defgatewayaddress(def_dev1, used_ip, current_dev_int1, current_dev, prev_dev) Then 'Getting default gateway address

                'Setting the values for the updation of variables
                prev_dev = current_dev
                ipadd = defgateip_add
                ip_add1 = ipadd

            Else 'Else condition is used when no route is determined
                'If the information of the determined route is not given then it should not do anything i.e. packet does not go to any of the device
                k = -1
                ReDim path(0)
                uip_index1 = 0
                Exit While
            End If
        End While

    End Function

    'This function is for getting default gateway address
    Private Function condfor_defgatewayaddress(ByRef def_dev1 As String, ByVal used_ip() As String, ByVal current_dev_int1() As String, ByRef current_dev As String, ByVal def_dev_prev As String) As Boolean
        Dim mycommand As OleDbCommand 'Object for getting the sql statements
        Dim myreader As OleDbDataReader 'Object used to read the value from tables
        Dim myadapter As OleDbDataAdapter
        Dim ds As New DataTable
        Dim ips_rans As Boolean
        Dim ips_rancurent As Boolean
        Dim ips_rangatewayip As Boolean
        Dim isactive As Boolean
        myadapter = New OleDbDataAdapter(" SELECT * from " & swvblestbl & " where Config_Variable = 'default_gateway' ", Connection)
        myadapter.Fill(ds)
        Dim nextipadd As Boolean
        condfor_defgatewayaddress = False
        For Each datar1 As DataRow In ds.Rows
            For Each datac2 As DataColumn In ds.Columns
                ' Each device's gateway is stored in a column named after that device. Only the
                ' first default_gateway row is examined, and if no column matches def_dev1 the
                ' result stays False.
                If datac2.ColumnName = def_dev1 Then
                    ' defgateip_add is module-level and keeps this value even when the checks
                    ' below reject it.
                    defgateip_add = datar1(datac2)
                    condfor_defgatewayaddress = False
                    ips_rans = False
                    ' UBound throws on a Nothing array, so used_ip, current_dev_int1 and the
                    ' module-level source_dev_int must all be allocated before this runs.
                    For i = 0 To UBound(used_ip) Step 1
                        If defgateip_add = used_ip(i) Then
                            ips_rans = True
                            Exit For
                        End If
                    Next
                    ips_rancurent = False
                    For t = 0 To UBound(current_dev_int1) Step 1
                        If defgateip_add = current_dev_int1(t) Then
                            ips_rancurent = True
                            Exit For
                        End If
                    Next

                    ips_rangatewayip = False
                    For k = 0 To UBound(source_dev_int) Step 1
                        If defgateip_add = source_dev_int(k) Then
                            ips_rangatewayip = True
                            Exit For
                        End If
                    Next
                    ' An "Unassigned" gateway skips the status check and leaves isactive False, so
                    ' it can never be accepted.
                    If (StrComp(defgateip_add, "Unassigned", CompareMethod.Text)) <> 0 Then
                        isactive = interfaceup_check(defgateip_add)
                    End If

                    ' current_dev becomes the device being left, and def_dev1 is replaced by the
                    ' device that owns the gateway address. If no interface has that address,
                    ' def_dev1 keeps its old name. When the gateway is rejected, both keep their
                    ' old values.
                    Dim prior_def_dev As String = def_dev1
                    Dim prior_cur_dev As String = current_dev
                    current_dev = def_dev1
                    mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
                    mycommand.Parameters.AddWithValue("?", If(defgateip_add, ""))
                    myreader = mycommand.ExecuteReader()
                    If myreader.HasRows Then
                        myreader.Read()
                        def_dev1 = myreader(0)
                    End If
                    myreader.Close()
                    nextipadd = False
                    mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[next_hopip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    mycommand.Parameters.AddWithValue("?", If(current_dev, ""))
                    myreader = mycommand.ExecuteReader()
                    While myreader.Read
                        ' The gateway is only usable if some interface of the current device lists
                        ' it as its next hop and route_subnetcal accepts it.
                        If myreader(2) = defgateip_add And myreader(2) <> "UA" And (StrComp(defgateip_add, "Unassigned", CompareMethod.Text)) <> 0 Then
                            nextipadd = route_subnetcal(defgateip_add)
                            Exit While
                        End If
                    End While
                    myreader.Close()

                    ' def_dev1 <> def_dev_prev rejects a gateway on the device the search came
                    ' from. Addresses already in used_ip, on the current device or on the source
                    ' device are rejected as well.
                    If StrComp(defgateip_add, "Unassigned", CompareMethod.Text) <> 0 And defgateip_add <> "<>" And ips_rans <> True And def_dev1 <> def_dev_prev And ips_rancurent <> True And ips_rangatewayip <> True And isactive = True And defgateip_add <> ip_current And defgateip_add <> ip_prev And nextipadd = True Then
                        condfor_defgatewayaddress = True
                    Else
                        def_dev1 = prior_def_dev
                        current_dev = prior_cur_dev
                    End If
                    Exit For
                End If
            Next
            Exit For
        Next

    End Function

    Private Function condtocheck_staticrouting(ByVal nexthop_dev As String, ByVal current_dev_int() As String, ByVal current_dev As String, ByVal used_ip() As String) As Boolean
        Dim mycommand As OleDbCommand
        Dim myreader As OleDbDataReader
        Dim staticdevno As Integer
        Dim ips_ran As Boolean
        Dim ips_rancurrent As Boolean
        Dim ips_rangatewayip As Boolean
        Dim nextipadd As Boolean
        Dim isactive As Boolean
        Dim samesubnet As Boolean

        mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        mycommand.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        myreader = mycommand.ExecuteReader()
        If myreader.HasRows Then
            myreader.Read()
            staticdevno = myreader(0)
        End If
        myreader.Close()

        condtocheck_staticrouting = False
        ips_ran = False
        ' If nexthop_dev has no row, staticdevno stays 0 and this looks up refdev 0. Only the
        ' first static route row of the device is evaluated. Columns are read by position: 0 is
        ' the network compared with the destination, 1 its mask, 2 the next hop.
        mycommand = New OleDbCommand("select * from staticroutedet where refdev = " & staticdevno, Connection)
        myreader = mycommand.ExecuteReader
        Dim staipadd As String
        Dim stsmask As String
        If myreader.HasRows Then
            myreader.Read()
            staipadd = myreader(0)
            stsmask = myreader(1)
            ' stnxthopip and sta_dev are module-level and stay set after this call, whatever the
            ' result.
            stnxthopip = myreader(2)
            myreader.Close()

            For i = 0 To UBound(used_ip) Step 1
                If stnxthopip = used_ip(i) Then
                    ips_ran = True
                    Exit For
                End If
            Next

            ips_rancurrent = False
            For t = 0 To UBound(current_dev_int) Step 1
                If stnxthopip = current_dev_int(t) Then
                    ips_rancurrent = True
                    Exit For
                End If
            Next

            ips_rangatewayip = False
            For k = 0 To UBound(source_dev_int) Step 1
                If stnxthopip = source_dev_int(k) Then
                    ips_rangatewayip = True
                    Exit For
                End If
            Next

            ' A next hop of "UA" in any letter case leaves isactive False, so the route is
            ' rejected.
            If (StrComp(stnxthopip, "UA", CompareMethod.Text)) <> 0 Then
                isactive = interfaceup_check(stnxthopip)
            End If

            'Getting the information about the device to which we need to forward to 
            mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
            mycommand.Parameters.AddWithValue("?", If(stnxthopip, ""))
            myreader = mycommand.ExecuteReader()
            If myreader.HasRows Then
                myreader.Read()
                sta_dev = myreader(0)
            End If
            myreader.Close()

            'This function checks whether the packet can be forwarded in the same network
            samesubnet = False
            samesubnet = same_subnet_check1(DestinationIp, staipadd, stsmask)

            nextipadd = False
            mycommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[next_hopip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
            mycommand.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            myreader = mycommand.ExecuteReader()
            While myreader.Read
                If myreader(2) = stnxthopip And myreader(2) <> "UA" And (StrComp(stnxthopip, "UA", CompareMethod.Text)) <> 0 Then
                    nextipadd = route_subnetcal(stnxthopip)
                    Exit While
                End If
            End While
            myreader.Close()
            ' def_dev here is the module-level field, not a parameter.
            If (StrComp(stnxthopip, "UA", CompareMethod.Text)) <> 0 And ips_ran <> True And def_dev <> current_dev And ips_rancurrent <> True And ips_rangatewayip <> True And isactive = True And nextipadd = True And samesubnet = True Then
                condtocheck_staticrouting = True
            End If
        Else
            myreader.Close()
        End If

    End Function

    'This function is for checking the subnet of ip addresses
    Function same_subnet_check1(ByVal dip As String, ByVal stdip As String, ByVal stdmask As String) As Boolean
        Dim stnwid As String
        Dim networkid As String
        Dim ipadd3() As String
        Dim ipadd4() As String
        Dim i As Integer
        ' Both addresses are reduced to network ids, octet by octet, and the two ids are compared
        ' as text.
        same_subnet_check1 = False

        ipadd3 = Split(stdip, ".")
        ipadd4 = Split(stdmask, ".")
        stnwid = CStr((ipadd3(0) And (ipadd4(0))))
        For i = 1 To 3
            stnwid = stnwid + "." + (CStr((ipadd3(i) And ipadd4(i))))
        Next


        ipadd3 = Split(dip, ".")
        ' The destination side is masked with the same route mask stdmask.
        ipadd4 = Split(stdmask, ".")
        networkid = CStr((ipadd3(0) And (ipadd4(0))))
        For i = 1 To 3
            networkid = networkid + "." + (CStr((ipadd3(i) And ipadd4(i))))
        Next

        If StrComp(stnwid, networkid, CompareMethod.Text) = 0 Then
            same_subnet_check1 = True
        End If
    End Function
End Module
