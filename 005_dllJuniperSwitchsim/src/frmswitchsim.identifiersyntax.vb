' Checks one value typed into a simulated switch command against the placeholder token that the
' command grammar expects at that position, and returns True only when the value fits. A single
' Select Case dispatches on the placeholder text. Simple cases compare the value
' case-insensitively against fixed keywords or test a numeric range inline, and the others hand
' the value to separate checking functions. Some failing cases write a reason into cmd_status. The
' local router-id check reads interface addresses for system_device through the OleDb connection
' con and accepts the value only when it is the numerically lowest of them.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits Form
    Private Function identfier_syntax_validate(identifier As String, identifier_value As String) As Boolean
        ' The result starts as False and only a matching case that passes sets it True, so a
        ' placeholder with no case here is always rejected.
        identfier_syntax_validate = False
        Select Case identifier
            Case "<host-name>", "<domain-name>", "<policy-name>", "<term-name>", "<group-name>", "<prefixlist-name>"
                If check_hostname_format(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<interface-name>", "<neighbor-name>"
                If check_intandneighname(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<protocol-family>"
                ' StrComp with vbTextCompare ignores case, so "INET" and "Inet" are accepted as
                ' well as "inet".
                If StrComp(identifier_value, "inet", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<type-name>"
                If StrComp(identifier_value, "internal", vbTextCompare) = 0 Or StrComp(identifier_value, "external", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<Aut_Sysnum>"
                If number_check(identifier_value) = True Then
                    ' The string is compared as a number only after number_check accepts it; for
                    ' example "65535" passes and "70000" fails.
                    If identifier_value >= 0 And identifier_value <= 65535 Then identfier_syntax_validate = True
                End If
            Case "<preference>"
                If number_check(identifier_value) = True Then
                    ' The upper bound 4294967295 is the largest unsigned 32-bit value, so
                    ' "4294967296" is rejected.
                    If identifier_value >= 0 And identifier_value <= 4294967295 Then identfier_syntax_validate = True
                End If
            Case "<bgp-holdtime>"
                If number_check(identifier_value) = True Then
                    ' The lower bound is 20, so "0" and "19" are both rejected even though they
                    ' are numbers.
                    If identifier_value >= 20 And identifier_value <= 65535 Then identfier_syntax_validate = True
                End If
            Case "<text>"
                ' Only the length is limited, so an empty string is accepted.
                If Len(identifier_value) <= 50 Then identfier_syntax_validate = True
            Case "<address>", "<destination-prefix>", "<nexthop_address>", "<name-server-address>", "<area-id>", "<neighbor_addr>"
                If checkfor_ipaddress_format(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<encrypted-password>"
                ' Unlike the text case, this requires at least one character and allows at most
                ' 10.
                If Len(identifier_value) > 0 And Len(identifier_value) <= 10 Then identfier_syntax_validate = True
            Case "<type>"
                ' This uses = rather than StrComp with vbTextCompare, so whether "PPP" matches
                ' depends on the Option Compare setting and not on a text comparison.
                If identifier_value = "ppp" Then identfier_syntax_validate = True
            Case "<speed>"
                If interface_speed_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<rate>"
                If interface_bandwidth_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<holdtime_milliseconds>"
                If number_check(identifier_value) = True Then
                    If identifier_value >= 0 And identifier_value <= 65534 Then identfier_syntax_validate = True
                End If
            Case "<interval>"
                If interface_keepaliveinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<logical_unit_number>"
                If number_check(identifier_value) = True Then
                    If identifier_value >= 0 And identifier_value <= 16384 Then identfier_syntax_validate = True
                End If
            Case "<vlan_id>"
                If vlanid_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<vlan_id_number>"
                If vlanidnumber_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<cost>"
                If number_check(identifier_value) = True Then
                    If identifier_value >= 1 And identifier_value <= 65535 Then identfier_syntax_validate = True
                End If
            Case "<vlanid-name-all>"
                If vlanidnameall_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<port_mode>"
                If StrComp(identifier_value, "access", vbTextCompare) = 0 Or StrComp(identifier_value, "trunk", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<link_mode>"
                If StrComp(identifier_value, "automatic", vbTextCompare) = 0 Or StrComp(identifier_value, "full-duplex", vbTextCompare) = 0 Or StrComp(identifier_value, "half-duplex", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<family_name>"
                If StrComp(identifier_value, "ethernet-switching", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<management>"
                If StrComp(identifier_value, "static", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<poe_priority>"
                If StrComp(identifier_value, "low", vbTextCompare) = 0 Or StrComp(identifier_value, "high", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<stp-mode>"
                If StrComp(identifier_value, "point-to-point", vbTextCompare) = 0 Or StrComp(identifier_value, "shared", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<vlan-name>"
                If vlanname_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<vlan.logical-interface-number>"
                If vlanlogicalinterface_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<logical_unit_vlanid>"
                ' On failure cmd_status is overwritten with the message, whereas the router-id
                ' check below appends to it.
                If checkforvlanexists(identifier_value) = False Then
                    identfier_syntax_validate = False
                    cmd_status = "This vlan number doesn't exist"
                Else
                    identfier_syntax_validate = True
                End If
            Case "<vlan-id-low-vlan-id-high>"
                If vlanidlowhigh_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<vlan_members>"
                If check_vlanname_exists(identifier_value) = False Then
                    identfier_syntax_validate = False
                    cmd_status = "This vlan member doesn't exist"
                Else
                    identfier_syntax_validate = True
                End If
            Case "<watts>"
                If number_check(identifier_value) = True Then
                    ' Accepts whole numbers from 0 to 19 inclusive.
                    If identifier_value >= 0 And identifier_value <= 19 Then identfier_syntax_validate = True
                End If
            Case "<maxpower_watts>"
                If maxpowerwatt_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<aging_time_seconds>"
                If number_check(identifier_value) = True Then
                    ' The range runs from 60 to 1000000, so "59" fails and "1000000" passes.
                    If identifier_value >= 60 And identifier_value <= 1000000 Then identfier_syntax_validate = True
                End If
            Case "<hello_time>"
                If hellotime_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<max_age>"
                If maxage_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<forward_delay>"
                If number_check(identifier_value) = True Then
                    If identifier_value >= 4 And identifier_value <= 30 Then identfier_syntax_validate = True
                End If
            Case "<bridge_priority>"
                If bridgepriority_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<stpinterface_priority>"
                If stpinterface_priority_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<down-count>", "<up-count>", "<seconds>", "<deadinterval_sec>"
                If downupsecdeadinterval_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<clock-rate>"
                ' Only these eight rates are accepted, and the comparison ignores case, so
                ' "2.048MHz" also matches.
                If StrComp(identifier_value, "2.048mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "2.341mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "2.731mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "3.277mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "4.096mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "5.461mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "8.192mhz", vbTextCompare) = 0 Or StrComp(identifier_value, "16.384mhz", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<host>"
                If ipaddress_format_checking_forhost(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<protocol>"
                If StrComp(identifier_value, "rip", vbTextCompare) = 0 Or StrComp(identifier_value, "ospf", vbTextCompare) = 0 Or StrComp(identifier_value, "bgp", vbTextCompare) = 0 Then identfier_syntax_validate = True
            Case "<policy-names>"
                If policyname_checking_forhost(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<router-id>"
                If routerid_checking_forhost(identifier, identifier_value) = True Then identfier_syntax_validate = True
            Case "<local_router-id>"
                If localrouterid_checking(identifier, identifier_value) = True Then identfier_syntax_validate = True
        End Select
    End Function
    ''' <summary>
    ''' Accepts the value only if it is an interface address of the device named system_device and
    ''' is the lowest of that device's assigned addresses when compared octet by octet.
    ''' </summary>
    Private Function localrouterid_checking(identifier As String, identifier_value As String) As Boolean
        localrouterid_checking = False
        'check a given local router id is among the local system interface ip addresses that minimum router id
        Dim rdr As OleDbDataReader
        Dim cmd2 As OleDbCommand
        Dim cmd_test As OleDbCommand
        Dim rdr_test As OleDbDataReader
        Dim mini As String = ""
        ' The query returns the addresses of system_device, skipping rows marked 'UA', but only
        ' when the device that owns identifier_value is that same device. If no interface has this
        ' address, no rows come back, mini stays empty, and the check fails.
        cmd2 = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        ' OleDb parameters bind by position, so the order of these two AddWithValue calls must
        ' match the order of the ? marks: device name first, then address.
        cmd2.Parameters.AddWithValue("@dev_name", system_device)
        cmd2.Parameters.AddWithValue("@interface_ip", identifier_value)
        rdr = cmd2.ExecuteReader
        If rdr.HasRows = True Then
            ' The first returned row only seeds the minimum. The query has no ORDER BY, so the
            ' loop below must still scan every row.
            rdr.Read()
            mini = rdr.Item("interface_ip")
        End If
        rdr.Close()
        ' The same query runs again because the first reader was closed after one read, and this
        ' pass walks every row.
        cmd_test = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", con)
        cmd_test.Parameters.AddWithValue("@dev_name", system_device)
        cmd_test.Parameters.AddWithValue("@interface_ip", identifier_value)
        rdr_test = cmd_test.ExecuteReader()
        Do While rdr_test.Read()
            ' Both addresses are split into octets on each row, because mini can change between
            ' iterations.
            Dim v1 As String() = Split(mini, ".")
            Dim v2 As String() = Split(rdr_test.Item("interface_ip"), ".")
            Dim v11, v22 As String
            ' Only values with exactly four dotted parts are compared. Any other row is skipped
            ' and leaves mini unchanged.
            If UBound(v1) = 3 And UBound(v2) = 3 Then
                v11 = v1(0).PadLeft(3, "0"c)
                v22 = v2(0).PadLeft(3, "0"c)
                Dim c As Integer = 1
                ' Appends octets 1 to 3 after octet 0, building a 12-character key for each
                ' address.
                Do Until c > 3
                    v11 = v11 & v1(c).PadLeft(3, "0"c)
                    v22 = v22 & v2(c).PadLeft(3, "0"c)
                    c = c + 1
                Loop
                ' A smaller key means a lower address, so that row's address becomes the new
                ' minimum.
                If v22 < v11 Then
                    mini = rdr_test.Item("interface_ip")
                End If
            End If
        Loop
        rdr_test.Close()
        If mini = identifier_value Then
            localrouterid_checking = True
        Else
            ' The message is appended to whatever cmd_status already holds rather than replacing
            ' it.
            cmd_status = cmd_status & "/router-id is not found"
        End If
    End Function

End Class
