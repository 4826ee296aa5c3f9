' Answers a simulated switch's traceroute and telnet commands by looking up interface rows in the
' interface_details_pmt table through the shared OleDb Connection. route_subnetcal and
' interfaceup_check give per-interface answers: whether an interface shares a subnet with its
' neighbour, and whether it is up. route_trace and route_telnet first test whether the destination
' is one of system_device's own up interfaces. Otherwise they seed the module-level all_paths and
' all_paths_ind arrays and call path_find_dynamic, which fills those arrays and reads ip_current,
' ip_next and ip_prev as its cursor. route_trace then turns the first path found into the text in
' cmd_status.
Imports System.Data.OleDb

Partial Module modsim
    ''' <summary>
    ''' Returns True when current_ipadd and its recorded next interface fall in the same network,
    ''' with each address ANDed octet by octet against its own mask. Returns False when the address
    ''' has no row, or when the neighbour IP or mask is empty or "UA".
    ''' </summary>
    Public Function route_subnetcal(ByVal current_ipadd As String) As Boolean
        Dim startip As String = ""
        Dim ip_Splitarray() As String = Split(current_ipadd, ".")
        Dim ip_compare As Integer
        Dim nextip_Splitarray() As String
        Dim startip2_Splitarray() As String
        Dim nextip As String
        Dim nextipmask As String
        '----------------------------------------------------------------------
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT interface_mask,next_interface_ip, next_interface_mask from interface_details_pmt where interface_ip = ?", Connection)
        cmd.Parameters.AddWithValue("@interface_ip", current_ipadd)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()

        If rdr.HasRows Then
            rdr.Read()
            startip = rdr(0)
        Else
            rdr.Close()
            Return False
        End If
        ' The mask must come back as four dotted octets, because both it and the address are split
        ' on "." and indexed 0 to 3.
        startip = con_bits_toipadd_format(startip)
        '=====Earlier network address calculation
        Dim startip_splitarray() As String = Split(startip, ".")
        Dim temp1 As String
        Dim temp2 As String
        temp1 = CLng(ip_Splitarray(0)) And CLng(startip_splitarray(0))
        For index = 1 To 3
            temp1 = temp1 + "." + CStr(CLng(ip_Splitarray(index)) And CLng(startip_splitarray(index)))
        Next
        '-------------
        If ((rdr(1) <> "" And rdr(2) <> "") And (rdr(1) <> "UA" And rdr(2) <> "UA")) Then
            nextip = rdr(1)
            nextipmask = rdr(2)
            nextip_Splitarray = Split(nextip, ".")
            nextipmask = con_bits_toipadd_format(nextipmask)
            startip2_Splitarray = Split(nextipmask, ".")
            temp2 = CLng(nextip_Splitarray(0)) And CLng(startip2_Splitarray(0))
            For index = 1 To 3
                temp2 = temp2 + "." + CStr(CLng(nextip_Splitarray(index)) And CLng(startip2_Splitarray(index)))
            Next
            ip_compare = StrComp(temp1, temp2, CompareMethod.Text)
            If ip_compare = 0 Then
                route_subnetcal = True
            Else
                route_subnetcal = False
            End If
        Else
            route_subnetcal = False
        End If
        rdr.Close()

    End Function
    ''' <summary>
    ''' Converts the int_status of the first row matching ip_add to Boolean; the code expects such a
    ''' row to exist.
    ''' </summary>
    Public Function interfaceup_check(ByVal ip_add As String) As Boolean
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT int_status from interface_details_pmt where interface_ip = ? ", Connection)
        cmd.Parameters.AddWithValue("@interface_ip", ip_add)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        rdr.Read()
        interfaceup_check = rdr(0)
        rdr.Close()
    End Function
    ''' <summary>
    ''' Counts, then collects, the assigned IPs (neither empty nor "UA") of system_device's
    ''' interfaces into src_ipaddress, and returns how many it stored.
    ''' </summary>
    Private Function functo_ret_srcipaddress() As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        Dim num_ipaddress As Integer
        num_ipaddress = 0
        While rdr.Read
            If rdr(0) = system_device And (rdr(1) <> "" And rdr(1) <> "UA") Then
                num_ipaddress = num_ipaddress + 1
            End If
        End While
        rdr.Close()

        ' With no matches the array is not resized, so src_ipaddress keeps its earlier size and
        ' contents and the caller must rely on the returned count.
        If num_ipaddress > 0 Then
            ReDim src_ipaddress(num_ipaddress - 1)
        End If

        ' The second pass repeats the same query and filter, so it visits exactly the rows counted
        ' above and fills indexes 0 to count-1.
        cmd = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
        rdr = cmd.ExecuteReader()
        num_ipaddress = 0
        While rdr.Read

            If rdr(0) = system_device And (rdr(1) <> "" And rdr(1) <> "UA") Then
                src_ipaddress(num_ipaddress) = rdr(1)
                num_ipaddress = num_ipaddress + 1
            End If
        End While
        rdr.Close()

        functo_ret_srcipaddress = num_ipaddress
    End Function
    ''' <summary>
    ''' Sets DestinationIp and the path cursor state, builds the hop list and stores the formatted
    ''' trace in cmd_status; returns True only when output was produced.
    ''' </summary>
    Private Function route_trace(ByVal ip_add As String) As Boolean
        Dim K As Integer
        currentip_index = 0
        path_intiindex = 0
        DestinationIp = ip_add
        Dim J As Integer
        route_trace = False
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        While rdr.Read
            ' A destination that is one of this device's own up interfaces needs no path search:
            ' only the header is written and the jump skips the path code and pingtraceresponse.
            If rdr(1) = DestinationIp And rdr(0) = system_device And rdr(1) <> "UA" And rdr(2) = True Then
                route_trace = True
                cmd_status = vbNewLine + "Tracing route to  " + ip_add + " , 30 hops max, 40 byte packets"
                rdr.Close()
                GoTo linkup_tracert1
            End If
        End While
        rdr.Close()

        Dim i As Integer
        J = 0
        ' all_paths_ind holds the start index of each path inside all_paths; it is seeded with a
        ' single start at 0 before the first search.
        ReDim all_paths_ind(J)
        all_paths_ind(J) = 0

        ReDim all_paths(0)

        ' Calling the path_find_dynamic sub which will find the clear path
        path_find_dynamic()

        i = 1
        ' UBound is re-read on each pass, so paths that path_find_dynamic appends during the loop
        ' are visited too.
        While i <= UBound(all_paths_ind)
            Dim j_v As Integer = all_paths_ind(i) - 2
            Dim s_v As Integer = all_paths_ind(i - 1)

            ' Walks a path backwards in steps of two from its second-to-last slot to its start,
            ' making each stored hop the current point for a further search.
            For K = j_v To s_v Step -2
                ip_prev = ""

                path_intiindex = all_paths_ind(i - 1)

                If all_paths(K) <> DestinationIp Then
                    ip_current = all_paths(K)
                    currentip_index = K

                    ip_next = all_paths(K + 1)

                    ' A previous hop exists only past the path's first slot; the destination
                    ' itself is never used as ip_prev.
                    If K > all_paths_ind(i - 1) And K > 0 Then
                        If all_paths(K - 1) <> DestinationIp Then
                            ip_prev = all_paths(K - 1)
                        End If
                    End If

                    ' Calling the path_find_dynamic sub which will find the clear path
                    path_find_dynamic()
                End If

            Next

            i = i + 1
        End While

        '(before ending)reset all as empty

        ip_next = ""
        ip_prev = ""
        ip_current = ""
        Dim s As Integer

        s = all_paths_ind(0)

        If (UBound(all_paths_ind) > 0) Then
            ' The first path found, from all_paths_ind(0) to one before all_paths_ind(1), is the
            ' only one printed.
            leaset_path_end = all_paths_ind(1) - 1
        End If

        If leaset_path_end > 0 Then

            ' "mpls ip" output is produced only when mplsenabled_forallpaths agrees; otherwise
            ' that branch adds nothing and route_trace stays False.
            If commands(1) = "mpls" And commands(2) = "ip" Then
                If mplsenabled_forallpaths() Then

                    If (UBound(all_paths) > 0) Then

                        For K = s To leaset_path_end
                            cmd_status = cmd_status + vbNewLine + CStr(K + 1) + " 1 ms " + all_paths(K) + " Label switched at stack-depth/1"
                            route_trace = True
                        Next
                    End If
                    If route_trace = True Then
                        ' After the For loop K is leaset_path_end+1, so all_paths(K-1) is the last
                        ' hop printed. For example, with hops 0 to 2, if all_paths(2) is not the
                        ' destination, the destination is added as hop 4.
                        If all_paths(K - 1) <> ip_add Then
                            cmd_status = cmd_status + vbNewLine + CStr(K + 1) + " 1 ms " + ip_add + " Label switched at stack-depth/1"
                        End If
                        ' The header is prepended after the hop lines are built, so it appears
                        ' first in cmd_status.
                        Dim header As String = "Tracing LDP IPv4 prefix, timeout = 2 sec, Max TTL 32" + vbNewLine + "MplsNextHopIndex 60, handle 8073312 " + ip_add + ", 30 hops max, 40 byte packets"

                        cmd_status = header + cmd_status
                    End If
                End If
            Else

                If (UBound(all_paths) > 0) Then

                    For K = s To leaset_path_end

                        cmd_status = cmd_status + vbNewLine + CStr(K + 1) + " " + all_paths(K) + " 0.500 ms 0.500 ms 0.500 ms "
                        route_trace = True
                    Next
                End If

                If route_trace = True Then
                    If all_paths(K - 1) <> ip_add Then
                        cmd_status = cmd_status + vbNewLine + CStr(K + 1) + " " + ip_add + " 0.500 ms 0.500 ms 0.500 ms "
                    End If
                    Dim header As String = "Tracing route to  " + ip_add + ", 30 hops max, 40 byte packets"


                    cmd_status = header + cmd_status
                End If
            End If
            pingtraceresponse = cmd_status
        Else
            route_trace = False
        End If
linkup_tracert1:
    End Function
    ''' <summary>
    ''' Matches against DestinationIp, which this function does not set, so a caller must assign it
    ''' before calling.
    ''' </summary>
    Private Function route_telnet(ByVal telneted_dev As String) As Boolean
        route_telnet = False
        Dim J As Integer
        J = 0
        Dim chk_v As Integer = 0
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)

        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        While rdr.Read

            ' A destination among this device's own up interfaces connects directly without a path
            ' search.
            If rdr(1) = DestinationIp And rdr(0) = system_device And rdr(1) <> "UA" And rdr(2) = True Then
                route_telnet = True
                resolve_telneted_device(telneted_dev)
                rdr.Close()
                GoTo link_telnet
            End If
        End While
        rdr.Close()

        '=============================================
        J = 0

        ReDim all_paths_ind(J)
        all_paths_ind(J) = 0

        ReDim all_paths(0)

        ' Calling the path_find_dynamic sub which will find the clear path
        path_find_dynamic()
        ' path_find_dynamic grows all_paths past its single seeded slot only when it finds a
        ' route, so a larger upper bound means the device is reachable.
        If UBound(all_paths) > 0 Then
            resolve_telneted_device(telneted_dev)
            route_telnet = True
        Else
            route_telnet = False
        End If

        '(before ending)reset all as empty

        ip_next = ""
        ip_prev = ""
        ip_current = ""
link_telnet:
    End Function
End Module
