' Turns a tokenized configuration command, held in the shared commands array, into updates of the
' simulator's feature tables, and handles DHCP pool settings in full. procto_checkthecomandtyped
' rebuilds the command text, records it, then picks one handler by testing token positions in a
' fixed order. For a DHCP pool command it calls update_dhcp_table, which finds the current
' device's number and writes one pool field, checking address ranges through checksubnet and
' iptolong. save_dhcpinfo_tofile then rewrites config_stmt.txt from the stored row. Problems are
' reported by setting the shared cmd_status text rather than by raising exceptions.
Option Strict Off
Option Explicit On
Partial Module modsim
	''' <summary>
	''' The ElseIf chain is order-sensitive: only the first matching test runs, so a branch placed
	''' above an existing one can capture its commands. The tests read fixed slots up to
	''' commands(8), so the array must have at least nine slots, with empty strings after the last
	''' token.
	''' </summary>
	Private Sub procto_checkthecomandtyped(ByVal tmpdevmap As String)
		Dim mod_cmd As String
		Dim tmpcounter As Integer
		mod_cmd = commands(0)
		' Joining stops at the first empty slot, so tokens system, host-name, sw1, "" give "system
		' host-name sw1", and any tokens after a gap are dropped.
		For tmpcounter = 1 To UBound(commands)
			If commands(tmpcounter) = "" Then
				Exit For
			End If
			mod_cmd = mod_cmd & " " & commands(tmpcounter)
		Next 
		' The text is recorded before dispatch, so it is stored even when no branch matches.
		procto_store_usertypedcommand(mod_cmd)
		If commands(1) = "host-name" Then
			condto_assignhostname(tmpdevmap)
		ElseIf commands(0) = "routing-options" And commands(4) = "next-hop" Then 
			staticroute_add(commands(3), commands(5))
			save_staticroutedettofile()
		ElseIf commands(0) = "routing-options" And commands(1) = "rib" And commands(6) = "next-hop" Then 
			ipv6staticroute_add(commands(7))
			save_ipv6staticroute_tofile()
		ElseIf commands(0) = "routing-options" And (commands(1) = "router-id" Or commands(1) = "autonomous-system") Then 
			BGP_table_add(commands(1), commands(2))
			save_routingoption_asnumtofile()
		ElseIf commands(0) = "protocols" And commands(1) = "bgp" Then 
			BGP_table_addneighborinfo()
			save_bgptabledettofile()
		ElseIf commands(0) = "clear" And commands(1) = "bgp" Then 
			procto_clearbgptable()
		ElseIf commands(0) = "clear" And commands(1) = "firewall" Then 
			procto_clear_firewalltable()
		ElseIf commands(6) = "address" Then 
			ip_add(commands(1), commands(7))
		ElseIf commands(0) = "ping" Then 
			condto_check_pingcommand()
		ElseIf commands(0) = "traceroute" Then 
			condto_check_traceroutecommand()
		ElseIf commands(0) = "vlans" And (commands(2) = "vlan-id" Or commands(2) = "description" Or commands(2) = "l3-interface" Or commands(2) = "mac-table-aging-time" Or commands(2) = "primary-vlan" Or commands(2) = "vlan-range") Then 
			procto_insert_vlandet()
		ElseIf commands(0) = "interfaces" And commands(5) <> "mpls" And commands(6) <> "filter" And commands(6) <> "dhcp" And commands(2) <> "disable" Then 
			update_vlan_detailstable()
		ElseIf commands(0) = "poe" Then 
			update_poetable()
		ElseIf commands(1) = "stp" Then 
			update_stptable()
		ElseIf commands(1) = "vstp" Then 
			update_vstptable()
		ElseIf commands(0) = "telnet" Then 
			condto_check_telnetcommand()
		ElseIf commands(2) = "disable" Then 
			' The disable and hold-time handlers receive the whole rebuilt command text rather
			' than single tokens.
			int_det_mod(mod_cmd)
		ElseIf commands(2) = "hold-time" Then 
			config_modify_exception_cmds(mod_cmd, "interfaces " & commands(1), "hold-time")
		ElseIf commands(4) = "export" Then 
			add_export_policy(commands(3), commands(5))
		ElseIf commands(6) = "import" Then 
			add_import_policy(commands(5), commands(7))
			add_group_name(commands(3), commands(5))
			save_ripdettofile()
		ElseIf commands(5) = "from" And commands(6) <> "" And commands(6) <> "zone" And commands(6) <> "interface" Then 
			add_from_match_cond(commands(2), commands(4), commands(6) & " " & commands(7))
		ElseIf commands(5) = "to" And commands(6) <> "" And commands(6) <> "zone" And commands(1) <> "nat" Then 
			add_to_match_cond(commands(2), commands(4), commands(6) & " " & commands(7))
		ElseIf commands(5) = "then" And commands(6) <> "" Then 
			add_then_action(commands(2), commands(4), commands(6))
			store_policystatement_tofile()
		ElseIf commands(4) = "neighbor" Then 
			add_group_name(commands(3), commands(5))
		ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) <> "neighbor" Then 
			' The area id passes the check as N or 0.0.0.N; its last part N is the area number.
			insert_area_number(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)))
			insert_ospf_interfaces(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)), commands(5))
			proctostore_ospfdettofile()
		ElseIf commands(2) = "area" And commands(4) = "interface" And commands(6) = "neighbor" Then 
			insert_area_number(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)))
			insert_ospf_interfaces(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)), commands(5))
			insert_ospf_neighbors(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)), commands(5), commands(7))
			proctostore_ospfdettofile()
		ElseIf commands(2) = "area" And commands(4) = "stub" Then 
			insert_area_number(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)))
			If commands(5) = "no-summaries" Then
				' A stub area with no-summaries is created with "T" and any other stub with "S"; a
				' non-empty returned text clears statementpathcheck.
				cmd_status = CreateStubArea(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)), "T")
			Else
				cmd_status = CreateStubArea(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)), "S")
			End If
			If cmd_status <> "" Then
				statementpathcheck = False
			End If
		ElseIf commands(2) = "area" And commands(4) = "virtual-link" Then 
			insert_area_number(CInt(Mid(commands(3), InStrRev(commands(3), ".") + 1)))
			cmd_status = CreateVirtualLink(CInt(Mid(commands(8), InStrRev(commands(8), ".") + 1)), commands(6))
			If cmd_status <> "" Then
				statementpathcheck = False
			End If
		ElseIf commands(5) = "ethernet-switching" Then 
			update_vlan_detailstable()
		ElseIf commands(4) = "family" And commands(5) = "mpls" Then 
			procto_update_mplstbl(commands(1), commands(4))
		ElseIf commands(1) = "mpls" And commands(2) = "interface" And commands(0) = "protocols" Then 
			procto_update_mplstbl(commands(3), commands(0))
		ElseIf commands(1) = "ldp" And commands(2) = "interface" And commands(0) = "protocols" Then 
			procto_update_mplstbl(commands(3), commands(0))
		ElseIf commands(0) = "firewall" Then 
			procto_update_acltable()
			save_acldet_tofile()
		ElseIf commands(6) = "filter" Then 
			procto_update_firewallinterfacedet()
		ElseIf commands(0) = "security" And commands(1) = "nat" And commands(2) = "source" Then 
			update_sourcenat_table()
			save_sourcenatdet_file()
		ElseIf commands(0) = "security" And commands(1) = "nat" And commands(2) = "destination" Then 
			update_destinationnat_table()
			save_destnationnatdet_file()
		ElseIf commands(0) = "security" And commands(1) = "nat" And commands(2) = "static" Then 
			update_staticnat_table()
			save_staticnatdet_file()
		ElseIf commands(2) = "dhcp" And commands(3) = "pool" Then 
			update_dhcp_table()
			' The save also runs after a failed range check, and then it writes the unchanged row.
			save_dhcpinfo_tofile()
		ElseIf commands(0) = "security" And commands(1) = "zones" Then 
			' A security zones line changes the table only when commands(2) is security-zone.
			update_dhcp_table()
		ElseIf commands(6) = "dhcp" Then 
			proctogenerate_ipaddressfor_client()
		End If
	End Sub
	''' <summary>
	''' Only the first DHCP_Details_temp row for the current device is written. The file is opened
	''' for Output, so config_stmt.txt is replaced on each call; when there is no row it ends up
	''' holding just an empty line.
	''' </summary>
	Private Sub save_dhcpinfo_tofile()
		Dim strcmdtobesaved As String
		Dim readerfordhcpdet As OleDb.OleDbDataReader
		Dim filenotoopen As Integer
		Dim devnum As Integer
		Dim cmdfordhcpdet As OleDb.OleDbCommand
		strcmdtobesaved = ""
		filenotoopen = FreeFile
		devnum = function_toretdevicenumber(system_device)
		cmdfordhcpdet = New OleDb.OleDbCommand("select * from DHCP_Details_temp where ref=" & devnum, Connection)
		readerfordhcpdet = cmdfordhcpdet.ExecuteReader
		If readerfordhcpdet.HasRows() = True Then
			readerfordhcpdet.Read()
			' Columns are read by position: 0 fills the pool line, 1 and 2 the low and high range,
			' 14 and 6 the maximum and default lease times, then 3, 5, 4 and 15. Reordering the
			' table's columns therefore changes the output. Nesting is shown by 5, 10, 15 and 20
			' spaces with CRLF line ends.
			strcmdtobesaved = Space(5) & "System Services dhcp {" & Chr(13) & Chr(10) & Space(10) & "pool " & readerfordhcpdet(0) & " {" & Chr(13) & Chr(10) & Space(15) & "address-range low " & readerfordhcpdet(1) & ";" & Chr(13) & Chr(10) & Space(15) & "address-range high " & readerfordhcpdet(2) & ";" & Chr(13) & Chr(10) & Space(15) & "maximum-lease-time " & readerfordhcpdet(14) & ";" & Chr(13) & Chr(10) & Space(15) & "default-lease-time " & readerfordhcpdet(6) & ";" & Chr(13) & Chr(10) & Space(15) & "name-server {" & Chr(13) & Chr(10) & Space(20) & readerfordhcpdet(3) & ";" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(15) & "domain-name {" & Chr(13) & Chr(10) & Space(20) & readerfordhcpdet(5) & ";" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(15) & "router {" & Chr(13) & Chr(10) & Space(20) & readerfordhcpdet(4) & ";" & Chr(13) & Chr(10) & Space(15) & "}" & Chr(13) & Chr(10) & Space(15) & "server-identifier " & readerfordhcpdet(15) & ";" & Chr(13) & Chr(10) & Space(10) & "}" & Chr(13) & Chr(10) & Space(5) & "}"
		End If
		readerfordhcpdet.Close()
		FileOpen(filenotoopen, App_path() & "\config_stmt.txt", OpenMode.Output)
		PrintLine(filenotoopen, strcmdtobesaved)
		FileClose(filenotoopen)
	End Sub
	Private Sub update_dhcp_table()
		Dim cmddhcpdettbl As OleDb.OleDbCommand
		Dim readerofdhcpdettbl As OleDb.OleDbDataReader
		Dim devnum As Integer
		' The device number is matched with LIKE against system_device, and the first row is read
		' without a HasRows check, so the device must exist in dev_names.
		cmddhcpdettbl = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
		cmddhcpdettbl.Parameters.AddWithValue("@devname", system_device)
		readerofdhcpdettbl = cmddhcpdettbl.ExecuteReader
		readerofdhcpdettbl.Read()
		devnum = readerofdhcpdettbl(0)
		readerofdhcpdettbl.Close()
		' Each pool branch updates every row whose ref equals the device number, writing
		' commands(4) into dhcp_subnet together with one setting. The range branches first require
		' the address in commands(7) to lie in that subnet; otherwise cmd_status gets the message
		' and nothing is written.
		If commands(5) = "address-range" And commands(6) = "low" Then
			If checksubnet(commands(4), commands(7)) = False Then
				cmd_status = "Low address range and dhcp subnet are not in same subnet"
			Else
				cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,ipaddrange_low=? where ref=" & devnum, Connection)
				cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
				cmddhcpdettbl.Parameters.AddWithValue("@value", commands(7))
				cmddhcpdettbl.ExecuteNonQuery()
			End If
			
		ElseIf commands(5) = "address-range" And commands(6) = "high" Then 
			If checksubnet(commands(4), commands(7)) = False Then
				cmd_status = "high address range and dhcp subnet are not in same subnet"
			Else
				cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,ipaddrange_high=? where ref=" & devnum, Connection)
				cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
				cmddhcpdettbl.Parameters.AddWithValue("@value", commands(7))
				cmddhcpdettbl.ExecuteNonQuery()
			End If
			
		ElseIf commands(5) = "domain-name" Then 
			' Settings other than the address range take their value from commands(6) and are
			' stored without any check.
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,domain_name=? where ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
			cmddhcpdettbl.Parameters.AddWithValue("@value", commands(6))
			cmddhcpdettbl.ExecuteNonQuery()
		ElseIf commands(5) = "name-server" Then 
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,dnsserver_add=? where ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
			cmddhcpdettbl.Parameters.AddWithValue("@value", commands(6))
			cmddhcpdettbl.ExecuteNonQuery()
		ElseIf commands(5) = "router" Then 
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,defgate_router=? where ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
			cmddhcpdettbl.Parameters.AddWithValue("@value", commands(6))
			cmddhcpdettbl.ExecuteNonQuery()
		ElseIf commands(5) = "default-lease-time" Then 
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,deflease_time=? where ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
			cmddhcpdettbl.Parameters.AddWithValue("@value", commands(6))
			cmddhcpdettbl.ExecuteNonQuery()
		ElseIf commands(5) = "maximum-lease-time" Then 
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,maxlease_time=? where ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
			cmddhcpdettbl.Parameters.AddWithValue("@value", commands(6))
			cmddhcpdettbl.ExecuteNonQuery()
		ElseIf commands(5) = "server-identifier" Then 
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set dhcp_subnet=?,server_identifier=? where ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@subnet", commands(4))
			cmddhcpdettbl.Parameters.AddWithValue("@value", commands(6))
			cmddhcpdettbl.ExecuteNonQuery()
		ElseIf commands(0) = "security" And commands(1) = "zones" And commands(2) = "security-zone" Then 
			' Unlike the pool branches, this one filters on int_name from commands(5), sets
			' inbound_traffic and leaves dhcp_subnet untouched.
			cmddhcpdettbl = New OleDb.OleDbCommand("update DHCP_Details_temp set inbound_traffic=true where int_name=? and ref=" & devnum, Connection)
			cmddhcpdettbl.Parameters.AddWithValue("@intname", commands(5))
			cmddhcpdettbl.ExecuteNonQuery()
		End If
	End Sub
	Private Function checksubnet(ByVal strdhcpsunet As String, ByVal strrangeadd As String) As Boolean
		Dim strsubnetadd() As String
		Dim strip() As String
		Dim prefixlen As Integer
		Dim mask As Long
		checksubnet = True
		strsubnetadd = Split(strdhcpsunet, "/")
		strdhcpsunet = strsubnetadd(0)
		prefixlen = 24
		If UBound(strsubnetadd) >= 1 Then prefixlen = CInt(strsubnetadd(1))
		mask = CLng(2 ^ 32) - CLng(2 ^ (32 - prefixlen))
		strip = Split(strrangeadd, ".")
		If (iptolong(strip) And mask) <> iptolong(Split(strdhcpsunet, ".")) Then
			checksubnet = False
		End If
	End Function
	Private Function iptolong(ByVal stroctets() As String) As Long
		iptolong = ((CLng(stroctets(0)) * 256 + CLng(stroctets(1))) * 256 + CLng(stroctets(2))) * 256 + CLng(stroctets(3))
	End Function
End Module
