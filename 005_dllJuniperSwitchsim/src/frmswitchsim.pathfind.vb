' Searches the device and interface tables for a chain of interface IPs that leads from one of
' system_device's interfaces to des_ip, builds that chain in the shared path array, and calls
' calculate_path once the destination is reached. Each source interface seeds path, and its peer
' (next_interface_ip) is appended. The other interfaces on the peer's device are pushed onto
' IpAddress, which is then consumed from its top end like a stack in a depth-first walk. used_ip
' records every IP already entered so none is entered twice, and path is cut back whenever the
' walk returns to an entry it has already used. Every step rereads the joined table through the
' shared connection con, and each reader is closed before the next command is executed.
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Net
Imports System.Math
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports dllJuniperSwitchsim.modswitchsim

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Results leave only through path, used_ip and the call to calculate_path; if every source is
    ''' exhausted without reaching des_ip, the method returns without calling it.
    ''' </summary>
    Sub path_find()

        Dim sub_netcal As Boolean
        Dim ip As Boolean
        Dim j As Integer
        Dim src_index As Integer
        Dim next_ip As String
        Dim src_ip As String
        Dim hop_ip As String
        Dim sel_commd3 As OleDbCommand
        Dim x As OleDbDataReader
        Dim z As Boolean
        Dim dev1 As Boolean
        Dim next_ip1, next_ip2 As String
        Dim count_temp As Integer
        Dim i As Integer
        Dim value As Integer
        Dim new_upper As Integer
        Dim dummy As String

        ' next_ip and next_ip1 are assigned only when a lookup returns a row, so a lookup that
        ' finds nothing leaves the previous value in place.
        next_ip = ""
        next_ip1 = ""
        ' path and used_ip start as one empty slot each; value, the highest used index of used_ip,
        ' starts at 0 because it is a local Integer.
        ReDim path(0)
        ReDim used_ip(0)

        ' Columns are read by index: 0 dev_name, 1 interface_ip, 2 next_interface_ip, 3 next_dev,
        ' 4 next_interface_name, 5 int_status; every query in this method uses the same join and
        ' column order.
        sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        x = sel_commd3.ExecuteReader
        count_temp = 0

        While x.Read
            ' Counting pass: only interfaces of the system device with an assigned IP (neither
            ' empty nor "UA") count, so src_ipaddress can be sized exactly before the second pass
            ' fills it.
            If x.Item(0) = system_device And (x.Item(1) <> "" And x.Item(1) <> "UA") Then
                count_temp = count_temp + 1


            End If
        End While
        x.Close()

        ' With no such interface the array keeps its previous size, and the source loop below is
        ' skipped because count_temp stays 0.
        If count_temp > 0 Then ReDim src_ipaddress(0 To count_temp - 1)

        ' The second pass applies the same filter, so the filled indexes run exactly from 0 to the
        ' counted size minus one.
        sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
        x = sel_commd3.ExecuteReader
        count_temp = 0

        While x.Read
            If x.Item(0) = system_device And (x.Item(1) <> "" And x.Item(1) <> "UA") Then
                src_ipaddress(count_temp) = x.Item(1)
                count_temp = count_temp + 1
            End If
        End While
        x.Close()


        If count_temp > 0 Then
            For src_index = 0 To UBound(src_ipaddress)
                src_ip = src_ipaddress(src_index)
                i = 0

                ' z becomes True when this source IP is already in used_ip, for example after
                ' being reached as a hop from an earlier source; such a source is skipped.
                z = False
                ' Growing used_ip to value keeps the visits of earlier sources, so they stay
                ' excluded for this one.
                ReDim Preserve used_ip(0 To value)
                ReDim path(0 To i)
                For count_temp = 0 To UBound(used_ip)
                    If src_ip = used_ip(count_temp) Then
                        z = True
                        Exit For
                    End If
                Next

                If z = False Then
                    ' An empty slot at value is reused; an occupied one gets a fresh slot after
                    ' it, so IPs are never overwritten.
                    If used_ip(value) <> "" Then
                        value = value + 1
                        ReDim Preserve used_ip(0 To value)
                    End If
                    used_ip(value) = src_ip
                    path(i) = src_ip
                    ' Looks up the source interface's own row: dummy takes next_dev, the device on
                    ' the far side of the link, and next_ip takes its peer interface.
                    sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", con)
                    sel_commd3.Parameters.AddWithValue("?", src_ip)
                    x = sel_commd3.ExecuteReader()

                    ' With no matching row, dummy and next_ip keep the values from the previous
                    ' source.
                    If x.HasRows Then
                        x.Read()
                        dummy = x.Item(3)
                        next_ip = x.Item(2)
                    End If
                    x.Close()

                    ip = False

                    ' "UA", "" and "NA" mark a link without a usable peer, so both helper checks
                    ' are skipped for them.
                    If (next_ip <> "UA" And next_ip <> "" And next_ip <> "NA") Then

                        ip = interfaceup_check(next_ip)
                        sub_netcal = route_subnetcal(next_ip)

                    End If

                    dev1 = False

                    ' dev1 is True when the peer is one of the system device's own interfaces,
                    ' which would lead straight back to a source.
                    For count_temp = 0 To UBound(src_ipaddress)
                        If next_ip = src_ipaddress(count_temp) Then
                            dev1 = True
                            Exit For
                        End If
                    Next

                    ' All gates must hold to extend the path: a real peer IP that is not on the
                    ' source device, and both helper checks True. Otherwise this source adds
                    ' nothing and the loop moves on to the next source.
                    If next_ip <> "UA" And next_ip <> "" And next_ip <> "NA" And dev1 = False And sub_netcal = True And ip = True Then
                        value = value + 1
                        i = i + 1
                        i = i

                        ReDim Preserve used_ip(0 To value)
                        ReDim Preserve path(0 To i)
                        used_ip(value) = next_ip
                        path(i) = next_ip


                        If next_ip = des_ip Then
                            Call calculate_path()
                            Exit Sub
                        End If
                        ' The destination is reached when it is an interface of the device
                        ' next_ip belongs to (dummy) and is up.
                        sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                        x = sel_commd3.ExecuteReader()
                        While x.Read
                            ' ip is refreshed only for rows with an assigned IP other than
                            ' next_ip. Because des_ip differs from next_ip at this point, a row
                            ' holding an assigned des_ip has its own check result in ip for the
                            ' test below.
                            If x.Item(1) <> "" And x.Item(1) <> "UA" And x.Item(1) <> next_ip Then
                                next_ip2 = x.Item(1)
                                ip = interfaceup_check(next_ip2)
                            End If

                            If x.Item(1) = des_ip And x.Item(0) = dummy And ip = True Then
                                x.Close()
                                Call calculate_path()
                                Exit Sub
                            End If

                        End While
                        x.Close()
                        ' The next two passes count the usable candidate interfaces on dummy and
                        ' then fill IpAddress with them, the same count-then-fill pattern used for
                        ' the sources.
                        sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                        x = sel_commd3.ExecuteReader

                        count_temp = 0
                        While x.Read
                            ip = False

                            If x.Item(1) <> "" And x.Item(1) <> "UA" Then
                                next_ip2 = x.Item(1)
                                ip = interfaceup_check(next_ip2)

                            End If

                            ' Candidates are the other interfaces of that device that are up and
                            ' not "UA", "" or "Unassigned" (compared case-insensitively).
                            If x.Item(1) <> next_ip And x.Item(0) = dummy And (x.Item(1) <> "UA" And x.Item(1) <> "") And StrComp(x.Item(1), "Unassigned", vbTextCompare) <> 0 And ip = True Then
                                count_temp = count_temp + 1

                            End If

                        End While
                        x.Close()

                        If count_temp > 0 Then

                            sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                            x = sel_commd3.ExecuteReader

                            ' Three candidates, for example, give IpAddress indexes 0 to 2.
                            ReDim Preserve IpAddress(count_temp - 1)
                            count_temp = 0

                            While x.Read
                                ip = False

                                If x.Item(1) <> "" And x.Item(1) <> "UA" Then
                                    next_ip2 = x.Item(1)
                                    ip = interfaceup_check(next_ip2)
                                End If

                                If x.Item(1) <> next_ip And x.Item(0) = dummy And (x.Item(1) <> "UA" And x.Item(1) <> "") And StrComp(x.Item(1), "Unassigned", vbTextCompare) <> 0 And ip = True Then
                                    IpAddress(count_temp) = x.Item(1)
                                    count_temp = count_temp + 1

                                End If

                            End While
                            ' i points at the last candidate; the walk below takes entries from
                            ' the top down.
                            i = count_temp - 1
                            x.Close()

                        Else
                            ' The far device has no candidate, so i = -1 skips the walk and path
                            ' is reset to one empty slot.
                            i = -1
                            ReDim path(0)
                            count_temp = 0
                        End If

                        ' Each pass of the outer loop takes IpAddress(i) as the next hop and
                        ' follows it; the loop ends when i drops below 0.
                        While i >= 0
                            hop_ip = IpAddress(i)
                            z = False

                            ' The inner loop pops entries until it finds one that is not in
                            ' used_ip. An entry that is already used means the walk has come back
                            ' to it, so path is cut back to what preceded that entry.
                            While i >= 0
                                hop_ip = IpAddress(i)
                                For count_temp = 0 To UBound(used_ip)
                                    If hop_ip = used_ip(count_temp) Then
                                        z = True
                                        Exit For
                                    End If
                                Next

                                If z = True Then
                                    z = False
                                    If path(0) = hop_ip Then
                                        ReDim path(0)
                                    Else
                                        For j = 0 To UBound(path)
                                            If path(j) = hop_ip Then
                                                ' Example: with path {A, B, C, D} and hop_ip C found
                                                ' at j = 2, path becomes {A, B}; if hop_ip is not in
                                                ' path, path is left unchanged.
                                                ReDim Preserve path(0 To j - 1)
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    i = i - 1
                                Else
                                    ' An unvisited hop is recorded in used_ip and appended to
                                    ' path.
                                    value = value + 1
                                    ' An empty last slot, as left by a reset to path(0), is filled
                                    ' in place rather than appended after: path {""} gives
                                    ' count_temp 0, while path {A, B} gives count_temp 2.
                                    If path(UBound(path)) <> "" Then
                                        count_temp = UBound(path) + 1
                                    Else
                                        count_temp = UBound(path)
                                    End If

                                    ReDim Preserve used_ip(0 To value)
                                    ReDim Preserve path(0 To count_temp)
                                    used_ip(value) = hop_ip
                                    path(count_temp) = hop_ip
                                    Exit While
                                End If
                            End While

                            ' Every remaining entry was already used, so the walk for this source
                            ' ends.
                            If i < 0 Then Exit While

                            ' Looks up hop_ip's row: next_ip1 becomes its peer and dummy the
                            ' device on the far side.
                            sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", con)
                            sel_commd3.Parameters.AddWithValue("?", hop_ip)
                            x = sel_commd3.ExecuteReader()

                            If x.HasRows Then
                                x.Read()
                                ip = False
                                dummy = x.Item(3)
                                next_ip1 = x.Item(2)


                                If next_ip1 <> "" And next_ip1 <> "UA" Then
                                    next_ip2 = next_ip1
                                    ip = interfaceup_check(next_ip2)

                                End If

                            End If
                            x.Close()
                            ' Same test as for the first hop: a peer that is one of the source
                            ' device's interfaces is rejected.
                            dev1 = False
                            For count_temp = 0 To UBound(src_ipaddress)
                                If next_ip1 = src_ipaddress(count_temp) Then
                                    dev1 = True
                                    Exit For
                                End If
                            Next

                            ' The subnet check here is made on hop_ip, not on next_ip1. When the
                            ' peer is "UA", "" or "NA", no branch below runs and i stays on
                            ' hop_ip; the next pass then finds hop_ip in used_ip and cuts path
                            ' there.
                            If next_ip1 <> "UA" And next_ip1 <> "" And next_ip1 <> "NA" Then
                                sub_netcal = route_subnetcal(hop_ip)
                            End If
                            ' On success the peer is recorded, then checked as a route to des_ip,
                            ' then expanded with its own device's interfaces.
                            If next_ip1 <> "UA" And next_ip1 <> "" And next_ip1 <> "NA" And dev1 = False And sub_netcal = True And ip = True Then

                                value = value + 1
                                If path(UBound(path)) <> "" Then
                                    count_temp = UBound(path) + 1
                                Else
                                    count_temp = UBound(path)
                                End If

                                ReDim Preserve used_ip(0 To value)
                                ReDim Preserve path(0 To count_temp)
                                used_ip(value) = next_ip1
                                path(count_temp) = next_ip1

                                ' Destination test for the device dummy, reached through next_ip1;
                                ' it matches as at the first hop.
                                sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                                x = sel_commd3.ExecuteReader()
                                While x.Read
                                    ip = False

                                    If x.Item(1) <> "" And x.Item(1) <> "UA" Then
                                        next_ip2 = x.Item(1)
                                        ip = interfaceup_check(next_ip2)
                                    End If

                                    If x.Item(1) = des_ip And x.Item(0) = dummy And ip = True Then
                                        x.Close()
                                        Call calculate_path()
                                        Exit Sub
                                    End If
                                End While
                                x.Close()

                                ' Unlike at the first device, candidates already in used_ip are
                                ' excluded here, so the stack only grows with unvisited IPs.
                                sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                                x = sel_commd3.ExecuteReader()

                                count_temp = 0
                                While x.Read

                                    ip = False

                                    If x.Item(1) <> "" And x.Item(1) <> "UA" Then
                                        next_ip2 = x.Item(1)
                                        ip = interfaceup_check(next_ip2)
                                    End If

                                    If x.Item(1) <> next_ip1 And x.Item(0) = dummy And (x.Item(1) <> "UA" And x.Item(1) <> "") And StrComp(x.Item(1), "Unassigned", vbTextCompare) <> 0 And ip = True Then
                                        z = False
                                        For j = 0 To UBound(used_ip)
                                            If x.Item(1) = used_ip(j) Then
                                                z = True
                                                Exit For
                                            End If
                                        Next

                                        If z = False Then count_temp = count_temp + 1
                                    End If


                                End While
                                x.Close()

                                If count_temp > 0 Then

                                    sel_commd3 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.next_interface_ip,interface_details_pmt.next_dev,interface_details_pmt.next_interface_name,interface_details_pmt.int_status FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num", con)
                                    x = sel_commd3.ExecuteReader

                                    ' New candidates go after the current top of IpAddress rather
                                    ' than at i. Every entry from i to the old top is already in
                                    ' used_ip, so when the walk later comes back down to one of
                                    ' them it triggers the path cut-back. Example: a top index of
                                    ' 2 and 3 new candidates give new_upper 5, filling indexes 3
                                    ' to 5, and i ends at 5.
                                    new_upper = count_temp + UBound(IpAddress)
                                    i = UBound(IpAddress) + 1
                                    ReDim Preserve IpAddress(0 To new_upper)

                                    While x.Read
                                        ip = False

                                        If x.Item(1) <> "" And x.Item(1) <> "UA" Then
                                            next_ip2 = x.Item(1)
                                            ip = interfaceup_check(next_ip2)
                                        End If

                                        If x.Item(1) <> next_ip1 And x.Item(0) = dummy And (x.Item(1) <> "UA" And x.Item(1) <> "") And StrComp(x.Item(1), "Unassigned", vbTextCompare) <> 0 And ip = True Then
                                            z = False
                                            For j = 0 To UBound(used_ip)
                                                If x.Item(1) = used_ip(j) Then
                                                    z = True
                                                    Exit For
                                                End If
                                            Next

                                            If z = False Then
                                                IpAddress(i) = x.Item(1)
                                                i = i + 1
                                            End If
                                        End If
                                    End While

                                    x.Close()
                                    i = i - 1

                                ElseIf count_temp = 0 Then

                                    ' Dead end, with no unvisited interface beyond next_ip1.
                                    ' next_ip1 itself may still be the destination, so it is
                                    ' tested before backing out.
                                    ip = False
                                    next_ip2 = next_ip1
                                    If next_ip2 <> "" And next_ip2 <> "UA" Then
                                        ip = interfaceup_check(next_ip2)
                                    End If


                                    If next_ip1 = des_ip And ip = True Then
                                        Call calculate_path()
                                        Exit Sub
                                    End If

                                    ' To back out, IpAddress(i) is hop_ip, so cutting path before
                                    ' it removes both hop_ip and next_ip1. Both remain in used_ip
                                    ' and are not tried again.
                                    dummy = IpAddress(i)
                                    i = i - 1

                                    For j = 0 To UBound(path)
                                        If path(j) = dummy Then
                                            If j = 0 Then ReDim path(0) Else ReDim Preserve path(0 To j - 1)
                                            Exit For
                                        End If
                                    Next

                                End If
                            ElseIf next_ip1 <> "UA" And next_ip1 <> "" And next_ip1 <> "NA" Then
                                ' The peer exists but failed a gate, so this hop is popped and the
                                ' last path entry, hop_ip, is dropped; a path of one entry becomes
                                ' a single empty slot.
                                i = i - 1
                                count_temp = UBound(path) - 1
                                If count_temp < 0 Then ReDim path(0) Else ReDim Preserve path(0 To count_temp)

                            End If
                        End While

                        ' This source was exhausted without reaching des_ip. The stack is cleared
                        ' and value is advanced, so the next source gets a fresh used_ip slot
                        ' while all earlier visits stay recorded.
                        ReDim IpAddress(0)
                        value = value + 1
                    End If
                End If
            Next
        End If
    End Sub


End Class
