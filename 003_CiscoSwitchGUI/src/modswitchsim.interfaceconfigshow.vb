' Builds the text a simulated switch prints for its show commands, with each routine writing its
' finished output into the shared buffer1. Settings come from the table named by swvblestbl: rows
' are keyed by Config_Variable and each device has its own column, and the column whose name
' matches deviceused supplies the value. Usually only the first matching row is read. VLAN counts
' and listings come from the vlan_info table, while VTP mode, the domain check and the device
' index come from helper routines called here. Routines that call ExecuteReader need Connection
' already open, whereas a data adapter's Fill opens a closed connection by itself.
Imports System.Data.OleDb


Partial Module modswitchsim

    ''' <summary>
    ''' Shows switchport details for one port, with pnum joined after "FastEthernet" to form the
    ''' keys. A pnum of "0/5" would look up "FastEthernet0/5_trunk_opmode" and
    ''' "FastEthernet0/5_trunk_admode". Only these two modes come from stored data; every other
    ''' output line is fixed text, and a missing key leaves its mode blank.
    ''' </summary>
    Private Sub disp_switch_portdet(ByVal pnum As Object)
        Dim tmodetbl As DataTable = New DataTable
        Dim fetch_val1, tmode, tacmode As String
        tmode = "" : tacmode = ""
        Dim row1 As DataRow
        Dim col As DataColumn
        fetch_val1 = "FastEthernet" & pnum & "_trunk_opmode"
        Dim fda As OleDbDataAdapter = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ?", Connection)
        fda.SelectCommand.Parameters.AddWithValue("@Config_Variable", fetch_val1)
        fda.Fill(tmodetbl)
        For Each row1 In tmodetbl.Rows
            For Each col In tmodetbl.Columns
                ' Device columns are matched by name without regard to case, so this picks the
                ' current device's value out of all the device columns in the row.
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmode = row1.Item(col)
                    Exit For
                End If
            Next
            ' Leaves after the first row, so if several rows share the key only the first one
            ' counts.
            Exit For
        Next
        ' Emptying the rows is needed before the second Fill. The table keeps its columns, and
        ' without this the new row would be appended after the old one, so the loop below would
        ' read the operating mode again.
        tmodetbl.Rows.Clear()
        fetch_val1 = "FastEthernet" & pnum & "_trunk_admode"
        fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ?", Connection)
        fda.SelectCommand.Parameters.AddWithValue("@Config_Variable", fetch_val1)
        fda.Fill(tmodetbl)
        For Each row1 In tmodetbl.Rows
            For Each col In tmodetbl.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tacmode = row1.Item(col)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' The administrative mode and the operational mode read above are placed on their own
        ' lines, and the rest of the block is constant.
        buffer1 = "Name: Fa" & pnum & vbCrLf & _
         "Switchport: Enabled" & vbCrLf & _
         "Administrative mode: " & tacmode & vbCrLf & _
         "Operational mode: " & tmode & vbCrLf & _
         "Administrative Trunking Encapsulation: dot1q" & vbCrLf & _
         "Negotiation of Trunking: On" & vbCrLf & _
         "Access Mode VLAN: 1 (default)" & vbCrLf & _
         "Trunking Native Mode VLAN: 1 (default)" & vbCrLf & _
         "Trunking VLANs Enabled: ALL" & vbCrLf & _
         "Pruning VLANs Enabled: 2-1001" & vbCrLf & _
         "Protected: false" & vbCrLf & _
         "Voice vlan: none (Inactive)" & vbCrLf & _
         "Appliance trust: none"

        buffer1 += vbCrLf

    End Sub

    ''' <summary>
    ''' Returns a fixed version banner with nothing read from the database, so every device shows
    ''' the same text.
    ''' </summary>
    Private Sub disp_switch_versdet()
        buffer1 = "Cisco Internetwork Operating System Software" + vbCrLf + _
         "IOS (tm) C2960S-24PS-L Software (C2960S-24PS-L-I6Q4L2-M) , Version 12.2, RELEASE SOFTWARE" + vbCrLf + _
         "Copyright (c) 2004-2007 by Cisco System Inc." + vbCrLf + _
         "ROM: Bootstrap program is C2960S-24PS-L boot loader" + vbCrLf + _
         "Switch uptime is 2 minutes" + vbCrLf + _
         "System image file is ""flash:C2960S-24PS-L.bin""" + vbCrLf + _
         "Cisco WS-C2960S-24 (RC32300) processor (revision L0) woth 20957K bytes of memory." + vbCrLf + _
         "Last reset from system-reset" + vbCrLf + _
         "12 FastEthernet/IEEE 802.3 interface(s)" + vbCrLf + _
         "32K bytes of non-volatile configuration memory." + vbCrLf + _
         "Base ethernet MAC Address: 00:0A:42:C1:8A:3D" + vbCrLf + _
         "Model number: WS-C2960S-24PS-L-12" + vbCrLf + _
         "Configuration register is 0xF"
        buffer1 += vbCrLf
    End Sub

    ''' <summary>
    ''' Lists the ports whose stored operating mode is trunk, checking FastEthernet0/1 through 0/12
    ''' in order. It builds the main table and three follow-on sections side by side, so each trunk
    ''' port appears in all four.
    ''' </summary>
    Private Sub disp_switcginterfacetrunkdet()
        Dim i, iftype As Integer
        Dim str_head1, str_head2, str_head3 As String
        Dim modetype, iface As String
        str_head1 = "" : str_head2 = "" : str_head3 = ""
        Dim fda As OleDbDataAdapter
        Dim tmodetbl As DataTable = New DataTable
        Dim row As DataRow
        Dim col As DataColumn
        buffer1 = "Port    Mode    Enacpsulation    Status    Native vlan"
        str_head1 = "Port    vlans allowed on trunk"
        str_head2 = "Port    vlans allowed and active in management domain "
        str_head3 = "Port    vlans in spanning tree forwarding state and not pruned"
        For i = 1 To 12
            ' The key is built into int_port, which is not declared in this routine and is shared
            ' with the rest of the module.
            int_port = "FastEthernet0/" & i & "_trunk_opmode"
            fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
            fda.Fill(tmodetbl)
            iftype = 0
            For Each row In tmodetbl.Rows
                For Each col In tmodetbl.Columns
                    If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        modetype = row.Item(col)
                        ' Only the text "trunk" adds a line. Any other mode, or a port with no
                        ' row, adds nothing to the output.
                        If modetype = "trunk" Then
                            iface = "fa0/" & i
                            ' Padding keeps the columns aligned. Space(8 - Len(iface)) puts three
                            ' spaces after "fa0/1" and two after "fa0/12", so the next field
                            ' always starts at column 9. Space(17 - 6) puts eleven spaces after
                            ' "802.1q".
                            buffer1 += vbCrLf & iface & Space(8 - Len(iface)) & "on      " & "802.1q" & Space(17 - Len("802.1q")) & "trunking      " + "1"
                            str_head1 += vbCrLf & iface & Space(8 - Len(iface)) & "1-4094"
                            str_head2 += vbCrLf & iface & Space(8 - Len(iface)) & "1"
                            str_head3 += vbCrLf & iface & Space(8 - Len(iface)) & "1"
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            ' Clearing the rows on each pass lets the next port's Fill be read as the table's
            ' first row.
            tmodetbl.Rows.Clear()
        Next
        ' The sections are joined after the loop, each separated by a blank line. If no port is a
        ' trunk, only the four headings appear.
        buffer1 += vbCrLf + vbCrLf + str_head1 + vbCrLf + vbCrLf + str_head2 + vbCrLf + vbCrLf + str_head3 + vbCrLf
    End Sub

    ''' <summary>
    ''' Builds a running-config listing around fixed text from four stored values: the hostname and
    ''' the FastEthernet1 address, mask and shutdown entries. A key with no row leaves its value
    ''' empty in the output.
    ''' </summary>
    Private Sub disp_switch_running_config()
        Dim str_fetch_switch_name, ip_addr, dec_mask As String
        Dim str_ethipaddr, i_active As String
        Dim str_port As String
        Dim str_running_config, str_int_config As String
        str_fetch_switch_name = "" : ip_addr = "" : dec_mask = "" : i_active = "" : str_port = "" : str_running_config = "" : str_int_config = ""
        Dim table As DataTable = New DataTable
        Dim fda As OleDbDataAdapter
        Dim row As DataRow
        Dim col As DataColumn
        fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "hostname" & "' ", Connection)
        fda.Fill(table)
        For Each row In table.Rows
            For Each col In table.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    str_fetch_switch_name = row.Item(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Cleared before each new Fill so the loop reads the row for the new key rather than the
        ' previous one.
        table.Rows.Clear()
        fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_ip_address" & "' ", Connection)
        fda.Fill(table)
        For Each row In table.Rows
            For Each col In table.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    ip_addr = row.Item(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        table.Rows.Clear()
        fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_dec_mask" & "' ", Connection)
        fda.Fill(table)
        For Each row In table.Rows
            For Each col In table.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    dec_mask = row.Item(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        table.Rows.Clear()
        fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_shutdown" & "' ", Connection)
        fda.Fill(table)
        For Each row In table.Rows
            For Each col In table.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    i_active = row.Item(col)
                    Exit For
                End If
            Next
            Exit For
        Next

        str_running_config = "Building configuration..." & vbCrLf & _
                              "Current configuration:" & vbCrLf & _
                              "!" & vbCrLf & _
                              "Version 12.1" & vbCrLf & _
                              "no service pad" & vbCrLf & _
                              "service timestamps debug uptime" & vbCrLf & _
                              "service timestamps log uptime" & vbCrLf & _
                              "no service password-encryption!" & vbCrLf & _
                              "HostName" & vbCrLf & str_fetch_switch_name & vbCrLf & _
                              "!" & vbCrLf & _
                              "!" & vbCrLf & _
                              "ip subnet - zero" & vbCrLf & _
                              "!" & vbCrLf & _
                              "spanning-tree extend system-id" & vbCrLf & _
                              "!" & vbCrLf & _
                              "!" & vbCrLf & _
                              "spanning-tree extend system-id" & vbCrLf & _
                              "!" & vbCrLf & _
                              "!" & vbCrLf

        Dim i As Integer
        ' Every one of the twelve ports gets the same fixed stanza; no per-port settings are read
        ' here.
        For i = 1 To 12
            str_port = "interface FastEthernet0/" & i & vbCrLf & "no ip address" + vbCrLf + "!" + vbCrLf
            str_int_config += str_port
        Next
        ' The stored address, mask and shutdown value go into the Vlan 1 block, each on its own
        ' line after its label.
        str_ethipaddr = "interface Vlan 1" & vbCrLf & "ip address" & vbCrLf & ip_addr & vbCrLf & "mask address" & vbCrLf & dec_mask & vbCrLf & "no ip route-cache" & vbCrLf & i_active & vbCrLf & _
                        "!" & vbCrLf & "ip classless" & _
                        vbCrLf & "no ip http server" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf & "line con 0" & vbCrLf & "transport input none" & vbCrLf & "line aux 0" & vbCrLf & "line vty 0 15" & vbCrLf & _
                        "!" & vbCrLf & _
                         "no scheduler allocate" & vbCrLf & _
                         "end"
        str_int_config += str_ethipaddr

        ' The final text runs in this order: header, then port stanzas, then the Vlan 1 block and
        ' the closing lines.
        str_running_config += str_int_config
        buffer1 = str_running_config + vbCrLf
    End Sub

    ''' <summary>
    ''' Shows the stored startup-config text for the device as it is, or just a line break when
    ''' there is no such row.
    ''' </summary>
    Private Sub disp_switch_startupconfig()
        Dim st_cfg As String
        st_cfg = ""
        Dim table As DataTable = New DataTable
        Dim fda As OleDbDataAdapter
        Dim row As DataRow
        Dim col As DataColumn
        fda = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "startup-config" & "' ", Connection)
        fda.Fill(table)
        For Each row In table.Rows
            For Each col In table.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    st_cfg = row.Item(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        buffer1 = st_cfg + vbCrLf
    End Sub

    ''' <summary>
    ''' Builds the VTP status display. The VLAN count depends on the mode returned by findvtpmode
    ''' and, for client and server, also on vtpdomainpassmodecheck.
    ''' </summary>
    Private Sub disp_switch_vtpstatus()
        Dim domain_name, vtp_version, opermode, prunmode As String
        Dim vltcnt As Integer
        Dim check_val_score As Integer = 0
        vltcnt = 0
        ' The device index is used as the ref_dev filter, which limits a count to the VLANs
        ' recorded against this device.
        check_val_score = functoret_switchdevind()
        opermode = findvtpmode(deviceused)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        ' A client counts all VLANs only when the domain check passes, and otherwise reports 0. A
        ' server counts all VLANs when the check passes and only its own when it fails. A
        ' transparent switch always counts only its own. Any other mode string leaves the count at
        ' 0.
        If opermode = "client" Then
            If vtpdomainpassmodecheck() Then
                cmd = New OleDbCommand("select count(vlan_num) from vlan_info", Connection)
                reader = cmd.ExecuteReader
                reader.Read()
                vltcnt = reader.Item(0)
                reader.Close()
            End If
        ElseIf opermode = "server" Then
            If vtpdomainpassmodecheck() Then
                cmd = New OleDbCommand("select count(vlan_num) from vlan_info", Connection)
                reader = cmd.ExecuteReader
                reader.Read()
                vltcnt = reader.Item(0)
            Else
                cmd = New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & check_val_score, Connection)
                reader = cmd.ExecuteReader
                reader.Read()
                vltcnt = reader.Item(0)
            End If
            reader.Close()
        ElseIf opermode = "transparent" Then
            cmd = New OleDbCommand("select count(vlan_num) from vlan_info where ref_dev =" & check_val_score, Connection)
            reader = cmd.ExecuteReader
            reader.Read()
            vltcnt = reader.Item(0)
            reader.Close()
        End If

        domain_name = fetch_vtpdomainname(deviceused)
        prunmode = fetch_vtp_prun()
        ' Each label is padded to 32 characters before the colon, for example "VTP Version" (11)
        ' plus Space(21), or "Configuration Revision" (22) plus Space(10). The last-modified time
        ' is the current clock, not a stored value.
        vtp_version = "VTP Version" & Space(21) & ": 2" + vbCrLf + _
        "Configuration Revision" & Space(10) & ": " & conf_Rev & vbCrLf & _
        "Maximum VLANs supported locally" & Space(1) & ": 1005" & vbCrLf & _
        "Number of existing VLANs" & Space(8) & ": " & vltcnt & vbCrLf & _
        "VTP Operating Mode" & Space(14) & ": " & opermode & vbCrLf & _
        "VTP Domain Name" & Space(17) & ": " & domain_name & vbCrLf & _
        "VTP Pruning Mode" & Space(16) & ": " & prunmode & vbCrLf & _
        "VTP V2 Mode" & Space(21) & ": Disabled" & vbCrLf & _
        "VTP Traps Generation" & Space(12) & ": Disabled" & vbCrLf & _
        "MD5 digest" & Space(22) & ": <removed>" & vbCrLf & _
        "Configuration last modified by 0.0.0.0 at " & Date.Now.ToString("dd-MM-yy") & " " & Date.Now.ToString("HH:mm:ss")
        buffer1 = vtp_version + vbCrLf
    End Sub


    ''' <summary>
    ''' Reads the stored vtp_prun value for the device. Here the column name must match deviceused
    ''' with exact case. There is also no Exit For on the outer loop, so with several rows the last
    ''' match wins; with none, the result is empty.
    ''' </summary>
    Private Function fetch_vtp_prun() As String
        Dim str_prun As String = ""
        Dim table As DataTable = New DataTable()
        Dim row As DataRow
        Dim col As DataColumn
        Dim fda As OleDbDataAdapter = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "vtp_prun" & "' ", Connection)
        fda.Fill(table)
        For Each row In table.Rows
            For Each col In table.Columns
                If StrComp(col.ColumnName, deviceused, vbBinaryCompare) = 0 Then
                    str_prun = row.Item(col)
                    Exit For
                End If
            Next
        Next
        Return str_prun
    End Function

    ''' <summary>
    ''' Builds a port-to-VLAN table for ports 1 to 12. Each port's stored VLAN is kept only if
    ''' vlan_info holds that VLAN number.
    ''' </summary>
    Private Sub disp_switch_vlanmembershipdet()
        Dim str_head1, str_head2 As String
        Dim count_val As Integer = 0
        Dim i As Integer
        Dim str_fetch_var As String
        ' Slot i-1 holds port i's VLAN and only slots 0 to 11 are used. A port with no stored row
        ' keeps the default 0.
        Dim intvlans(15) As Integer
        Dim fetch_vlan_num As Integer
        Dim table As DataTable = New DataTable
        Dim vlan_name As String
        fetch_vlan_num = 0
        ' str_head1 is reused, first as the column header and then as the dashed rule, so
        ' str_head2 ends up as header, line break, rule.
        str_head1 = "Port      VLAN    Membership Type"
        str_head2 = str_head1
        str_head1 = "-------------------------------"
        str_head2 += vbCrLf & str_head1

        For i = 1 To 12
            str_fetch_var = "FastEthernet0/" & i & "_vlan"
            Dim fad As OleDbDataAdapter = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & str_fetch_var & "' ", Connection)
            fad.Fill(table)
            For Each row As DataRow In table.Rows
                For Each col As DataColumn In table.Columns
                    If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        intvlans(count_val) = row.Item(col)
                        Dim query As String = "select * from vlan_info where vlan_num = " & intvlans(count_val)
                        Dim cmd As New OleDbCommand(query, Connection)
                        Dim reader As OleDbDataReader = cmd.ExecuteReader
                        If reader.HasRows Then
                            reader.Read()
                            fetch_vlan_num = reader.Item(0)
                            vlan_name = reader.Item(1)
                        End If
                        reader.Close()
                        ' A stored VLAN that matches the number read from vlan_info is kept;
                        ' otherwise the port is shown in VLAN 1.
                        If intvlans(count_val) = Val(fetch_vlan_num) Then
                            intvlans(count_val) = fetch_vlan_num
                        Else
                            intvlans(count_val) = 1
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            ' count_val advances for every port, even one with no row, so the slots stay aligned
            ' with the port numbers.
            count_val += 1
            table.Rows.Clear()
        Next

        For i = 1 To 12
            ' Each line pads the port and the VLAN to ten characters. Port 3 in VLAN 10 gives "3",
            ' nine spaces, "10", eight spaces, then "Static".
            str_head1 = CStr(i) + Space(10 - Len(CStr(i))) + CStr(intvlans(i - 1)) + Space(10 - Len(CStr(intvlans(i - 1)))) + "Static"
            str_head2 += vbCrLf & str_head1
        Next
        buffer1 = str_head2 + vbCrLf
    End Sub

    ''' <summary>
    ''' Builds the VLAN listing. The default part comes from disp_defvlandet, using the trunk data
    ''' from functoret_trunkmode, and then at most one mode-specific part is filled according to the
    ''' VTP mode.
    ''' </summary>
    Private Sub disp_switch_vlandet()
        Dim str_vtp_type, str_trans_vlan, str_serv_vlan, str_client_vlan, str_def_vlannum As String
        Dim check_val_score As Integer
        Dim strarray(11) As String
        str_vtp_type = "" : str_trans_vlan = "" : str_serv_vlan = "" : str_client_vlan = "" : str_def_vlannum = ""
        check_val_score = functoret_switchdevind()
        str_vtp_type = findvtpmode(deviceused)
        strarray = functoret_trunkmode()
        str_def_vlannum = disp_defvlandet(strarray)
        If str_vtp_type = "transparent" Then
            str_trans_vlan = functoret_vlantransmode(check_val_score)
        ElseIf str_vtp_type = "server" Then
            str_serv_vlan = functoret_vlanservmode(check_val_score)
        ElseIf str_vtp_type = "client" Then
            str_client_vlan = functoret_vlanclientmode(check_val_score)
        End If
        ' All three parts are joined whatever the mode, so the unused empty parts still add blank
        ' lines.
        str_def_vlannum += vbCrLf + str_trans_vlan + vbCrLf + str_serv_vlan + vbCrLf + str_client_vlan
        buffer1 = str_def_vlannum + vbCrLf
    End Sub

    ''' <summary>
    ''' Lists every vlan_info row when the domain check passes; otherwise it returns only a line
    ''' break.
    ''' </summary>
    Private Function functoret_vlanclientmode(ByVal dev_ind As Integer) As String
        Dim str_vlan_name, str_write_dec, str_mgmt As String
        Dim vlan As Integer = 0
        str_vlan_name = "" : str_write_dec = "" : str_mgmt = ""
        If vtpdomainpassmodecheck() Then
            Dim cmd As New OleDbCommand("select * from vlan_info", Connection)
            Dim reader As OleDbDataReader = cmd.ExecuteReader
            While reader.Read()
                vlan = reader.Item(0)
                str_vlan_name = reader.Item(1)
                ' Each entry is wrapped in line breaks and padded. VLAN 10 named "sales" gives
                ' "10", four spaces, "sales", thirty-one spaces, then "active" and two spaces.
                str_write_dec += vbCrLf + CStr(vlan) & Space(6 - Len(CStr(vlan))) & str_vlan_name & Space(36 - Len(str_vlan_name)) & "active" & "  " & str_mgmt & vbCrLf
                str_mgmt = ""
            End While
            reader.Close()
        End If
        str_write_dec += vbCrLf
        Return str_write_dec
    End Function
End Module
