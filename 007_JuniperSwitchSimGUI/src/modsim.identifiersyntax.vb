' Decides whether a value typed for a command placeholder is acceptable. It maps each
' angle-bracketed placeholder name to a check and returns True only when that check passes. Some
' placeholders are tested inline with case-insensitive keyword lists, length limits or inclusive
' numeric ranges, and the rest are handed to checker functions in the module that receive both the
' placeholder and the value. A few branches also use shared module state: two write a message to
' cmd_status on failure, the IPv6 address branches read stripvaddr after calling the routine that
' sets it, and the IPv6 next-hop branch reads commands(1).
Partial Module modsim


    Private Function identfier_syntax_validate(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        ' The result starts False and only the matching branch can set it True, so an identifier
        ' that matches no Case label falls through and is rejected.
        identfier_syntax_validate = False

        ' Labels are whole strings including the angle brackets, so the caller must pass the
        ' placeholder exactly as written here, for example "<host-name>" rather than "host-name".
        Select Case identifier

            ' Host, domain, policy, term, group, prefix-list and filter names all go through the
            ' same check_hostname_format test; the placeholder name is passed along with the
            ' value.
            Case "<host-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<domain-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<policy-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<term-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<group-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<prefixlist-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<filter-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            ' Interface and neighbor names share check_intandneighname instead of the host-name
            ' format check.
            Case "<interface-name>"
                If check_intandneighname(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<neighbor-name>"
                If check_intandneighname(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<protocol-family>"
                ' StrComp with CompareMethod.Text ignores case but compares the whole string, so
                ' "INET" is accepted while "inet6" is not.
                If StrComp(identifier_value, "inet", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<protocol_family1>"
                If StrComp(identifier_value, "inet6", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<type-name>"
                ' Exactly two keywords are allowed, compared without regard to case.
                If StrComp(identifier_value, "internal", CompareMethod.Text) = 0 Or StrComp(identifier_value, "external", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<Aut_Sysnum>"
                ' The range test runs only after number_check returns True, and the String is then
                ' converted to a number for the comparison, so "65535" passes and "65536" fails.
                If number_check(identifier_value) = True Then
                    If identifier_value >= 0 And identifier_value <= 65535 Then identfier_syntax_validate = True
                End If

            Case "<preference>"
                If number_check(identifier_value) = True Then
                    ' The upper bound is the largest unsigned 32-bit value, so every value from 0
                    ' to 4294967295 that number_check accepts passes.
                    If identifier_value >= 0 And identifier_value <= 4294967295 Then identfier_syntax_validate = True
                End If

            Case "<bgp-holdtime>"
                If number_check(identifier_value) = True Then
                    ' The lower bound is 20, not 0, so "10" and "0" are both refused while "20"
                    ' and "65535" pass.
                    If identifier_value >= 20 And identifier_value <= 65535 Then identfier_syntax_validate = True
                End If

            Case "<text>"
                ' Only an upper limit applies: an empty value has length 0 and is accepted, and a
                ' 51-character value fails.
                If Len(identifier_value) <= 50 Then identfier_syntax_validate = True

            Case "<address>"
                ' Nine address-style placeholders from here through <router_address>, including
                ' <area-id>, all use checkfor_ipaddress_format with the placeholder name passed
                ' in.
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<destination-prefix>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<nexthop_address>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<name-server-address>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<area-id>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<neighbor_addr>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<lowhigh_address>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<addresspool_subnet>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<router_address>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<encrypted-password>"
                ' Unlike <text>, an empty value is refused here: the length must be 1 to 10, so an
                ' 11-character value fails.
                If Len(identifier_value) > 0 And Len(identifier_value) <= 10 Then identfier_syntax_validate = True

            Case "<type>"
                ' This branch uses = rather than StrComp with CompareMethod.Text, so whether "PPP"
                ' matches depends on the module's Option Compare setting.
                If identifier_value = "ppp" Then identfier_syntax_validate = True

            Case "<speed>"
                If interface_speed_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<rate>"
                If interface_bandwidth_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<holdtime_milliseconds>"
                If number_check(identifier_value) = True Then
                    ' The range is 0 to 65534 inclusive, one below the <bgp-holdtime> ceiling.
                    If identifier_value >= 0 And identifier_value <= 65534 Then identfier_syntax_validate = True
                End If

            Case "<leasetime_seconds>"
                If number_check(identifier_value) = True Then
                    ' Lease time must be at least 60, so "59" fails and "60" passes; the ceiling
                    ' is again 4294967295.
                    If identifier_value >= 60 And identifier_value <= 4294967295 Then identfier_syntax_validate = True
                End If

            Case "<interval>"
                If interface_keepaliveinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<logical_unit_number>"
                If number_check(identifier_value) = True Then
                    ' Both ends are inclusive, so "0" and "16384" pass and "16385" fails.
                    If identifier_value >= 0 And identifier_value <= 16384 Then identfier_syntax_validate = True
                End If

            Case "<vlan_id>"
                ' <vlan_id> and <vlan_id_number> go to separate checker functions.
                If vlanid_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<vlan_id_number>"
                If vlanidnumber_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<cost>"
                If number_check(identifier_value) = True Then
                    ' Cost starts at 1, so "0" is refused.
                    If identifier_value >= 1 And identifier_value <= 65535 Then identfier_syntax_validate = True
                End If

            Case "<vlanid-name-all>"
                If vlanidnameall_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<port_mode>"
                If StrComp(identifier_value, "access", CompareMethod.Text) = 0 Or StrComp(identifier_value, "trunk", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<link_mode>"
                ' Three duplex keywords are accepted, matched whole and without regard to case.
                If StrComp(identifier_value, "automatic", CompareMethod.Text) = 0 Or StrComp(identifier_value, "full-duplex", CompareMethod.Text) = 0 Or StrComp(identifier_value, "half-duplex", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<family_name>"
                If StrComp(identifier_value, "ethernet-switching", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<management>"
                If StrComp(identifier_value, "static", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<poe_priority>"
                If StrComp(identifier_value, "low", CompareMethod.Text) = 0 Or StrComp(identifier_value, "high", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<stp-mode>"
                If StrComp(identifier_value, "point-to-point", CompareMethod.Text) = 0 Or StrComp(identifier_value, "shared", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<vlan-name>"
                If vlanname_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<vlan.logical-interface-number>"
                If vlanlogicalinterface_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<logical_unit_vlanid>"
                ' This branch tests whether the VLAN is present rather than its format. On failure
                ' it stores a reason in the shared cmd_status so the caller can report why the
                ' value was refused; no other branch in this function writes cmd_status directly.
                If checkforvlanexists(identifier_value) = True Then
                    identfier_syntax_validate = True
                Else
                    identfier_syntax_validate = False
                    cmd_status = "This vlan number doesn't exist"
                End If

            Case "<vlan-id-low-vlan-id-high>"
                If vlanidlowhigh_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<vlan_members>"
                ' Same pattern as <logical_unit_vlanid>, but it looks the value up as a VLAN name
                ' through check_vlanname_exists and stores its own failure message.
                If check_vlanname_exists(identifier_value) = True Then
                    identfier_syntax_validate = True
                Else
                    identfier_syntax_validate = False
                    cmd_status = "This vlan member doesn't exist"
                End If

            Case "<watts>"
                If number_check(identifier_value) = True Then
                    ' Only 0 to 19 inclusive are accepted for this placeholder; <maxpower_watts>
                    ' has its own checker.
                    If identifier_value >= 0 And identifier_value <= 19 Then identfier_syntax_validate = True
                End If

            Case "<maxpower_watts>"
                If maxpowerwatt_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<aging_time_seconds>"
                If number_check(identifier_value) = True Then
                    ' The range is 60 to 1000000 inclusive, so "59" fails.
                    If identifier_value >= 60 And identifier_value <= 1000000 Then identfier_syntax_validate = True
                End If

            Case "<hello_time>"
                If hellotime_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<max_age>"
                If maxage_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<forward_delay>"
                If number_check(identifier_value) = True Then
                    ' Forward delay must lie between 4 and 30, so "3" and "31" both fail.
                    If identifier_value >= 4 And identifier_value <= 30 Then identfier_syntax_validate = True
                End If

            Case "<bridge_priority>"
                If bridgepriority_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<port_num>"
                If portnumber_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<stpinterface_priority>"
                If stpinterface_priority_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<down-count>"
                ' Down-count, up-count, seconds and dead-interval values all share
                ' downupsecdeadinterval_checking, which also receives the placeholder name.
                If downupsecdeadinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<up-count>"
                If downupsecdeadinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<seconds>"
                If downupsecdeadinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<deadinterval_sec>"
                If downupsecdeadinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<clock-rate>"
                ' Only these eight rates are accepted, ignoring case, so "16.384MHz" matches. The
                ' suffix is part of the string, so "2.048" alone fails.
                If StrComp(identifier_value, "2.048mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "2.341mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "2.731mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "3.277mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "4.096mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "5.461mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "8.192mhz", CompareMethod.Text) = 0 Or StrComp(identifier_value, "16.384mhz", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<host>"
                If ipaddress_format_checking_forhost(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<protocol>"
                ' Exactly four routing protocol keywords are accepted; "ripng" is a separate word
                ' and is not matched by "rip".
                If StrComp(identifier_value, "rip", CompareMethod.Text) = 0 Or StrComp(identifier_value, "ospf", CompareMethod.Text) = 0 Or StrComp(identifier_value, "bgp", CompareMethod.Text) = 0 Or StrComp(identifier_value, "ripng", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<protocol-name>"
                ' <protocol-name> is a different placeholder from <protocol> and accepts transport
                ' keywords instead.
                If StrComp(identifier_value, "tcp", CompareMethod.Text) = 0 Or StrComp(identifier_value, "icmp", CompareMethod.Text) = 0 Or StrComp(identifier_value, "udp", CompareMethod.Text) = 0 Or StrComp(identifier_value, "ip", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<port-type>"
                If StrComp(identifier_value, "telnet", CompareMethod.Text) = 0 Or StrComp(identifier_value, "ssh", CompareMethod.Text) = 0 Or StrComp(identifier_value, "http", CompareMethod.Text) = 0 Or StrComp(identifier_value, "https", CompareMethod.Text) = 0 Then identfier_syntax_validate = True

            Case "<policy-names>"
                If policyname_checking_forhost(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<router-id>"
                If routerid_checking_forhost(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<local_router-id>"
                If localrouterid_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True

            Case "<ipv6_address>"
                identfier_syntax_validate = False
                ' validate_ipv6addresses reports through the shared stripvaddr, not a return
                ' value. The call must come before the test, and a non-empty stripvaddr afterwards
                ' means the address is accepted.
                validate_ipv6addresses(identifier_value)
                If stripvaddr <> "" Then identfier_syntax_validate = True Else identfier_syntax_validate = False

            Case "<prefix_length>"
                identfier_syntax_validate = False
                ' A prefix length is checked with the same IPv6 address routine and the same
                ' stripvaddr test as <ipv6_address>.
                validate_ipv6addresses(identifier_value)
                If stripvaddr <> "" Then identfier_syntax_validate = True Else identfier_syntax_validate = False

            Case "<destination_ipv6prefix>"
                identfier_syntax_validate = False
                ' Destination prefixes use their own routine, which returns its result directly.
                If validate_ipv6_destinationprefix(identifier_value) = True Then identfier_syntax_validate = True

            Case "<nexthop_ipv6address>"
                identfier_syntax_validate = False
                ' A next hop that passes validate_ipv6_nexthopaddress is accepted outright unless
                ' the second command token, commands(1), is "bgp". In that case the result is
                ' reset to False and becomes True only if condfor_bgpipaddressexists also accepts
                ' the address.
                If validate_ipv6_nexthopaddress(identifier_value) = True Then
                    identfier_syntax_validate = True
                    If commands(1) = "bgp" Then
                        identfier_syntax_validate = False
                        If condfor_bgpipaddressexists(identifier_value) = True Then identfier_syntax_validate = True
                    End If
                End If

            ' One Case line covers four names, and all of them use check_hostname_format1 rather
            ' than check_hostname_format.
            Case "<ruleset_name>", "<pool_name>", "<rule_name>", "<zone_name>"
                If check_hostname_format1(identifier, identifier_value) = True Then identfier_syntax_validate = True

        End Select

    End Function


End Module
