' Maintains three derived tables in the shared OleDb database: eth_iplist pairs of addresses that
' fall in the same subnet, sw_riplist rows linking an originating device interface to the devices
' reached through it, and stp_info rows copied from the switch device table. Topology comes from
' the switch device table joined to swiptbl on dev_no = ref, which gives each interface's IP and
' its next-hop device, IP and mask. The device table's id decides how a neighbour is treated, and
' id 1 is what next_router_check tracks. insert_etheriplist_table_notrouter handles direct
' neighbours and then hands off to condfor_nextroutercheck for a wider search, while
' add_sw_riplist seeds each chain through insert_swriplisttable and then grows it. String arrays
' are grown with ReDim Preserve and keep one empty trailing slot, so the last filled index is
' UBound - 1.
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' Reads each interface row of the device named next_dev_name and acts on each neighbour whose
    ''' device id is 1 and whose name is not UA or NA. That row's next-hop IP and mask become
    ''' master_ip and master_mask, and (master_ip, sub_ip) is added to eth_iplist when both
    ''' addresses share a network and the pair is not already stored. The master values of the last
    ''' matching row, and whether any row matched, are passed on to condfor_nextroutercheck.
    ''' </summary>
    Private Sub insert_etheriplist_table_notrouter(master_ip As String, sub_ip As String, master_mask As String, sub_mask As String, next_dev_name As String)
        Dim cmd As OleDbCommand
        Dim dr, r As OleDbDataReader
        Dim next_router_check As Boolean
        Dim main_dev_name As String
        Dim dev_id As Integer = 0
        Dim nxt_macid, nxt_rauid As String
        Dim ether_check As Boolean = False

        ' Keeps the starting device name, because next_dev_name is overwritten with each row's
        ' neighbour below.
        main_dev_name = next_dev_name

        cmd = New OleDbCommand("SELECT [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", main_dev_name)
        dr = cmd.ExecuteReader()
        next_router_check = False
        Do While dr.Read()
            next_dev_name = dr(0)
            'fetch device id within the while loop   
            cmd = New OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
            cmd.Parameters.AddWithValue("?", next_dev_name)
            r = cmd.ExecuteReader
            dev_id = 0
            If r.HasRows Then
                r.Read()
                dev_id = r(0)
            End If
            r.Close()
            ' dev_id is reset for each row, so when the lookup finds no device row the
            ' previous row's value is not reused.
            If dev_id = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then
                next_router_check = True
                master_ip = dr(1)
                master_mask = dr(2)
                cmd = New OleDbCommand("SELECT * FROM  eth_iplist  ", Connection)
                r = cmd.ExecuteReader
                ether_check = False

                ' Linear scan of eth_iplist by position: column 0 is compared with master_ip and
                ' column 1 with sub_ip. GoTo leaves on the first duplicate, so the reader is
                ' closed at a single place, test1.
                Do While r.Read() = True
                    nxt_macid = r(0)
                    nxt_rauid = r(1)

                    If master_ip = nxt_macid And master_ip <> "UA" And master_ip <> "NA" And sub_ip = nxt_rauid And sub_ip <> "UA" And sub_ip <> "NA" Then
                        ether_check = True
                        GoTo test1
                    End If
                Loop
test1:          r.Close()

                If master_ip <> "UA" And master_ip <> "NA" And master_ip <> "Unassigned" And master_mask <> "UA" And master_mask <> "NA" And master_mask <> "Unassigned" Then
                    Dim str1 As String() = Split(master_ip, ".")
                    Dim str2 As String() = Split(master_mask, ".")
                    Dim str11 As String
                    ' The And operator converts both first-octet strings to numbers, so str11
                    ' starts as that numeric result in text form.
                    str11 = str1(0) And str2(0)
                    For x = 1 To 3
                        str11 = str11 & "." & (CLng(str1(x)) And CLng(str2(x)))
                    Next
                    If sub_ip <> "" And sub_ip <> "UA" And sub_ip <> "Unassigned" Then
                        If sub_mask <> "" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                            Dim str10 As String() = Split(sub_ip, ".")
                            Dim str20 As String() = Split(sub_mask, ".")
                            Dim str110 As String
                            str110 = str10(0) And str20(0)
                            For x = 1 To 3
                                str110 = str110 & "." & (CLng(str10(x)) And CLng(str20(x)))
                            Next
                            Dim compare_Result As Boolean = False
                            If StrComp(str11, str110, CompareMethod.Text) = 0 Then
                                compare_Result = True
                            End If

                            If ether_check = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And compare_Result = True Then
                                cmd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                                cmd.Parameters.AddWithValue("?", master_ip)
                                cmd.Parameters.AddWithValue("?", sub_ip)
                                cmd.ExecuteNonQuery()
                            End If
                        End If
                    End If
                End If
            End If
        Loop
        dr.Close()
        ' Called after the reader is closed, whether or not a row matched; the callee does nothing
        ' unless next_router_check is True.
        condfor_nextroutercheck(next_router_check, main_dev_name, master_ip, sub_ip, master_mask, sub_mask)
    End Sub

    ''' <summary>
    ''' Searches outward from next_hop_dev, using its next hops as a work list that is scanned from
    ''' the end. For each unvisited device, the first interface whose neighbour has id 1 supplies
    ''' master_ip and master_mask and runs the same eth_iplist check as the caller, and then the
    ''' search stops. A device with no such neighbour is marked visited and its own next hops are
    ''' queued, so the newest entries are examined next.
    ''' </summary>
    Private Sub condfor_nextroutercheck(next_router_check As Boolean, next_hop_dev As String, master_ip As String, sub_ip As String, master_mask As String, sub_mask As String)
        If next_router_check Then
            ' device_details is the visited list; seeding it with the starting device keeps the
            ' walk from returning there.
            Dim device_details(0) As String
            device_details(UBound(device_details)) = next_hop_dev
            ReDim Preserve device_details(UBound(device_details) + 1)

            Dim cmd As OleDbCommand
            Dim dr As OleDbDataReader
            Dim r As OleDbDataReader
            Dim temp_dev() As String
            Dim devname As String
            Dim dev_id As Integer
            Dim loop_end As Integer = 0
            Dim next_dev_name As String
            Dim traversed_dev As Boolean = False
            Dim ether_check As Boolean = False

            cmd = New OleDbCommand("SELECT [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("?", next_hop_dev)
            dr = cmd.ExecuteReader
            ' temp_dev holds names still to examine. loop_end = UBound - 1 is the last real name,
            ' and -1 means the device has no next hops.
            ReDim temp_dev(0)
            Do While dr.Read
                temp_dev(UBound(temp_dev)) = dr(0)
                ReDim Preserve temp_dev(UBound(temp_dev) + 1)
            Loop
            dr.Close()

            loop_end = UBound(temp_dev) - 1
            Do While True
                ' traversed_dev is True when the name at loop_end was already visited; the body is
                ' then skipped and the index just steps down.
                If loop_end >= 0 And traversed_dev = False Then
                    devname = temp_dev(loop_end)

                    cmd = New OleDbCommand("SELECT [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    cmd.Parameters.AddWithValue("?", devname)
                    dr = cmd.ExecuteReader
                    next_router_check = False
                    Do While dr.Read
                        next_dev_name = dr(0)
                        'fetch device id within the while loop   
                        cmd = New OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
                        cmd.Parameters.AddWithValue("?", next_dev_name)
                        r = cmd.ExecuteReader
                        r.Read()
                        If r.HasRows Then
                            dev_id = r(0)
                        End If
                        r.Close()
                        If dev_id = 1 And next_dev_name <> "UA" And next_dev_name <> "NA" Then
                            next_router_check = True
                            ' Together with next_router_check = True, this makes the decrement at
                            ' the bottom reach -1 and exit the outer loop, so only the first match
                            ' is used.
                            loop_end = 0
                            master_ip = dr(1)
                            master_mask = dr(2)
                            cmd = New OleDbCommand("SELECT * FROM  eth_iplist  ", Connection)
                            r = cmd.ExecuteReader
                            Dim nxt_macid, nxt_rauid As String
                            ether_check = False
                            Do While r.Read() = True
                                nxt_macid = r(0)
                                nxt_rauid = r(1)

                                If master_ip = nxt_macid And master_ip <> "UA" And master_ip <> "NA" And sub_ip = nxt_rauid And sub_ip <> "UA" And sub_ip <> "NA" Then
                                    ether_check = True
                                    GoTo test1
                                End If
                            Loop
test1:                      r.Close()

                            If master_ip <> "UA" And master_ip <> "NA" And master_ip <> "Unassigned" And master_mask <> "UA" And master_mask <> "NA" And master_mask <> "Unassigned" Then
                                Dim str1 As String() = Split(master_ip, ".")
                                Dim str2 As String() = Split(master_mask, ".")
                                Dim str11 As String
                                str11 = str1(0) And str2(0)
                                For x = 1 To 3
                                    str11 = str11 & "." & (CLng(str1(x)) And CLng(str2(x)))
                                Next
                                If sub_ip <> "" And sub_ip <> "UA" And sub_ip <> "Unassigned" Then
                                    If sub_mask <> "" And sub_mask <> "UA" And sub_mask <> "Unassigned" Then
                                        Dim str10 As String() = Split(sub_ip, ".")
                                        Dim str20 As String() = Split(sub_mask, ".")
                                        Dim str110 As String
                                        str110 = str10(0) And str20(0)
                                        For x = 1 To 3
                                            str110 = str110 & "." & (CLng(str10(x)) And CLng(str20(x)))
                                        Next
                                        Dim compare_Result As Boolean = False
                                        If StrComp(str11, str110, CompareMethod.Text) = 0 Then
                                            compare_Result = True
                                        End If


                                        If ether_check = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And compare_Result = True Then
                                            cmd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                                            cmd.Parameters.AddWithValue("?", master_ip)
                                            cmd.Parameters.AddWithValue("?", sub_ip)
                                            cmd.ExecuteNonQuery()
                                        End If
                                    End If
                                End If
                            End If
                            ' Leaves the row loop after the first match, so later interfaces of
                            ' this device are not examined.
                            GoTo exit_while

                        End If
                    Loop

exit_while:         dr.Close()

                    ' No id-1 neighbour was found on devname, so it is recorded as visited and its
                    ' next hops are queued.
                    If next_router_check = False Then
                        cmd = New OleDbCommand("SELECT [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                        cmd.Parameters.AddWithValue("?", devname)
                        dr = cmd.ExecuteReader
                        device_details(UBound(device_details)) = devname
                        ReDim Preserve device_details(UBound(device_details) + 1)
                        Do While dr.Read
                            temp_dev(UBound(temp_dev)) = dr(0)
                            ReDim Preserve temp_dev(UBound(temp_dev) + 1)
                        Loop
                        dr.Close()
                        ' The decrement below moves the walk to the last appended next hop.
                        loop_end = UBound(temp_dev)
                    End If
                End If
                loop_end = loop_end - 1
                ' Checks the next candidate against the visited list. Example: temp_dev = {A, B,
                ' ""} with B visited: at index 1 B is only skipped, and at index 0 A is examined.
                If loop_end >= 0 Then
                    traversed_dev = False

                    For Ctr = 0 To UBound(device_details)
                        If temp_dev(loop_end) = device_details(Ctr) Then
                            traversed_dev = True
                            Exit For
                        End If
                    Next
                Else
                    Exit Do
                End If
            Loop

        End If
    End Sub

    ''' <summary>
    ''' Loads the swvblestbl rows whose Config_Variable is 'FastEthernet1_ip_address' and returns
    ''' the cell in the column named dev_name, so device names act as column names. Only the first
    ''' row is read because of the outer Exit For. Returns "" when there is no row or no such
    ''' column.
    ''' </summary>
    Private Function fetch_ipaddressfor_devind2(dev_name As String) As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable
        Dim ip_address As String = ""
        da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        da.Fill(dt)

        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If dc.ColumnName = dev_name Then
                    ip_address = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return ip_address
    End Function

    ''' <summary>
    ''' Same lookup as fetch_ipaddressfor_devind2, applied to the 'FastEthernet1_dec_mask' row.
    ''' </summary>
    Private Function fetch_subnetmaskfor_devind2(dev_name As String) As String
        Dim da As OleDbDataAdapter
        Dim dt As New DataTable
        Dim subnetmask As String = ""
        da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_dec_mask' or Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        da.Fill(dt)

        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If dc.ColumnName = dev_name Then
                    subnetmask = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return subnetmask
    End Function

    ''' <summary>
    ''' Builds sw_riplist from every interface row. When the owning device has id 1 or is unknown,
    ''' and the neighbour on that interface has another id, the neighbour is recorded against the
    ''' device, interface and IP of that row. Devices reached through it are recorded against the
    ''' same row. insert_swriplisttable adds the first level, and the loop below keeps extending the
    ''' list until a pass finds nothing new.
    ''' </summary>
    Public Sub add_sw_riplist()
        Dim cmd As OleDbCommand
        Dim sub_dev_name As String
        Dim rc As OleDbDataReader
        Dim r As OleDbDataReader
        Dim mast_dev_name As String
        Dim mast_int_name As String
        Dim mast_ip_name As String
        Dim nxtdev_id As Integer = 0
        Dim track_loop As Integer = 0
        Dim change_check As Boolean
        Dim temp_var(0) As String

        cmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        rc = cmd.ExecuteReader
        Do While rc.Read()

            sub_dev_name = rc(0)
            mast_dev_name = rc(0)
            mast_int_name = rc(1)
            mast_ip_name = rc(2)
            ' fetch_deviceid returns 0 for names missing from the device table, and mapping that
            ' to 1 handles unknown devices like id-1 devices.
            nxtdev_id = fetch_deviceid(sub_dev_name)
            If nxtdev_id = 0 Then
                nxtdev_id = 1
            End If
            If nxtdev_id = 1 Then
                sub_dev_name = rc(3)
                nxtdev_id = fetch_deviceid(sub_dev_name)
                If nxtdev_id = 0 Then
                    nxtdev_id = 1
                End If
                If nxtdev_id <> 1 Then
                    temp_var = insert_swriplisttable(sub_dev_name, mast_ip_name, mast_int_name, mast_dev_name)
                    ' UBound - 1 is the last name returned, and track_loop walks the list from
                    ' that end.
                    track_loop = UBound(temp_var) - 1
                    Do While True
                        If track_loop >= 0 Then
                            Dim sw_name As String
                            sw_name = temp_var(track_loop)
                            change_check = False
                            ' Lists the neighbours of sw_name, excluding sub_dev_name.
                            ' sub_dev_name is reassigned to each neighbour read below, so the
                            ' excluded name is the most recent neighbour at the time of the query.
                            cmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[next_hop_devname] <> ? ", Connection)
                            cmd.Parameters.AddWithValue("?", sw_name)
                            cmd.Parameters.AddWithValue("?", sub_dev_name)
                            r = cmd.ExecuteReader()
                            Do While r.Read
                                sub_dev_name = r(3)
                                nxtdev_id = fetch_deviceid(sub_dev_name)
                                ' Here 0 is not mapped to 1, so names absent from the device table
                                ' pass this test.
                                If nxtdev_id <> 1 Then
                                    ' Duplicate check on (mast_dev, mast_int, sub_dev), so each
                                    ' device is stored once per originating interface. This check
                                    ' is also what stops the walk from queueing devices already
                                    ' listed.
                                    cmd = New OleDbCommand("select * from sw_riplist where mast_dev = ? And mast_int = ? and sub_dev = ? ", Connection)
                                    cmd.Parameters.AddWithValue("?", mast_dev_name)
                                    cmd.Parameters.AddWithValue("?", mast_int_name)
                                    cmd.Parameters.AddWithValue("?", sub_dev_name)
                                    Dim dr As OleDbDataReader = cmd.ExecuteReader
                                    If dr.HasRows = False Then
                                        dr.Read()

                                        If sub_dev_name <> "UA" Then
                                            change_check = True
                                            cmd = New OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", Connection)
                                            cmd.Parameters.AddWithValue("?", sub_dev_name)
                                            ' The master values come from the outer reader rc,
                                            ' which still holds the originating interface row.
                                            cmd.Parameters.AddWithValue("?", rc(2))
                                            cmd.Parameters.AddWithValue("?", rc(1))
                                            cmd.Parameters.AddWithValue("?", rc(0))
                                            cmd.ExecuteNonQuery()
                                            temp_var(UBound(temp_var)) = sub_dev_name
                                            ReDim Preserve temp_var(UBound(temp_var) + 1)
                                            ' A newly found device moves the cursor to the end of
                                            ' the list, so it is expanded next. change_check then
                                            ' skips the decrement for this pass.
                                            track_loop = UBound(temp_var) - 1
                                        End If

                                    End If
                                    dr.Close()
                                End If

                            Loop
                            r.Close()
                            ' The cursor moves back only when a pass adds nothing, and the walk
                            ' ends once it passes index 0.
                            If change_check = False Then
                                track_loop = track_loop - 1
                            End If
                        Else
                            Exit Do
                        End If
                    Loop
                End If
            End If
        Loop
        rc.Close()
    End Sub

    ''' <summary>
    ''' Returns column 0 of the first device row with this Device_Name, or the Integer default 0
    ''' when there is none; callers read 0 as not found.
    ''' </summary>
    Private Function fetch_deviceid(nxtdev As String) As Integer
        Dim cmd As OleDbCommand
        Dim r As OleDbDataReader
        Dim nxtdev_id As Integer
        cmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
        cmd.Parameters.AddWithValue("?", nxtdev)
        r = cmd.ExecuteReader
        If r.HasRows Then
            r.Read()
            nxtdev_id = r(0)
        End If
        r.Close()
        Return nxtdev_id
    End Function

    ''' <summary>
    ''' Records dev_name itself against master_dev, master_int and master_ip unless it is "UA". It
    ''' then records each neighbour of dev_name whose id is neither 0 nor 1, with the same master
    ''' values. It returns those neighbour names with a trailing empty slot for add_sw_riplist to
    ''' expand. No duplicate check is made in this function.
    ''' </summary>
    Private Function insert_swriplisttable(dev_name As String, master_ip As String, master_int As String, master_dev As String) As String()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim temp_var(0) As String
        If dev_name <> "UA" Then
            cmd = New OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", Connection)
            cmd.Parameters.AddWithValue("?", dev_name)
            cmd.Parameters.AddWithValue("?", master_ip)
            cmd.Parameters.AddWithValue("?", master_int)
            cmd.Parameters.AddWithValue("?", master_dev)
            cmd.ExecuteNonQuery()
        End If
        cmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", dev_name)
        dr = cmd.ExecuteReader
        ReDim temp_var(0)
        Do While dr.Read()
            ' The parameter is reused for each neighbour name; the query already holds its
            ' original value.
            dev_name = dr(3)
            Dim nxtdev_id As Integer = 1
            nxtdev_id = fetch_deviceid(dev_name)
            If nxtdev_id = 0 Then
                nxtdev_id = 1
            End If
            If nxtdev_id <> 1 Then
                If dev_name <> "UA" Then
                    cmd = New OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", Connection)
                    cmd.Parameters.AddWithValue("?", dev_name)
                    cmd.Parameters.AddWithValue("?", master_ip)
                    cmd.Parameters.AddWithValue("?", master_int)
                    cmd.Parameters.AddWithValue("?", master_dev)
                    cmd.ExecuteNonQuery()
                    temp_var(UBound(temp_var)) = dev_name
                    ReDim Preserve temp_var(UBound(temp_var) + 1)
                End If
            End If
        Loop
        dr.Close()
        Return temp_var
    End Function

    ''' <summary>
    ''' Order matters: stp_info is rebuilt from the switch device table, so the file must be loaded
    ''' first.
    ''' </summary>
    Public Sub openfile(fname As String)
        insertdatato_devtblfromfile(fname)
        adddeviceinfo_tostptable()
    End Sub

    ''' <summary>
    ''' Rebuilds stp_info from scratch: all rows are deleted, then one row is inserted per switch
    ''' device table row, using its first two columns as devnum and devname. An empty device table
    ''' leaves stp_info empty.
    ''' </summary>
    Public Sub adddeviceinfo_tostptable()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("delete * from stp_info", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("SELECT * from " & SwitchDeviceTable, Connection)
        dr = cmd.ExecuteReader()
        Do While dr.Read()
            cmd = New OleDbCommand("insert into stp_info(devnum,devname) values(?,?)", Connection)
            cmd.Parameters.AddWithValue("?", dr(0))
            cmd.Parameters.AddWithValue("?", dr(1))
            cmd.ExecuteNonQuery()
        Loop
        dr.Close()
    End Sub


End Module
