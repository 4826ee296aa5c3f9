' Simulates switch and router CLI commands against an OLE DB database: adding and deleting VLANs,
' reading and writing the VTP mode, enabling routing protocols on networks, OSPF stub areas,
' static MAC entries and telnet reachability. Module-level state carries input and results:
' deviceused, query_rec and CommandWords come in, and response, prompt, ping_success and
' CommandFound go out. The per-device settings table swvblestbl has one column per device name and
' rows keyed by Config_Variable, so several methods scan columns for the one matching deviceused.
' The telnet handlers turn a target into addresses, expand each through mast_lookup and try
' route_ping from each source device, stopping at the first success; src_dev and start_dev are set
' during that search and cleared afterwards. procto_store_protcolused must run before
' condto_endisprotocols, because the latter reads prot_used.
Partial Module modswitchsim

    ''' <summary>
    ''' vlancmd is the whole command line, and vlancmd1 and vlancmd2 are its first two words. "vlan
    ''' N" or a four-word "vlan N x NAME" adds VLAN N for the current device, while "no vlan N"
    ''' removes it and resets every port that used it. The outcome text goes to the module-level
    ''' response.
    ''' </summary>
    Public Sub vlan_add(ByVal vlancmd As String, ByVal vlancmd1 As String, ByVal vlancmd2 As String)
        Dim vlan_ind As Boolean
        Dim vlan_num As Integer
        Dim vlan_name As String = ""
        Dim dev_id, len1 As Integer
        Dim vlncmds() As String
        Dim cmd As OleDb.OleDbCommand
        Dim Resd As OleDb.OleDbDataReader
        ' Device id comes from functoret_finddeviceid and is 0 when the device name is in neither
        ' lookup table.
        dev_id = functoret_finddeviceid()
        vlncmds = Split(vlancmd, " ")
        len1 = 0
        If vlancmd1 = "vlan" Then
            ' For the two-word form, the name is the number padded to four digits. For 5, len1 is
            ' 1, the loop runs for cnt 1..3 and adds three zeros, giving VLAN0005; 100 gets one
            ' zero (VLAN0100); a number of five or more digits gets none.
            If UBound(vlncmds) = 1 Then
                ' Assigning the word to an Integer converts it implicitly, so a non-numeric VLAN
                ' number raises a conversion exception here.
                vlan_num = vlncmds(1)
                vlan_name = CStr(vlan_num)
                len1 = Len(vlan_name)
                For cnt = len1 To 3
                    vlan_name = "0" + vlan_name
                Next
                vlan_name = "VLAN" + vlan_name
            ElseIf UBound(vlncmds) = 3 Then
                vlan_num = vlncmds(1)
                vlan_name = vlncmds(3)
            End If
            ' Every vlan_info row is read and filtered in code: column 0 must equal the VLAN
            ' number and column 2 the device id, so the same number may exist on other devices.
            cmd = New OleDb.OleDbCommand("SELECT * from vlan_info", Connection)
            Resd = cmd.ExecuteReader
            vlan_ind = False
            While (Resd.Read())
                If vlan_num = Resd.Item(0) And dev_id = Resd.Item(2) Then
                    vlan_ind = True
                    Exit While
                End If
            End While
            Resd.Close()
            ' VLAN 1 is refused as the default, and an existing number is refused. Otherwise a row
            ' goes into vlan_info and a matching row into pvst_info, with both keyed by device id
            ' and VLAN number and the text values passed as parameters.
            If vlan_ind = False And vlan_num <> 1 Then
                cmd = New OleDb.OleDbCommand("INSERT INTO vlan_info (vlan_num,vlan_name,ref_dev) VALUES ( " & vlan_num & ",?," & dev_id & ")", Connection)
                cmd.Parameters.AddWithValue("?", vlan_name)
                cmd.ExecuteNonQuery()
                cmd = New OleDb.OleDbCommand("insert into pvst_info(devnum,devname,vlan_num,vlan_name) values(" & dev_id & ",?," & vlan_num & ",?)", Connection)
                cmd.Parameters.AddWithValue("?", deviceused)
                cmd.Parameters.AddWithValue("?", vlan_name)
                cmd.ExecuteNonQuery()
                response = "VLAN  " & vlan_num & "  added" & vbCrLf & "    Name: " & vlan_name
            ElseIf vlan_ind = False And vlan_num = 1 Then
                response = "VLAN " & vlan_num & "is the default vlan give a different number"
            ElseIf vlan_ind = True Then
                response = "This Vlan number already exists,give a different number"
            End If
        ElseIf vlancmd1 = "no" And vlancmd2 = "vlan" Then
            vlan_num = vlncmds(2)
            cmd = New OleDb.OleDbCommand("SELECT * from vlan_info  ", Connection)
            Resd = cmd.ExecuteReader
            vlan_ind = False
            While (Resd.Read())
                If vlan_num = Resd.Item(0) And dev_id = Resd.Item(2) Then
                    vlan_ind = True
                    Exit While
                End If
            End While
            Resd.Close()
            ' The rows are deleted only when the VLAN was found, but the port reset below runs in
            ' either case.
            If vlan_ind = True Then
                cmd = New OleDb.OleDbCommand("DELETE * from vlan_info where vlan_num = " & vlan_num & " and ref_dev=" & dev_id, Connection)
                cmd.ExecuteNonQuery()
                cmd = New OleDb.OleDbCommand("DELETE * from pvst_info where vlan_num = " & vlan_num & " and devnum=" & dev_id, Connection)
                cmd.ExecuteNonQuery()
            End If
            'updating swvblestbl table to show the deletion of these vlan from all interfaces
            Dim dt As New DataTable
            Dim cnt As Integer
            ' Each of the twelve FastEthernet0/N ports has its VLAN stored in a row named like
            ' FastEthernet0/3_vlan.
            For cnt = 1 To 12
                int_port = "FastEthernet0/" & cnt & "_vlan"
                Dim myda As New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
                Dim current_vlan As Integer
                Dim current_int As String = ""
                ' Fill appends to the same DataTable on each pass, so the rows are cleared at the
                ' end of each port to keep one port's data from leaking into the next, while the
                ' columns stay from the first fill.
                myda.Fill(dt)
                For Each dr As DataRow In dt.Rows
                    For Each dc As DataColumn In dt.Columns
                        ' The device's column is matched case-insensitively. If that port is on
                        ' the deleted VLAN, it is set back to 1. Only the first row and the first
                        ' matching column are examined.
                        Select Case StrComp(dc.ColumnName, deviceused, vbTextCompare)
                            Case 0
                                current_int = dc.ColumnName
                                current_vlan = dr(dc)
                                If current_vlan = vlan_num Then
                                    ' update the table
                                    cmd = New OleDb.OleDbCommand("UPDATE " & swvblestbl & " SET " & current_int & " = 1 where Config_Variable = '" & int_port & "' ", Connection)
                                    cmd.ExecuteNonQuery()
                                End If
                                Exit For
                        End Select
                    Next
                    Exit For
                Next
                dt.Rows.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Looks up dev_no for deviceused in SwitchDeviceTable. If no row matches, it falls back to the
    ''' first column of the device table matched on Device_Name, and returns 0 when neither has a
    ''' row.
    ''' </summary>
    Private Function functoret_finddeviceid() As Integer
        Dim dev_id As Integer = 0
        Dim Resd As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", deviceused)
        Resd = cmd.ExecuteReader()
        If Resd.HasRows Then
            Resd.Read()
            dev_id = Resd.Item(0)
        Else
            Resd.Close()
            cmd = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd.Parameters.AddWithValue("?", deviceused)
            Resd = cmd.ExecuteReader()
            If Resd.HasRows Then
                Resd.Read()
                dev_id = Resd.Item(0)
            End If
        End If
        Resd.Close()
        Return dev_id
    End Function

    ''' <summary>
    ''' Returns False only when the device's vtp_mode value equals client, ignoring case, and True
    ''' for any other value. With no vtp_mode row or no matching column, the unassigned Boolean's
    ''' default False is returned.
    ''' </summary>
    Private Function vtpmode_check() As Boolean
        Dim col As String
        Dim vtp_mode As Boolean
        Dim dt As New DataTable
        Dim myda As New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        myda.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                col = dc.ColumnName
                Select Case StrComp(col, deviceused, vbTextCompare)
                    Case 0
                        If StrComp(dr(dc), "client", vbTextCompare) = 0 Then
                            vtp_mode = False
                        Else
                            vtp_mode = True
                        End If
                        Exit For
                End Select
            Next
            Exit For
        Next
        Return vtp_mode
    End Function

    ''' <summary>
    ''' Writes mode into the vtp_mode row of the column named after the current device. The column
    ''' name is concatenated into the SQL, while the value is a parameter.
    ''' </summary>
    Private Sub vtpmode_insert(ByVal mode As String)
        Dim dt As New DataTable
        Dim col As String = ""
        ' The whole table is filled here only to read its column names.
        Dim myda As New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl, Connection)
        myda.Fill(dt)
        For Each dc As DataColumn In dt.Columns
            col = dc.ColumnName
            Select Case StrComp(col, deviceused, vbTextCompare)
                Case 0
                    Exit For
            End Select
        Next
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("UPDATE " & swvblestbl & " SET " & col & " = ? where Config_Variable = 'vtp_mode' ", Connection)
        cmd.Parameters.AddWithValue("?", mode)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Parses a network command held in query_rec. For rip, eigrp and bgp only "network X" is
    ''' accepted, and any extra word sets CommandFound False. For ospf at least five words are
    ''' needed: the wildcard mask comes from index 2 and the area from index 4, with index 3 not
    ''' checked.
    ''' </summary>
    Private Sub condto_endisprotocols()
        Dim network_commands() As String
        network_commands = Split(query_rec, " ")
        network_num = network_commands(1)
        If prot_used = "r" Or prot_used = "e" Or prot_used = "b" Then
            If UBound(network_commands) > 1 Then
                CommandFound = False
            Else
                ' The numeric literals 0 and 0 are converted to the String wild_mask and the
                ' Integer area_id parameters.
                protocol_enable(network_num, 0, 0)
            End If
        ElseIf prot_used = "o" Then
            If UBound(network_commands) < 4 Then
                CommandFound = False
            Else
                wild_mask = network_commands(2)
                area_id = network_commands(4)
                protocol_enable(network_num, wild_mask, area_id)
            End If
        End If
    End Sub

    Private Sub protocol_enable(ByVal given_net_num As String, Optional ByVal wild_mask As String = "", Optional ByVal area_id As Integer = 0)
        Dim Resd1 As OleDb.OleDbDataReader
        Dim mycmd1 As OleDb.OleDbCommand
        Dim i As Integer = 0
        Dim source_sw, ip_addr, mask, res_net As String
        Dim dareair() As String
        Dim res_nwnum(3) As String
        Dim sourcesw() As String
        Dim dareair2(3) As String
        source_sw = deviceused
        ' Joins the device table to the IP table on dev_no = ref to list the current device's
        ' addresses and masks.
        mycmd1 = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        mycmd1.Parameters.AddWithValue("?", deviceused)
        Resd1 = mycmd1.ExecuteReader()
        While Resd1.Read()
            ip_addr = Resd1.Item(1)
            mask = Resd1.Item(2)
            dareair = Split(ip_addr, ".")
            sourcesw = Split(mask, ".")
            ' Only addresses with four dot-separated parts are processed. The mask is indexed with
            ' the same positions, so it must also have four parts.
            If UBound(dareair) = 3 Then
                For i = 0 To UBound(dareair)
                    res_nwnum(i) = CLng(dareair(i)) And CLng(sourcesw(i))
                Next
                res_net = res_nwnum(0) & "." & res_nwnum(1) & "." & res_nwnum(2) & "." & res_nwnum(3)
                If prot_used = "o" Then
                ElseIf prot_used = "r" Then
                    If given_net_num = res_net Then
                        ' The update is keyed by the address alone, not by the device.
                        mycmd1 = New OleDb.OleDbCommand("UPDATE " & swiptbl & " SET  nw_protocol  = 'r' where ip = ? ", Connection)
                        mycmd1.Parameters.AddWithValue("?", ip_addr)
                        mycmd1.ExecuteNonQuery()
                    End If
                End If
            End If
        End While
        Resd1.Close()
    End Sub

    ''' <summary>
    ''' Maps the second command word to a one-letter protocol code. An unrecognised word leaves
    ''' prot_used unchanged.
    ''' </summary>
    Private Sub procto_store_protcolused()
        If CommandWords(1) = "rip" Then
            prot_used = "r"
        ElseIf CommandWords(1) = "ospf" Then
            prot_used = "o"
        ElseIf CommandWords(1) = "eigrp" Then
            prot_used = "e"
        ElseIf CommandWords(1) = "bgp" Then
            prot_used = "b"
        End If
    End Sub

    ''' <summary>
    ''' Parses "area A ..." from query_rec, with area_id taken from the second word. A three-word
    ''' stub command requests type S, and a fourth word no-summary requests type T. For
    ''' virtual-link, the fourth word is read as a device id into a local only.
    ''' </summary>
    Private Sub condfor_areacommand()
        Dim area_commands() As String
        area_commands = Split(query_rec, " ")
        area_id = area_commands(1)
        If CommandWords(2) = "virtual-link" Then
            Dim device_id As Integer
            device_id = area_commands(3)
        ElseIf CommandWords(2) = "stub" Then
            If UBound(area_commands) = 2 Then
                'no-summary is not mentioned, so switch area type to "S"
                response = stub_area_enable(area_id, "S")
            ElseIf CommandWords(3) = "no-summary" Then
                'no-summary is mentioned, so switch area type to "T"
                response = stub_area_enable(area_id, "T")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Area 0 returns a refusal message. Any other area looks up the current device's dev_no,
    ''' taking the first row if there is one.
    ''' </summary>
    Private Function stub_area_enable(ByVal area_id As Integer, ByVal area_type As String) As String
        Dim dev_id As Integer
        Dim Resd As OleDb.OleDbDataReader
        If area_id = 0 Then
            stub_area_enable = "Backbone area(Area 0) cannot be set as stub type"
        Else
            Dim cmd As OleDb.OleDbCommand
            cmd = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no] FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("?", deviceused)
            Resd = cmd.ExecuteReader()
            If Resd.HasRows Then
                Resd.Read()
                dev_id = Resd.Item(0)
            End If
            Resd.Close()
        End If
    End Function

    Private Function virtual_link_check(ByVal area_id As Integer, ByVal device_id As String) As String

    End Function

    ''' <summary>
    ''' Splits the command on single spaces and takes fixed positions: index 2 as the MAC, index 4
    ''' as the VLAN number and index 7 as the ports. The row is stored with type static, so a
    ''' command with a different word layout maps the wrong words.
    ''' </summary>
    Private Sub mac_add(ByVal maccmd As String)

        Dim mac_addr, ports, vlansp() As String
        Dim vla_num As Integer
        Dim cmd As OleDb.OleDbCommand

        vlansp = Split(maccmd, " ")
        mac_addr = vlansp(2)
        vla_num = vlansp(4)
        ports = vlansp(7)
        cmd = New OleDb.OleDbCommand("INSERT INTO mac_addr (vla_num,mac_addr,type,ports) VALUES (" & vla_num & ", ?,'static',?)", Connection)
        cmd.Parameters.AddWithValue("?", mac_addr)
        cmd.Parameters.AddWithValue("?", ports)
        cmd.ExecuteNonQuery()

    End Sub

    Private Sub procfor_telnet()
        Dim inp As String
        Dim host_name As String
        Dim ip_ind As Integer
        Dim temp_str() As String
        temp_str = Split(query_rec, " ")
        inp = temp_str(1)
        host_name = temp_str(1)
        ip_ind = InStr(inp, ".")
        If ip_ind = 0 Then
            'the given information is a hostname
            host_name = hostname_resolve(host_name)
            ' ping_success is cleared before the reachability search, on both paths.
            ping_success = False
            Dim dvid As Integer = 0
            dvid = fetch_deviceid(host_name)
            If dvid = 2 Then
                'if given hostname is a switch
                condfor_telnetwhen_devind_istwo(host_name)
            Else
                condfor_telnetwhen_devind_isnot_two(host_name)
            End If
        Else
            'the given information is an ipaddress
            ping_success = False
            procfor_telnet_whenipaddresstyped(inp)
        End If
    End Sub

    ''' <summary>
    ''' When dev_used_ind is not 1, each source device from mast_rout_lookup is tried in turn. For
    ''' each one the address is expanded through mast_lookup and every listed address is pinged;
    ''' when the list is empty the address itself is pinged. The search stops at the first success.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped(ByVal ip_add As String)
        Dim eth_net_list(0), sw_net_temp(0) As String
        If dev_used_ind <> 1 Then
            eth_net_list = mast_rout_lookup()

            ' The lookup arrays keep index 0 as an empty placeholder, so UBound > 0 means at least
            ' one real entry, and the loops start at 1.
            If UBound(eth_net_list) > 0 Then
                For i = 1 To UBound(eth_net_list)
                    src_dev = eth_net_list(i)
                    start_dev = eth_net_list(i)
                    Dim temp_hostname As String
                    temp_hostname = ip_add
                    sw_net_temp = mast_lookup(ip_add)

                    If UBound(sw_net_temp) > 0 Then
                        For k = 1 To UBound(sw_net_temp)
                            ip_add = sw_net_temp(k)
                            ping_success = route_ping(ip_add)
                            If ping_success Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_ping(ip_add)
                    End If
                    If ping_success Then
                        Exit For
                    End If
                Next
            End If
        Else
            'dev_used_ind code==> "1" for Router
            procfor_telnet_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub

    ''' <summary>
    ''' The current device is the only source here. Only addresses returned by mast_lookup are
    ''' pinged, so an empty list leaves ping_success at the False set by the caller. On failure the
    ''' error text is set and the prompt becomes # for dev_used_ind 1 or : for 3.
    ''' </summary>
    Private Sub procfor_telnet_whenipaddresstyped_forrouter(ByVal ip_add As String)
        src_dev = deviceused
        start_dev = deviceused
        Dim temp_hostname As String
        Dim sw_net_temp(0) As String
        temp_hostname = ip_add

        sw_net_temp = mast_lookup(ip_add)

        If UBound(sw_net_temp) > 0 Then
            For k = 1 To UBound(sw_net_temp)
                ip_add = sw_net_temp(k)
                ping_success = route_ping(ip_add)
                If ping_success Then
                    Exit For
                End If
            Next
        End If

        If ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If
        src_dev = ""
        start_dev = ""
    End Sub

    ''' <summary>
    ''' Reads every address recorded for host_name and skips empty or UA values. Each usable address
    ''' runs the same source-device search as a typed address, and the loop ends at the first
    ''' address that pings. chh records whether any usable address existed, so that both the
    ''' no-address case and the unreachable case yield the error response.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_isnot_two(ByVal host_name As String)
        Dim ipaddr As String
        Dim mycmd As OleDb.OleDbCommand
        Dim Resd As OleDb.OleDbDataReader
        Dim chh As Boolean
        Dim eth_net_list(0), sw_net_temp(0) As String
        Dim i As Integer
        mycmd = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        mycmd.Parameters.AddWithValue("?", host_name)
        Resd = mycmd.ExecuteReader
        chh = False
        While (Resd.Read())

            If Resd.Item(1) <> "" And Resd.Item(1) <> "UA" Then
                ipaddr = Resd.Item(1)
                chh = True

                If dev_used_ind <> 1 Then
                    eth_net_list = mast_rout_lookup()

                    If UBound(eth_net_list) > 0 Then
                        For i = 1 To UBound(eth_net_list)
                            src_dev = eth_net_list(i)
                            start_dev = eth_net_list(i)
                            Dim temp_hostname As String
                            temp_hostname = ipaddr
                            sw_net_temp = mast_lookup(ipaddr)

                            If UBound(sw_net_temp) > 0 Then
                                For k = 1 To UBound(sw_net_temp)
                                    ipaddr = sw_net_temp(k)
                                    ping_success = route_ping(ipaddr)
                                    If ping_success Then
                                        Exit For
                                    End If
                                Next
                            Else
                                ping_success = route_ping(ipaddr)
                            End If
                            If ping_success Then
                                Exit For
                            End If
                        Next
                    End If
                Else
                    src_dev = deviceused
                    start_dev = deviceused
                    Dim temp_hostname As String
                    temp_hostname = ipaddr

                    sw_net_temp = mast_lookup(ipaddr)

                    If UBound(sw_net_temp) > 0 Then
                        For k = 1 To UBound(sw_net_temp)
                            ipaddr = sw_net_temp(k)
                            ping_success = route_ping(ipaddr)
                            If ping_success Then
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

            ' Ends the scan of the host's address rows once one address has been reached.
            If ping_success Then
                Exit While
            End If

        End While

        Resd.Close()

        If chh = False Or ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If

        src_dev = ""
        start_dev = ""
    End Sub

    ''' <summary>
    ''' A switch's single address comes from its FastEthernet1_ip_address setting. Empty, UA or
    ''' Unassigned (ignoring case) counts as no address, and then glb_bln stays False and the error
    ''' response is set. Unlike the typed-address path, nothing is pinged directly when mast_lookup
    ''' returns no entries.
    ''' </summary>
    Private Sub condfor_telnetwhen_devind_istwo(ByVal host_name As String)
        Dim ipaddr As String
        Dim glb_bln As Boolean
        Dim eth_net_list(0), sw_net_temp(0) As String

        ipaddr = functo_ret_switchipaddress(host_name)

        If ipaddr <> "" And ipaddr <> "UA" And StrComp(ipaddr, "Unassigned", vbTextCompare) <> 0 Then
            glb_bln = True
            If dev_used_ind <> 1 Then
                eth_net_list = mast_rout_lookup()

                If UBound(eth_net_list) > 0 Then
                    For i = 1 To UBound(eth_net_list)
                        src_dev = eth_net_list(i)
                        start_dev = eth_net_list(i)
                        Dim temp_hostname As String
                        temp_hostname = ipaddr
                        sw_net_temp = mast_lookup(ipaddr)

                        If UBound(sw_net_temp) > 0 Then
                            For k = 1 To UBound(sw_net_temp)
                                ipaddr = sw_net_temp(k)
                                ping_success = route_ping(ipaddr)
                                If ping_success Then
                                    Exit For
                                End If
                            Next
                        End If
                        If ping_success Then
                            Exit For
                        End If
                    Next
                End If
            Else
                src_dev = deviceused
                start_dev = deviceused
                Dim temp_hostname As String
                temp_hostname = ipaddr

                sw_net_temp = mast_lookup(ipaddr)

                If UBound(sw_net_temp) > 0 Then
                    For k = 1 To UBound(sw_net_temp)
                        ipaddr = sw_net_temp(k)
                        ping_success = route_ping(ipaddr)
                        If ping_success Then
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        If glb_bln = False Or ping_success = False Then
            response = "% Unrecognized host or address, or protocol not running."
            If dev_used_ind = 1 Then
                prompt = "#"
            ElseIf dev_used_ind = 3 Then
                prompt = ":"
            End If
        End If

        src_dev = ""
        start_dev = ""
    End Sub

    ''' <summary>
    ''' Collects column 3 of every sw_riplist row whose sub_dev is the current device into a list
    ''' starting at index 1. Two matching rows give an array of length 3 with UBound 2, and no rows
    ''' give just the empty placeholder.
    ''' </summary>
    Private Function mast_rout_lookup() As String()
        Dim mycmd1 As OleDb.OleDbCommand
        Dim Resd1 As OleDb.OleDbDataReader
        Dim src_dev_list(0) As String
        Dim indx As Integer
        src_dev_list(0) = ""
        mycmd1 = New OleDb.OleDbCommand("SELECT * from sw_riplist where sub_dev = ? ", Connection)
        mycmd1.Parameters.AddWithValue("?", deviceused)
        Resd1 = mycmd1.ExecuteReader()
        indx = 1
        While (Resd1.Read())
            ReDim Preserve src_dev_list(indx)
            src_dev_list(indx) = Resd1.Item(3)
            indx = indx + 1
        End While
        Resd1.Close()
        Return src_dev_list
    End Function

    ''' <summary>
    ''' Reads the device's FastEthernet1_ip_address from the first matching row. The column name is
    ''' compared with =, which under the default binary comparison is case-sensitive. Returns an
    ''' empty string when there is no row or no column.
    ''' </summary>
    Private Function functo_ret_switchipaddress(ByVal host_name As String) As String
        functo_ret_switchipaddress = ""
        Dim dt As New DataTable
        Dim myda As New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        myda.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If dc.ColumnName = host_name Then
                    functo_ret_switchipaddress = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function

    ''' <summary>
    ''' Same lookup as the address function, but for the FastEthernet1_dec_mask row, with the same
    ''' empty-string result when nothing matches.
    ''' </summary>
    Private Function functo_ret_switchmaskaddress(ByVal host_name As String) As String
        functo_ret_switchmaskaddress = ""
        Dim dt As New DataTable
        Dim myda As New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        myda.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If dc.ColumnName = host_name Then
                    functo_ret_switchmaskaddress = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function

    ''' <summary>
    ''' True only when the device's FastEthernet1_shutdown value is exactly up. A missing row, a
    ''' missing column or any other value gives False.
    ''' </summary>
    Private Function functo_ret_switch_interfacestate(ByVal host_name As String) As Boolean
        Dim temp_tr As String = ""
        functo_ret_switch_interfacestate = False
        Dim dt As New DataTable
        Dim myda As New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_shutdown' ", Connection)
        myda.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If dc.ColumnName = host_name Then
                    temp_tr = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
        If temp_tr = "up" Then
            functo_ret_switch_interfacestate = True
        End If
    End Function

    ''' <summary>
    ''' For each eth_iplist row whose sub_ip equals the given address, finds the device owning that
    ''' row's first-column address and then that device's nat_status. An entry is kept when NAT is
    ''' off or absent, or when the owner is the current src_dev, so callers must set src_dev first.
    ''' The result is a list starting at index 1 with index 0 as an empty placeholder.
    ''' </summary>
    Private Function mast_lookup(ByVal ip_add As String) As String()
        Dim sw_net_list(0) As String
        Dim sub_ip As String
        Dim mycmd As OleDb.OleDbCommand
        Dim Resd, Resd1 As OleDb.OleDbDataReader
        Dim inxd As Integer
        sw_net_list(0) = ""
        mycmd = New OleDb.OleDbCommand("SELECT * from eth_iplist where sub_ip = ? ", Connection)
        mycmd.Parameters.AddWithValue("?", ip_add)
        Resd = mycmd.ExecuteReader()
        Dim bln_eth_stat As Boolean
        inxd = 1
        While (Resd.Read())
            sub_ip = Resd.Item(0)
            mycmd = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ?  ", Connection)
            mycmd.Parameters.AddWithValue("?", sub_ip)
            Resd1 = mycmd.ExecuteReader
            Dim sw_dev As String = ""
            If Resd1.HasRows Then
                Resd1.Read()
                sw_dev = Resd1.Item(0)
            End If
            Resd1.Close()

            mycmd = New OleDb.OleDbCommand("SELECT nat_status FROM " & tbl_nat_dev & " where dev_name = ?  ", Connection)
            mycmd.Parameters.AddWithValue("?", sw_dev)
            Resd1 = mycmd.ExecuteReader()
            bln_eth_stat = False
            If Resd1.HasRows Then
                Resd1.Read()
                ' The stored nat_status is converted to Boolean, and a device with no status row
                ' keeps False and is therefore included.
                bln_eth_stat = Resd1.Item(0)
            End If
            Resd1.Close()

            If bln_eth_stat = False Or sw_dev = src_dev Then
                ReDim Preserve sw_net_list(inxd)
                sw_net_list(inxd) = Resd.Item(0)
                inxd = inxd + 1
            End If

        End While
        Resd.Close()
        Return sw_net_list
    End Function

End Module
