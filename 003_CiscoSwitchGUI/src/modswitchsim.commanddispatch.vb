' Routes one typed simulator command to its handler by testing the words in CommandWords against a
' fixed chain of patterns, where the first match wins. Handlers work on module-level state such as
' prompt, query_rec, device_cat, dev_used_ind and conf_Rev. Many accepted commands simply Exit Sub
' and change no state. Some branches only switch the prompt into a sub-mode, such as extended ACL,
' DHCP pool, router or interface range. Later branches test that prompt so that words like network
' or router-id are read in the right mode. Frame-relay commands on a non-serial interface set
' CommandFound to False.
Partial Module modswitchsim
	
	Private Sub procto_checkthecomandtyped(ByVal int_type As String, ByVal comp_cmd_typed As String)
		' Filled only by the vlan database branch. Every other branch leaves it empty.
		Dim vtp_mode As String = ""
		If CommandWords(0) = "show" Then
			condfor_showcommands()
		ElseIf CommandWords(0) = "copy" And CommandWords(1) <> "tftp:" And CommandWords(2) <> "tftp:" Then
			' dev_used_ind 1 means Router and 2 means Switch. Any other value leaves device_cat as
			' it was before this call.
			If dev_used_ind = 1 Then
				device_cat = "Router"
			ElseIf dev_used_ind = 2 Then
				device_cat = "Switch"
			End If
			fncopy()
		ElseIf CommandWords(0) = "copy" And CommandWords(1) = "running-config" And CommandWords(2) = "tftp:" Then
			' A tftp upload turns device selection off before the prompt starts asking for the
			' host address.
			If dev_select = True Then
				dev_select = False
			End If
			If dev_used_ind = 1 Then
				device_cat = "Router"
			ElseIf dev_used_ind = 2 Then
				device_cat = "Switch"
			End If
			prompt = "Enter host address:"
		ElseIf CommandWords(0) = "copy" And CommandWords(1) = "tftp:" And (CommandWords(2) = "running-config" Or CommandWords(2) = "startup-config") Then
			If dev_select = True Then
				dev_select = False
			End If
			If dev_used_ind = 1 Then
				device_cat = "Router"
			ElseIf dev_used_ind = 2 Then
				device_cat = "Switch"
			End If
			' Keeps the typed copy command in query_rec1 while the prompt changes to ask for the
			' remote host.
			query_rec1 = query_rec
			prompt = "Enter address of remote host[]:"
		ElseIf CommandWords(0) = "erase" Then
			Dim fcml As String = CommandWords(1)
			fnerase(fcml)
		ElseIf (CommandWords(0) = "resume") Then
			Exit Sub
		ElseIf CommandWords(0) = "ping" And CommandWords(1) <> "ipv6" Then
			checkforping()
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "enable" Then
			Exit Sub
		ElseIf CommandWords(0) = "traceroute" And CommandWords(1) <> "ipv6" Then
			procfortracerout()
		ElseIf CommandWords(0) = "ping" And CommandWords(1) = "ipv6" Then
			Exit Sub
		ElseIf CommandWords(0) = "traceroute" And CommandWords(1) = "ipv6" Then
			Exit Sub
		ElseIf CommandWords(0) = "vlan" And CommandWords(1) = "database" Then
			vtp_mode = findvtpmode(deviceused)
			' The configuration revision rises only when a switch is in VTP server mode. Entering
			' vlan database on a client, a transparent switch or a router leaves conf_Rev
			' unchanged.
			If dev_used_ind = 2 And vtp_mode = "server" Then
				conf_Rev = conf_Rev + 1
			End If
		ElseIf CommandWords(0) = "spanning-tree" Then
			update_stptbl(query_rec)
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "spanning-tree" Then
			update_stptbl(query_rec)
		ElseIf CommandWords(0) = "interface" And CommandWords(1) <> "range" Then
			cond_for_interfacerangecommand()
		ElseIf CommandWords(0) = "clear" And CommandWords(1) = "arp-cache" Then
			Exit Sub
		ElseIf CommandWords(0) = "interface" And CommandWords(1) = "range" Then
			' On a router, interface range matches this branch but does nothing, and the prompt
			' stays as it was.
			If dev_used_ind = 2 Then
				interface_range_gen()
				prompt = "(config-if-range)#"
			End If
		ElseIf CommandWords(0) = "line" Then
			' The two words are joined with no separator, so line vty becomes linevty in
			' ifacetype.
			ifacetype = CommandWords(0) + CommandWords(1)
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "router" And (CommandWords(2) = "rip" Or CommandWords(2) = "ospf" Or CommandWords(2) = "eigrp") Then
			condfor_routingprotocol()
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "network" Then
			Exit Sub
		ElseIf (CommandWords(0) = "vlan" Or (CommandWords(0) = "no" And CommandWords(1) = "vlan")) And CommandWords(1) <> "database" Then
			condfor_switchvlancommand()
		ElseIf CommandWords(0) = "vtp" And (CommandWords(1) = "client" Or CommandWords(1) = "server" Or CommandWords(1) = "transparent") Then
			Dim vtp_mode_cntrl As String = CommandWords(1)
			vtpmode_insert(vtp_mode_cntrl)
		ElseIf CommandWords(0) = "network" And prompt <> "(config-dhcp)#" Then
			condto_endisprotocols()
		ElseIf CommandWords(0) = "version" And CommandWords(1) = "2" Then
			versno = 2
		ElseIf CommandWords(0) = "router" Then
			procto_store_protcolused()
		ElseIf CommandWords(0) = "redistribute" Then
			Exit Sub
		ElseIf CommandWords(0) = "default-metric" Then
			Exit Sub
		ElseIf CommandWords(0) = "area" Then
			condfor_areacommand()
		ElseIf CommandWords(0) = "write" Then
			condfor_writecommand()
		ElseIf CommandWords(0) = "telnet" Then
			procfor_telnet()
		ElseIf CommandWords(0) = "mac-address-table" Then
			mac_add(query_rec)
		ElseIf CommandWords(0) = "switchport" And CommandWords(1) = "port-security" And CommandWords(2) = "mac-address" And CommandWords(3) = "sticky" And UBound(cmdtypedsplit) = 4 Then
			portsec_mac_add(query_rec)
		ElseIf CommandWords(0) = "switchport" And CommandWords(1) = "port-security" And CommandWords(2) <> "mac-address" And CommandWords(2) <> "violation" Then
			portsec_mac_add(query_rec)
		ElseIf CommandWords(0) = "switchport" And CommandWords(1) = "port-security" And CommandWords(2) = "mac-address" And CommandWords(3) <> "sticky" Then
			portsec_mac_add(query_rec)
		ElseIf CommandWords(0) = "switchport" And CommandWords(1) = "port-security" And CommandWords(2) = "violation" Then
			portsec_mac_add(query_rec)
		ElseIf CommandWords(0) = "frame-relay" And CommandWords(1) = "map" And int_type = "serial" Then
			Exit Sub
		ElseIf CommandWords(0) = "frame-relay" And CommandWords(1) = "map" And int_type <> "serial" Then
			CommandFound = False
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "frame" And CommandWords(2) = "map" And int_type = "serial" Then
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "frame" And CommandWords(2) = "map" And int_type <> "serial" Then
			CommandFound = False
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "address" And prompt = "(config-subif)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "address" And prompt = "(config-subif)#" Then
			condfor_ipaddresscommand()
		ElseIf CommandWords(0) = "frame-relay" And CommandWords(1) = "interface-dlci" And int_type = "serial" And prompt = "(config-subif)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "frame-relay" And CommandWords(1) = "interface-dlci" And int_type <> "serial" Then
			CommandFound = False
			Exit Sub
		ElseIf CommandWords(0) = "access-list" Then
			Exit Sub
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "access-group" Then
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "access-group" Then
			Exit Sub
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "access-list" And CommandWords(2) = "extended" Then
			prompt = "(config-ext-acl)#"
		ElseIf (CommandWords(0) = "deny" Or CommandWords(0) = "permit") And prompt = "(config-ext-acl)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "nat" Then
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "nat" Then
			Exit Sub
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "route" Then
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "access-list" Then
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "address" And CommandWords(3) <> "dhcp" Then
			Exit Sub
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "address" And prompt = "(config-if)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "ospf" And prompt = "(config-if)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "router" And CommandWords(2) = "ospf" Then
			' IPv6 OSPF, RIP and EIGRP router commands all move to the same (config-router)#
			' prompt. The branches that test that prompt cannot tell these protocols apart.
			prompt = "(config-router)#"
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "rip" And prompt = "(config-if)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "router" And CommandWords(2) = "rip" Then
			prompt = "(config-router)#"
		ElseIf (CommandWords(0) = "maximum-paths" Or CommandWords(0) = "timers") And prompt = "(config-router)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "eigrp" And prompt = "(config-if)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ipv6" And CommandWords(1) = "router" And CommandWords(2) = "eigrp" Then
			prompt = "(config-router)#"
		ElseIf CommandWords(0) = "router-id" And prompt = "(config-router)#" Then
			update_ipv6_eigrpinfo(query_rec)
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "shutdown" And prompt = "(config-router)#" Then
			' query_rec is rewritten to exactly no shutdown, dropping any extra words, before the
			' IPv6 EIGRP update reads it.
			query_rec = CommandWords(0) & " " & CommandWords(1)
			update_ipv6_eigrpinfo(query_rec)
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "dhcp" And CommandWords(2) = "pool" Then
			prompt = "(config-dhcp)#"
		ElseIf CommandWords(0) = "service" And CommandWords(1) = "dhcp" Then
			Exit Sub
		ElseIf CommandWords(0) = "domain-name" And prompt = "(config-dhcp)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "dns-server" And prompt = "(config-dhcp)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "network" And prompt = "(config-dhcp)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "lease" And prompt = "(config-dhcp)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "default-router" And prompt = "(config-dhcp)#" Then
			Exit Sub
		ElseIf CommandWords(0) = "ip" And CommandWords(1) = "address" And CommandWords(2) = "dhcp" Then
			Exit Sub
		ElseIf CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "address" And CommandWords(3) = "dhcp" Then
			Exit Sub
		ElseIf CommandWords(0) = "clear" And CommandWords(1) = "ip" And CommandWords(2) = "dhcp" And CommandWords(3) = "binding" Then
			Exit Sub
		ElseIf CommandWords(0) = "debug" And CommandWords(1) = "ip" And CommandWords(2) = "rip" Then
			Exit Sub
		ElseIf CommandWords(0) = "debug" And CommandWords(1) = "ip" And CommandWords(2) = "eigrp" Then
			Exit Sub
		ElseIf CommandWords(0) = "neighbor" And (CommandWords(2) = "remote-as" Or CommandWords(2) = "password" Or CommandWords(2) = "peer-group" Or CommandWords(2) = "weight") Then
			Exit Sub
		ElseIf CommandWords(0) = "neighbor" And CommandWords(2) = "shutdown" Then
			Exit Sub
		ElseIf CommandWords(0) = "clear" And CommandWords(1) = "ip" And CommandWords(2) = "bgp" Then
			Exit Sub
		ElseIf CommandWords(0) = "bgp" And CommandWords(1) = "default" And CommandWords(2) = "local-preference" Then
			Exit Sub
		ElseIf CommandWords(0) = "route-map" Then
			Exit Sub
		ElseIf CommandWords(0) = "match" Or CommandWords(0) = "set" Then
		End If
	End Sub
	
End Module
