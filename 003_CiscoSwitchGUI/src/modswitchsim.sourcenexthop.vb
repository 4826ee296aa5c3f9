' Walks one hop of a simulated route. For a source IP it looks up the device and interface that
' own it, in the table set chosen by the module-level src_prot: 'r', 'e', or any other value,
' which uses tables that also carry area columns. It then checks layer-2 reachability on Serial
' and IsdnBri interfaces. When the next hop passes every check, it extends the module-level path
' and a local copy of used_ip before handing off to fetch_therecords_for_otherip. All lookups
' share Connection, and each reader is closed before the next command runs on it. The area fields
' and the flags out_check, out_check1, outcheckforname, ping_success and def_called_from are
' module state, so values set by other routines feed the conditions here.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Module modswitchsim
    ''' <summary>
    ''' Returns False only in two cases: the interface owning src1_ip is a Serial interface with
    ''' framerelay encapsulation whose l2_frame flag is off, or it is an IsdnBri interface whose
    ''' l2_isdn flag is off. Any other interface, or an IP with no row, yields True because sdd
    ''' stays empty.
    ''' </summary>
    Private Function l2_routechecking1(ByVal src1_ip As String) As Boolean

        Dim command As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim isdn As Boolean
        Dim sdd, sdname As String
        Dim sdup, isdnup As Boolean
        Dim SQL1 As String
        sdd = ""
        sdname = ""
        l2_routechecking1 = True
        If src_prot = "r" Then
            ' SQL1 keeps the query text so it can be run again below. In all three variants
            ' dev_name, int_name, l2_isdn and l2_frame sit at positions 0 to 3, so the second read
            ' works whichever branch built the query.
            SQL1 = "SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name],[" & swiptbl & "].[l2_isdn],[" & swiptbl & "].[l2_frame] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? "
            command = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name],[" & swiptbl & "].[l2_isdn],[" & swiptbl & "].[l2_frame] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
            command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            datareader = command.ExecuteReader
        ElseIf src_prot = "e" Then
            SQL1 = "SELECT [" & eidevtble & "].[dev_name],[" & EigrpIpTable & "].[int_name],[" & EigrpIpTable & "].[l2_isdn],[" & EigrpIpTable & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & EigrpIpTable & "].[ip] = ? "
            command = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name],[" & EigrpIpTable & "].[int_name],[" & EigrpIpTable & "].[l2_isdn],[" & EigrpIpTable & "].[l2_frame] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & EigrpIpTable & "].[ip] = ? ", Connection)
            command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            datareader = command.ExecuteReader
        Else
            ' Any src_prot other than 'r' or 'e' uses the tables with area columns, and this first
            ' read copies the interface's area data into module fields.
            SQL1 = "SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            command = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name],[" & osiptbl & "].[int_name],[" & osiptbl & "].[l2_isdn],[" & osiptbl & "].[l2_frame],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", Connection)
            command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            datareader = command.ExecuteReader
            If datareader.HasRows Then
                datareader.Read()
                ' Only the first matching row is used; with no row the module area fields keep the
                ' values they already held.
                int_area_num = datareader.Item(4)
                int_area_type = datareader.Item(5)
                con_to_backbone = datareader.Item(6)
                isdnup = datareader.Item(10)
                nxt_int_area_num = datareader.Item(7)
                nxt_int_area_type = datareader.Item(8)
                nxt_con_to_backbone = datareader.Item(9)
            End If
        End If
        ' The reader must be closed before another command runs on Connection. The query then runs
        ' again so that one read path serves all three protocols.
        datareader.Close()
        command = New OleDbCommand(SQL1, Connection)
        command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        datareader = command.ExecuteReader
        If datareader.HasRows Then
            datareader.Read()
            sdd = datareader.Item(1)
            sdname = datareader.Item(0)
            sdup = datareader.Item(3)
            isdn = datareader.Item(2)
        End If
        datareader.Close()
        ' InStr returns a 1-based position or 0, and with Option Strict Off any nonzero position
        ' counts as True. For example, int_name 'Serial0/0' gives 1 and enters this branch, while
        ' an empty sdd gives 0 and keeps the result True.
        If InStr(sdd, "Serial") Then
            ' The encapsulation comes from int_device and int_det, matched on device name and
            ' interface name. A missing row, or any value other than 'framerelay', leaves the
            ' result True.
            command = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            command.Parameters.AddWithValue("@dev_name", If(sdname, ""))
            command.Parameters.AddWithValue("@int_name", If(sdd, ""))
            datareader = command.ExecuteReader()
            If datareader.HasRows Then
                datareader.Read()
                If datareader.Item(0) = "framerelay" Then
                    l2_routechecking1 = False
                    If sdup = True Then
                        l2_routechecking1 = True
                    End If
                End If
            End If
            datareader.Close()
        ElseIf InStr(sdd, "IsdnBri") Then
            l2_routechecking1 = False
            If isdn = True Then
                l2_routechecking1 = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the device owning ipaddress(k+1), then scans ipaddress from index k for the first IP
    ''' that belongs to a different device. When condtocheck_defaultgateway1 accepts that pair, it
    ''' retries the route through default_gateway1. k+1 must not exceed UBound(ipaddress).
    ''' </summary>
    Private Sub condfor_kgreaterthanzero(ByVal ipaddress() As String, ByVal k As Integer, ByVal used_ip() As String, _
                                         ByVal nexthop_dev As String, ByVal uip_index As Integer)

        Dim command As OleDbCommand
        Dim datareader As OleDbDataReader
        Dim sd As String = ""
        Dim str2 As String = ""
        Dim str1, next_dev, nexthop_next_dev As String
        Dim value As Boolean
        str1 = ipaddress(k + 1)
        ' Only SwitchDeviceTable and swiptbl are consulted here, whatever src_prot is; an IP with
        ' no row leaves sd empty.
        command = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ?", Connection)
        command.Parameters.AddWithValue("@ip", If(str1, ""))
        datareader = command.ExecuteReader
        If datareader.HasRows Then
            datareader.Read()
            sd = datareader.Item(0)
        End If
        datareader.Close()
        'To find the dev_name of ip_next(next-hop ip address)other than sd
        For y = k To UBound(ipaddress)
            nexthop_next_dev = ipaddress(y)
            command = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ?", Connection)
            command.Parameters.AddWithValue("@ip", If(nexthop_next_dev, ""))
            datareader = command.ExecuteReader
            If datareader.HasRows Then
                datareader.Read()
                If sd <> datareader.Item(0) Then
                    str2 = datareader.Item(0)
                    ' The reader is closed here because Exit For skips the Close at the bottom of
                    ' the loop.
                    datareader.Close()
                    Exit For
                End If
            End If
            datareader.Close()
        Next
        'Fetch the dev_name of next-next dev to compare dev_name of next(s)& next next same or not
        next_dev = str2
        'find the dev_name of nexthop dev i.r cpu of present hop to compare with 'sd' & 'next_dev'
        value = condtocheck_defaultgateway1(used_ip, sd, next_dev, str2, nexthop_dev)
        If value = True Then
            ' ping_success is cleared and def_called_from records this caller before
            ' default_gateway1 runs; ping_success is read back after the call.
            ping_success = False
            def_called_from = "nextto_src_change"
            default_gateway1(ipaddress, current_dev_int, defgateip_add, uip_index, used_ip, path, def_dev, nexthop_dev, k)
            If ping_success = True Then Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Resolves the next hop recorded for src1_ip and checks it against loop, interface, subnet,
    ''' area and AS-number conditions. When all hold, it appends the hop to path and to a copy of
    ''' used_ip and returns whatever fetch_therecords_for_otherip returns. Otherwise it returns an
    ''' empty string.
    ''' </summary>
    Private Function fetch_therecords_forsrc1_ip(ByVal src1_ip As String, ByVal eiasnum As Integer, ByVal used_ip() As String, _
                                                 ByVal uip_index As Integer, ByVal k As Integer, ByRef ipaddress() As String) As String

        Dim command As OleDbCommand
        Dim SQL1 As String = ""
        Dim datareader As OleDbDataReader
        Dim up As Boolean
        Dim sd As String = ""
        Dim nexthopmask As String = ""
        Dim next_hop_devname As String = ""
        Dim next_hop_intname As String
        Dim as_number, as_number2 As Integer
        Dim virtual_link As Boolean
        Dim sdnw As Boolean
        Dim onehop_con_checking As Boolean
        Dim interface_name As String = ""
        fetch_therecords_forsrc1_ip = ""
        If src_prot = "r" Then
            SQL1 = "SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? "
            command = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname],[" & swiptbl & "].[int_status],[" & swiptbl & "].[next_hopmask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? ", Connection)
            command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            datareader = command.ExecuteReader
        ElseIf src_prot = "e" Then
            SQL1 = "SELECT [" & eidevtble & "].[dev_name], [" & EigrpIpTable & "].[ip], [" & EigrpIpTable & "].[next_hopip],[" & EigrpIpTable & "].[next_hop_devname],[" & EigrpIpTable & "].[next_hop_intname],[" & EigrpIpTable & "].[int_status],[" & EigrpIpTable & "].[next_hopmask] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & EigrpIpTable & "].[ip] = ? "
            command = New OleDbCommand("SELECT [" & eidevtble & "].[dev_name], [" & EigrpIpTable & "].[ip], [" & EigrpIpTable & "].[next_hopip],[" & EigrpIpTable & "].[next_hop_devname],[" & EigrpIpTable & "].[next_hop_intname],[" & EigrpIpTable & "].[int_status],[" & EigrpIpTable & "].[next_hopmask] FROM " & eidevtble & " INNER JOIN " & EigrpIpTable & " ON [" & eidevtble & "].[dev_no]=[" & EigrpIpTable & "].[ref] where [" & EigrpIpTable & "].[ip] = ? ", Connection)
            command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            datareader = command.ExecuteReader
            If datareader.HasRows Then
                datareader.Read()
                ' fetchasnum is given column 3 (next_hop_devname). For 'r' and every non-'e'
                ' protocol as_number2 stays 0, so only an eiasnum of 0 can pass the final check.
                as_number2 = fetchasnum(datareader.Item(3))
            End If
        Else
            SQL1 = "SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[next_hopmask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? "
            command = New OleDbCommand("SELECT [" & osdevtble & "].[dev_name], [" & osiptbl & "].[ip], [" & osiptbl & "].[next_hopip],[" & osiptbl & "].[next_hop_devname],[" & osiptbl & "].[next_hop_intname],[" & osiptbl & "].[int_status],[" & osiptbl & "].[int_area_num],[" & osiptbl & "].[int_area_type],[" & osiptbl & "].[con_to_backbone],[" & osiptbl & "].[nxt_int_area_num],[" & osiptbl & "].[nxt_int_area_type],[" & osiptbl & "].[nxt_con_to_backbone],[" & osiptbl & "].[next_hopmask],[" & osdevtble & "].[virtual_link] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & "].[dev_no]=[" & osiptbl & "].[ref] where [" & osiptbl & "].[ip] = ? ", Connection)
            command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
            datareader = command.ExecuteReader
            If datareader.HasRows Then
                datareader.Read()
                ' For 'r' and 'e' these module area fields are not assigned in this function, so
                ' the comparison below uses whatever values they already hold.
                int_area_num = datareader.Item(6)
                int_area_type = datareader.Item(7)
                con_to_backbone = datareader.Item(8)
                virtual_link = datareader.Item(13)
                nxt_int_area_num = datareader.Item(9)
                nxt_int_area_type = datareader.Item(10)
                nxt_con_to_backbone = datareader.Item(11)
            End If
        End If
        datareader.Close()
        ' Running SQL1 again reads dev_name, ip, next_hopip, next_hop_devname and next_hop_intname
        ' from positions 0 to 4 in every variant.
        command = New OleDbCommand(SQL1, Connection)
        command.Parameters.AddWithValue("@ip", If(src1_ip, ""))
        datareader = command.ExecuteReader()
        If datareader.HasRows Then
            datareader.Read()
            up = False
            ' sd takes the next_hop_devname column and next_hop_devname takes the next_hopip
            ' column. From here on next_hop_devname holds an IP address, and it is matched against
            ' ip columns and address lists below.
            sd = datareader.Item(3)
            next_hop_devname = datareader.Item(2)
            nexthopmask = datareader.Item("next_hopmask")
            ' '', 'UA' and 'NA' mark a missing next hop. For those, up stays False and
            ' interfaceup_check is not called.
            If next_hop_devname <> "" And next_hop_devname <> "UA" And next_hop_devname <> "NA" Then
                next_hop_intname = next_hop_devname
                up = interfaceup_check(next_hop_intname)
            End If
        End If
        datareader.Close()
        If next_hop_devname <> "UA" And next_hop_devname <> "" And next_hop_devname <> "NA" Then
            interface_name = ""
            If src_prot = "r" Or src_prot = "o" Or src_prot = "e" Then
                ' interface_name receives rout_tabl's nw_protocol for the next-hop IP, or stays
                ' empty when there is no row; this lookup runs only for 'r', 'o' or 'e'.
                command = New OleDbCommand("SELECT nw_protocol from " & rout_tabl & " where ip = ? ", Connection)
                command.Parameters.AddWithValue("@ip", If(next_hop_devname, ""))
                datareader = command.ExecuteReader()
                If datareader.HasRows() Then
                    datareader.Read()
                    interface_name = datareader.Item(0)
                End If
                datareader.Close()
            End If
        End If
        Dim out_ip_check, out_ip_check1 As Boolean
        out_ip_check = False
        ' out_ip_check and out_ip_check1 become True when the next hop is one of the current
        ' device's or the source device's own addresses, and either one blocks the hop below.
        For x = 0 To UBound(current_dev_int)
            If next_hop_devname = current_dev_int(x) Then
                out_ip_check = True
                Exit For
            End If
        Next
        out_ip_check1 = False
        For y = 0 To UBound(source_dev_int)
            If next_hop_devname = source_dev_int(y) Then
                out_ip_check1 = True
                Exit For
            End If
        Next
        If next_hop_devname <> "UA" And next_hop_devname <> "" And next_hop_devname <> "NA" Then
            ' sdnw defaults to False, so a missing next hop also fails the subnet condition.
            sdnw = route_subnetcal(src1_ip)
        End If
        ' Every condition must hold. The next hop must be real, be neither ip_current nor ip_prev,
        ' and not belong to the current or source device. The source must pass route_subnetcal,
        ' the interface must be up, and the two area numbers must match. The three module
        ' out-check flags must be set, and as_number2 must equal eiasnum.
        If next_hop_devname <> "UA" And next_hop_devname <> "" And next_hop_devname <> "NA" And next_hop_devname <> ip_current And _
        next_hop_devname <> ip_prev And out_ip_check = False And out_ip_check1 = False And sdnw = True And up = True _
        And int_area_num = nxt_int_area_num And out_check = True And out_check1 = True And outcheckforname = True _
        And eiasnum = as_number2 Then
            uip_index = uip_index + 1
            ' Example: path = {'a','b'} has a non-empty last slot, so as_number = 2 and the hop is
            ' appended as path(2). path = {'a',''} gives as_number = 1, and the empty slot is
            ' reused.
            If path(UBound(path, 1)) <> "" Then
                as_number = UBound(path, 1) + 1
            Else
                as_number = UBound(path, 1)
            End If
            ' used_ip and uip_index are passed by value, so the enlarged array and index reach
            ' fetch_therecords_for_otherip but not this function's caller. path is module state
            ' and keeps the new hop.
            ReDim Preserve used_ip(uip_index)
            ReDim Preserve path(as_number)
            used_ip(uip_index) = next_hop_devname
            path(as_number) = next_hop_devname
            ' The result of l2_routechecking2 for the next hop is passed on with sd, the mask and
            ' interface_name.
            onehop_con_checking = l2_routechecking2(next_hop_devname)
            fetch_therecords_forsrc1_ip = fetch_therecords_for_otherip(next_hop_devname, sd, onehop_con_checking, used_ip, ipaddress, k, nexthopmask, uip_index, interface_name)
        ElseIf next_hop_devname <> "UA" And next_hop_devname <> "" And next_hop_devname <> "NA" Then
            ' A real next hop that fails any condition removes the last path entry. For example, a
            ' path with UBound 3 is cut to indices 0 to 2, and a path with a single entry becomes
            ' an empty array.
            k = k - 1
            as_number = UBound(path, 1) - 1
            ReDim Preserve path(as_number)
        End If

    End Function
End Module
