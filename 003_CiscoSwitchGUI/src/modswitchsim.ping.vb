' Simulates the ping command of a network simulator by looking up devices, interface addresses,
' NAT, trunk and VLAN settings in database tables and writing a fixed IOS-style success text or a
' "Destination unreachable" text into the module-level response. checkforping splits query_rec,
' and a target with no dot is treated as a hostname, resolved to a column name by hostname_resolve
' and then to one or more addresses; a dotted target goes straight to the address handlers. Each
' handler sets the shared src_dev and start_dev fields, calls route_ping once per candidate
' address, and clears the fields afterwards. route_ping sets DestinationIp and succeeds through a
' direct interface match (checked by checkforsubinterface, which may fall back to checkforsamevlan
' and checkfor_trunking_enabled_betswitches), a NAT inside-global match (glob_ip_dest) or a path
' search, and the caller then overwrites response from ping_success.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Maps a typed hostname back to a column name by reading the 'hostname' row of swvblestbl and
    ''' returning the name of the first column whose value equals host_name1. The caller passes this
    ''' column name to fetch_deviceid and the hostname handlers. If no column matches, the function
    ''' returns Nothing, which the handlers turn into an empty dev_name parameter.
    ''' </summary>
    Private Function hostname_resolve(ByVal host_name1 As String) As String
        Dim cmd1 As OleDbCommand = New _
               OleDbCommand("select * from " & swvblestbl & " where Config_Variable = 'hostname'  ", _
               Connection)
        Dim reader1 As OleDbDataReader = cmd1.ExecuteReader()
        ' Only the first returned row is examined, so one 'hostname' row per table is assumed.
        reader1.Read()
        Dim colCount As Integer
        colCount = reader1.FieldCount
        ' The two table layouts are scanned differently: in "switchvariables" every column after
        ' index 0 is a candidate, otherwise only the even indices 2, 4, 6 and so on. For example,
        ' with 7 columns the other layout checks only indices 2, 4 and 6.
        If swvblestbl = "switchvariables" Then
            For incre = 1 To colCount - 1
                If (reader1(incre) = host_name1) Then
                    hostname_resolve = reader1.GetName(incre)
                    Exit For
                End If
            Next
        Else
            For incre = 2 To colCount - 1 Step 2
                If (reader1(incre) = host_name1) Then
                    hostname_resolve = reader1.GetName(incre)
                    Exit For
                End If
            Next
        End If
        ' The reader is closed before the caller issues further commands on the shared Connection.
        reader1.Close()
    End Function
    Private Sub checkforping()
        Dim strquerysplit() As String
        strquerysplit = Split(query_rec, " ")
        Dim host_name As String
        Dim host_name1 As String
        host_name = strquerysplit(1)
        host_name1 = strquerysplit(1)
        Dim dotfound As Integer
        dotfound = InStr(host_name, ".")
        ' Records which device issued the ping before any handler changes the source fields.
        pvt_net_dev = deviceused
        source_ip = ""
        source_ip = ""
        ' A source address is looked up only when dev_used_ind is not 1, and get_source_ip returns
        ' a value only for the indicators 2 and 3.
        If dev_used_ind <> 1 Then
            source_ip = get_source_ip()
        End If
        If (dotfound = 0) Then
            ' The original token is kept in strquerysplit(1) so that the failure message repeats
            ' what was typed rather than the resolved column name.
            host_name1 = hostname_resolve(host_name1)
            ' This is reset because the hostname handlers assign ping_success only inside loops
            ' that may not run, and their final test still reads it.
            ping_success = False
            Dim devid As Integer
            devid = 0
            devid = fetch_deviceid(host_name1)
            ' A device id of 2 takes the handler that reads a single address through
            ' functo_ret_switchipaddress. Any other id takes the handler that reads every
            ' interface address from the device and IP table join.
            If (devid = 2) Then
                condforping_when_devindistwo_fordotfindzero(host_name1, strquerysplit(1))
            Else
                condforping_when_devindisnottwo_fordotfindzero(host_name1, strquerysplit(1))
            End If

        Else
            ' A dotted target is used as an address directly, with no hostname lookup.
            condforping_when_ipaddresstyped(host_name)

        End If

    End Sub
    ''' <summary>
    ''' Handles a typed address. When dev_used_ind is not 1, it tries each source device from
    ''' mast_rout_lookup (index 1 upward; slot 0 is not used). For each source it tries each address
    ''' from mast_lookup, or the typed address itself when mast_lookup returns only slot 0, and it
    ''' stops at the first success. When mast_rout_lookup yields nothing past slot 0, no attempt is
    ''' made and ping_success stays False, giving the unreachable text.
    ''' </summary>
    Private Sub condforping_when_ipaddresstyped(ByVal ip_add As String)

        Dim src_dev() As String
        Dim des_dev() As String
        Dim des_ip_usd As String
        des_ip_usd = ""
        ReDim src_dev(0)
        ReDim des_dev(0)
        If dev_used_ind <> 1 Then
            ping_success = False
            src_dev = mast_rout_lookup()
            If UBound(src_dev, 1) > 0 Then
                For j = 1 To UBound(src_dev)

                    ' The module qualifier is needed because the local array src_dev hides the
                    ' module field of the same name. route_ping and glob_ip_dest read the field.
                    modswitchsim.src_dev = src_dev(j)
                    start_dev = src_dev(j)
                    ' des_ip_usd is captured before the inner loop can replace ip_add with a
                    ' mast_lookup entry. The success text therefore shows this value, while the
                    ' failure text shows the last address tried.
                    des_ip_usd = ip_add
                    ' DestinationIp1 keeps the address as typed for checkforsamevlan, because
                    ' route_ping overwrites DestinationIp with whichever candidate is being tried.
                    DestinationIp1 = ip_add
                    des_dev = mast_lookup(ip_add)
                    If UBound(des_dev, 1) > 0 Then
                        For k = 1 To UBound(des_dev)
                            ip_add = des_dev(k)
                            ping_success = route_ping(ip_add)
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_ping(ip_add)

                    End If
                    ' Once one source device reaches the destination, the remaining source devices
                    ' are skipped.
                    If ping_success = True Then
                        Exit For
                    End If
                Next
            End If

            If ping_success = False Then
                response = "Trying " & ip_add & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                ' The success text is fixed apart from the address, and it replaces whatever
                ' route_ping wrote into response. The 5/5 count and the 6/6/6 ms times are always
                ' constant.
                response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to" & "  " & des_ip_usd & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"

            End If
            ' These are cleared so that a later command does not start from this ping's source
            ' device.
            modswitchsim.src_dev = ""
            start_dev = ""
        Else
            ' When dev_used_ind is 1, the issuing device itself is the only source.
            condforping_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub
    ''' <summary>
    ''' Single-source variant of the typed-address handler: deviceused serves as both src_dev and
    ''' start_dev, and there is no mast_rout_lookup loop. The candidate destinations and the
    ''' response texts follow the same rules as in condforping_when_ipaddresstyped.
    ''' </summary>
    Private Sub condforping_whenipaddresstyped_forrouter(ByVal ip_add As String)
        Dim des_dev() As String
        modswitchsim.src_dev = deviceused
        modswitchsim.start_dev = deviceused
        Dim des_ip_usd As String

        ReDim des_dev(0)
        modswitchsim.src_dev = deviceused
        modswitchsim.start_dev = deviceused
        des_ip_usd = ip_add

        ' mast_lookup may give several addresses for the target. Each is tried in turn, and ip_add
        ' ends as the last one tried, which the failure text reports.
        des_dev = mast_lookup(ip_add)
        If UBound(des_dev, 1) > 0 Then
            For k = 1 To UBound(des_dev)
                ip_add = des_dev(k)
                ping_success = route_ping(ip_add)
                If ping_success = True Then
                    Exit For
                End If
            Next
        Else
            ping_success = route_ping(ip_add)

        End If

        If ping_success = False Then
            response = "Trying " & ip_add & vbCrLf & "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to" & "  " & des_ip_usd & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"

        End If
        ' No local array named src_dev exists in this method, so the unqualified name here refers
        ' to the module field.
        src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Hostname handler for device ids other than 2. It reads every interface address of the named
    ''' device and treats blank or "UA" entries as unassigned. For each usable address, it runs the
    ''' same source and destination search as the typed-address handlers: several sources when
    ''' dev_used_ind is not 1, otherwise deviceused alone. It stops after the first address that
    ''' succeeds. The failure text echoes strquerysplit, the name as the user typed it.
    ''' </summary>
    Private Sub condforping_when_devindisnottwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)
        Dim ip_add As String
        Dim ip_match_found As Boolean
        Dim src_dev() As String
        Dim des_dev() As String
        Dim des_ip_usd As String
        des_ip_usd = ""
        ReDim src_dev(0)
        ReDim des_dev(0)
        'Getting Dev_name and IP address assigned to the interfaces
        Dim cmd0 As OleDbCommand = New _
                OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] " & "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", _
                Connection)
        ' OleDb binds the ? placeholder by position. A Nothing host name is sent as "", which
        ' matches no ordinary dev_name.
        cmd0.Parameters.AddWithValue("?", If(host_name, ""))
        Dim reader0 As OleDbDataReader = cmd0.ExecuteReader()
        ip_match_found = False

        While (reader0.Read())
            ' An interface whose address is blank or the marker "UA" is skipped and does not set
            ' ip_match_found.
            If reader0.Item(1) <> "" And reader0.Item(1) <> "UA" Then
                ip_add = reader0.Item(1)
                DestinationIp1 = ip_add
                ip_match_found = True
                ' The branch is chosen again for each address row; both branches leave
                ' ping_success set from the last route_ping call.
                If dev_used_ind <> 1 Then
                    src_dev = mast_rout_lookup()
                    If UBound(src_dev, 1) > 0 Then
                        For j = 1 To UBound(src_dev)
                            modswitchsim.src_dev = src_dev(j)
                            start_dev = src_dev(j)
                            des_ip_usd = ip_add
                            des_dev = mast_lookup(ip_add)
                            If UBound(des_dev, 1) > 0 Then
                                For k = 1 To UBound(des_dev)
                                    ip_add = des_dev(k)
                                    ping_success = route_ping(ip_add)
                                    If ping_success = True Then
                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_ping(ip_add)
                            End If
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    End If
                Else
                    modswitchsim.src_dev = deviceused
                    modswitchsim.start_dev = deviceused
                    des_ip_usd = ip_add
                    des_dev = mast_lookup(ip_add)
                    If UBound(des_dev, 1) > 0 Then
                        For k = 1 To UBound(des_dev)
                            ip_add = des_dev(k)
                            ping_success = route_ping(ip_add)
                            If ping_success = True Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_ping(ip_add)
                    End If

                End If
            End If
            ' ping_success may still hold True from an earlier address row, so success on any row
            ' ends the scan.
            If ping_success = True Then
                Exit While
            End If
        End While


        reader0.Close()
        ' Failure covers two cases: the device had no usable address, or every attempt failed. In
        ' both cases the typed name is shown rather than an address.
        If ip_match_found = False Or ping_success = False Then
            response = "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to" & "  " & des_ip_usd & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"

        End If

        modswitchsim.src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Hostname handler for device id 2. It obtains one address from functo_ret_switchipaddress and
    ''' accepts it unless it is "", "UA" or "Unassigned" (compared without regard to case). A
    ''' rejected address leaves ip_match_found at its default False, so the unreachable text is
    ''' produced without any route_ping call. An accepted address goes through the same source and
    ''' destination search as the other handlers.
    ''' </summary>
    Private Sub condforping_when_devindistwo_fordotfindzero(ByVal host_name As String, ByVal strquerysplit As String)
        Dim ip_add As String
        Dim ip_match_found As Boolean
        Dim src_dev() As String
        Dim des_dev() As String
        Dim des_ip_usd As String
        des_ip_usd = ""
        ReDim src_dev(0)
        ReDim des_dev(0)

        ip_add = functo_ret_switchipaddress(host_name)

        ' vbTextCompare makes "unassigned" and "UNASSIGNED" count as rejected too, while the ""
        ' and "UA" tests are exact.
        If ip_add <> "" And ip_add <> "UA" And StrComp(ip_add, "Unassigned", vbTextCompare) <> 0 Then
            ip_match_found = True
            If dev_used_ind <> 1 Then
                src_dev = mast_rout_lookup()
                If UBound(src_dev, 1) > 0 Then
                    For j = 1 To UBound(src_dev)
                        modswitchsim.src_dev = src_dev(j)
                        start_dev = src_dev(j)
                        des_ip_usd = ip_add
                        des_dev = mast_lookup(ip_add)
                        If UBound(des_dev, 1) > 0 Then
                            For k = 1 To UBound(des_dev)
                                ip_add = des_dev(k)
                                ping_success = route_ping(ip_add)
                                If ping_success = True Then
                                    Exit For
                                End If
                            Next
                        Else
                            ping_success = route_ping(ip_add)
                        End If

                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                End If
            Else
                modswitchsim.src_dev = deviceused
                modswitchsim.start_dev = deviceused
                des_ip_usd = ip_add
                des_dev = mast_lookup(ip_add)
                If UBound(des_dev, 1) > 0 Then
                    For k = 1 To UBound(des_dev)
                        ip_add = des_dev(k)
                        ping_success = route_ping(ip_add)
                        If ping_success = True Then
                            Exit For
                        End If
                    Next
                Else
                    ping_success = route_ping(ip_add)
                End If
            End If

        End If



        If ip_match_found = False Or ping_success = False Then
            response = "Trying " & strquerysplit & vbCrLf & "% Destination unreachable; gateway or host down"
        Else
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to" & "  " & des_ip_usd & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"

        End If


        modswitchsim.src_dev = ""
        start_dev = ""
    End Sub
    ''' <summary>
    ''' Returns the issuing device's own address. For dev_used_ind 2, the value comes from the
    ''' 'FastEthernet1_ip_address' row of swvblestbl, in the column whose name equals deviceused.
    ''' For 3, it is the first interface address of deviceused from the device and IP table join.
    ''' Any other indicator, or no matching row or column, returns Nothing.
    ''' </summary>
    Public Function get_source_ip() As String
        Dim table1 As DataTable
        table1 = New DataTable
        If dev_used_ind = 2 Then
            Dim dataAdapter1 As OleDbDataAdapter
            dataAdapter1 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
            dataAdapter1.Fill(table1)
            For Each row1 As DataRow In table1.Rows
                For Each column1 As DataColumn In table1.Columns
                    If column1.ColumnName = deviceused Then
                        get_source_ip = row1(column1)
                        Exit For
                    End If
                Next
                ' This unconditional exit means only the first row is ever examined.
                Exit For
            Next

        ElseIf dev_used_ind = 3 Then
            'Getting IP address assigned to the interfaces
            Dim cmd0 As OleDbCommand = New _
                    OleDbCommand("SELECT [" & swiptbl & "].[ip] " & "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", _
                    Connection)
            cmd0.Parameters.AddWithValue("?", If(deviceused, ""))
            Dim reader0 As OleDbDataReader = cmd0.ExecuteReader()
            ' With no ORDER BY, "first" is whatever row the provider returns first, and only that
            ' row's address is used.
            If reader0.HasRows = True Then
                reader0.Read()
                get_source_ip = reader0.Item(0)
            End If
            reader0.Close()

        End If

    End Function
    ''' <summary>
    ''' Decides whether start_dev and src_dev can reach ip_add, trying three tests in order. The
    ''' first is a direct match: start_dev owns an interface with this address whose int_status is
    ''' true, which then also has to pass checkforsubinterface. The second is a NAT inside-global
    ''' match for src_dev. The third is a path search seeded with src_dev's assigned addresses. The
    ''' first two write a success text into response; the callers then overwrite it.
    ''' </summary>
    Private Function route_ping(ByVal ip_add As String) As Boolean


        ' DestinationIp is the module field read by glob_ip_dest and checkforsubinterface, so it
        ' has to be set before either is called.
        DestinationIp = ip_add
        ' These module counters are zeroed on every call, before any search starts.
        currentip_index = 0
        path_intiindex = 0
        Dim int_index1 As Integer
        int_index1 = 0
        'Getting entire netwok Dev_name and IP address assigned to the interfaces
        Dim cmd0 As OleDbCommand = New _
                OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip]," & _
                 "[" & swiptbl & "].[int_status]" & " " & _
                             "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "]" & _
                             ".[dev_no]=[" & swiptbl & "].[ref]", Connection)
        Dim reader0 As OleDbDataReader = cmd0.ExecuteReader()

        While (reader0.Read())
            If reader0.Item(1) = DestinationIp And reader0.Item(0) = start_dev And reader0.Item(1) <> "UA" And reader0.Item(2) = True Then
                ' The reader is closed before checkforsubinterface opens its own readers. Both
                ' outcomes then leave through Exit Function, so the scan stops at the first
                ' matching row.
                reader0.Close()
                Dim sub_int As Boolean
                sub_int = checkforsubinterface()
                If sub_int = True Then
                    response = vbCrLf & "Type escape sequence to abort." & vbCrLf & _
           "Sending 5,100-byte ICMP Echos to" & "  " & ip_add & " ," & vbCrLf & _
           "Timeout is 2 seconds:" & vbCrLf & _
           " !!!!! " & vbCrLf & _
           "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
                    route_ping = True
                    Exit Function
                Else
                    route_ping = False
                    Exit Function
                End If

            End If
        End While
        reader0.Close()
        ' The NAT test is reached only when no direct interface matched.
        If glob_ip_dest() = True Then
            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to" & "  " & ip_add & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms"
            route_ping = True
        Else
            'find entire paths 
            int_index1 = 0
            'Getting entire netwok Dev_name and IP address assigned to the interfaces
            Dim cmd1 As OleDbCommand = New _
                        OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip]," & _
                         "[" & swiptbl & "].[int_status]" & " " & _
                                     "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "]" & _
                                     ".[dev_no]=[" & swiptbl & "].[ref]", Connection)
            ' The first pass only counts src_dev's rows that have an address other than blank or
            ' "UA", so that source_dev_int can be sized exactly. For example, 3 interfaces with
            ' one "UA" and one blank give a count of 1 and ReDim source_dev_int(0).
            Dim reader0B As OleDbDataReader = cmd1.ExecuteReader()
            While (reader0B.Read())

                If reader0B.Item(0) = src_dev And (reader0B.Item(1) <> "UA" And reader0B.Item(1) <> "") Then
                    int_index1 = int_index1 + 1
                End If
            End While
            reader0B.Close()
            ' When the count is 0, source_dev_int keeps the size it had before this call.
            If int_index1 > 0 Then
                ReDim source_dev_int(int_index1 - 1)
            End If
            ' The second pass repeats the same query and filter to fill the array in row order, so
            ' both passes must keep identical conditions.
            cmd0 = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip]," & _
                         "[" & swiptbl & "].[int_status]" & " " & _
                                     "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "]" & _
                                     ".[dev_no]=[" & swiptbl & "].[ref]", Connection)
            reader0 = cmd0.ExecuteReader()
            int_index1 = 0
            While (reader0.Read())

                If reader0.Item(0) = src_dev And (reader0.Item(1) <> "UA" And reader0.Item(1) <> "") Then
                    source_dev_int(int_index1) = reader0.Item(1)
                    int_index1 = int_index1 + 1
                End If
            End While
            reader0.Close()
            Dim int_ind As Integer
            int_ind = 0
            ' all_paths_ind and all_paths are reset to one slot each before the search. Success is
            ' judged as path_find having grown all_paths beyond slot 0.
            ReDim all_paths_ind(int_ind)
            all_paths_ind(int_ind) = 0
            ReDim all_paths(0)
            find_src_dev_category()
            path_find()

            If UBound(all_paths, 1) > 0 Then
                route_ping = True
            Else
                route_ping = False
            End If
            ' The hop fields are cleared after each path search, whatever its result.
            ip_next = ""
            ip_prev = ""
            ip_current = ""


        End If


    End Function
    ''' <summary>
    ''' Returns True when src_dev has a NAT row with nat_status 1 whose inside_global equals
    ''' DestinationIp. The two AddWithValue calls must stay in this order, because OleDb matches
    ''' them to the ? marks by position: dev_name first, inside_global second.
    ''' </summary>
    Public Function glob_ip_dest() As Boolean
        Dim cmd1 As OleDbCommand = New _
                OleDbCommand("SELECT [" & tbl_nat_inout & "].[inside_global] " & "FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_dev & "].[nat_status] = 1 and [" & tbl_nat_inout & "].[inside_global] = ? ", _
                Connection)
        cmd1.Parameters.AddWithValue("?", If(src_dev, ""))
        cmd1.Parameters.AddWithValue("?", If(DestinationIp, ""))
        Dim reader1 As OleDbDataReader = cmd1.ExecuteReader()
        If reader1.HasRows = True Then
            glob_ip_dest = True
        Else
            glob_ip_dest = False
        End If
        reader1.Close()
    End Function
    ''' <summary>
    ''' Second check after a direct interface match. If any frame_map row with encapsulation 'dot1q'
    ''' exists, success requires a neighbour of the destination interface to report trunk mode.
    ''' Otherwise the decision passes to checkforsamevlan. In each branch the flag of the other
    ''' branch keeps its default False, so only one of trunkmode and samevlan can decide.
    ''' </summary>
    Private Function checkforsubinterface() As Boolean
        'finding the sub interface for // ROTER ON A STICK
        Dim cmd1 As OleDbCommand = New _
                  OleDbCommand("select * from frame_map inner join frame_ip on frame_ip.int_index = frame_map.ref where frame_map.encap_short ='dot1q'", _
                  Connection)
        Dim reader0 As OleDbDataReader = cmd1.ExecuteReader()
        checkforsubinterface = True
        Dim nxtdev_used As String
        nxtdev_used = ""
        Dim findtrunk As String
        Dim dev_no As Integer
        Dim samevlan As Boolean
        Dim trunkmode As Boolean
        ' reader0 stays open during this branch and is closed only after it.
        If reader0.HasRows Then
            Dim cmd_authnhmthd8 As OleDbCommand = New _
         OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no" & " " & _
                      "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=" & "[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? and next_hop_devname <>'UA'", _
        Connection)
            cmd_authnhmthd8.Parameters.AddWithValue("?", If(DestinationIp, ""))
            Dim reader_authnhmthd8 As OleDbDataReader = cmd_authnhmthd8.ExecuteReader()
            Dim samedev As String


            While (reader_authnhmthd8.Read())
                samedev = reader_authnhmthd8.Item(0)
                Dim samedev_int As String
                samedev_int = reader_authnhmthd8.Item(1)
                dev_no = reader_authnhmthd8.Item(3)


                ' The configuration variable is named after the neighbour's interface; for
                ' example, a next_hop_intname of "Fa0/1" gives "Fa0/1_trunk_opmode".
                findtrunk = samedev_int & "_trunk_opmode"
                Dim cmd As OleDbCommand = New _
        OleDbCommand("select * from device where Device_Name = ?", _
        Connection)
                cmd.Parameters.AddWithValue("?", If(samedev, ""))
                Dim reader As OleDbDataReader = cmd.ExecuteReader()
                ' deviceid has no initializer, so in VB it keeps the previous loop iteration's
                ' value (0 on the first) when the device lookup returns no row.
                Dim deviceid As Integer
                If reader.HasRows = True Then
                    reader.Read()
                    deviceid = reader.Item(0)
                End If
                reader.Close()
                If deviceid = 2 Then
                    If dev_no = 1 Then
                        ' Each row that qualifies (device id 2 and dev_no 1) overwrites
                        ' nxtdev_used, so the last qualifying neighbour decides.
                        nxtdev_used = functoret_trunkmode_forswitch(findtrunk, samedev)
                    End If

                End If
            End While
            reader_authnhmthd8.Close()
            ' The exact lowercase value "trunk" is required; any other value, or no qualifying
            ' neighbour, gives False.
            If nxtdev_used = "trunk" Then
                trunkmode = True
            Else
                trunkmode = False
            End If


        Else
            samevlan = checkforsamevlan()
        End If
        reader0.Close()
        If trunkmode = True Or samevlan = True Then
            checkforsubinterface = True
        Else
            checkforsubinterface = False
        End If

    End Function
    ''' <summary>
    ''' Reads the swvblestbl row whose Config_Variable equals findtrunk and returns the value in the
    ''' column whose name equals nxtdev_used, ignoring case. Only the first row is examined. With no
    ''' row or no matching column, it returns Nothing, which VB string comparison treats as equal to
    ''' "".
    ''' </summary>
    Private Function functoret_trunkmode_forswitch(ByVal findtrunk As String, ByVal nxtdev_used As String) As String
        Dim dataAdapter2 As OleDbDataAdapter
        Dim table2 As DataTable
        table2 = New DataTable
        dataAdapter2 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dataAdapter2.SelectCommand.Parameters.AddWithValue("?", If(findtrunk, ""))
        dataAdapter2.Fill(table2)
        If table2.Rows.Count > 0 Then


            For Each row2 As DataRow In table2.Rows
                For Each column2 As DataColumn In table2.Columns
                    If StrComp(column2.ColumnName, nxtdev_used, vbTextCompare) = 0 Then
                        functoret_trunkmode_forswitch = row2(column2)
                        Exit For
                    End If
                Next
                Exit For
            Next
        End If
        ' The rows are cleared only after the result has been copied into the return value.
        table2.Rows.Clear()

    End Function
    ''' <summary>
    ''' Used when no dot1q mapping exists, and only while vlan_info has at least one row; otherwise
    ''' the initial True is returned. It reads the VLAN number of the neighbour port beside
    ''' deviceused and of the neighbour port beside the interface holding DestinationIp1, in both
    ''' cases only for neighbours with device id 2. Both numbers must be equal and trunking between
    ''' the two neighbours must be enabled. For example, VLAN 10 on both sides with trunking enabled
    ''' gives True, while 10 against 20 gives False.
    ''' </summary>
    Private Function checkforsamevlan() As Boolean
        Dim cmdtrunk As OleDbCommand = New _
                OleDbCommand("select * from vlan_info", _
                Connection)
        Dim readertrunk As OleDbDataReader = cmdtrunk.ExecuteReader()
        Dim findvlan As String


        Dim srcvlan_num As Integer
        Dim desvlan_num As Integer

        Dim deviceid As Integer
        Dim nxtdev_used As String
        nxtdev_used = ""
        Dim nxtdev_used2 As String
        nxtdev_used2 = ""
        Dim nxtdev_used11 As String
        nxtdev_used11 = ""
        Dim nxtdev_used21 As String
        checkforsamevlan = True
        Dim trunkingenabled As Boolean
        trunkingenabled = True
        If readertrunk.HasRows = True Then

            Dim cmd_authnhmthd1B As OleDbCommand = New _
                OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no" & " " & _
                             "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=" & _
                             "[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA' ", _
                Connection)
            cmd_authnhmthd1B.Parameters.AddWithValue("?", If(deviceused, ""))
            Dim reader_authnhmthd1B As OleDbDataReader = cmd_authnhmthd1B.ExecuteReader()

            ' Each row overwrites the neighbour name, so the last next-hop row of deviceused is
            ' what reaches checkfor_trunking_enabled_betswitches, even when its device id is not
            ' 2.
            While (reader_authnhmthd1B.Read())
                nxtdev_used = reader_authnhmthd1B.Item(0)
                nxtdev_used2 = reader_authnhmthd1B.Item(1)
                Dim dev_no As Integer
                dev_no = reader_authnhmthd1B.Item(3)
                ' The VLAN variable name is built from the neighbour interface; for example,
                ' "Fa0/2" gives "Fa0/2_vlan".
                findvlan = nxtdev_used2 & "_vlan"

                deviceid = fetch_deviceid(nxtdev_used)
                If deviceid = 2 Then
                    srcvlan_num = srcvlan_numfor_switch(findvlan, nxtdev_used)
                End If


            End While
            reader_authnhmthd1B.Close()

            ' The destination side is found by address (DestinationIp1) rather than by device
            ' name.
            Dim cmd_authnhmthd1C As OleDbCommand = New _
                OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no" & " " & _
                             "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=" & _
                             "[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? and next_hop_devname <>'UA'", _
                Connection)
            cmd_authnhmthd1C.Parameters.AddWithValue("?", If(DestinationIp1, ""))
            Dim reader_authnhmthd1C As OleDbDataReader = cmd_authnhmthd1C.ExecuteReader()

            While (reader_authnhmthd1C.Read())
                nxtdev_used11 = reader_authnhmthd1C.Item(0)
                nxtdev_used21 = reader_authnhmthd1C.Item(1)
                Dim dev_no As Integer
                dev_no = reader_authnhmthd1C.Item(3)
                findvlan = nxtdev_used21 & "_vlan"
                deviceid = fetch_deviceid(nxtdev_used11)
                If deviceid = 2 Then
                    desvlan_num = srcvlan_numfor_switch(findvlan, nxtdev_used11)
                End If


            End While
            reader_authnhmthd1C.Close()
            trunkingenabled = checkfor_trunking_enabled_betswitches(nxtdev_used, nxtdev_used11)
            ' When neither side finds a neighbour with device id 2, both numbers remain 0 and
            ' compare equal, so trunkingenabled alone decides.
            If srcvlan_num = desvlan_num And trunkingenabled = True Then
                checkforsamevlan = True
            Else
                checkforsamevlan = False

            End If

        End If
        readertrunk.Close()

    End Function
    ''' <summary>
    ''' For each of the two named devices, it reads their non-"UA" next hops. For every next hop
    ''' with device id 2, it records that neighbour interface's trunk mode together with the
    ''' neighbour's VTP password and domain, and the last such neighbour wins. The result becomes
    ''' False only when both trunk modes were found. In that case it also needs either a VTP
    ''' password or domain mismatch, or a mode other than "trunk".
    ''' </summary>
    Private Function checkfor_trunking_enabled_betswitches(ByVal nxtdev_used As String, ByVal nxtdev_used1 As String) As Boolean
        Dim srcdevname As String
        srcdevname = ""
        Dim nxt_int As String
        Dim deviceid As Integer
        Dim nowviatrunk As String
        Dim srctrunkmode As String
        srctrunkmode = ""
        Dim srcvtppass As String
        srcvtppass = ""
        Dim srcvtpdomain As String
        srcvtpdomain = ""
        Dim nxtdevname1 As String
        nxtdevname1 = ""
        Dim nxt_int1 As String
        nxt_int1 = ""
        Dim deviceid1 As Integer
        Dim nowviatrunk1 As String
        nowviatrunk1 = ""
        Dim nxttrunkmode As String
        nxttrunkmode = ""
        Dim srcvtpdomain1 As String
        srcvtpdomain1 = ""
        Dim srcvtppass1 As String
        srcvtppass1 = ""

        checkfor_trunking_enabled_betswitches = True
        Dim cmd_authnhmthd1B As OleDbCommand = New _
    OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip" & " " & _
                 "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=" & _
                 "[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", _
    Connection)
        cmd_authnhmthd1B.Parameters.AddWithValue("?", If(nxtdev_used, ""))
        Dim reader_authnhmthd1B As OleDbDataReader = cmd_authnhmthd1B.ExecuteReader()

        While (reader_authnhmthd1B.Read())
            srcdevname = reader_authnhmthd1B.Item(0)
            nxt_int = reader_authnhmthd1B.Item(1)
            deviceid = fetch_deviceid(srcdevname)
            If deviceid = 2 Then
                nowviatrunk = nxt_int & "_trunk_opmode"
                srctrunkmode = functoret_trunkmode_forswitch(nowviatrunk, srcdevname)
                srcvtppass = fetch_vtppass(srcdevname)
                srcvtpdomain = fetch_vtpdomainname(srcdevname)

            End If

        End While
        reader_authnhmthd1B.Close()

        Dim cmd_authnhmthd1C As OleDbCommand = New _
            OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip" & " " & _
                         "FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=" & _
                         "[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname<> 'UA'", _
            Connection)
        cmd_authnhmthd1C.Parameters.AddWithValue("?", If(nxtdev_used1, ""))
        Dim reader_authnhmthd1C As OleDbDataReader = cmd_authnhmthd1C.ExecuteReader()

        While (reader_authnhmthd1C.Read())
            nxtdevname1 = reader_authnhmthd1C.Item(0)
            nxt_int1 = reader_authnhmthd1C.Item(1)
            deviceid1 = fetch_deviceid(nxtdevname1)
            If deviceid1 = 2 Then
                nowviatrunk1 = nxt_int1 & "_trunk_opmode"
                nxttrunkmode = functoret_trunkmode_forswitch(nowviatrunk1, nxtdevname1)
                srcvtppass1 = fetch_vtppass(nxtdevname1)
                srcvtpdomain1 = fetch_vtpdomainname(nxtdevname1)
            End If


        End While
        reader_authnhmthd1C.Close()
        ' A missing mode, whether "" or Nothing, skips the comparison and leaves the initial True.
        ' For example, "trunk" against "access" with equal VTP settings gives False.
        If srctrunkmode <> "" And nxttrunkmode <> "" Then
            If srcvtppass = srcvtppass1 And srcvtpdomain = srcvtpdomain1 And (srctrunkmode = "trunk" And nxttrunkmode = "trunk") Then
                checkfor_trunking_enabled_betswitches = True
            Else
                checkfor_trunking_enabled_betswitches = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the 'vtp_domain' value in the column named exactly strdevname; StrComp here uses
    ''' binary comparison, so the case must match. Only the first row is read, and no match returns
    ''' "".
    ''' </summary>
    Private Function fetch_vtpdomainname(ByVal strdevname As String) As String
        Dim dataAdapter1 As OleDbDataAdapter
        Dim table1 As DataTable
        table1 = New DataTable
        fetch_vtpdomainname = ""
        dataAdapter1 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_domain' ", Connection)
        dataAdapter1.Fill(table1)
        For Each row1 As DataRow In table1.Rows
            For Each column1 As DataColumn In table1.Columns
                If StrComp(column1.ColumnName, strdevname) = 0 Then
                    fetch_vtpdomainname = row1(column1)
                    Exit For
                End If
            Next
            Exit For
        Next


    End Function
    ''' <summary>
    ''' Returns the 'vtp_pass' value in the column named exactly strdevname's counterpart devname,
    ''' case-sensitive. With no outer exit, every returned row is scanned and the last matching
    ''' value is kept; no match returns "".
    ''' </summary>
    Private Function fetch_vtppass(ByVal devname As String) As String
        Dim table1 As DataTable
        table1 = New DataTable
        Dim dataAdapter1 As OleDbDataAdapter
        fetch_vtppass = ""
        dataAdapter1 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_pass' ", Connection)
        dataAdapter1.Fill(table1)

        For Each row1 As DataRow In table1.Rows
            For Each column1 As DataColumn In table1.Columns

                If StrComp(column1.ColumnName, devname) = 0 Then
                    fetch_vtppass = row1(column1)
                    Exit For
                End If
            Next

        Next
    End Function



    ''' <summary>
    ''' Returns the VLAN number stored in the swvblestbl row named by fndvlannum, in the column
    ''' matching nxtdev_used without regard to case, converted to Integer on return. For example,
    ''' the row "Fa0/2_vlan" with column SW1 holding "10" gives 10. No row or no column gives 0.
    ''' </summary>
    Private Function srcvlan_numfor_switch(ByVal fndvlannum As String, ByVal nxtdev_used As String) As Integer
        Dim dataAdapter1 As OleDbDataAdapter
        Dim table1 As DataTable
        table1 = New DataTable
        dataAdapter1 = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        dataAdapter1.SelectCommand.Parameters.AddWithValue("?", If(fndvlannum, ""))
        dataAdapter1.Fill(table1)
        If table1.Rows.Count > 0 Then


            For Each row1 As DataRow In table1.Rows
                For Each column1 As DataColumn In table1.Columns
                    If StrComp(column1.ColumnName, nxtdev_used, vbTextCompare) = 0 Then
                        srcvlan_numfor_switch = row1(column1)
                        Exit For
                    End If
                Next
                ' Only the first matching row is read.
                Exit For
            Next
        End If

    End Function

End Module
