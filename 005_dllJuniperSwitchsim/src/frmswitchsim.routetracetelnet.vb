' Answers simulated traceroute and telnet requests by checking, through the interface_details_pmt
' and dev_names tables on the shared connection con, whether a destination IP can be reached from
' the device named by system_device. route_trace and route_telnet first look for the destination
' among that device's own up interfaces. If it isn't there, they seed the form-level arrays
' all_paths and all_paths_ind and call path_find_dynamic or path_find. The form fields des_ip,
' ip_prev, ip_current, ip_next and cmd_status are shared state: they are set here before each
' search call and cleared afterwards.
Imports System
Imports System.IO
Imports System.Net.Sockets
Imports System.DateTime
Imports System.Data.OleDb


Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form


    Public Function route_subnetcal(ByVal current_ipadd As String) As Boolean
        'return true if the current interfaces are in same subnet 
        Dim current_ipadd_splitarr() As String
        Dim current_ipadd_mask_splitarr() As String
        Dim next_ipadd_mask_splitarr() As String
        Dim converted_ipadd_mask As String

        Dim current_subnet_extract As String
        Dim next_subnet_extract As String

        Dim counter As Integer
        Dim next_mask_split_array() As String

        Dim get_subnetmask As String = ""

        current_ipadd_splitarr = Split(current_ipadd, ".")


        Dim str_getnextinj As New OleDbCommand("SELECT interface_mask,next_interface_ip, next_interface_mask from interface_details_pmt where interface_ip = ?", con)
        str_getnextinj.Parameters.AddWithValue("@interface_ip", current_ipadd)

        Dim data_rw_op As OleDbDataReader = str_getnextinj.ExecuteReader

        If (data_rw_op.HasRows()) Then
            data_rw_op.Read()
            ' Only the first matching row is used. The reader stays open because the neighbour IP
            ' and mask in columns 1 and 2 of this same row are read further down, and it is closed
            ' only at the end.
            get_subnetmask = data_rw_op(0)
        Else
            data_rw_op.Close()
            Return False
        End If

        converted_ipadd_mask = con_bits_toipadd_format(get_subnetmask)
        current_ipadd_mask_splitarr = Split(converted_ipadd_mask, ".")
        ' The first octet is ANDed through implicit string-to-number conversion and the rest
        ' through CLng. Each result is joined with a dot so the whole address can be compared as
        ' text later.
        current_subnet_extract = (current_ipadd_splitarr(0) And current_ipadd_mask_splitarr(0))

        For counter = 1 To 3 Step 1
            current_subnet_extract = current_subnet_extract & "." & (CLng(current_ipadd_splitarr(counter)) And current_ipadd_mask_splitarr(counter))
        Next
        ' This passes only when both next fields are filled and neither is "UA"; otherwise the
        ' subnet comparison is skipped.
        If ((data_rw_op(1) <> "" And data_rw_op(2) <> "") And (data_rw_op(1) <> "UA" And data_rw_op(2) <> "UA")) Then
            Dim get_nextinterfaceip As String = data_rw_op(1)
            Dim get_nextsubnetmask As String = data_rw_op(2)
            next_ipadd_mask_splitarr = Split(get_nextinterfaceip, ".")
            converted_ipadd_mask = get_nextsubnetmask
            converted_ipadd_mask = con_bits_toipadd_format(converted_ipadd_mask)

            next_mask_split_array = Split(converted_ipadd_mask, ".")
            next_subnet_extract = (next_ipadd_mask_splitarr(0) And next_mask_split_array(0))

            For counter = 1 To 3 Step 1
                next_subnet_extract = next_subnet_extract & "." & (CLng(next_ipadd_mask_splitarr(counter)) And next_mask_split_array(counter))
            Next

            ' A plain text comparison works here because both strings were built the same way from
            ' numeric AND results.
            If ((StrComp(current_subnet_extract, next_subnet_extract, CompareMethod.Text) = 0)) Then
                route_subnetcal = True
            Else
                route_subnetcal = False
            End If
        Else
            route_subnetcal = False
        End If
        data_rw_op.Close()

    End Function 'calculation to find that ip addresses after bit ANDing belongs to same subnet

    ''' <summary>
    ''' Reads int_status from the first row for the IP and returns it converted to Boolean.
    ''' </summary>
    Public Function interfaceup_check(ByVal ip_add As String) As Boolean
        'return true if the interface entry is up in the database 
        Dim get_nextinterface As New OleDbCommand("SELECT int_status from interface_details_pmt where interface_ip = ? ", con)
        get_nextinterface.Parameters.AddWithValue("@interface_ip", ip_add)
        Dim data_rw_op As OleDbDataReader = get_nextinterface.ExecuteReader
        data_rw_op.Read()
        interfaceup_check = data_rw_op(0)
        data_rw_op.Close()

    End Function 'to check if the interface is up or down

    ''' <summary>
    ''' Makes two passes with identical filters. The first counts the local device's rows that have
    ''' an assigned interface IP (not blank, not "UA") to size src_ipaddress, and the second copies
    ''' those IPs in row order. The fill index stays in bounds only while the rows don't change
    ''' between the passes.
    ''' </summary>
    Private Function functo_ret_srcipaddress() As Integer
        'returns total number of ip addresses those are up (connected to the system running the application) in system_array
        Dim interface_down_ip As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        Dim data_rw_op As OleDbDataReader
        data_rw_op = interface_down_ip.ExecuteReader()
        Dim num_row As Integer = 0
        While data_rw_op.Read()
            If (data_rw_op(0) = system_device And (data_rw_op(1) <> "" And data_rw_op(1) <> "UA")) Then
                num_row = num_row + 1
            End If
        End While
        data_rw_op.Close()

        If num_row > 0 Then
            ' With no matching rows, src_ipaddress is not resized and keeps what it held, and the
            ' returned 0 is the only sign of that.
            ReDim src_ipaddress(num_row - 1)
        End If


        Dim interface_down_ip2 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        data_rw_op = interface_down_ip2.ExecuteReader()
        num_row = 0
        While data_rw_op.Read()
            If (data_rw_op(0) = system_device And (data_rw_op(1) <> "" And data_rw_op(1) <> "UA")) Then
                src_ipaddress(num_row) = data_rw_op(1)
                num_row = num_row + 1
            End If

        End While
        data_rw_op.Close()
        functo_ret_srcipaddress = num_row
    End Function 'number of interfaces connected to the switch


    Private Function route_trace(ByVal ip_add As String) As Boolean
        'returns true if path between src device and destination device exist using trace route command 
        Dim is_desip_present_src As Integer
        ' Resets the shared indices and the destination before any search uses them.
        currentip_index = 0
        path_intiindex = 0

        des_ip = ip_add
        Dim cmd_success As Boolean = False


        Dim check_des_ip_exist As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        Dim data_rw_op As OleDbDataReader

        data_rw_op = check_des_ip_exist.ExecuteReader()

        While data_rw_op.Read()
            ' A destination that is one of the local device's own up interfaces needs no path
            ' search, so the trace succeeds with only the header line in cmd_status.
            If (data_rw_op(1) = des_ip And data_rw_op(0) = system_device And data_rw_op(1) <> "UA" And data_rw_op(2) = True) Then
                cmd_success = True
                cmd_status = vbNewLine + "Tracing route to  " + ip_add + " , 30 hops max, 40 byte packets"
                data_rw_op.Close()
                GoTo exit_mod
            End If
        End While
        data_rw_op.Close()

        is_desip_present_src = 0
        ' Seeds all_paths_ind with a single boundary of 0, and all_paths with one slot, before the
        ' first search.
        ReDim all_paths_ind(is_desip_present_src)
        all_paths_ind(is_desip_present_src) = 0


        ReDim all_paths(0)
        path_find_dynamic()

        Dim index, i As Integer

        index = 1
        ' UBound is re-read on each While test, so boundaries that path_find_dynamic appends
        ' during this loop are also walked. Within each segment, i steps backwards by two from the
        ' segment's end. For example, boundaries 0 and 6 give i = 4, 2, 0, with all_paths(i) as
        ' ip_current and all_paths(i+1) as ip_next.
        While index <= UBound(all_paths_ind)
            For i = (all_paths_ind(index) - 2) To all_paths_ind(index - 1) Step -2

                ip_prev = ""
                path_intiindex = all_paths_ind(index - 1)

                If (all_paths(i) <> des_ip) Then

                    ip_current = all_paths(i)
                    currentip_index = i
                    ip_next = all_paths(i + 1)
                    ' ip_prev is taken only when i is past its segment's start and that entry
                    ' isn't the destination; otherwise it stays empty for this search call.
                    If (i > all_paths_ind(index - 1) And i > 0) Then
                        If (all_paths(i - 1) <> des_ip) Then
                            ip_prev = all_paths(i - 1)
                        End If

                    End If
                    path_find_dynamic()
                End If
            Next
            index = index + 1
        End While
        ' Clears the per-search fields so they don't carry into later calls.
        ip_next = ""
        ip_prev = ""
        ip_current = ""
        Dim path_begin As Integer
        path_begin = all_paths_ind(0)

        'To find the leaast path end 
        If UBound(all_paths_ind) > 0 Then

            ' Only the first segment, from all_paths_ind(0) to all_paths_ind(1) - 1, is printed as
            ' the route.
            leaset_path_end = all_paths_ind(1) - 1
        End If

        ' A first segment ending at 0 or below counts as no path found.
        If (leaset_path_end <= 0) Then
            cmd_success = False

            GoTo exit_mod

        End If

        If UBound(all_paths) > 0 Then
            ' Each hop is numbered i + 1 and given fixed timings, then appended to cmd_status,
            ' which is not cleared in this method.
            For i = path_begin To leaset_path_end
                cmd_status = cmd_status + vbNewLine + CStr(i + 1) + " " + all_paths(i) + " 0.500 ms 0.500 ms 0.500 ms "
                cmd_success = True
            Next
        End If

        If (cmd_success = True) Then
            ' After the loop, i is leaset_path_end + 1, so all_paths(i - 1) is the last hop
            ' printed. If that hop is not the destination, the destination is added as one more
            ' hop: hops 0..5 print as 1..6 and the destination as 7.
            If (all_paths(i - 1) <> ip_add) Then
                cmd_status = cmd_status + vbNewLine + CStr(i + 1) + " " + ip_add + " 0.500 ms 0.500 ms 0.500 ms "
            End If

            Dim show_text_mssg As String

            show_text_mssg = "Tracing route to  " + ip_add + ", 30 hops max, 40 byte packets"
            ' The header goes in front of the hop lines only after they are all built.
            cmd_status = show_text_mssg + cmd_status

        End If

exit_mod:
        Return cmd_success
    End Function 'trace route command to check if path exist between two devices

    ''' <summary>
    ''' Runs the same two-stage test as route_trace but uses path_find and lists no hops. The direct
    ''' check compares against des_ip as already set, not against telneted_dev, which is only passed
    ''' to resolve_telneted_device.
    ''' </summary>
    Private Function route_telnet(ByVal telneted_dev As String) As Boolean
        'returns true or exist or fals i not exist for individual ip addresses on the network device
        Dim is_desip_present_src As Integer

        Dim cmd_success As Boolean = False


        Dim check_des_ip_exist As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        Dim data_rw_op As OleDbDataReader

        data_rw_op = check_des_ip_exist.ExecuteReader()

        While data_rw_op.Read()
            If (data_rw_op(1) = des_ip And data_rw_op(0) = system_device And data_rw_op(1) <> "UA" And data_rw_op(2) = True) Then
                cmd_success = True
                resolve_telneted_device(telneted_dev)

                data_rw_op.Close()
                GoTo exit_mod
            End If
        End While
        data_rw_op.Close()

        is_desip_present_src = 0
        ReDim all_paths_ind(is_desip_present_src)
        all_paths_ind(is_desip_present_src) = 0


        ReDim all_paths(0)
        path_find()


        ' Success means the search left all_paths larger than its single seeded slot.
        If UBound(all_paths) <= 0 Then
            cmd_success = False

        Else


            resolve_telneted_device(telneted_dev)
            cmd_success = True

        End If

        ' Only this branch clears the per-search fields; the direct-match branch jumps past this
        ' reset.
        ip_next = ""
        ip_prev = ""
        ip_current = ""

exit_mod:
        Return cmd_success
    End Function 'finding interface ips of network devices
End Class
