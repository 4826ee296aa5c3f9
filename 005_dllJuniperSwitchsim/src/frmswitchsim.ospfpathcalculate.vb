' Builds candidate routing paths between simulated devices from an OLE DB database, aiming at the
' destination address des_ip. Four routines run the same join of dev_names with
' interface_details_pmt for one device and keep an interface IP only if it is not empty, "UA",
' "Unassigned" or the IP arrived from, passes interfaceup_check and, for an "o" source protocol,
' passes ospf_area_cond_check. The condtocheckfor_ functions only count these IPs, while condfor_l
' and condfor_l1 write them into the shared IpAddress array, so a count is meant to size the array
' the paired routine fills. fetch_otheripdet tests whether the device itself holds des_ip.
' calculate_path joins a slice of all_paths with path and appends the result to all_paths and
' all_paths_ind only when it is new.
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Returns "prev_path#k" as text, so callers must split on "#". When l &gt; 0, IpAddress grows
    ''' by l slots and qualifying IPs not in used_ip are appended after the old end. Example: old
    ''' upper bound 3 and l = 2 give j = 5 and se = 4, so two accepted IPs land at 4 and 5 and k
    ''' becomes 5. The incoming k is ignored in that case. A negative l runs neither branch and
    ''' returns "False#" plus the unchanged k.
    ''' </summary>
    Private Function condfor_l1(ByVal nexthop_dev1 As String, ByVal nexthop_ip1 As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal k As Integer) As String
        Dim j, se As Integer
        Dim cmd10 As OleDbCommand
        Dim dr10 As OleDbDataReader
        Dim prev_path As Boolean = False
        ' l should equal the number of rows that pass the filters below, as condtocheckfor_l1
        ' counts them; more accepted rows than l would index past the new bound.
        If (l > 0) Then
            cmd10 = New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
            cmd10.Parameters.AddWithValue("?", nexthop_dev1)
            dr10 = cmd10.ExecuteReader
            j = l + UBound(IpAddress)
            se = UBound(IpAddress) + 1
            ReDim Preserve IpAddress(j)
            While dr10.Read
                Dim next_hopipup As Boolean = False
                Dim nexthopip, nexthopif As String
                Dim ospf_area_cond As Boolean
                ' For an empty or "UA" IP both flags keep their False defaults, so the test below
                ' rejects the row.
                If (dr10.Item(1) <> "" And dr10.Item(1) <> "UA") Then
                    nexthopip = dr10.Item(1)
                    nexthopif = dr10.Item(3)
                    next_hopipup = interfaceup_check(nexthopip)
                    ospf_area_cond = True
                    ' Area compatibility is enforced only when the source interface runs OSPF
                    ' ("o"); any other protocol accepts the row on interface state alone.
                    If (strSrcIFaceProt = "o") Then
                        ospf_area_cond = False
                        ospf_area_cond = ospf_area_cond_check(nexthop_ip1, nexthopip, strNxtIFaceName, nexthopif)
                    End If
                End If
                ' StrComp with CompareMethod.Text makes the "Unassigned" exclusion
                ' case-insensitive, while "UA" and nexthop_ip1 are matched exactly.
                If (dr10.Item(1) <> nexthop_ip1 And (dr10.Item(1) <> "UA" And dr10.Item(1) <> "") And StrComp(dr10.Item(1), "Unassigned", CompareMethod.Text) <> 0 And next_hopipup = True And ospf_area_cond = True) Then
                    Dim found_ip As Boolean
                    found_ip = False
                    ' IPs already listed in used_ip are not stored, the same check
                    ' condtocheckfor_l1 makes when counting.
                    For counter4 As Integer = 0 To UBound(used_ip)
                        If dr10.Item(1) = used_ip(counter4) Then
                            found_ip = True
                            Exit For
                        End If
                    Next
                    If (found_ip = False) Then
                        IpAddress(se) = dr10.Item(1)
                        se = se + 1
                    End If
                End If
            End While
            dr10.Close()
            ' k becomes the index of the last stored IP; if nothing was stored it equals the old
            ' upper bound of IpAddress.
            k = se - 1
        ElseIf (l = 0) Then

            ' With no candidates left, the hop either reaches des_ip on an up interface, reported
            ' as "True#k", or is backed out.
            Dim next_hopipup As Boolean = False
            Dim nextipup As String = nexthop_ip1
            If (nextipup <> "" And nextipup <> "UA") Then
                next_hopipup = interfaceup_check(nextipup)
            End If
            If (nexthop_ip1 = des_ip And next_hopipup = True) Then
                prev_path = True
                Return prev_path & "#" & k
            Else
                ' Backing out: IpAddress(k) is read and k moves down one, but the entry stays in
                ' the array. path is cut just before the first occurrence of that IP, e.g. path
                ' {A, B, C} with IpAddress(k) = B becomes {A}; a match at index 0 leaves path
                ' empty.
                Dim str As String = IpAddress(k)
                k = k - 1
                For p As Integer = 0 To UBound(path)
                    If (path(p) = str) Then
                        ReDim Preserve path(p - 1)
                        Exit For
                    End If
                Next
            End If
        End If
        ' A Boolean joined to a string gives "True" or "False", so the returned text reads e.g.
        ' "False#4".
        Return prev_path & "#" & k
    End Function

    ''' <summary>
    ''' Counts the IPs condfor_l1 would append for nexthop_dev1, applying the same used_ip
    ''' exclusion, without changing any shared array.
    ''' </summary>
    Private Function condtocheckfor_l1(ByVal nexthop_dev1 As String, ByVal strSrcIFaceProt As String, ByVal nexthop_ip1 As String, ByVal strNxtIFaceName As String) As Integer
        Dim lcount As Integer = 0

        Dim cmd10 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", con)
        cmd10.Parameters.AddWithValue("?", nexthop_dev1)
        Dim dr10 As OleDbDataReader = cmd10.ExecuteReader
        While dr10.Read
            Dim next_hopipup As Boolean = False
            Dim nexthopip, nexthopif As String
            Dim ospf_area_cond As Boolean
            If (dr10.Item(1) <> "" And dr10.Item(1) <> "UA") Then
                nexthopip = dr10.Item(1)
                nexthopif = dr10.Item(3)
                next_hopipup = interfaceup_check(nexthopip)
                ospf_area_cond = True
                If (strSrcIFaceProt = "o") Then
                    ospf_area_cond = False
                    ospf_area_cond = ospf_area_cond_check(nexthop_ip1, nexthopip, strNxtIFaceName, nexthopif)
                End If
            End If
            If (dr10.Item(1) <> nexthop_ip1 And (dr10.Item(1) <> "UA" And dr10.Item(1) <> "") And StrComp(dr10.Item(1), "Unassigned", CompareMethod.Text) <> 0 And next_hopipup = True And ospf_area_cond = True) Then

                Dim found_ip = False
                For counter4 As Integer = 0 To UBound(used_ip)
                    If dr10.Item(1) = used_ip(counter4) Then
                        found_ip = True
                        Exit For
                    End If
                Next
                If (found_ip = False) Then
                    lcount = lcount + 1
                End If


            End If
        End While
        dr10.Close()
        Return lcount
    End Function

    ''' <summary>
    ''' Unlike condfor_l1, this overwrites IpAddress from index 0 and sizes it to exactly l entries,
    ''' then passes the index of the last written entry to condfor_k. There is no used_ip check
    ''' here, matching condtocheckfor_l. When l is 0 or negative, path is reset to one empty slot
    ''' and condfor_k gets -1.
    ''' </summary>
    Private Sub condfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String, ByVal l As Integer, ByVal uip_index1 As Integer, ByVal uip_index As Integer)
        Dim q As Integer
        Dim path_check As Integer
        If (l > 0) Then
            Dim cmd10 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
            cmd10.Parameters.AddWithValue("?", nexthop_dev)
            Dim dr10 As OleDbDataReader = cmd10.ExecuteReader

            ' ReDim Preserve keeps the first l old entries; every slot from 0 to l - 1 is then
            ' rewritten only if l rows qualify.
            ReDim Preserve IpAddress(l - 1)
            q = 0
            While dr10.Read
                Dim next_hopipup As Boolean = False
                Dim nexthopip, nexthopif As String
                Dim ospf_area_cond As Boolean
                If (dr10.Item(1) <> "" And dr10.Item(1) <> "UA") Then
                    nexthopip = dr10.Item(1)
                    nexthopif = dr10.Item(3)
                    next_hopipup = interfaceup_check(nexthopip)
                    ospf_area_cond = True
                    If (strSrcIFaceProt = "o") Then
                        ospf_area_cond = False
                        ospf_area_cond = ospf_area_cond_check(nexthop_ip, nexthopip, strNxtIFaceName, nexthopif)
                    End If
                End If
                If (dr10.Item(1) <> nexthop_ip And (dr10.Item(1) <> "UA" And dr10.Item(1) <> "") And StrComp(dr10.Item(1), "Unassigned", CompareMethod.Text) <> 0 And next_hopipup = True And ospf_area_cond = True) Then

                    IpAddress(q) = dr10.Item(1)

                    q = q + 1

                End If
            End While
            dr10.Close()

            ' Example: three qualifying rows leave q = 3, so path_check = 2, the last filled
            ' index.
            path_check = q - 1
        Else
            path_check = -1
            ReDim path(0)
            uip_index1 = 0
        End If

        ' condfor_k runs in both branches, so an empty candidate list still reaches it, with -1.
        condfor_k(path_check, uip_index, strSrcIFaceProt)
    End Sub

    ''' <summary>
    ''' Returns the number of IPs condfor_l would write for nexthop_dev; the filter is identical, so
    ''' the result is the l that condfor_l expects.
    ''' </summary>
    Private Function condtocheckfor_l(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String) As Integer
        Dim q As Integer = 0

        Dim cmd10 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
        cmd10.Parameters.AddWithValue("?", nexthop_dev)
        Dim dr10 As OleDbDataReader = cmd10.ExecuteReader
        While dr10.Read
            Dim next_hopipup As Boolean = False
            Dim nexthopip, nexthopif As String
            Dim ospf_area_cond As Boolean
            If (dr10.Item(1) <> "" And dr10.Item(1) <> "UA") Then
                nexthopip = dr10.Item(1)
                nexthopif = dr10.Item(3)
                next_hopipup = interfaceup_check(nexthopip)
                ospf_area_cond = True
                If (strSrcIFaceProt = "o") Then
                    ospf_area_cond = False
                    ospf_area_cond = ospf_area_cond_check(nexthop_ip, nexthopip, strNxtIFaceName, nexthopif)
                End If
            End If
            If (dr10.Item(1) <> nexthop_ip And (dr10.Item(1) <> "UA" And dr10.Item(1) <> "") And StrComp(dr10.Item(1), "Unassigned", CompareMethod.Text) <> 0 And next_hopipup = True And ospf_area_cond = True) Then

                q = q + 1

            End If
        End While
        dr10.Close()
        Return q
    End Function

    ''' <summary>
    ''' Returns True as soon as another interface of nexthop_dev carries des_ip, is up and passes
    ''' the OSPF area test; otherwise False once every row is read.
    ''' </summary>
    Private Function fetch_otheripdet(ByVal nexthop_dev As String, ByVal nexthop_ip As String, ByVal strSrcIFaceProt As String, ByVal strNxtIFaceName As String) As Boolean
        Dim path_check As Boolean
        Dim cmd10 As New OleDbCommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.interface_name FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ?", con)
        cmd10.Parameters.AddWithValue("?", nexthop_dev)
        Dim dr10 As OleDbDataReader = cmd10.ExecuteReader
        While dr10.Read
            Dim next_hopipup As Boolean
            Dim ospf_area_cond As Boolean
            ' Unlike the other routines, nexthop_ip is excluded here, before the up and area
            ' checks run.
            If (dr10.Item(1) <> "" And dr10.Item(1) <> "UA" And dr10.Item(1) <> nexthop_ip) Then
                Dim nexthopip, nexthopif As String
                nexthopip = dr10.Item(1)
                nexthopif = dr10.Item(3)
                next_hopipup = False
                next_hopipup = interfaceup_check(nexthopip)
                ospf_area_cond = True
                If (strSrcIFaceProt = "o") Then
                    ospf_area_cond = False
                    ospf_area_cond = ospf_area_cond_check(nexthop_ip, nexthopip, strNxtIFaceName, nexthopif)
                End If
            End If
            ' The reader is closed before the early return, because con serves the next command.
            If (dr10.Item(1) = des_ip And next_hopipup = True And ospf_area_cond = True) Then
                path_check = True
                dr10.Close()
                Return path_check
            End If
        End While
        dr10.Close()
        Return path_check
    End Function

    ''' <summary>
    ''' Decides whether a hop from strIp on strIFace to strNxtHopIP on strNxtIFace obeys OSPF area
    ''' rules. The result is built in the function-name variable and reset to False before each
    ''' stage, so every stage must pass. Both IPs must sit on "o" interfaces; equal area numbers
    ''' pass at once. Different areas pass only if both are marked con_to_backbone, the source area
    ''' type is D or S and the next area type is D, S or T.
    ''' </summary>
    Function ospf_area_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean


        Dim n_area As Integer
        Dim n_areatype As String = ""
        Dim np_area As Integer
        Dim np_areatype As String = ""

        ospf_area_cond_check = False

        Dim cmd2 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd2.Parameters.AddWithValue("?", system_device)
        ' Read's result is not checked, so an unmatched name makes the Item access throw.
        Dim dr2 As OleDbDataReader = cmd2.ExecuteReader
        dr2.Read()
        Dim prev_devnum As Integer = dr2.Item("dev_num")
        dr2.Close()

        cmd2 = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        cmd2.Parameters.AddWithValue("?", strIp)
        dr2 = cmd2.ExecuteReader
        dr2.Read()
        ' A source IP whose protocol is not "o" returns False without any area lookup; otherwise
        ' prev_devnum becomes the device owning strIp.
        If (dr2("interface_protocol") = "o") Then
            ospf_area_cond_check = True
            prev_devnum = dr2.Item("dev_num")
        End If
        dr2.Close()
        Dim np_devnum As Integer
        If (ospf_area_cond_check = True) Then
            ospf_area_cond_check = False
            cmd2 = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
            cmd2.Parameters.AddWithValue("?", strNxtHopIP)
            dr2 = cmd2.ExecuteReader
            dr2.Read()
            If (dr2("interface_protocol") = "o") Then
                ospf_area_cond_check = True
                np_devnum = dr2.Item("dev_num")
            End If
            dr2.Close()
            If (ospf_area_cond_check = True) Then
                ospf_area_cond_check = False
                cmd2 = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", con)
                cmd2.Parameters.AddWithValue("?", prev_devnum)
                cmd2.Parameters.AddWithValue("?", strIFace)
                dr2 = cmd2.ExecuteReader
                ' With no area row the defaults remain, area 0 and type "", so two interfaces both
                ' lacking area rows count as the same area.
                If (dr2.HasRows) Then
                    dr2.Read()
                    n_area = dr2.Item(0)
                    n_areatype = dr2.Item(1)
                End If
                dr2.Close()
                cmd2 = New OleDbCommand("SELECT area_pmt.area_num,area_pmt.area_type FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", con)
                cmd2.Parameters.AddWithValue("?", np_devnum)
                cmd2.Parameters.AddWithValue("?", strNxtIFace)
                dr2 = cmd2.ExecuteReader
                If (dr2.HasRows) Then
                    dr2.Read()
                    np_area = dr2.Item(0)
                    np_areatype = dr2.Item(1)
                End If
                dr2.Close()
                ' Example: areas 1 and 1 pass here; areas 1 and 2 fall through to the backbone
                ' rule.
                If (n_area = np_area) Then
                    ospf_area_cond_check = True
                Else


                    cmd2 = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = ? and area_num = ?", con)
                    cmd2.Parameters.AddWithValue("?", prev_devnum)
                    cmd2.Parameters.AddWithValue("?", n_area)
                    dr2 = cmd2.ExecuteReader
                    dr2.Read()
                    ' A source area without a backbone link leaves the result False.
                    If (dr2("con_to_backbone") = False) Then
                        dr2.Close()

                    Else
                        dr2.Close()
                        cmd2 = New OleDbCommand("SELECT con_to_backbone FROM area_pmt where dev_num = ? and area_num = ?  ", con)
                        cmd2.Parameters.AddWithValue("?", np_devnum)
                        cmd2.Parameters.AddWithValue("?", np_area)
                        dr2 = cmd2.ExecuteReader
                        dr2.Read()
                        If (dr2("con_to_backbone") = True) Then
                            ospf_area_cond_check = True
                            dr2.Close()
                        End If
                        dr2.Close()

                        If (ospf_area_cond_check = True) Then
                            ospf_area_cond_check = False


                            ' Example: source type "S" with next type "T" passes; a source of type
                            ' "T" fails whatever the next type is.
                            If ((n_areatype = "D" Or n_areatype = "S") And (np_areatype = "D" Or np_areatype = "S" Or np_areatype = "T")) Then
                                ospf_area_cond_check = True
                            End If
                        End If

                    End If
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Joins all_paths entries from path_intiindex to currentip_index - 1, minus des_ip, with path
    ''' into temp_path. The result is appended to all_paths only if it is not already there and no
    ''' prefix IP also appears in path.
    ''' </summary>
    Private Sub calculate_path()
        ' Example: path with upper bound 2 and a 4-entry slice give bound 6, seven slots; each
        ' skipped des_ip leaves one trailing slot empty.
        ReDim temp_path(UBound(path) + (currentip_index - path_intiindex))
        Dim c As Integer = 0
        Dim start_index As Integer = path_intiindex
        For counter As Integer = start_index To currentip_index - 1
            If (all_paths(counter) <> des_ip) Then
                temp_path(c) = all_paths(counter)
                c = c + 1
            End If
        Next
        For counter As Integer = 0 To UBound(path)
            temp_path(c) = path(counter)
            c = c + 1
        Next
        Dim first_ip As String = temp_path(0)
        path_exists = False
        ' Each position holding first_ip is tried as the start of a stored copy of temp_path.
        For counter As Integer = 0 To UBound(all_paths)
            If (first_ip = all_paths(counter)) Then
                ' Changing a For counter is allowed in VB, so the outer scan resumes after the
                ' entries just compared.
                counter = counter + 1
                ' path_exists stays True only if every later temp_path entry matches
                ' consecutively; a one-entry temp_path never runs this loop and so is never found
                ' as existing.
                For counter4 As Integer = 1 To UBound(temp_path)
                    If (temp_path(counter4) = all_paths(counter)) Then
                        path_exists = True
                        counter = counter + 1
                    Else
                        path_exists = False
                        Exit For
                    End If
                Next
                If (path_exists = True) Then
                    Exit For
                End If
            End If
        Next
        ' ipfound marks a prefix IP that is also in path, meaning the joined route would visit one
        ' address twice.
        Dim ipfound As Boolean = False
        For counter As Integer = path_intiindex To currentip_index - 1
            If (all_paths(counter) <> des_ip) Then
                For counter3 As Integer = 0 To UBound(path)
                    If (path(counter3) = all_paths(counter)) Then
                        ipfound = True
                        Exit For
                    End If
                Next
            End If
        Next
        If (ipfound = False And path_exists = False) Then
            ' ck3 starts at the old upper bound, so copying begins at the last existing slot of
            ' all_paths.
            Dim ck3 As Integer = UBound(all_paths)
            ' The new bound adds the entry counts of path and the slice to the old bound, so room
            ' is reserved even for des_ip entries that are skipped.
            ReDim Preserve all_paths(UBound(path) + UBound(all_paths) + 1 + (currentip_index - path_intiindex))
            For counter As Integer = path_intiindex To currentip_index - 1
                If (all_paths(counter) <> des_ip) Then
                    all_paths(ck3) = all_paths(counter)
                    ck3 = ck3 + 1
                End If
            Next
            For counter3 As Integer = 0 To UBound(path)
                all_paths(ck3) = path(counter3)
                ck3 = ck3 + 1
            Next
            ' all_paths_ind gains the last index of the enlarged all_paths, marking where this
            ' stored path ends.
            ReDim Preserve all_paths_ind(UBound(all_paths_ind) + 1)
            all_paths_ind(UBound(all_paths_ind)) = UBound(all_paths)
        End If
    End Sub

    ''' <summary>
    ''' Same gates as ospf_area_cond_check up to the area comparison: both IPs must be on "o"
    ''' interfaces and the two interfaces must share an area number, with no backbone or area-type
    ''' rule. Missing area rows leave both areas 0, which counts as a match.
    ''' </summary>
    Function ospf_cond_check(ByVal strIp As String, ByVal strNxtHopIP As String, ByVal strIFace As String, ByVal strNxtIFace As String) As Boolean
        Dim n_area As Integer
        Dim np_area As Integer

        ospf_cond_check = False

        Dim cmd2 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd2.Parameters.AddWithValue("?", system_device)
        Dim dr2 As OleDbDataReader = cmd2.ExecuteReader
        dr2.Read()
        Dim prev_devnum As Integer = dr2.Item("dev_num")
        dr2.Close()

        cmd2 = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
        cmd2.Parameters.AddWithValue("?", strIp)
        dr2 = cmd2.ExecuteReader
        dr2.Read()
        If (dr2("interface_protocol") = "o") Then
            ospf_cond_check = True
            prev_devnum = dr2.Item("dev_num")
        End If
        dr2.Close()
        Dim np_devnum As Integer
        If (ospf_cond_check = True) Then
            ospf_cond_check = False
            cmd2 = New OleDbCommand("SELECT interface_protocol,dev_num from interface_details_pmt where interface_ip = ?  ", con)
            cmd2.Parameters.AddWithValue("?", strNxtHopIP)
            dr2 = cmd2.ExecuteReader
            dr2.Read()
            If (dr2("interface_protocol") = "o") Then
                ospf_cond_check = True
                np_devnum = dr2.Item("dev_num")
            End If
            dr2.Close()
            If (ospf_cond_check = True) Then
                ospf_cond_check = False
                cmd2 = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", con)
                cmd2.Parameters.AddWithValue("?", prev_devnum)
                cmd2.Parameters.AddWithValue("?", strIFace)
                dr2 = cmd2.ExecuteReader
                If (dr2.HasRows) Then
                    dr2.Read()
                    n_area = dr2.Item(0)
                End If
                dr2.Close()
                cmd2 = New OleDbCommand("SELECT area_pmt.area_num FROM area_pmt INNER JOIN ospf_interfaces_pmt ON area_pmt.area_index = ospf_interfaces_pmt.ref where area_pmt.dev_num = ? and ospf_interfaces_pmt.interface_name = ?  ", con)
                cmd2.Parameters.AddWithValue("?", np_devnum)
                cmd2.Parameters.AddWithValue("?", strNxtIFace)
                dr2 = cmd2.ExecuteReader
                If (dr2.HasRows) Then
                    dr2.Read()
                    np_area = dr2.Item(0)
                End If
                dr2.Close()
                If (n_area = np_area) Then
                    ospf_cond_check = True
                End If
            End If
        End If
    End Function


End Class
