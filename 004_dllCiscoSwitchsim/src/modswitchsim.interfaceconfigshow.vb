' Renders switch show-command style text for the simulated device, and each routine leaves its
' finished text in buffer1, replacing what was there. Per-device settings come from the table
' named by swvblestbl through Connection. A row is picked by its Config_Variable key, and the
' value is read from the column whose name matches deviceused, ignoring case. The FastEthernet
' helpers each return 12 entries, with index i for port i+1, and disp_switchintdet combines them
' with fixed text. The counters and version texts never touch the database.
Imports System.Data.OleDb


Partial Module modswitchsim

    ''' <summary>
    ''' Builds the interface listing: a Vlan 1 block, then one block per FastEthernet port, all
    ''' sharing the counters text from tmpintcont. The Vlan 1 state words come from the
    ''' FastEthernet1_line and FastEthernet1_prot keys, held in the variables named hostname and
    ''' ip_address.
    ''' </summary>
    Private Sub disp_switchintdet()
        'To display interface details in switchmode
        Dim hostname, ip_address, comp_mtod_details As String
        Dim inte_propty As String

        inte_propty = ""
        Dim intfname As Integer
        Dim modtble As New DataTable

        'Fetching vlan 1 state
        hostname = ""
        ip_address = ""

        ' Only the first returned row is read, and within it only the column named like
        ' deviceused. If the key has no row or there is no such column, hostname stays empty and
        ' the Vlan line shows a blank state.
        Dim cmd8 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_line' ", Connection)
        cmd8.Fill(modtble)
        For Each itme As DataRow In modtble.Rows
            For Each itme_col As DataColumn In modtble.Columns
                ' vbTextCompare makes the column match case-insensitive, so a deviceused of SW1
                ' finds a column named sw1.
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    hostname = itme(itme_col)
                    Exit For
                End If
            Next
            ' Leaving after the first row means any duplicate Config_Variable rows are ignored.
            Exit For
        Next
        ' The same DataTable is reused for the next query, so its rows must be cleared or the next
        ' loop would read this old first row again.
        modtble.Rows.Clear()

        Dim cmd9 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_prot' ", Connection)
        cmd9.Fill(modtble)
        For Each itme As DataRow In modtble.Rows
            For Each itme_col As DataColumn In modtble.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    ip_address = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next

        'Fecth complined info method details
        comp_mtod_details = tmpintcont()


        'Fetching fastethernet details
        Dim fasteth_line(), fasteth_status() As String
        ' Each helper returns a 12-element array where index 0 is port 1. The loop below indexes
        ' all five arrays by the same position, so they must stay the same length.
        fasteth_line = fnd_fastethlinestate()
        fasteth_status = fnd_fastethprotstate()
        Dim fasteth_dupty() As String

        fasteth_dupty = fnd_fasteth_duplextype()

        Dim fasteth_spd(), fasteth_phyaddr() As String
        fasteth_spd = fnd_fasteth_speed()
        fasteth_phyaddr = fetchportaddr()
        Dim intfnm As Integer
        intfnm = 1


        Dim tmpvar9, tmpvar10 As String
        ' The Vlan 1 block ends with the counters text plus an extra line break, while the port
        ' blocks below get the counters text with no extra break.
        tmpvar9 = "Vlan 1 is " & hostname & " , line protocol is " & ip_address & vbCrLf & " Hardware is CPU Interface, address is 0005.7428.6123 (bia  0005.7428.6123)" & vbCrLf & " MTU 1500 bytes, BW 1000000 Kbit, DLY 10 usec," & vbCrLf & "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf & " Auto-duplex, Auto-speed" & vbCrLf & comp_mtod_details & vbCrLf
        tmpvar10 = tmpvar9

        ' UBound of the line-state array is 11, giving 12 passes. intfnm runs one ahead of
        ' intfname, so pass 0 prints FastEthernet0/1.
        For intfname = 0 To UBound(fasteth_line)
            ' A port whose key has no value leaves its array slot as Nothing, which concatenates
            ' as empty text, e.g. "FastEthernet0/5 is  , line protocol is".
            tmpvar9 = "FastEthernet0/" & intfnm & " is " & fasteth_line(intfname) & " , line protocol is " & fasteth_status(intfname) & vbCrLf & " Hardware is Fast Ethernet, address is  " & fasteth_phyaddr(intfname) & " (bia " & fasteth_phyaddr(intfname) & ")" & vbCrLf & " MTU 1500 bytes, BW 10000 Kbit, DLY 1000 usec," & vbCrLf & "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf & fasteth_dupty(intfname) & " -duplex ," & fasteth_spd(intfname) & " -speed" & vbCrLf & comp_mtod_details
            inte_propty = inte_propty & tmpvar9
            intfnm = intfnm + 1
        Next
        ' The port blocks are appended after the Vlan 1 block kept in tmpvar10.
        tmpvar10 += inte_propty
        ' Assigning rather than appending means any earlier contents of buffer1 are replaced.
        buffer1 = tmpvar10 & vbCrLf
    End Sub

    ''' <summary>
    ''' Reads the speed setting for ports 1 to 12, from key FastEthernet0/1_speed through
    ''' FastEthernet0/12_speed. count1 is the array slot and f_count the port number, always one
    ''' apart; e.g. count1 = 4 reads FastEthernet0/5_speed into slot 4. The loop ends once count1
    ''' passes 11, after exactly 12 queries.
    ''' </summary>
    Private Function fnd_fasteth_speed() As String()
        Dim fnd_farray(11) As String
        Dim tmp_txt As String
        Dim count1, f_count As Integer
        Dim modtble As New DataTable
        f_count = 1
        count1 = 0
        Do
            tmp_txt = "FastEthernet0/" & f_count & "_speed"
            ' The key is passed as a positional OleDb parameter, so the "?" name given to
            ' AddWithValue only matters for order.
            Dim cmd11 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            cmd11.SelectCommand.Parameters.AddWithValue("?", tmp_txt)
            cmd11.Fill(modtble)
            For Each itme As DataRow In modtble.Rows
                For Each itme_col As DataColumn In modtble.Columns
                    If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        ' The cell is converted to String on assignment, so a null cell in the
                        ' device column would fail the conversion rather than leave the slot
                        ' empty.
                        fnd_farray(count1) = itme(itme_col)
                        Exit For
                    End If
                Next
                Exit For
            Next
            f_count = f_count + 1
            ' Clearing before the next Fill keeps the first-row read on this port's row. Without
            ' it, later ports could repeat an earlier port's value.
            modtble.Rows.Clear()
            count1 = count1 + 1
        Loop Until count1 > 11
        fnd_fasteth_speed = fnd_farray
    End Function

    ''' <summary>
    ''' Returns 12 fixed address strings in the same index order as the lookup helpers. They are not
    ''' read from the database, so every device shows the same addresses.
    ''' </summary>
    Private Function fetchportaddr() As String()

        Dim addr_arry(11) As String

        addr_arry(0) = "0005.6231.2512"
        addr_arry(1) = "0005.3287.1045"
        addr_arry(2) = "0005.6213.5612"
        addr_arry(3) = "0005.8123.4578"
        addr_arry(4) = "0005.7946.4876"
        addr_arry(5) = "0005.8475.2548"
        addr_arry(6) = "0005.2987.9871"
        addr_arry(7) = "0005.4894.2187"
        addr_arry(8) = "0005.8974.3014"
        addr_arry(9) = "0005.6710.9127"
        addr_arry(10) = "0005.7732.8847"
        addr_arry(11) = "0005.6698.4475"

        fetchportaddr = addr_arry
    End Function

    ''' <summary>
    ''' Same 12-port lookup as fnd_fasteth_speed, using the _dtype suffix. disp_switchintdet prints
    ''' each entry followed by " -duplex".
    ''' </summary>
    Private Function fnd_fasteth_duplextype() As String()

        Dim fnd_farray(11) As String
        Dim tmp_txt As String
        Dim count1, f_count As Integer
        Dim modtble As New DataTable
        f_count = 1
        count1 = 0
        Do
            tmp_txt = "FastEthernet0/" & f_count & "_dtype"
            Dim cmd11 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            cmd11.SelectCommand.Parameters.AddWithValue("?", tmp_txt)
            cmd11.Fill(modtble)
            For Each itme As DataRow In modtble.Rows
                For Each itme_col As DataColumn In modtble.Columns
                    If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        fnd_farray(count1) = itme(itme_col)
                        Exit For
                    End If
                Next
                Exit For
            Next
            f_count = f_count + 1
            modtble.Rows.Clear()
            count1 = count1 + 1
        Loop Until count1 > 11
        fnd_fasteth_duplextype = fnd_farray
    End Function

    ''' <summary>
    ''' Same 12-port lookup with the _prot suffix, supplying the line-protocol word for each port
    ''' block.
    ''' </summary>
    Private Function fnd_fastethprotstate() As String()

        Dim fnd_farray(11) As String
        Dim tmp_txt As String
        Dim count1, f_count As Integer
        Dim modtble As New DataTable
        f_count = 1
        count1 = 0
        Do
            tmp_txt = "FastEthernet0/" & f_count & "_prot"
            Dim cmd11 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            cmd11.SelectCommand.Parameters.AddWithValue("?", tmp_txt)
            cmd11.Fill(modtble)
            For Each itme As DataRow In modtble.Rows
                For Each itme_col As DataColumn In modtble.Columns
                    If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        fnd_farray(count1) = itme(itme_col)
                        Exit For
                    End If
                Next
                Exit For
            Next
            f_count = f_count + 1
            modtble.Rows.Clear()
            count1 = count1 + 1
        Loop Until count1 > 11
        fnd_fastethprotstate = fnd_farray
    End Function

    ''' <summary>
    ''' Same 12-port lookup with the _line suffix. Its upper bound sets how many port blocks
    ''' disp_switchintdet prints.
    ''' </summary>
    Private Function fnd_fastethlinestate() As String()

        Dim fnd_farray(11) As String
        Dim tmp_txt As String
        Dim count1, f_count As Integer
        Dim modtble As New DataTable
        f_count = 1
        count1 = 0
        Do
            tmp_txt = "FastEthernet0/" & f_count & "_line"
            Dim cmd11 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            cmd11.SelectCommand.Parameters.AddWithValue("?", tmp_txt)
            cmd11.Fill(modtble)
            For Each itme As DataRow In modtble.Rows
                For Each itme_col As DataColumn In modtble.Columns
                    If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        fnd_farray(count1) = itme(itme_col)
                        Exit For
                    End If
                Next
                Exit For
            Next
            f_count = f_count + 1
            modtble.Rows.Clear()
            count1 = count1 + 1
        Loop Until count1 > 11
        fnd_fastethlinestate = fnd_farray
    End Function
    ''' <summary>
    ''' Returns a constant block of counters and queue statistics, with every line ending in vbCrLf.
    ''' disp_switchintdet appends it after each interface.
    ''' </summary>
    Private Function tmpintcont() As String
        Dim tmpvar9 As String
        tmpvar9 = " Encapsulation ARPA, loopback not set" & vbCrLf _
                    & " ARP type: ARPA, ARP Timeout 04:00:00" & vbCrLf _
                    & " Last input 02:29:44, output never, output hang never" & vbCrLf _
                    & " Last clearing of " & Chr(34) & "show interface" & Chr(34) & "counters never" & vbCrLf _
                    & " Input queue: 0/75/0/0 (size/max/drops/flushes); Total output drops: 0" & vbCrLf _
                    & " Queueing strategy: fifo" & vbCrLf _
                    & " Output queue :0/40 (size/max)" & vbCrLf _
                    & " 5 minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf _
                    & " 5 minute output rate 0 bits/sec, 0 packets/sec" & vbCrLf _
                    & "     269 packets input, 71059 bytes, 0 no buffer" & vbCrLf _
                    & "     Received 6 broadcasts, 0 runts, 0 giants, 0 throttles" & vbCrLf _
                    & "     0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored" & vbCrLf _
                    & "     7290 packets output, 429075 bytes, 0 underruns" & vbCrLf _
                    & "     0 output errors, 3 interface resets" & vbCrLf _
                    & "     0 output buffer failures, 0 output buffers swapped out" & vbCrLf

        tmpintcont = tmpvar9
    End Function
    ''' <summary>
    ''' Shows switchport details for one port. pnum is inserted untyped into both keys and the Name
    ''' line, so a pnum of 0/3 reads FastEthernet0/3_trunk_opmode and prints "Name: Fa0/3".
    ''' </summary>
    Private Sub disp_switch_portdet(ByVal pnum)
        Dim trunk_mode, acc_mode As String
        Dim cmd1 As String
        Dim modtbe_trun As New DataTable

        'Fetching switch operational mode
        trunk_mode = ""
        acc_mode = ""
        cmd1 = "FastEthernet" & pnum & "_trunk_opmode"
        ' If either key is missing for the device, its mode line prints with an empty value, since
        ' both variables start as empty strings.
        Dim cmd5 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        cmd5.SelectCommand.Parameters.AddWithValue("?", cmd1)
        cmd5.Fill(modtbe_trun)
        For Each itme As DataRow In modtbe_trun.Rows
            For Each itme_col As DataColumn In modtbe_trun.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    trunk_mode = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Cleared so the admode query below reads its own row instead of the opmode row.
        modtbe_trun.Rows.Clear()


        'Fetching Switch administrator mode
        cmd1 = "FastEthernet" & pnum & "_trunk_admode"
        Dim cmd6 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        cmd6.SelectCommand.Parameters.AddWithValue("?", cmd1)
        cmd6.Fill(modtbe_trun)
        For Each itme As DataRow In modtbe_trun.Rows
            For Each itme_col As DataColumn In modtbe_trun.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    acc_mode = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' Only the two mode lines vary; every other line is fixed text, and the result replaces
        ' buffer1.
        buffer1 = "Name: Fa" & pnum & vbCrLf _
                & "Switchport: Enabled" & vbCrLf _
                & "Administrative mode: " & acc_mode & vbCrLf _
                & "Operational mode: " & trunk_mode & vbCrLf _
                & "Administrative Trunking Encapsulation: dot1q" & vbCrLf _
                & "Negotiation of Trunking: On" & vbCrLf _
                & "Access Mode VLAN: 1 (default)" & vbCrLf _
                & "Trunking Native Mode VLAN: 1 (default)" & vbCrLf _
                & "Trunking VLANs Enabled: ALL" & vbCrLf _
                & "Pruning VLANs Enabled: 2-1001" & vbCrLf _
                & "Protected: false" & vbCrLf _
                & "Voice vlan: none (Inactive)" & vbCrLf _
                & "Appliance trust: none" & vbCrLf

    End Sub

    ''' <summary>
    ''' Writes a fixed version banner into buffer1; nothing in it depends on the device or the
    ''' database.
    ''' </summary>
    Private Sub disp_switch_versdet()
        Dim tmpvar1 As String
        tmpvar1 = "Cisco Internetwork Operating System Software" & vbCrLf & "IOS (tm) C2960S-24PS-L Software (C2960S-24PS-L-I6Q4L2-M) , Version 12.2, RELEASE SOFTWARE" & vbCrLf & "Copyright (c) 2004-2007 by Cisco System Inc." & vbCrLf & "ROM: Bootstrap program is C2960S-24PS-L boot loader" & vbCrLf & "Switch uptime is 2 minutes" & vbCrLf & "System image file is " & Chr(34) & "flash:C2960S-24PS-L.bin" & Chr(34) & vbCrLf & "Cisco WS-C2960S-24 (RC32300) processor (revision L0) woth 20957K bytes of memory." & vbCrLf & "Last reset from system-reset" & vbCrLf & "12 FastEthernet/IEEE 802.3 interface(s)" & vbCrLf & "32K bytes of non-volatile configuration memory." & vbCrLf & "Base ethernet MAC Address: 00:0A:42:C1:8A:3D" & vbCrLf & "Model number: WS-C2960S-24PS-L-12" & vbCrLf & "Configuration register is 0xF" & vbCrLf

        buffer1 = tmpvar1
    End Sub

    ''' <summary>
    ''' Builds four port tables for trunk ports in one pass over ports 1 to 12. The modes go in
    ''' buffer1, and the allowed, active and forwarding VLAN lists go in tmpvar2 to tmpvar4. They
    ''' are joined at the end with blank lines between them. Ports whose _trunk_opmode value is not
    ''' "trunk" add no rows, so with no trunk ports only the four headers remain.
    ''' </summary>
    Private Sub disp_switcginterfacetrunkdet()
        Dim indx As Integer
        Dim tmpvar2, tmpvar3, tmpvar4 As String
        tmpvar2 = ""
        tmpvar3 = ""
        tmpvar4 = ""
        Dim modtble_trun As New DataTable
        buffer1 = "Port    Mode    Enacpsulation    Status    Native vlan"
        tmpvar2 = "Port    vlans allowed on trunk"
        tmpvar3 = "Port    vlans allowed and active in management domain "
        tmpvar4 = "Port    vlans in spanning tree forwarding state and not pruned"
        indx = 1

        Do
            Dim tmpvar5 As String

            ' int_port is not local to this routine; after the loop it is left holding the port 12
            ' key.
            int_port = "FastEthernet0/" & indx & "_trunk_opmode"
            Dim cmd5 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            cmd5.SelectCommand.Parameters.AddWithValue("?", int_port)
            cmd5.Fill(modtble_trun)
            For Each itme As DataRow In modtble_trun.Rows
                For Each itme_col As DataColumn In modtble_trun.Columns
                    If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        ' Any other value, including an empty one, leaves the inner loop without
                        ' adding a row for this port.
                        If CStr(itme(itme_col)) <> "trunk" Then
                            Exit For
                        End If
                        tmpvar5 = "fa0/" & indx
                        ' Space pads the port name to 8 columns: "fa0/1" is 5 characters, so 3
                        ' spaces follow, and "fa0/10" gets 2. The encapsulation column is padded
                        ' to 17 with 11 spaces after "802.1q".
                        buffer1 = buffer1 & vbCrLf & tmpvar5 & Space(8 - Len(tmpvar5)) & "on      " & "802.1q" & Space(17 - Len("802.1q")) & "trunking      " & "1"
                        tmpvar2 = tmpvar2 & vbCrLf & tmpvar5 & Space(8 - Len(tmpvar5)) & "1-4094"
                        tmpvar3 = tmpvar3 & vbCrLf & tmpvar5 & Space(8 - Len(tmpvar5)) & "1"
                        tmpvar4 = tmpvar4 & vbCrLf & tmpvar5 & Space(8 - Len(tmpvar5)) & "1"
                        Exit For
                    End If
                Next
                Exit For
            Next
            modtble_trun.Rows.Clear()
            indx = indx + 1
        Loop Until indx > 12
        ' Each of the four tables is separated by a blank line, and the result replaces buffer1
        ' because it was started by assignment above.
        buffer1 = buffer1 & vbCrLf & vbCrLf & tmpvar2 & vbCrLf & vbCrLf & tmpvar3 & vbCrLf & vbCrLf & tmpvar4 & vbCrLf

    End Sub

    ''' <summary>
    ''' Assembles a running-config listing. It has fixed header lines, the hostname, tmpvar8 from
    ''' fetchenandsecretpass, and one interface block per port from fetch_switchportdet. It ends
    ''' with the Vlan 1 block of address, mask and shutdown values, then the gateway, banner and
    ''' line settings.
    ''' </summary>
    Private Sub disp_switch_running_config()
        Dim tmpvar1, tmpvar2, int_varset, int_ipaddr As String
        tmpvar1 = ""
        tmpvar2 = ""
        Dim cnt9 As Integer
        Dim modtble As New DataTable
        Dim hostname, ip_address, dec_mask, shut_down As String
        Dim tmpvar4, tmpvar5, tmpvar6 As String
        Dim tmpvar7, tmpvar8, tmpvar9, tmpvar10, int_varset1 As String

        int_ipaddr = ""
        int_varset = ""
        hostname = ""
        ip_address = ""
        dec_mask = ""
        shut_down = ""

        tmpvar4 = ""
        tmpvar5 = ""
        tmpvar6 = ""
        tmpvar7 = ""
        tmpvar8 = ""
        tmpvar9 = ""
        tmpvar10 = ""
        int_varset1 = ""

        tmpvar4 = fetch_bannerdet()
        tmpvar5 = fetch_defgatewaydet()
        tmpvar6 = fetchlineconsolpass1()
        tmpvar7 = fetch_linevtypass()
        tmpvar8 = fetchenandsecretpass()

        ' An empty or "Unassigned" banner becomes an empty string. It is still followed by vbCrLf
        ' below, so the listing keeps a blank line where the banner would be.
        If tmpvar4 <> "" And tmpvar4 <> "Unassigned" Then
            tmpvar4 = "banner motd # " & tmpvar4 & " #"
        Else
            tmpvar4 = ""
        End If

        ' Same rule for the default gateway: a stored value GW becomes "ip default-gateway GW",
        ' while "Unassigned" yields an empty line.
        If tmpvar5 <> "" And tmpvar5 <> "Unassigned" Then
            tmpvar5 = "ip default-gateway " & tmpvar5
        Else
            tmpvar5 = ""
        End If


        'Fetching hostname
        Dim cmd5 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        ' Hostname, address, mask and shutdown are read with the same first-row, deviceused-column
        ' pattern; any missing key leaves its value empty.
        cmd5.Fill(modtble)
        For Each itme As DataRow In modtble.Rows
            For Each itme_col As DataColumn In modtble.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    hostname = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next
        modtble.Rows.Clear()


        'Fetching ipaddr details
        int_ipaddr = "FastEthernet1_ip_address"
        Dim cmd6 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_ipaddr & "' ", Connection)
        cmd6.Fill(modtble)
        For Each itme As DataRow In modtble.Rows
            For Each itme_col As DataColumn In modtble.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    ip_address = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next
        modtble.Rows.Clear()

        'Fetching decmask details
        int_varset = "FastEthernet1_dec_mask"
        Dim cmd7 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_varset & "' ", Connection)
        cmd7.Fill(modtble)
        For Each itme As DataRow In modtble.Rows
            For Each itme_col As DataColumn In modtble.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    dec_mask = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next
        modtble.Rows.Clear()

        'Fetching shutdown details
        int_varset1 = "FastEthernet1_shutdown"
        Dim cmd8 As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_varset1 & "' ", Connection)
        ' The table is not cleared after this last lookup because it is not read again.
        cmd8.Fill(modtble)
        For Each itme As DataRow In modtble.Rows
            For Each itme_col As DataColumn In modtble.Columns
                If StrComp(itme_col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    shut_down = itme(itme_col)
                    Exit For
                End If
            Next
            Exit For
        Next


        ' The hostname value is printed on its own line, after a separate "HostName" line.
        tmpvar1 = "Building configuration..." & vbCrLf & _
                  "Current configuration:" & vbCrLf & _
                  "!" & vbCrLf & _
                  "Version 12.2" & vbCrLf & _
                  "no service pad" & vbCrLf & _
                  "service timestamps debug uptime" & vbCrLf & _
                  "service timestamps log uptime" & vbCrLf & _
                  "no service password-encryption!" & vbCrLf & _
                  "HostName" & vbCrLf & _
                  hostname & vbCrLf & _
                  "!" & vbCrLf & _
                  tmpvar8 & vbCrLf & "!" & vbCrLf & _
                  "ip subnet - zero" & vbCrLf & _
                  "!" & vbCrLf & _
                  "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & _
                  "!" & vbCrLf & _
                  "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & _
                  "!" & vbCrLf

        ' Fetch Fastethernet info
        For cnt9 = 1 To 12
            Dim tmpvar11 As String
            ' Ports are numbered 1 to 12 here, matching the 12 ports the array helpers read.
            tmpvar11 = fetch_switchportdet(cnt9)
            tmpvar10 = "interface FastEthernet0/" & cnt9 & vbCrLf & "no ip address" & vbCrLf & tmpvar11 & vbCrLf & "!" & vbCrLf
            tmpvar9 = tmpvar9 & tmpvar10
        Next
        ' ip_address, dec_mask and shut_down each appear on their own line after their label
        ' lines. shut_down is printed exactly as stored, with no mapping.
        tmpvar2 = "interface Vlan 1" & vbCrLf & _
                   "ip address" & vbCrLf & ip_address & vbCrLf & _
                   "mask address" & vbCrLf & dec_mask & vbCrLf & _
                   "no ip route-cache" & vbCrLf & shut_down & vbCrLf & "!" & vbCrLf & tmpvar5 & vbCrLf & "ip classless" & vbCrLf & _
                   "no ip http server" & vbCrLf & tmpvar4 & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & tmpvar6 & vbCrLf & _
                   "line aux 0" & vbCrLf & tmpvar7 & vbCrLf & "!" & vbCrLf & _
                   "no scheduler allocate" & vbCrLf & "end"
        tmpvar9 = tmpvar9 & tmpvar2
        tmpvar1 = tmpvar1 & tmpvar9
        ' The whole listing replaces buffer1, with one trailing line break after "end".
        buffer1 = tmpvar1 & vbCrLf
    End Sub


End Module
