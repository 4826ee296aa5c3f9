' Searches the device links stored in the database for a route from the current system device's
' interfaces to DestinationIp, and switches the active device after a telnet or ping, logging the
' login. path_find reads the joined dev_names and interface_details_pmt rows through the shared
' Connection and grows the module-level arrays path, used_ip, IpAddress and src_ipaddress as it
' walks hop by hop, calling calculate_path once a route reaches the destination.
' resolve_telneted_device rewrites the shared system_device, user_device and prompt values, then
' inserts a userlogin_info row. delete_check only sets cmd_status. Connection, system_device and
' DestinationIp must be set before path_find or resolve_telneted_device runs.
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Windows.Forms.MessageBoxButtons
Imports System.Windows.Forms.MessageBoxIcon
Imports System.Math

Partial Module modsim


    ''' <summary>
    ''' Depth-first search from every usable interface of system_device: each hop follows an
    ''' interface's next_interface_ip to the neighbour device, then tries that device's other up
    ''' interfaces as the next hops. IpAddress works as a stack indexed by k, path holds the current
    ''' route, and used_ip holds every interface visited so far in this call. On success
    ''' calculate_path is called with path holding the hops from the source to the destination.
    ''' </summary>
    Public Sub path_find()   'Find the path

        Dim path_status As Boolean
        Dim next_des_ip As String
        Dim rd As System.Data.OleDb.OleDbDataReader
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim tmp As Integer
        Dim interface_status As Boolean
        Dim subnet_check As Boolean
        Dim intf_ip As String
        Dim next_src_ip As String
        Dim next_ip As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        Dim d As Integer
        Dim next_hop As String
        Dim next_src_ip1 As String
        Dim next_ip1 As String
        Dim next_device1 As String
        Dim next_dev_des_ip1 As String
        Dim next_src_ip_count As Integer
        Dim path_taken As Boolean
        Dim w As Integer
        Dim y As Integer
        Dim l As Integer
        Dim src_index As Integer
        ' Both start empty so that the tests against "UA", "" and "NA" read them as having no link
        ' until a lookup fills them; next_src_ip1 is not cleared between sources, so a source with
        ' no row keeps the previous source's peer.
        next_src_ip1 = ""
        next_src_ip = ""
        ' Without Preserve these empty the shared arrays on every call; used_ip then keeps growing
        ' across all source interfaces, so an interface reached from one source is not searched
        ' again from another.
        ReDim path(0)
        ReDim used_ip(0)


        ' Column order used throughout: 0 dev_name, 1 interface_ip, 2 next_interface_ip, 3
        ' next_dev, 4 next_interface_name, 5 int_status. This first pass only counts the system
        ' device's addressed interfaces so src_ipaddress can be sized exactly.
        cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)

        rd = cmd.ExecuteReader()
        tmp = 0
        Do While rd.Read
            ' Interfaces with an empty address or "UA" are not counted as sources.
            If ((rd(0) = system_device) And ((rd(1) <> "") And (rd(1) <> "UA"))) Then

                tmp = tmp + 1
            End If
        Loop
        rd.Close()


        ' With no qualifying interface src_ipaddress keeps whatever it held before, and the check
        ' below skips the whole search.
        If tmp > 0 Then
            ReDim src_ipaddress(tmp - 1)
        End If

        ' The second pass must use the same filter as the counting pass, otherwise
        ' src_ipaddress(tmp) would run past the size set above.
        cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
        rd = cmd.ExecuteReader()
        tmp = 0
        Do While rd.Read
            If ((rd(0) = system_device) And ((rd(1) <> "") And (rd(1) <> "UA"))) Then
                src_ipaddress(tmp) = CStr(rd(1))
                tmp = tmp + 1
            End If
        Loop
        rd.Close()


        If tmp > 0 Then

            ' Each source interface starts its own route, with path cut back to a single slot and
            ' j at 0.
            For src_index = 0 To UBound(src_ipaddress)
                next_ip1 = src_ipaddress(src_index)
                source_ip = next_ip1
                j = 0
                path_taken = False
                ' n is never reset between sources, so this adds one slot at the end of used_ip
                ' for the new source while keeping all earlier visits.
                ReDim Preserve used_ip(n)
                ReDim path(j)

                ' A source already visited as a hop in an earlier search is not started again.
                For m = 0 To UBound(used_ip)
                    If next_ip1 = used_ip(m) Then
                        path_taken = True
                        Exit For
                    End If
                Next
                If path_taken = False Then

                    used_ip(n) = next_ip1
                    path(j) = next_ip1
                    ' Looks up the source interface's own row to learn the device it links to
                    ' (next_dev) and the peer interface address (next_interface_ip).
                    cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", Connection)
                    cmd.Parameters.AddWithValue("?", If(next_ip1, ""))

                    rd = cmd.ExecuteReader()

                    ' When the address has no row, next_device1 and next_src_ip1 keep their
                    ' earlier values.
                    If rd.HasRows Then

                        rd.Read()
                        next_device1 = CStr(rd(3))
                        next_src_ip1 = CStr(rd(2))

                    End If
                    rd.Close()
                    interface_status = False
                    ' "UA", "" and "NA" mean the interface has no linked peer, so the up and
                    ' subnet checks run only for a real address.
                    If next_src_ip1 <> "UA" And next_src_ip1 <> "" And next_src_ip1 <> "NA" Then
                        interface_status = interfaceup_check(next_src_ip1)
                        subnet_check = route_subnetcal(next_src_ip1)
                    End If

                    path_status = False

                    ' path_status marks a peer that is one of the system device's own interfaces,
                    ' which would loop back to the start.
                    For i = 0 To UBound(src_ipaddress)
                        If next_src_ip1 = src_ipaddress(i) Then
                            path_status = True
                            Exit For
                        End If
                    Next
                    ' The first hop is accepted only if the peer is real, not one of the source
                    ' interfaces, passes route_subnetcal and is up; it is then added to both
                    ' used_ip and path.
                    If next_src_ip1 <> "UA" And next_src_ip1 <> "" And next_src_ip1 <> "NA" And path_status = False And subnet_check = True And interface_status = True Then

                        n = n + 1
                        j = j + 1


                        ReDim Preserve used_ip(n)
                        ReDim Preserve path(j)
                        used_ip(n) = next_src_ip1
                        path(j) = next_src_ip1
                        ' Reaching the destination on the first hop ends the whole sub, not only
                        ' this source.
                        If next_src_ip1 = DestinationIp Then

                            calculate_path()
                            Exit Sub
                        Else
                            ' Only the interfaces of the device the link leads to (next_device1,
                            ' and intf_ip further on) can be the destination or the next hops.
                            cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)

                            rd = cmd.ExecuteReader()
                            Do While rd.Read
                                ' Since next_src_ip1 is not the destination here, a row holding
                                ' DestinationIp always passes this filter, so the test below uses
                                ' that row's own up status.
                                If (rd(1) <> "" And rd(1) <> "UA" And rd(1) <> next_src_ip1) Then
                                    next_dev_des_ip1 = CStr(rd(1))
                                    interface_status = interfaceup_check(next_dev_des_ip1)
                                End If
                                If (rd(1) = DestinationIp And rd(0) = next_device1 And interface_status = True) Then
                                    rd.Close()
                                    calculate_path()
                                    ' Continue For leaves the row loop and moves to the next
                                    ' source interface, leaving path as built.
                                    Continue For
                                End If
                            Loop
                            rd.Close()
                            cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)

                            ' Counts the neighbour device's other interfaces that could be the
                            ' next hop: not the arriving interface, not empty, "UA" or
                            ' "Unassigned", and up.
                            rd = cmd.ExecuteReader()
                            tmp = 0
                            Do While rd.Read
                                interface_status = False
                                If ((rd(1) <> "") And (rd(1) <> "UA")) Then
                                    next_dev_des_ip1 = CStr(rd(1))
                                    interface_status = interfaceup_check(next_dev_des_ip1)
                                End If
                                ' StrComp with vbTextCompare makes the "Unassigned" test
                                ' case-insensitive, so "UNASSIGNED" is excluded too.
                                If ((rd(1) <> next_src_ip1) And rd(0) = next_device1 And (rd(1) <> "UA" And rd(1) <> "") And ((StrComp(CStr(rd(1)), "Unassigned", vbTextCompare)) <> 0) And interface_status = True) Then
                                    tmp = tmp + 1

                                End If
                            Loop
                            rd.Close()

                            If tmp > 0 Then

                                ' Fills the candidate stack with the same filter as the count; k
                                ' ends on the last candidate, which is tried first.
                                cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
                                rd = cmd.ExecuteReader()
                                ReDim Preserve IpAddress(tmp - 1)
                                d = 0
                                Do While rd.Read
                                    interface_status = False
                                    If ((rd(1) <> "") And (rd(1) <> "UA")) Then
                                        next_dev_des_ip1 = CStr(rd(1))
                                        interface_status = interfaceup_check(next_dev_des_ip1)
                                    End If
                                    If ((rd(1) <> next_src_ip1) And rd(0) = next_device1 And (rd(1) <> "UA" And rd(1) <> "") And ((StrComp(CStr(rd(1)), "Unassigned", vbTextCompare)) <> 0) And interface_status = True) Then
                                        IpAddress(d) = CStr(rd(1))
                                        d = d + 1
                                    End If
                                Loop
                                k = d - 1
                                rd.Close()
                            Else
                                ' With no candidates k is -1, so the search loop is skipped and
                                ' path is emptied for this source.
                                k = -1
                                ReDim path(0)
                                j = 0
                            End If

                            ' Each pass pops the candidate at k, extends path with it and either
                            ' pushes the next device's candidates or backtracks.
                            Do While k >= 0

                                next_hop = IpAddress(k)

                                path_taken = False

                                ' Skips candidates already in used_ip; each skip also cuts path
                                ' back to the point before that hop.
                                Do While (k >= 0)
                                    next_hop = IpAddress(k)
                                    For w = 0 To UBound(used_ip)
                                        If next_hop = used_ip(w) Then
                                            path_taken = True
                                            Exit For

                                        End If
                                    Next
                                    ' Example: path A,B,C,D with next_hop C finds y=2, and ReDim
                                    ' Preserve path(1) leaves A,B.
                                    If path_taken = True Then
                                        path_taken = False
                                        ' A hop at index 0 cannot be cut to y-1, so path is
                                        ' emptied instead.
                                        If path(0) = next_hop Then

                                            ReDim path(0)
                                        Else
                                            For y = 0 To UBound(path)
                                                If path(y) = next_hop Then
                                                    ReDim Preserve path(y - 1)
                                                    Exit For
                                                End If

                                            Next
                                        End If

                                        k = k - 1
                                    Else
                                        n = n + 1
                                        ' After ReDim path(0) the only slot is empty, so it is
                                        ' reused rather than leaving a blank first entry;
                                        ' otherwise the hop is appended after the last one.
                                        If path(UBound(path)) <> "" Then
                                            l = UBound(path) + 1
                                        Else
                                            l = UBound(path)
                                        End If

                                        ReDim Preserve used_ip(n)
                                        ReDim Preserve path(l)

                                        ' k is not decremented here, so IpAddress(k) still holds
                                        ' next_hop, which the dead-end branch reads back to
                                        ' backtrack.
                                        used_ip(n) = next_hop
                                        path(l) = next_hop
                                        Exit Do
                                    End If
                                Loop
                                ' All candidates were already visited, so this source's search is
                                ' finished.
                                If k < 0 Then
                                    Exit Do
                                End If

                                ' For the chosen hop, col 3 gives the device it links to (kept in
                                ' intf_ip) and col 2 the peer interface address.
                                cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ? ", Connection)
                                cmd.Parameters.AddWithValue("?", If(next_hop, ""))

                                rd = cmd.ExecuteReader()
                                If rd.HasRows Then
                                    rd.Read()
                                    interface_status = False
                                    intf_ip = CStr(rd(3))
                                    next_src_ip = CStr(rd(2))
                                    If (next_src_ip <> "" And next_src_ip <> "UA") Then
                                        next_dev_des_ip1 = next_src_ip
                                        interface_status = interfaceup_check(next_dev_des_ip1)
                                    End If
                                End If
                                rd.Close()
                                path_status = False

                                ' As for the first hop, a peer that is one of the source
                                ' interfaces is rejected.
                                For i = 0 To UBound(src_ipaddress)
                                    If next_src_ip = src_ipaddress(i) Then
                                        path_status = True
                                        Exit For
                                    End If
                                Next

                                ' At this depth the subnet check runs on next_hop, the outgoing
                                ' interface, rather than on the peer address.
                                If next_src_ip <> "UA" And next_src_ip <> "" And next_src_ip <> "NA" Then
                                    subnet_check = route_subnetcal(next_hop)

                                End If
                                ' An accepted peer is added to used_ip and to path with the same
                                ' empty-slot rule as above.
                                If (next_src_ip <> "UA" And next_src_ip <> "" And next_src_ip <> "NA" And path_status = False And subnet_check = True And interface_status = True) Then

                                    n = n + 1


                                    If path(UBound(path)) <> "" Then

                                        l = UBound(path) + 1
                                    Else
                                        l = UBound(path)
                                    End If

                                    ReDim Preserve used_ip(n)
                                    ReDim Preserve path(l)
                                    used_ip(n) = next_src_ip
                                    path(l) = next_src_ip

                                    ' Ends this source's search when the linked device has an up
                                    ' interface holding DestinationIp.
                                    cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
                                    rd = cmd.ExecuteReader()
                                    Do While rd.Read
                                        interface_status = False
                                        If (rd(1) <> "" And rd(1) <> "UA") Then
                                            next_dev_des_ip1 = CStr(rd(1))
                                            interface_status = interfaceup_check(next_dev_des_ip1)
                                        End If
                                        If (rd(1) = DestinationIp) And rd(0) = intf_ip And interface_status = True Then
                                            rd.Close()
                                            calculate_path()
                                            Continue For
                                        End If
                                    Loop
                                    rd.Close()

                                    ' Counts the linked device's candidate interfaces with the
                                    ' same filter as the first hop, also dropping any already in
                                    ' used_ip so no interface is pushed twice.
                                    cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
                                    rd = cmd.ExecuteReader()
                                    tmp = 0
                                    Do While rd.Read
                                        interface_status = False
                                        If (rd(1) <> "" And rd(1) <> "UA") Then
                                            next_dev_des_ip1 = CStr(rd(1))
                                            interface_status = interfaceup_check(next_dev_des_ip1)
                                        End If

                                        If ((rd(1) <> next_src_ip And rd(0) = intf_ip And rd(1) <> "UA" And rd(1) <> "") And ((StrComp(CStr(rd(1)), "Unassigned", vbTextCompare)) <> 0) And interface_status = True) Then
                                            path_taken = False
                                            For m = 0 To UBound(used_ip)
                                                If rd(1) = used_ip(m) Then
                                                    path_taken = True
                                                    Exit For
                                                End If
                                            Next
                                            If path_taken = False Then
                                                tmp = tmp + 1
                                            End If
                                        End If
                                    Loop
                                    rd.Close()




                                    If tmp > 0 Then
                                        cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", Connection)
                                        rd = cmd.ExecuteReader()
                                        ' New candidates go after the current upper bound;
                                        ' example: UBound 2 and tmp 2 give next_src_ip_count 4,
                                        ' filling indices 3 and 4, so k becomes 4.
                                        next_src_ip_count = tmp + UBound(IpAddress)
                                        d = UBound(IpAddress) + 1

                                        ' Entries above the old k that were already popped stay in
                                        ' the array; when popped again they are found in used_ip
                                        ' and take the backtracking branch.
                                        ReDim Preserve IpAddress(next_src_ip_count)

                                        Do While rd.Read

                                            interface_status = False
                                            If (rd(1) <> "" And rd(1) <> "UA") Then
                                                next_dev_des_ip1 = CStr(rd(1))
                                                interface_status = interfaceup_check(next_dev_des_ip1)
                                            End If
                                            If ((rd(1) <> next_src_ip And rd(0) = intf_ip And rd(1) <> "UA" And rd(1) <> "") And ((StrComp(CStr(rd(1)), "Unassigned", vbTextCompare)) <> 0) And interface_status = True) Then
                                                path_taken = False

                                                For m = 0 To UBound(used_ip)
                                                    If rd(1) = used_ip(m) Then
                                                        path_taken = True
                                                        Exit For
                                                    End If
                                                Next
                                                If path_taken = False Then
                                                    IpAddress(d) = CStr(rd(1))
                                                    d = d + 1
                                                End If
                                            End If
                                        Loop
                                        rd.Close()

                                        k = d - 1
                                    Else

                                        ' Dead end: the linked device offers no unvisited
                                        ' candidate, but its peer interface may itself be the
                                        ' destination.
                                        If (tmp = 0) Then
                                            interface_status = False
                                            next_ip = next_src_ip

                                            If next_ip <> "" And next_ip <> "UA" Then
                                                interface_status = interfaceup_check(next_ip)
                                            End If

                                            If (next_src_ip = DestinationIp And interface_status = True) Then
                                                calculate_path()
                                                Continue For
                                            End If

                                            ' Backtracks by dropping the current hop and
                                            ' everything after it from path, then moving k down to
                                            ' the next candidate.
                                            next_des_ip = IpAddress(k)
                                            k = k - 1


                                            For m = 0 To UBound(path)

                                                If path(m) = next_des_ip Then
                                                    If m = 0 Then
                                                        ReDim path(0)
                                                    Else
                                                        ReDim Preserve path(m - 1)
                                                    End If
                                                    Exit For
                                                End If
                                            Next

                                        End If
                                    End If


                                Else
                                    ' A rejected link with a real peer address drops the last path
                                    ' entry (the hop just added) and moves on; with no real peer k
                                    ' is left alone, and the next pass finds next_hop in used_ip
                                    ' and backtracks there.
                                    If (next_src_ip <> "UA" And next_src_ip <> "" And next_src_ip <> "NA") Then
                                        k = k - 1
                                        l = UBound(path) - 1
                                        If l < 0 Then
                                            ReDim path(0)
                                        Else
                                            ReDim Preserve path(l)
                                        End If
                                    End If
                                End If


                            Loop
                            ' The candidate stack is emptied for the next source, and n moves past
                            ' this source's entries so the next source gets a fresh used_ip slot.
                            ReDim IpAddress(0)
                            n = n + 1
                        End If
                    End If

                End If

            Next
        End If


    End Sub


    ''' <summary>
    ''' Makes a different device the active one and records the login. With ping_host False the
    ''' device owning DestinationIp is chosen; otherwise the given user device name is used. Both
    ''' branches first save the current user and system devices in tel_from_use_dev and
    ''' tel_from_sys_dev.
    ''' </summary>
    Public Sub resolve_telneted_device(ByVal telnet_dev_name As String)


        Dim u_h_map As Integer
        Dim src_dev_name As String
        Dim tty_fr As String = ""
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim rd As System.Data.OleDb.OleDbDataReader
        Dim TotalRows As Integer
        Dim telnet_dev_num As Integer
        Dim telnet_dev As String
        Dim found_dev_name As String
        Dim tty_date As Object


        ' TotalRows, the number of device names, bounds the scans of user_System_devices_map
        ' below.
        cmd = New System.Data.OleDb.OleDbCommand("select count(dev_name) from dev_names", Connection)
        rd = cmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            TotalRows = CInt(rd(0))

        End If
        rd.Close()
        If ping_host = False Then

            ' Looks up which device owns DestinationIp, and that device becomes system_device.
            cmd = New System.Data.OleDb.OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?  ", Connection)
            cmd.Parameters.AddWithValue("?", If(DestinationIp, ""))
            rd = cmd.ExecuteReader()
            rd.Read()
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            system_device = CStr(rd(0))
            src_dev_name = CStr(rd(0))


            rd.Close()
            ' Maps the system name (column 0) to its user name (column 1).
            For u_h_map = 0 To TotalRows - 1
                If (user_System_devices_map(u_h_map, 0) = system_device) Then
                    user_device = user_System_devices_map(u_h_map, 1)
                    Exit For
                End If
            Next

        Else
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            user_device = telnet_dev_name
            src_dev_name = telnet_dev_name
            ' The reverse lookup: user name (column 1) to system name (column 0).
            For u_h_map = 0 To TotalRows - 1
                If (user_System_devices_map(u_h_map, 1) = user_device) Then
                    system_device = user_System_devices_map(u_h_map, 0)
                    Exit For
                End If
            Next

        End If
        ' Example: device "sw1" gives user_host "user@sw1" and cli_prompt "user@sw1>".
        user_host = "user@" & src_dev_name

        prompt = ">"

        cli_prompt = user_host & prompt

        telnet_dev = tel_from_use_dev
        ' Only the time of day is stored, such as "14:05:09".
        tty_date = Now.ToString("HH:mm:ss")
        ' Lists the interfaces of the device the session came from, to find the one that links to
        ' the new device.
        cmd = New System.Data.OleDb.OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.next_dev from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(tel_from_sys_dev, ""))
        rd = cmd.ExecuteReader()
        ' Stops at the first interface whose next_dev is the new device; if none matches, tty_fr
        ' ends as the last row's interface address.
        While rd.Read
            If (rd.Item(1) = src_dev_name) Then
                tty_fr = CStr(rd.Item(0))
                Exit While
            Else
                tty_fr = CStr(rd.Item(0))
            End If
        End While
        rd.Close()
        ' If the device name has no row, telnet_dev_num stays at the Integer default of 0.
        cmd = New System.Data.OleDb.OleDbCommand("select dev_num,dev_name from dev_names where dev_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(src_dev_name, ""))
        rd = cmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            telnet_dev_num = CInt(rd(0))
            found_dev_name = CStr(rd(1))
        End If
        rd.Close()
        ' The row records the previous user device, the time, the originating interface and the
        ' new device's number, in that parameter order.
        cmd = New System.Data.OleDb.OleDbCommand("insert into userlogin_info (user_name,time_info,tty_from,ref) values (?,?,?,?)", Connection)
        cmd.Parameters.AddWithValue("?", If(telnet_dev, ""))
        cmd.Parameters.AddWithValue("?", tty_date)
        cmd.Parameters.AddWithValue("?", If(tty_fr, ""))
        cmd.Parameters.AddWithValue("?", telnet_dev_num)

        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Accepts only a bare "delete" and then sets the confirmation prompt as the status; anything
    ''' with arguments is reported as not found.
    ''' </summary>
    Public Sub delete_check(ByVal cmd_typed As String)
        Dim cmd_earr() As String

        ' Splitting on single spaces: "delete" gives UBound 0, while "delete interfaces" or even
        ' "delete " with a trailing space gives UBound 1.
        cmd_earr = Split(cmd_typed, " ")
        If UBound(cmd_earr) > 0 Then

            cmd_status = "Command not found"
        Else

            cmd_status = "Delete everything under this level? [yes/no] (no) "
        End If

    End Sub


End Module
