' Routes one typed simulator command to its handler by testing its leading words, held in
' CommandWords, through a single If/ElseIf chain in which only the first matching branch runs.
' Some conditions also test the current prompt string or the int_type argument, so the same words
' can lead to different branches in different modes. A matching branch does one of four things: it
' calls a handler in this module, sets shared state such as device_cat, conf_Rev, versno or
' ifacetype, moves the prompt into a new mode for the next command, or sets CommandFound to False
' to reject the command. If no branch matches, nothing is changed.
Partial Module modswitchsim




    ''' <summary>
    ''' VB And evaluates both sides, so each condition reads every CommandWords index it names
    ''' whenever it is reached, even when an earlier word has already failed to match.
    ''' </summary>
    Private Sub procto_checkthecomandtyped(ByVal int_type As String, ByVal comp_cmd_typed As String)
        ' Stays empty unless the vlan database branch fills it from findvtpmode.
        Dim pemode As String = ""
        If CommandWords(0) = "show" Then

            condfor_showcommands()

        ElseIf (CommandWords(0) = "copy") And (CommandWords(1) <> "tftp:") And (CommandWords(2) <> "tftp:") Then
            ' dev_used_ind 1 names a router and 2 a switch; any other value leaves device_cat as
            ' it was.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            fncopy()

        ElseIf (CommandWords(0) = "copy") And (CommandWords(1) = "running-config") And (CommandWords(2) = "tftp:") Then
            If dev_select Then dev_select = False
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            ' The copy is not performed here; this branch only changes dev_select, device_cat and
            ' the prompt.
            prompt = "Enter host address:"

        ElseIf (CommandWords(0) = "copy") And (CommandWords(1) = "tftp:") And ((CommandWords(2) = "running-config") Or (CommandWords(2) = "startup-config")) Then

            If dev_select Then dev_select = False
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            ' Keeps the current query_rec in query_rec1 before the prompt switches to asking for
            ' the remote host.
            query_rec1 = query_rec
            prompt = "Enter address of remote host[]:"

        ElseIf CommandWords(0) = "erase" Then
            ' Passes only the second word, so "erase startup-config" reaches fnerase as
            ' "startup-config".
            fnerase(CommandWords(1))

        ElseIf CommandWords(0) = "resume" Then

        ElseIf (CommandWords(0) = "ping") And (CommandWords(1) <> "ipv6") Then

            ' The ipv6 forms of ping and traceroute fail this test and are caught by their own
            ' branches further down.
            checkforping()

        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "enable") Then


        ElseIf (CommandWords(0) = "traceroute") And (CommandWords(1) <> "ipv6") Then
            procfortracerout()

        ElseIf (CommandWords(0) = "ping") And (CommandWords(1) = "ipv6") Then

        ElseIf (CommandWords(0) = "traceroute") And (CommandWords(1) = "ipv6") Then


        ElseIf (CommandWords(0) = "vlan") And (CommandWords(1) = "database") Then

            ' The VTP mode is looked up for deviceused. On a switch in server mode, each vlan
            ' database command raises conf_Rev by one (for example, 3 becomes 4), while any other
            ' mode leaves it unchanged.
            pemode = findvtpmode(deviceused)
            If dev_used_ind = 2 And pemode = "server" Then
                conf_Rev = conf_Rev + 1
            End If
        ElseIf CommandWords(0) = "spanning-tree" Then

            ' Both spanning-tree and no spanning-tree pass the same whole query_rec to
            ' update_stptbl, with no separate flag for the no form.
            update_stptbl(query_rec)


        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "spanning-tree") Then

            update_stptbl(query_rec)

        ElseIf (CommandWords(0) = "interface") And (CommandWords(1) <> "range") Then
            ' Any interface command except interface range goes here. The range form is tested
            ' later and only acts on a switch.
            cond_for_interfacerangecommand()


        ElseIf (CommandWords(0) = "clear") And (CommandWords(1) = "arp-cache") Then

        ElseIf (CommandWords(0) = "interface") And (CommandWords(1) = "range") Then
            ' On a router the range command still matches, but nothing changes and the prompt
            ' stays where it was.
            If dev_used_ind = 2 Then
                interface_range_gen()
                prompt = "(config-if-range)#"
            End If
        ElseIf CommandWords(0) = "line" Then
            ' Joins the two words with no space, so "line vty" gives "linevty".
            ifacetype = CommandWords(0) & CommandWords(1)

            'Routing Protocols
        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "router") And ((CommandWords(2) = "rip") Or (CommandWords(2) = "ospf") Or (CommandWords(2) = "eigrp")) Then
            ' Only the no forms of rip, ospf and eigrp come here; a bare router command is handled
            ' further down.
            condfor_routingprotocol()
        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "network") Then

        ElseIf ((CommandWords(0) = "vlan") Or ((CommandWords(0) = "no") And (CommandWords(1) = "vlan"))) And (CommandWords(1) <> "database") And (prompt = "(vlan)#") Then

            ' This is tested at the "(vlan)#" prompt only. "no vlan" at "(config)#" reaches the
            ' later branch that calls condfor_switchvlancommand1.
            condfor_switchvlancommand()
        ElseIf (CommandWords(0) = "vlan") And (prompt = "(config-vlan)#") Then
            condfor_switchvlancommand1()
        ElseIf (CommandWords(0) = "name") And (prompt = "(config-vlan)#") Then
            condfor_switchvlancommand1()
        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "vlan") And (prompt = "(config)#") Then
            condfor_switchvlancommand1()
        ElseIf (CommandWords(0) = "vtp") And ((CommandWords(1) = "client") Or (CommandWords(1) = "server") Or (CommandWords(1) = "transparent")) Then
            ' Both "vtp server" and "vtp mode server" hand the bare mode word to vtpmode_insert.
            vtpmode_insert(CommandWords(1))
        ElseIf (CommandWords(0) = "vtp") And (CommandWords(1) = "mode") And ((CommandWords(2) = "client") Or (CommandWords(2) = "server") Or (CommandWords(2) = "transparent")) Then
            vtpmode_insert(CommandWords(2))
        ElseIf (CommandWords(0) = "network") And (prompt <> "(config-dhcp)#") Then
            ' Inside a DHCP pool the network command skips this branch and is caught by the
            ' config-dhcp network branch below.
            condto_endisprotocols()
        ElseIf (CommandWords(0) = "version") And (CommandWords(1) = "2") Then
            ' Only the literal "2" sets versno; "version 1" matches no branch.
            versno = 2
        ElseIf CommandWords(0) = "router" Then
            procto_store_protcolused()
        ElseIf (CommandWords(0) = "redistribute") Or (CommandWords(0) = "default-metric") Then

        ElseIf CommandWords(0) = "area" Then

            condfor_areacommand()
        ElseIf CommandWords(0) = "write" Then

            condfor_writecommand()
        ElseIf CommandWords(0) = "telnet" Then

            procfor_telnet()
        ElseIf CommandWords(0) = "mac-address-table" Then

            mac_add(query_rec)
        ElseIf (CommandWords(0) = "switchport") And (CommandWords(1) = "port-security") And (CommandWords(2) = "mac-address") And (CommandWords(3) = "sticky") And (UBound(cmdtypedsplit) = 4) Then


            ' The sticky form needs exactly five words (UBound 4). A sticky line with any other
            ' count matches none of the four port-security branches, while every other
            ' port-security form reaches the same handler with the full query_rec.
            portsec_mac_add(query_rec)
        ElseIf (CommandWords(0) = "switchport") And (CommandWords(1) = "port-security") And (CommandWords(2) <> "mac-address") And (CommandWords(2) <> "violation") Then

            portsec_mac_add(query_rec)
        ElseIf (CommandWords(0) = "switchport") And (CommandWords(1) = "port-security") And (CommandWords(2) = "mac-address") And (CommandWords(3) <> "sticky") Then

            portsec_mac_add(query_rec)
        ElseIf (CommandWords(0) = "switchport") And (CommandWords(1) = "port-security") And (CommandWords(2) = "violation") Then

            portsec_mac_add(query_rec)
        ElseIf (CommandWords(0) = "frame-relay") And (CommandWords(1) = "map") And (int_type = "serial") Then
        ElseIf (CommandWords(0) = "frame-relay") And (CommandWords(1) = "map") And (int_type <> "serial") Then
            ' Frame Relay map commands are accepted only when int_type is "serial"; on any other
            ' interface type CommandFound is cleared to reject them.
            CommandFound = False
        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "frame") And (CommandWords(2) = "map") And (int_type = "serial") Then
        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "frame") And (CommandWords(2) = "map") And (int_type <> "serial") Then
            CommandFound = False

        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "ip") And (CommandWords(2) = "address") And (prompt = "(config-subif)#") Then


        ElseIf (CommandWords(0) = "ip") And (CommandWords(1) = "address") And (prompt = "(config-subif)#") Then
            ' The ip address command is dispatched here only at the subinterface prompt.
            condfor_ipaddresscommand()


        ElseIf (CommandWords(0) = "frame-relay") And (CommandWords(1) = "interface-dlci") And (int_type = "serial") And (prompt = "(config-subif)#") Then


        ElseIf (CommandWords(0) = "frame-relay") And (CommandWords(1) = "interface-dlci") And (int_type <> "serial") Then
            ' interface-dlci is rejected off serial interfaces whatever the prompt. On a serial
            ' interface it matches only at "(config-subif)#", and at any other prompt neither
            ' branch matches.
            CommandFound = False

        ElseIf (CommandWords(0) = "access-list") Or ((CommandWords(0) = "ip") And (CommandWords(1) = "access-group")) Or ((CommandWords(0) = "no") And (CommandWords(1) = "ip") And (CommandWords(2) = "access-group")) Then

        ElseIf (CommandWords(0) = "ip") And (CommandWords(1) = "access-list") And (CommandWords(2) = "extended") Then
            ' Entering this mode is what lets later deny and permit lines match.
            prompt = "(config-ext-acl)#"
        ElseIf ((CommandWords(0) = "deny") Or (CommandWords(0) = "permit")) And (prompt = "(config-ext-acl)#") Then


        ElseIf (CommandWords(0) = "ip") And (CommandWords(1) = "nat") Then

        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "ip") And (CommandWords(2) = "nat") Then


        ElseIf (CommandWords(0) = "ip") And (CommandWords(1) = "route") Then

        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "access-list") Then


        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "ip") And (CommandWords(2) = "address") And (CommandWords(3) <> "dhcp") Then

        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "address") And (prompt = "(config-if)#") Then

        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "ospf") And (prompt = "(config-if)#") Then

        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "router") And (CommandWords(2) = "ospf") Then

            ' Each ipv6 router command moves to "(config-router)#", the prompt that router-id, no
            ' shutdown, maximum-paths and timers require.
            prompt = "(config-router)#"

        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "rip") And (prompt = "(config-if)#") Then

        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "router") And (CommandWords(2) = "rip") Then

            prompt = "(config-router)#"

        ElseIf ((CommandWords(0) = "maximum-paths") Or (CommandWords(0) = "timers")) And (prompt = "(config-router)#") Then
        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "eigrp") And (prompt = "(config-if)#") Then


        ElseIf (CommandWords(0) = "ipv6") And (CommandWords(1) = "router") And (CommandWords(2) = "eigrp") Then


            prompt = "(config-router)#"

        ElseIf (CommandWords(0) = "router-id") And (prompt = "(config-router)#") Then


            update_ipv6_eigrpinfo(query_rec)
        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "shutdown") And (prompt = "(config-router)#") Then
            ' Rebuilds query_rec from the first two words only, so "no shutdown" reaches
            ' update_ipv6_eigrpinfo with any further words dropped.
            query_rec = CommandWords(0) & " " & CommandWords(1)

            update_ipv6_eigrpinfo(query_rec)


            'DHCP
        ElseIf (CommandWords(0) = "ip") And (CommandWords(1) = "dhcp") And (CommandWords(2) = "pool") Then
            ' This prompt is what routes domain-name, dns-server, lease, default-router and
            ' network to the DHCP branches below.
            prompt = "(config-dhcp)#"
        ElseIf (CommandWords(0) = "service") And (CommandWords(1) = "dhcp") Then

        ElseIf (CommandWords(0) = "domain-name") And (prompt = "(config-dhcp)#") Then

        ElseIf (CommandWords(0) = "dns-server") And (prompt = "(config-dhcp)#") Then

        ElseIf (CommandWords(0) = "network") And (prompt = "(config-dhcp)#") Then

        ElseIf (CommandWords(0) = "lease") And (prompt = "(config-dhcp)#") Then

        ElseIf (CommandWords(0) = "default-router") And (prompt = "(config-dhcp)#") Then

        ElseIf (CommandWords(0) = "ip") And (CommandWords(1) = "address") And (CommandWords(2) = "dhcp") Then


        ElseIf (CommandWords(0) = "no") And (CommandWords(1) = "ip") And (CommandWords(2) = "address") And (CommandWords(3) = "dhcp") Then

        ElseIf (CommandWords(0) = "clear") And (CommandWords(1) = "ip") And (CommandWords(2) = "dhcp") And (CommandWords(3) = "binding") Then


        ElseIf (CommandWords(0) = "debug") And (CommandWords(1) = "ip") And (CommandWords(2) = "rip") Then

        ElseIf (CommandWords(0) = "debug") And (CommandWords(1) = "ip") And (CommandWords(2) = "eigrp") Then


        ElseIf (CommandWords(0) = "neighbor") And ((CommandWords(2) = "remote-as") Or (CommandWords(2) = "password") Or (CommandWords(2) = "peer-group") Or (CommandWords(2) = "weight")) Then

        ElseIf (CommandWords(0) = "neighbor") And (CommandWords(2) = "shutdown") Then

        ElseIf (CommandWords(0) = "clear") And (CommandWords(1) = "ip") And (CommandWords(2) = "bgp") Then

        ElseIf (CommandWords(0) = "bgp") And (CommandWords(1) = "default") And (CommandWords(2) = "local-preference") Then

        ElseIf CommandWords(0) = "route-map" Then


        ElseIf (CommandWords(0) = "match") Or (CommandWords(0) = "set") Then

        End If


    End Sub

End Module
