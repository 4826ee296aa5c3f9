' Simulates IPv6 traceroute output and access-list filtering for the switch simulator, reading
' every table through the shared OleDb Connection, which has to be open before any of these
' functions run. route_trace_foripv6 sets the module-level DestinationIp and resets the path
' cursors. It then drives path_find_dynamic_foripv6 through the shared all_paths and all_paths_ind
' arrays and ip_current, ip_next and ip_prev, and finally writes the hop listing into cmd_status.
' converttobinary turns padded IPv6 text into a bit string that route_subnetcal_foripv6 compares
' by prefix, and formatipv6add expands compressed addresses into eight four-digit groups.
' input_output_filtercheck looks up an interface's filter and matches its ACL_pmt rules through
' ip_wildmask_check1, which masks the module-level source_ip and DestinationIp with masks from
' fetch_interfacemask; ip_wildmask_check does a bitwise wildcard comparison of dotted IPv4
' addresses.
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Partial Module modsim

    ''' <summary>
    ''' Looks up the IPV6_Info_pmt row for cur_ipadd and compares the first subnet_mask bits of that
    ''' address with the first next_hopmask bits of next_hopip, both as bit strings from
    ''' converttobinary. Both prefix lengths must be numeric text. Returns True only on an exact
    ''' prefix match; with no row, or with rejected next-hop fields, the result stays False.
    ''' Example: subnet_mask 64 and next_hopmask 64, where both addresses begin 2001:0db8:0000:0001,
    ''' give equal 64-character prefixes, so True.
    ''' </summary>
    Private Function route_subnetcal_foripv6(ByVal cur_ipadd As String) As Boolean
        'check routing table for each hope ip format

        Dim com2r As New OleDbCommand("SELECT subnet_mask,next_hopip, next_hopmask,ip_fulladd from IPV6_Info_pmt where ip_fulladd = ?", Connection)
        ' OleDb binds "?" placeholders by position, so the parameter name is ignored and the order
        ' of AddWithValue calls is what matters.
        com2r.Parameters.AddWithValue("?", cur_ipadd)

        Dim r As OleDbDataReader = com2r.ExecuteReader()


        Dim mask1, nhip, format_nhip, nhmask, format_nhmask, cur_ip, format_curip As String
        Dim strcom As Integer


        ' Only the first matching row is read; later rows with the same ip_fulladd are ignored.
        If r.HasRows() = True Then
            r.Read()
            mask1 = r(0)

            ' Because each half uses Or, a row is turned away only when both next-hop fields are
            ' empty or both are "UA"; one filled field is enough to go on.
            If (r(1) <> "" Or r(2) <> "") And (r(1) <> "UA" Or r(2) <> "UA") Then
                nhip = r(1)
                format_nhip = converttobinary(nhip)
                nhmask = r(2)
                cur_ip = cur_ipadd
                format_curip = converttobinary(cur_ip)
                ' converttobinary emits four bits per hex digit and drops the colons, so the
                ' prefix length counts bits directly; both addresses need full four-digit groups
                ' for the bit positions to line up.
                format_curip = Left(format_curip, CInt(mask1))
                format_nhip = Left(format_nhip, CInt(nhmask))
                ' Both strings hold only 0 and 1 characters, so the case-insensitive comparison
                ' acts as an exact one; zero means identical prefixes.
                strcom = StrComp(format_curip, format_nhip, vbTextCompare)
                If strcom = 0 Then
                    route_subnetcal_foripv6 = True
                Else
                    route_subnetcal_foripv6 = False
                End If
            Else
                route_subnetcal_foripv6 = False
            End If
        End If
        r.Close()

    End Function

    ''' <summary>
    ''' Turns colon-separated hex groups into one string of 0 and 1 characters, four per hex digit,
    ''' with the colons dropped. The inner loop reads exactly four characters per group, so groups
    ''' should already be padded to four digits, as formatipv6add does. Example: "2001:0db8" becomes
    ''' "0010000000000001" followed by "0000110110111000"; a full eight-group address gives 128
    ''' characters.
    ''' </summary>
    Private Function converttobinary(ByVal ipadd As String) As String
        Dim splitipadd() As String
        Dim x, ch_element As String
        Dim i, j As Integer
        Dim formatellipse As String = ""

        splitipadd = Split(ipadd, ":")

        ' Text with no colon leaves UBound at zero, so the function returns an empty string.
        If UBound(splitipadd) > 0 Then
            For i = 0 To UBound(splitipadd)
                x = splitipadd(i)
                For j = 1 To 4
                    ch_element = Left(x, 1)

                    ' Digits are matched against the numeric Case values through loose conversion,
                    ' letters against upper- and lower-case strings; a character matching no Case
                    ' adds nothing to the result.
                    Select Case ch_element
                        Case 0
                            ch_element = "0000"
                            formatellipse = formatellipse + ch_element
                        Case 1
                            ch_element = "0001"
                            formatellipse = formatellipse + ch_element
                        Case 2
                            ch_element = "0010"
                            formatellipse = formatellipse + ch_element
                        Case 3
                            ch_element = "0011"
                            formatellipse = formatellipse + ch_element
                        Case 4
                            ch_element = "0100"
                            formatellipse = formatellipse + ch_element
                        Case 5
                            ch_element = "0101"
                            formatellipse = formatellipse + ch_element
                        Case 6
                            ch_element = "0110"
                            formatellipse = formatellipse + ch_element
                        Case 7
                            ch_element = "0111"
                            formatellipse = formatellipse + ch_element
                        Case 8
                            ch_element = "1000"
                            formatellipse = formatellipse + ch_element
                        Case 9
                            ch_element = "1001"
                            formatellipse = formatellipse + ch_element
                        Case "A", "a"
                            ch_element = "1010"
                            formatellipse = formatellipse + ch_element
                        Case "B", "b"
                            ch_element = "1011"
                            formatellipse = formatellipse + ch_element
                        Case "C", "c"
                            ch_element = "1100"
                            formatellipse = formatellipse + ch_element
                        Case "D", "d"
                            ch_element = "1101"
                            formatellipse = formatellipse + ch_element
                        Case "E", "e"
                            ch_element = "1110"
                            formatellipse = formatellipse + ch_element
                        Case "F", "f"
                            ch_element = "1111"
                            formatellipse = formatellipse + ch_element
                    End Select
                    ' Drops the digit just converted so that Left picks up the next one on the
                    ' following pass.
                    x = Right(x, Len(x) - 1)
                Next j
            Next i
        End If

        Return formatellipse
    End Function

    ''' <summary>
    ''' Rewrites an IPv6 address as eight colon-separated four-digit groups. Without "::" each group
    ''' is left-padded with zeros; with "::" the halves go through insertzeros and the number of
    ''' zero groups to insert is chosen from the length of the padded text. Example:
    ''' "2001:db8:0:0:0:0:0:1/64" becomes "2001:0db8:0000:0000:0000:0000:0000:0001".
    ''' </summary>
    Private Function formatipv6add(ByVal ip_add As String) As String
        Dim i, ultotalelemnts As Integer
        Dim splitipadd, splitipmask, splitipadd_two As String()
        Dim ip_fdchar As String
        Dim formatellipse As String = ""
        Dim leftpartnew As String
        Dim rightpartnew As String = ""
        Dim Fulladdtoints_d As String
        Dim str_level1 As String = ""
        Dim str_level2 As String
        Dim str_convert As String

        ' Only the part before "/" is used; the prefix length after it is discarded.
        splitipmask = Split(ip_add, "/")

        'check for ellipse
        i = InStr(splitipmask(0), "::")
        If i = 0 Then
            splitipadd = Split(splitipmask(0), ":")
            If UBound(splitipadd) > 0 Then
                For ultotalelemnts = 0 To UBound(splitipadd)
                    'insert zeros to prefix of each element if it is less than 1000
                    If Len(splitipadd(ultotalelemnts)) = 1 Then
                        splitipadd(ultotalelemnts) = "000" + splitipadd(ultotalelemnts)
                    ElseIf Len(splitipadd(ultotalelemnts)) = 2 Then
                        splitipadd(ultotalelemnts) = "00" + splitipadd(ultotalelemnts)
                    ElseIf Len(splitipadd(ultotalelemnts)) = 3 Then
                        splitipadd(ultotalelemnts) = "0" + splitipadd(ultotalelemnts)
                    End If
                    ' Each padded group is followed by a colon, so the built text ends in a colon
                    ' that is trimmed after the loop.
                    formatellipse = formatellipse + splitipadd(ultotalelemnts) + ":"
                Next
            End If
            If Len(formatellipse) > 0 And Len(formatellipse) = 4 Then
                formatellipse = formatellipse + ":0000:0000:0000"
            ElseIf Len(formatellipse) > 0 And Len(formatellipse) = 9 Then
                formatellipse = formatellipse + ":0000:0000"
            ElseIf Len(formatellipse) > 0 And Len(formatellipse) = 14 Then
                formatellipse = formatellipse + ":0000"
            End If
            formatellipse = Left(formatellipse, Len(formatellipse) - 1)
        ElseIf i > 0 Then
            'check for ellipse is set at the start or at end or in the init_middle or end_middle
            'and due to the complication to insert zeros i decided to check number of elemnts entered and form zeros caseby case 
            splitipadd_two = Split(splitipmask(0), "::")
            ' Splitting on "::" gives the text on each side of the ellipsis; either side may be
            ' empty, as in "::1" or "2001:db8::".
            Fulladdtoints_d = splitipadd_two(0) + ":" + splitipadd_two(1)
            'convert each element to 4digits and join
            leftpartnew = insertzeros(splitipadd_two(0))
            ' An empty right half leaves rightpartnew empty, which later selects the branch that
            ' puts the zero groups at the end.
            If splitipadd_two(1) <> "" Then
                rightpartnew = insertzeros(splitipadd_two(1))
            End If
            If rightpartnew <> "" Then
                str_convert = leftpartnew + ":" + rightpartnew
            Else
                str_convert = leftpartnew
            End If
            'add elements as per the number of elemnets entered
            If Len(str_convert) = 4 Then
                ' When the halves come back as four-digit groups joined by colons, n groups take
                ' 5n - 1 characters. Lengths 4, 9, 14, 19, 24, 29 and 34 therefore mean one to
                ' seven groups were entered, and the filler supplies the other 8 - n zero groups,
                ' with colons at both ends to join the halves. Example: "2001:db8::1" gives
                ' "2001:0db8" and "0001", length 14, three groups, so five zero groups go in.
                str_level1 = ":0000:0000:0000:0000:0000:0000:0000:"
            ElseIf Len(str_convert) = 9 Then
                str_level1 = ":0000:0000:0000:0000:0000:0000:"
            ElseIf Len(str_convert) = 14 Then
                str_level1 = ":0000:0000:0000:0000:0000:"
            ElseIf Len(str_convert) = 19 Then
                str_level1 = ":0000:0000:0000:0000:"
            ElseIf Len(str_convert) = 24 Then
                str_level1 = ":0000:0000:0000:"
            ElseIf Len(str_convert) = 34 Then
                str_level1 = ":0000:"
            ElseIf Len(str_convert) = 29 Then
                str_level1 = ":0000:0000:"
            End If
            'remove last ellipse
            If rightpartnew <> "" Then
                ' With both halves present, the filler's leading and trailing colons sit between
                ' them, so no trimming is needed.
                str_level2 = leftpartnew + str_level1 + rightpartnew
                formatellipse = str_level2
            Else
                str_level2 = leftpartnew + str_level1
                ' With the ellipsis at the end, the filler's trailing colon has nothing after it,
                ' so the last character is cut off.
                str_level2 = Left(str_level2, Len(str_level2) - 1)
                formatellipse = str_level2
            End If

        End If

        Return formatellipse

    End Function

    ''' <summary>
    ''' Sets DestinationIp and resets currentip_index and path_intiindex before any search, since
    ''' path_find_dynamic_foripv6 runs on these module-level values. Returns True with only the
    ''' header in cmd_status when the destination is an address of system_device or a loopback form.
    ''' Otherwise it builds paths and lists the first one as numbered hops, returning False when
    ''' leaset_path_end is not above zero.
    ''' </summary>
    Private Function route_trace_foripv6(ByVal ip_add As String) As Boolean
        currentip_index = 0
        path_intiindex = 0
        DestinationIp = ip_add

        Dim m_asint As Boolean = False

        ' Joins every device name with its IPv6 addresses so the loop below can tell whether the
        ' destination is one of system_device's own addresses.
        Dim com3o1 As New OleDbCommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref", Connection)


        Dim r1 As OleDbDataReader = com3o1.ExecuteReader()

        'check whther there is a path to desip
        While r1.Read = True
            ' A match returns at once with only the header line, closing the reader on this early
            ' exit as on the normal one.
            If r1(1) = DestinationIp And r1(0) = system_device And r1(1) <> "UA" Then
                m_asint = True
                cmd_status = vbCrLf + "Tracing route to  " + ip_add + " , 30 hops max, 40 byte packets"
                r1.Close()
                Return m_asint
            ElseIf DestinationIp = "::1" Or DestinationIp = "0000:0000:0000:0000:0000:0000:0000:0001" Or DestinationIp = "0:0:0:0:0:0:0:1" Then
                m_asint = True
                cmd_status = vbCrLf + "Tracing route to  " + ip_add + " , 30 hops max, 40 byte packets"
                r1.Close()
                Return m_asint
            End If
        End While
        r1.Close()
        Dim currnetpathindex As Integer
        Dim k, l, m, n, endinititalindex As Integer
        Dim str As Integer = 0


        ' all_paths_ind starts with a single 0, the start of the first path, and all_paths is
        ' cleared to one slot before path_find_dynamic_foripv6 runs.
        ReDim all_paths_ind(str)
        all_paths_ind(str) = 0
        ReDim all_paths(0)

        'to find all paths to destination and put them in array

        path_find_dynamic_foripv6()


        currnetpathindex = 1
        ' UBound is re-read on each pass, so entries added to all_paths_ind by the nested
        ' path_find_dynamic_foripv6 calls are visited too; path n occupies all_paths from
        ' all_paths_ind(n - 1) up to just before all_paths_ind(n).
        While currnetpathindex <= UBound(all_paths_ind)

            'to calculate how many elements to check for related next hop in gateway chosing bacause all-path array contains next_hop and device 
            endinititalindex = all_paths_ind(currnetpathindex) - 2
            ' all_paths_ind start index for ' first element of each path to destination
            '-1 for ip and another -1 for device. 
            For k = endinititalindex To all_paths_ind(currnetpathindex - 1) Step -2
                'firstly delete the values in there as the round gets bigger
                ip_prev = ""
                ' to check for the path end value of each path in find path
                path_intiindex = all_paths_ind(currnetpathindex - 1)
                ' Positions holding the destination itself are skipped; every other visited entry
                ' becomes ip_current with the following entry as ip_next, set together with
                ' currentip_index and path_intiindex before each nested search.
                If all_paths(k) <> DestinationIp Then
                    ip_current = all_paths(k)
                    currentip_index = k
                    ip_next = all_paths(k + 1)
                    ' ip_prev is set only when k is past the path's first element and the earlier
                    ' entry is not the destination; otherwise it keeps the empty value set at the
                    ' top of the iteration.
                    If k > all_paths_ind(currnetpathindex - 1) And k > 0 Then
                        If all_paths(k - 1) <> DestinationIp Then
                            ip_prev = all_paths(k - 1)
                        End If
                    End If
                    path_find_dynamic_foripv6()
                End If

            Next
            currnetpathindex += 1
        End While
        ' Clears the hop cursors after the search so the values set for the last visited position
        ' do not linger into later calls.
        ip_next = ""
        ip_prev = ""
        ip_current = ""



        ' Only the first path is printed: it runs from all_paths_ind(0) to one before
        ' all_paths_ind(1). Example: all_paths_ind = {0, 4} prints all_paths(0) to all_paths(3) as
        ' hops 1 to 4.
        Dim initialvalue As Integer = all_paths_ind(0)
        'this loop triggers when there are more than one paths available 
        If UBound(all_paths_ind) > 0 Then
            leaset_path_end = all_paths_ind(1) - 1
        End If
        'this after-if loop avoids the writing of any other content to cmd_status if there is no active path . will not print any itermidiate or strange ips
        If leaset_path_end > 0 Then
            If UBound(all_paths) > 0 Then
                ' Each entry becomes one hop line numbered by its index plus one, with three fixed
                ' 0.500 ms timings; m_asint turns True once any line is written.
                For m = initialvalue To leaset_path_end
                    'concatenate next hop ips for final trace route command
                    cmd_status = cmd_status + vbCrLf + (m + 1).ToString + " " + all_paths(m) + " " + "0.500 ms" + " " + "0.500 ms" + " " + "0.500 ms" + " "
                    m_asint = True
                Next
            End If
            'adding final ip to command
            If m_asint = True Then
                ' After the For loop m is one past leaset_path_end, so all_paths(m - 1) is the
                ' last printed hop, and the destination is added as an extra hop only if it is not
                ' already last. With leaset_path_end 3, m is 4, all_paths(3) is checked and the
                ' added line is numbered 5.
                If all_paths(m - 1) <> ip_add Then
                    cmd_status = cmd_status + vbCrLf + (m + 1).ToString + " " + ip_add + " " + "0.500 ms" + " " + "0.500 ms" + " " + "0.500 ms" + " "
                End If
                Dim cmdset As String = "Tracing route to  " + ip_add + ", 30 hops max, 40 byte packets"
                ' The header is prepended last so it precedes the hop lines already accumulated in
                ' cmd_status.
                cmd_status = cmdset + cmd_status
            End If
        Else
            ' No path end above zero means no trace: False is returned and no hop lines are added
            ' here.
            m_asint = False
        End If

        Return m_asint

    End Function


    Private Function condtocheck_staticrouting(ByVal nexthop_dev As String, ByVal current_dev_int() As String, ByVal current_dev As String, ByVal used_ip() As String) As Boolean
        Dim m_asint As Boolean

        Return m_asint

    End Function


    ''' <summary>
    ''' Decides whether traffic may pass the interface whose address is ipadd; boundtype must be
    ''' "inbound_check" or "outbound_check" to select filter_input or filter_output. With no filter
    ''' name the result is True. With a filter the result starts at False, and the first ACL_pmt
    ''' rule, in reader order, whose addresses match through ip_wildmask_check1 decides: "ac" with
    ''' an allowed protocol gives True, "rej" gives False, and no matching rule leaves False. A
    ''' filter name with no rules in ACL_pmt gives True.
    ''' </summary>
    Private Function input_output_filtercheck(ByVal ipadd As String, ByVal boundtype As String) As Boolean
        Dim com15r As OleDbCommand
        Dim rr As OleDbDataReader
        Dim allowornot As Boolean
        Dim allowtcp As Boolean
        Dim interface_name As String = ""
        Dim dev_num As Integer
        Dim filter_name As String = ""

        allowornot = True


        com15r = New OleDbCommand("select interface_name,dev_num from interface_details_pmt where interface_ip=?", Connection)
        com15r.Parameters.AddWithValue("?", ipadd)
        rr = com15r.ExecuteReader()

        ' Without a matching interface, interface_name stays empty and dev_num zero, and these are
        ' still used in the filter lookup.
        If rr.HasRows Then
            rr.Read()
            interface_name = rr(0)
            dev_num = rr(1)
        End If
        rr.Close()

        If boundtype = "inbound_check" Then
            com15r = New OleDbCommand("SELECT filter_input from ACLfilterinout_pmt where int_name=? and ref=?", Connection)
            com15r.Parameters.AddWithValue("?", interface_name)
            com15r.Parameters.AddWithValue("?", dev_num)
            rr = com15r.ExecuteReader()
        ElseIf boundtype = "outbound_check" Then
            com15r = New OleDbCommand("SELECT filter_output from ACLfilterinout_pmt where int_name=? and ref=?", Connection)
            com15r.Parameters.AddWithValue("?", interface_name)
            com15r.Parameters.AddWithValue("?", dev_num)
            rr = com15r.ExecuteReader()
        End If

        If rr.HasRows Then
            rr.Read()
            filter_name = CType(rr(0), String)
            If filter_name <> "" Then
                ' A named filter denies by default; only a matching accepting rule, or an empty
                ' rule list, turns this back to True.
                allowornot = False
            End If

        End If
        rr.Close()

        If allowornot = False And filter_name <> "" Then
            com15r = New OleDbCommand("SELECT * FROM  ACL_pmt where filter_name=?", Connection)
            com15r.Parameters.AddWithValue("?", filter_name)
            rr = com15r.ExecuteReader()
            If Not rr.HasRows Then
                rr.Read()
                allowornot = True
            Else
                While rr.Read
                    Dim des_wildmask, source_wildmask, source_ip, destination_ip, next_hop_int, protocol As String
                    Dim st_wildmask, des_wildmask1 As String

                    next_hop_int = IIf(IsDBNull(rr(2)), "", rr(2))
                    If next_hop_int = "" Then
                        next_hop_int = "0.0.0.0"
                    End If
                    st_wildmask = IIf(IsDBNull(rr(3)), "", rr(3))
                    If st_wildmask = "" Then
                        st_wildmask = "255.255.255.255"
                    Else
                        st_wildmask = con_bits_toipadd_format(st_wildmask)
                    End If


                    ' This source_ip is local to the loop and shadows the module-level source_ip
                    ' that ip_wildmask_check1 compares against; the local value is passed in as
                    ' the destination pattern.
                    source_ip = IIf(IsDBNull(rr(4)), "", rr(4))
                    If source_ip = "" Then
                        source_ip = "0.0.0.0"
                    End If
                    des_wildmask = IIf(IsDBNull(rr(5)), "", rr(5))
                    If des_wildmask = "" Then
                        des_wildmask = "255.255.255.255"
                    Else
                        des_wildmask = con_bits_toipadd_format(des_wildmask)
                    End If
                    des_wildmask1 = IIf(IsDBNull(rr(6)), "", rr(6))

                    protocol = IIf(IsDBNull(rr(7)), "", rr(7))

                    If ip_wildmask_check1(next_hop_int, source_ip, st_wildmask, des_wildmask) Then
                        Dim allow_deny As String
                        allow_deny = IIf(IsDBNull(rr(8)), "", rr(8))

                        If allow_deny = "" Then
                            allow_deny = "ac"
                        End If

                        ' Protocol decides allowtcp: "tcp" only for a telnet command, "icmp" only
                        ' for ping or traceroute, "ip" or an empty protocol for anything, and any
                        ' other value leaves it False. Example: an accepting tcp rule hit during a
                        ' ping leaves allowornot False.
                        If protocol <> "" Then
                            If protocol = "tcp" Then
                                If commands(0) = "telnet" Then

                                    allowtcp = True
                                End If
                            ElseIf protocol = "ip" Then
                                allowtcp = True
                            ElseIf protocol = "icmp" Then

                                If commands(0) = "ping" Or commands(0) = "traceroute" Then

                                    allowtcp = True
                                End If

                            End If
                        Else 'added on 09/25/2014 as if protocol type not given it is automaticvallyconsidred as all the protocols traveling allowed.
                            allowtcp = True
                        End If
                        If allow_deny = "ac" And allowtcp = True Then
                            allowornot = True
                        ElseIf allow_deny = "rej" Then
                            allowornot = False
                        End If
                        ' The first rule whose addresses match ends the scan; later rules are
                        ' never evaluated.
                        Exit While
                    End If
                End While
            End If
            rr.Close()

        End If

        Return allowornot
    End Function


    Private Function ip_wildmask_check1(ByVal ip_swild As String, ByVal ip_dwild As String, ByVal swildmask As String, ByVal dwildmask As String) As Boolean
        Dim allowornot As Boolean
        ' fetch_interfacemask gives an empty string for an address that is not an interface, and
        ' that empty mask is passed on to subnetanding as it is.
        Dim interfacemask As String = fetch_interfacemask(source_ip)
        Dim interfacedesmask As String = fetch_interfacemask(DestinationIp)


        Dim srcipadd_andsrcmask As String = subnetanding(source_ip, interfacemask)
        Dim ip_swild_andswildmask As String = subnetanding(ip_swild, swildmask)

        Dim desipadd_andsrcmask As String = subnetanding(DestinationIp, interfacedesmask)
        Dim ip_dwild_andswildmask As String = subnetanding(ip_dwild, dwildmask)


        ' this function will compare the both the addresses masked with each other by each element in each ip address.

        allowornot = True

        Dim com3 As Integer
        Dim com4 As Integer
        If ip_swild_andswildmask <> "0.0.0.0" Then
            com3 = StrComp(srcipadd_andsrcmask, ip_swild_andswildmask, vbTextCompare)
            If com3 = 0 Then
                allowornot = True
            Else
                allowornot = False
                Return allowornot
            End If
        End If

        If ip_dwild_andswildmask <> "0.0.0.0" Then
            com4 = StrComp(desipadd_andsrcmask, ip_dwild_andswildmask, vbTextCompare)
            If com4 = 0 Then
                allowornot = True
            Else
                allowornot = False

            End If
        End If

        Return allowornot


    End Function

    ''' <summary>
    ''' Returns the mask of the first interface whose interface_ip equals the argument, converted
    ''' with con_bits_toipadd_format, or an empty string when none does.
    ''' </summary>
    Private Function fetch_interfacemask(ByVal interfacedevip As String) As String
        Dim com15r As OleDbCommand
        Dim rr As OleDbDataReader
        Dim interfacemask As String = ""
        com15r = New OleDbCommand("select interface_mask from interface_details_pmt where interface_ip=?", Connection)
        com15r.Parameters.AddWithValue("?", interfacedevip)
        rr = com15r.ExecuteReader()

        If rr.HasRows Then
            rr.Read()
            interfacemask = rr(0)
            interfacemask = con_bits_toipadd_format(interfacemask)

        End If
        rr.Close()

        Return interfacemask
    End Function


    Private Function ip_wildmask_check(ByVal ip_swild As String, ByVal ip_dwild As String, ByVal swildmask As String, ByVal dwildmask As String) As Boolean
        Dim i_bin1(31) As Byte
        Dim i_bin2(31) As Byte
        Dim swildcard_bin(31) As Byte
        Dim dwildcard_bin(31) As Byte
        Dim swildmask_bin(31) As Byte
        Dim dwildmask_bin(31) As Byte

        Dim allow_all As Boolean
        Dim i As Integer

        Dim ip_splitstr, des_ip_splitstr, ip_swild_splitstr, ip_dwild_splitstr, swildmask_splitstr, ip_dwildmask_splitstr As String()
        Dim index, i_int1 As Integer

        ' Each string must split into four numeric parts; octet m fills bits m*8 through m*8+7.
        ip_splitstr = Split(source_ip, ".")

        des_ip_splitstr = Split(DestinationIp, ".")

        ip_swild_splitstr = Split(ip_swild, ".")

        ip_dwild_splitstr = Split(ip_dwild, ".")

        swildmask_splitstr = Split(swildmask, ".")

        ip_dwildmask_splitstr = Split(dwildmask, ".")

        'for src ipadd
        i = 31
        ' Repeated division by 2 writes bits from position i downward. When the quotient reaches 0
        ' or 1 it is stored as the top remaining bit, and i jumps to m*8 - 1, the least
        ' significant bit of the octet to the left. High bits never written keep the 0 the new
        ' array starts with. Example: octet 5 in position 3 sets bit 31 to 1, bit 30 to 0 and bit
        ' 29 to 1, leaving bits 24 to 28 at 0.
        For m As Integer = 3 To 0 Step -1
            i_int1 = ip_splitstr(m)
            Do
                i_bin1(i) = CByte(i_int1 Mod 2)
                i = i - 1
                index = i_int1 \ 2
                If index = 0 Or index = 1 Then
                    i_bin1(i) = CByte(index)
                    i = (m * 8) - 1
                    Exit Do
                Else
                    i_int1 = index
                End If
            Loop
        Next m

        'for des_ip
        i = 31
        For m As Integer = 3 To 0 Step -1
            i_int1 = des_ip_splitstr(m)
            Do
                i_bin2(i) = CByte(i_int1 Mod 2)
                i = i - 1
                index = i_int1 \ 2
                If index = 0 Or index = 1 Then
                    i_bin2(i) = CByte(index)
                    i = (m * 8) - 1
                    Exit Do
                Else
                    i_int1 = index
                End If
            Loop
        Next m

        'for ip_swide
        i = 31
        For m As Integer = 3 To 0 Step -1
            i_int1 = ip_swild_splitstr(m)
            Do
                swildcard_bin(i) = CByte(i_int1 Mod 2)
                i = i - 1
                index = i_int1 \ 2
                If index = 0 Or index = 1 Then
                    swildcard_bin(i) = CByte(index)
                    i = (m * 8) - 1
                    Exit Do
                Else
                    i_int1 = index
                End If
            Loop
        Next m

        'for ip_dwide
        i = 31
        For m As Integer = 3 To 0 Step -1
            i_int1 = ip_dwild_splitstr(m)
            Do
                dwildcard_bin(i) = CByte(i_int1 Mod 2)
                i = i - 1
                index = i_int1 \ 2
                If index = 0 Or index = 1 Then
                    dwildcard_bin(i) = CByte(index)
                    i = (m * 8) - 1
                    Exit Do
                Else
                    i_int1 = index
                End If
            Loop
        Next m

        'for swike_mask
        i = 31
        For m As Integer = 3 To 0 Step -1
            i_int1 = swildmask_splitstr(m)
            Do
                swildmask_bin(i) = CByte(i_int1 Mod 2)
                i = i - 1
                index = i_int1 \ 2
                If index = 0 Or index = 1 Then
                    swildmask_bin(i) = CByte(index)
                    i = (m * 8) - 1
                    Exit Do
                Else
                    i_int1 = index
                End If
            Loop
        Next m

        'for dwike_mask
        i = 31
        For m As Integer = 3 To 0 Step -1
            i_int1 = ip_dwildmask_splitstr(m)
            Do
                dwildmask_bin(i) = CByte(i_int1 Mod 2)
                i = i - 1
                index = i_int1 \ 2
                If index = 0 Or index = 1 Then
                    dwildmask_bin(i) = CByte(index)
                    i = (m * 8) - 1
                    Exit Do
                Else
                    i_int1 = index
                End If
            Loop
        Next m

        ' The result starts as a match, and the loop stops at the first constrained bit that
        ' differs on either side; all-ones masks leave nothing to compare, so the result stays
        ' True.
        allow_all = True
        For i = 0 To 31
            If swildmask_bin(i) = 0 Then
                If i_bin1(i) <> swildcard_bin(i) Then
                    allow_all = False
                    Exit For
                End If
            End If
            If dwildmask_bin(i) = 0 Then
                If i_bin2(i) <> dwildcard_bin(i) Then
                    allow_all = False
                    Exit For
                End If
            End If
        Next

        Return allow_all
    End Function
End Module
