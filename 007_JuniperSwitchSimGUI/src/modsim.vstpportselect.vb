' Computes spanning-tree port roles for the simulated switch and formats them as a CLI-style
' table, using OLE DB queries on the shared Connection. For VLAN 1 the table is read from tempstp,
' which proctosel_desport fills. Each port recorded there gets a row, and each connected interface
' missing from it gets a blocked row. For any other VLAN, tempvstp is rebuilt first: the root
' bridge is the lowest bridge priority, with the lowest MAC breaking ties. Every port of the root
' is designated, and each root neighbour gets a root port toward it. Links between two neighbours
' of the root are settled by UpdateStpTableForPvst, and a device two hops out takes its root port
' toward the winning neighbour.
Imports System.Math
Imports System.IO.Ports
Imports System.Data.OleDb

Partial Module modsim

    ''' <summary>
    ''' Returns the interface table text for the VLAN held in commands(4). VLAN 1 is built here from
    ''' tempstp. Any other VLAN goes through display_vstp_vlaninfo, which has to run before
    ''' functo_retvstpinfo so that tempvstp holds the current roles when the text is produced.
    ''' </summary>
    Private Function functoret_spanningtree_interfacevlanid() As String
        'Display the STP parameters for a given VLAN interface
        Dim str As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim devid As Integer
        Dim port() As String
        Dim macadd1, macadd2 As String
        Dim portpriority As Long
        Dim rp_status As Boolean
        Dim dp_status As Boolean
        Dim role As String = ""
        Dim port_state As String = ""

        ' devid stays 0 when no dev_names row matches system_device. The LIKE comparison means
        ' wildcard characters in the device name are honoured rather than matched literally.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(system_device, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            devid = dr.Item(0)
        End If
        dr.Close()

        ' proctosel_desport must run before the tempstp query below, because the loop reads the
        ' root-port and designated-port flags it leaves in that table.
        If commands(4) = 1 Then
            ReDim port(0)
            'call subroutine to find root and designated ports
            proctosel_desport()

            str = "Spanning tree interface parameters for VLAN 1" & vbCrLf
            str = str & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
            ' The local switch's MAC is printed in the designated bridge ID column of every row,
            ' including the blocked rows added later.
            macadd1 = functofndmacadd(system_device)
            cmd = New OleDbCommand("select * from tempstp where devname=?", Connection)
            cmd.Parameters.AddWithValue("?", If(system_device, ""))
            dr = cmd.ExecuteReader
            Do While dr.Read()
                ' Column 2 of tempstp holds the interface name despite the variable's name. The
                ' bare name is used for the priority lookup, and ".0" is appended only for
                ' display.
                macadd2 = dr.Item(2)
                portpriority = findportpriority(macadd2)
                macadd2 = dr.Item(2) & ".0"
                rp_status = dr.Item(3)
                dp_status = dr.Item(4)
                If rp_status = True Then
                    role = "RP"
                    port_state = "FWD"
                ElseIf dp_status = True Then
                    role = "DESG"
                    port_state = "FWD"
                End If
                ' Each Space call pads a field to a fixed column width. For example, "ge-0/0/1.0"
                ' has 10 characters and gets 3 spaces to fill the 13-wide Interface column. A
                ' field longer than its width would give Space a negative count, which raises an
                ' error. The priority fills both port ID columns, and the cost column is always
                ' 19.
                str = str & macadd2 & Space(13 - Len(macadd2)) & portpriority & Space(9 - Len(CStr(portpriority))) & portpriority & Space(20 - Len(CStr(portpriority))) & macadd1 & Space(22 - Len(macadd1)) & "19" & Space(11 - Len("19")) & port_state & Space(7 - Len(port_state)) & role & vbCrLf
            Loop
            dr.Close()

            ' Only interfaces linked to another device (next_dev not 'UA') are collected. The
            ' array always keeps one spare slot at its end, so the last real entry is at
            ' UBound(port) - 1, which is where the loop below stops.
            cmd = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'UA'", Connection)
            dr = cmd.ExecuteReader()
            Do While dr.Read()
                port(UBound(port)) = dr.Item(0)
                ReDim Preserve port(UBound(port) + 1)
            Loop
            dr.Close()
            For j = 0 To UBound(port) - 1
                cmd = New OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", port(j))
                dr = cmd.ExecuteReader()
                ' An interface with no tempstp row for this device received neither role, so it is
                ' printed as blocking with role DIS. The Read call here returns False and loads
                ' nothing.
                If dr.HasRows = False Then
                    dr.Read()
                    macadd2 = port(j)
                    portpriority = findportpriority(macadd2)
                    macadd2 = port(j) & ".0"
                    str = str & macadd2 & Space(13 - Len(macadd2)) & portpriority & Space(9 - Len(CStr(portpriority))) & portpriority & Space(20 - Len(CStr(portpriority))) & macadd1 & Space(22 - Len(macadd1)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
                End If
                dr.Close()
            Next
        Else
            ' Role computation for the VLAN happens inside this call and writes tempvstp. The
            ' formatted text is then taken from functo_retvstpinfo.
            display_vstp_vlaninfo(commands(4))
            str = functo_retvstpinfo()
        End If

        Return str

    End Function

    ''' <summary>
    ''' Recomputes tempvstp only when more than one device has a vstp_details_pmt row for the VLAN.
    ''' With one device or none, it returns without touching tempvstp. COUNT always yields a row, so
    ''' the HasRows test passes even for an unknown VLAN.
    ''' </summary>
    Private Sub display_vstp_vlaninfo(ByVal vlannum As Integer)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("select count(dev_name) from vstp_details_pmt where vlan_id=" & vlannum, Connection)
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            Dim vstpcount As Integer = dr.Item(0)
            dr.Close()
            If vstpcount > 1 Then 'if no. of devices is greater than one, then display more than one bridge and assign appropriate role to the ports
                proctosel_desport_forvstp(vlannum)
            Else
                Exit Sub
            End If
        End If
        dr.Close()
    End Sub

    ''' <summary>
    ''' Writes one tempvstp row per port that gets a role in this VLAN. Each row carries the device,
    ''' the port, the VLAN and one flag: rootswitch with desport for the root's ports, rootport, or
    ''' desport. Only the root, its direct neighbours and devices one hop beyond those neighbours
    ''' are examined.
    ''' </summary>
    Private Sub proctosel_desport_forvstp(ByVal vlannum As Integer)
        Dim que, que1 As OleDbCommand
        Dim drdev, drdev1, drdev12 As OleDbDataReader
        Dim vlid As Integer
        Dim rootpriority As Long
        Dim rootdevid As Integer
        Dim rootdevname As String = ""
        Dim pathcost(0) As Long
        Dim macadd(0) As String
        Dim minmacadd As String
        Dim i, j, k As Integer
        Dim temp1() As String
        Dim devname As String
        Dim devnameport As String
        Dim rootname() As String
        Dim devid As Integer
        Dim found As Boolean
        Dim nextrootdevname, nextdevname, temp As String
        ' Clearing first keeps rows from an earlier VLAN or an earlier run from mixing with the
        ' roles computed now.
        que = New OleDbCommand("delete * from tempvstp", Connection)
        que.ExecuteNonQuery()
        vlid = vlannum

        ' The result always contains "#", so Split yields two elements and rootdevname takes the
        ' part before it. That part is empty when no root was found, in which case nothing is
        ' inserted.
        temp = functofind_rootswitchforpvst(vlid)
        temp1 = Split(temp, "#")
        If UBound(temp1) > 0 Then
            rootdevname = temp1(0)
        End If
        rootdevid = functofnddevid(rootdevname)

        If rootdevname <> "" Then
            ReDim rootname(0)
            ' Each connected port of the root is recorded as designated. The device at the far end
            ' of each link is appended to rootname, keeping the usual spare last slot, so a
            ' neighbour joined by two links appears twice.
            que = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & rootdevid & " and next_dev<>'UA'", Connection)
            drdev = que.ExecuteReader()
            Do While drdev.Read()
                rootname(UBound(rootname)) = drdev.Item(1)
                que1 = New OleDbCommand("insert into tempvstp(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & vlid & ")", Connection)
                que1.Parameters.AddWithValue("?", rootdevname)
                que1.Parameters.AddWithValue("?", drdev.Item(0))
                que1.ExecuteNonQuery()
                ReDim Preserve rootname(UBound(rootname) + 1)
            Loop
            drdev.Close()
            For j = 0 To UBound(rootname) - 1
                devid = functofnddevid(rootname(j))
                ' Each neighbour's links are walked in order of far-end device name and fall into
                ' three cases: a link back to the root, a link to another root neighbour, or a
                ' link to a device farther away.
                que = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'UA' order by next_dev", Connection)
                drdev = que.ExecuteReader()
                Do While drdev.Read()
                    found = False
                    devname = drdev.Item(1)
                    ' A link straight back to the root becomes this neighbour's root port.
                    If devname = rootdevname Then
                        que1 = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlid & ")", Connection)
                        que1.Parameters.AddWithValue("?", rootname(j))
                        que1.Parameters.AddWithValue("?", drdev.Item(0))
                        que1.ExecuteNonQuery()
                    Else
                        ' When the far end is also a root neighbour, both ends are one hop from
                        ' the root, so UpdateStpTableForPvst picks the designated end. The same
                        ' link comes up again on the other neighbour's turn, and the
                        ' delete-then-insert in that routine leaves a single row for the winner.
                        For i = 0 To UBound(rootname) - 1
                            If devname = rootname(i) Then
                                'insert the two values in the stptbl
                                nextrootdevname = rootname(j) & "#" & drdev.Item(0)
                                nextdevname = devname & "#" & drdev.Item(2)
                                UpdateStpTableForPvst(nextrootdevname, nextdevname, vlid)
                                found = True
                                Exit For
                            End If
                        Next
                        If found = False Then
                            ' The far device is not adjacent to the root. Its candidate lists are
                            ' reset for every such link. devid is overwritten with the far
                            ' device's number, and the root-port queries further down rely on that
                            ' value.
                            ReDim pathcost(0)
                            ReDim macadd(0)
                            devid = functofnddevid(drdev.Item(1))
                            que = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'UA' order by next_dev", Connection)
                            drdev1 = que.ExecuteReader()
                            Do While drdev1.Read()
                                For i = 0 To UBound(rootname) - 1
                                    ' A link from the far device counts only if it leads to a root
                                    ' neighbour that has a vstp_details_temp row for this VLAN.
                                    ' That neighbour's bridge priority and MAC are then appended.
                                    ' A missing vstp_details_pmt priority arrives as Nothing and
                                    ' is stored as 0.
                                    If drdev1.Item(1) = rootname(i) Then
                                        que = New OleDbCommand("select dev_name from vstp_details_temp where dev_name=? and vlan_id=" & vlid, Connection)
                                        que.Parameters.AddWithValue("?", drdev1.Item(1))
                                        drdev12 = que.ExecuteReader
                                        If drdev12.HasRows = True Then
                                            drdev12.Read()
                                            pathcost(UBound(pathcost)) = func_tofindpriority(drdev1.Item(1), vlid)
                                            ReDim Preserve pathcost(UBound(pathcost) + 1)
                                            macadd(UBound(macadd)) = functofndmacadd(drdev1.Item(1))
                                            ReDim Preserve macadd(UBound(macadd) + 1)
                                            drdev12.Close()
                                            Exit For
                                        Else
                                            drdev12.Close()
                                        End If
                                    End If
                                Next i
                                ' The current neighbour's interface facing the far device
                                ' (next_interface_name on the far side's row) is marked
                                ' designated, since the neighbour is nearer the root.
                                If drdev1.Item(1) = rootname(j) Then
                                    que1 = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & True & "," & vlid & ")", Connection)
                                    que1.Parameters.AddWithValue("?", drdev1.Item(1))
                                    que1.Parameters.AddWithValue("?", drdev1.Item(2))
                                    que1.ExecuteNonQuery()
                                End If
                            Loop
                            drdev1.Close()
                            ' Takes the smallest candidate priority. If no candidate was appended,
                            ' pathcost(0) is still the 0 left by ReDim, so control enters the
                            ' first branch below.
                            rootpriority = pathcost(0)
                            For k = 0 To UBound(pathcost) - 1
                                If pathcost(k) < rootpriority Then
                                    rootpriority = pathcost(k)
                                End If
                            Next
                            If rootpriority = 0 Or rootpriority = 32768 Then 'If the next root switch's priority value is 0, i.e, this device is the stack member configured as rooot switch, or is a primary backup provided by user
                                rootpriority = 32768 'set this value to be compared with root switch priority to decide the port role
                                ' In this branch the lowest MAC among all candidates wins,
                                ' whatever their priorities. The resetting of rootpriority to
                                ' 32768 has no further effect here.
                                minmacadd = macadd(0)
                                For k = 0 To UBound(macadd) - 1
                                    If macadd(k) < minmacadd Then
                                        minmacadd = macadd(k)
                                    End If
                                Next
                                que = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
                                que.Parameters.AddWithValue("?", If(minmacadd, ""))
                                drdev1 = que.ExecuteReader()
                                If drdev1.HasRows = True Then
                                    drdev1.Read()
                                    ' The far device's root port is written only on the pass whose
                                    ' neighbour owns the winning MAC. It is the far device's
                                    ' interface toward that neighbour, and drdev.Item(1) names the
                                    ' far device.
                                    If drdev1.Item(0) = rootname(j) Then
                                        que = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & devid, Connection)
                                        que.Parameters.AddWithValue("?", rootname(j))
                                        drdev12 = que.ExecuteReader
                                        If drdev12.HasRows = True Then
                                            drdev12.Read()
                                            que1 = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlid & ")", Connection)
                                            que1.Parameters.AddWithValue("?", drdev.Item(1))
                                            que1.Parameters.AddWithValue("?", drdev12.Item(0))
                                            que1.ExecuteNonQuery()
                                        End If
                                        drdev12.Close()
                                    End If
                                End If
                                drdev1.Close()
                            Else 'root switch priority is compared with the minimum of the next hop's priority values
                                ' Among the neighbours at that priority the lowest MAC wins.
                                minmacadd = ""
                                ' Example: priorities {8192, 4096, 4096} with MACs M1, M2, M3,
                                ' where M3 < M2, give rootpriority 4096 and minmacadd M3. M1 is
                                ' ignored even if it is the lowest MAC overall. The empty-string
                                ' test lets the first entry at the minimum priority seed the
                                ' search.
                                For k = 0 To UBound(pathcost) - 1
                                    If pathcost(k) = rootpriority And (minmacadd = "" Or macadd(k) < minmacadd) Then
                                        minmacadd = macadd(k)
                                    End If
                                Next
                                ' The winning MAC is compared with the current neighbour's MAC, so
                                ' among several neighbours reaching the same far device, only the
                                ' winner's pass inserts its root port.
                                If minmacadd = functofndmacadd(rootname(j)) Then
                                    que = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & devid, Connection)
                                    que.Parameters.AddWithValue("?", rootname(j))
                                    drdev1 = que.ExecuteReader
                                    If drdev1.HasRows = True Then
                                        drdev1.Read()
                                        que1 = New OleDbCommand("insert into tempvstp(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlid & ")", Connection)
                                        que1.Parameters.AddWithValue("?", drdev.Item(1))
                                        que1.Parameters.AddWithValue("?", drdev1.Item(0))
                                        que1.ExecuteNonQuery()
                                    End If
                                    drdev1.Close()
                                End If
                            End If
                        End If
                    End If
                Loop
                drdev.Close()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the bridge priority of the named device in the VLAN from vstp_details_pmt, or
    ''' Nothing when there is no row. Callers that store it in a Long therefore get 0 in that case.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, ByVal vlannum As Integer) As Object
        Dim que As OleDbCommand
        Dim drdev As OleDbDataReader
        que = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, Connection)
        que.Parameters.AddWithValue("?", tdevname)
        drdev = que.ExecuteReader()
        If drdev.HasRows = True Then
            drdev.Read()
            func_tofindpriority = drdev.Item(0)
        End If
        drdev.Close()

    End Function

    ''' <summary>
    ''' Returns the first device with the given bridge priority. The query does not filter on
    ''' vlan_id, so a match can come from any VLAN. The result is Nothing when nothing matches.
    ''' </summary>
    Private Function functofinddevnameforvstp(ByVal priority As Long) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("select dev_name from vstp_details_pmt where bridge_priority=" & priority, Connection)
        dr = cmd.ExecuteReader()
        If dr.HasRows = True Then
            dr.Read()
            functofinddevnameforvstp = dr.Item(0)
        End If
        dr.Close()
    End Function

    ''' <summary>
    ''' Each argument is "device#port" for one end of a link, and each must contain "#" or indexing
    ''' element 1 fails. The end with the lower bridge priority in the VLAN becomes designated. On
    ''' equal priorities the lower MAC string wins, and equal MACs go to the second end. The
    ''' winner's existing row is deleted before the insert, so repeated calls for one link leave one
    ''' row.
    ''' </summary>
    Private Sub UpdateStpTableForPvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)
        Dim que As OleDbCommand
        Dim drdev As OleDbDataReader
        Dim temp1() As String, temp2() As String
        Dim r1, r2 As Long
        Dim sdevname1, sport1, sdevname2, sport2 As String
        temp1 = Split(s1, "#")
        temp2 = Split(s2, "#")
        sdevname1 = temp1(0)
        sport1 = temp1(1)
        sdevname2 = temp2(0)
        sport2 = temp2(1)
        Dim macadd1, macadd2 As String
        que = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, Connection)
        que.Parameters.AddWithValue("?", sdevname1)
        drdev = que.ExecuteReader
        If drdev.HasRows = True Then
            drdev.Read()
            ' r1 and r2 stay 0 when a device has no priority row for the VLAN, which makes that
            ' end win the comparison. Example: r1 = 32768 and r2 = 4096 make the second end's port
            ' designated.
            r1 = drdev.Item(0)
        End If
        drdev.Close()
        que = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, Connection)
        que.Parameters.AddWithValue("?", sdevname2)
        drdev = que.ExecuteReader
        If drdev.HasRows = True Then
            drdev.Read()
            r2 = drdev.Item(0)
        End If
        drdev.Close()

        If r1 < r2 Then
            que = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, Connection)
            que.Parameters.AddWithValue("?", sdevname1)
            que.Parameters.AddWithValue("?", sport1)
            que.ExecuteNonQuery()
            que = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
            que.Parameters.AddWithValue("?", sdevname1)
            que.Parameters.AddWithValue("?", sport1)
            que.ExecuteNonQuery()
        ElseIf r2 < r1 Then
            que = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, Connection)
            que.Parameters.AddWithValue("?", sdevname2)
            que.Parameters.AddWithValue("?", sport2)
            que.ExecuteNonQuery()
            que = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
            que.Parameters.AddWithValue("?", sdevname2)
            que.Parameters.AddWithValue("?", sport2)
            que.ExecuteNonQuery()
        ElseIf r1 = r2 Then
            macadd1 = functofndmacadd(sdevname1)
            macadd2 = functofndmacadd(sdevname2)
            If macadd1 < macadd2 Then
                que = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum = " & vlannum, Connection)
                que.Parameters.AddWithValue("?", sdevname1)
                que.Parameters.AddWithValue("?", sport1)
                que.ExecuteNonQuery()
                que = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                que.Parameters.AddWithValue("?", sdevname1)
                que.Parameters.AddWithValue("?", sport1)
                que.ExecuteNonQuery()
            Else
                que = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, Connection)
                que.Parameters.AddWithValue("?", sdevname2)
                que.Parameters.AddWithValue("?", sport2)
                que.ExecuteNonQuery()
                que = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                que.Parameters.AddWithValue("?", sdevname2)
                que.Parameters.AddWithValue("?", sport2)
                que.ExecuteNonQuery()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns "name#mac" for the VLAN's root bridge. The root is the device with the minimum
    ''' bridge priority, and when several share that minimum, the one whose MAC string is lowest.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(ByVal vlnum As Integer) As String
        'This function is used to find the root device for the given vlan-id (vlnum)
        Dim que As OleDbCommand
        Dim drdev As OleDbDataReader
        Dim rootid As Integer = 0
        Dim rootdevname As String = ""
        Dim rootpriority As Long
        Dim rootmacadd As String = ""
        Dim que1 As String
        Dim z As Integer
        Dim count As Integer
        Dim devname(0) As String
        Dim macadd(0) As String
        ' The candidate row comes from vstp_details_temp while the minimum priority is taken from
        ' vstp_details_pmt. When no row matches, rootdevname stays empty and rootpriority stays 0.
        que1 = "select dev_num,dev_name,bridge_priority from vstp_details_temp where vlan_id=" & vlnum & " and bridge_priority=(select min(bridge_priority) from vstp_details_pmt where vlan_id=" & vlnum & ")"
        que = New OleDbCommand(que1, Connection)
        drdev = que.ExecuteReader
        If drdev.HasRows = True Then
            drdev.Read()
            rootid = drdev.Item(0)
            rootdevname = drdev.Item(1)
            rootpriority = drdev.Item(2)
        End If
        drdev.Close()

        'check if there is more than one device with the same minimum bridge-priority value, else break ties based on mac-address
        que = New OleDbCommand("select count(bridge_priority) from vstp_details_pmt where bridge_priority=" & rootpriority & " and vlan_id=" & vlnum, Connection)
        ' COUNT always returns one row. A count of 0 skips both branches, leaving rootdevname as
        ' read above and rootmacadd empty.
        drdev = que.ExecuteReader()
        If drdev.HasRows = True Then
            drdev.Read()
            count = drdev.Item(0)
        End If
        drdev.Close()

        If count <> 0 Then
            ' Example: D1 and D2 both at 4096 and D3 at 32768 give a count of 2. The MACs of D1
            ' and D2 are read, and the device owning the lower one becomes the root.
            If count > 1 Then
                ' The lowest MAC is taken over every device at the minimum priority for this VLAN.
                que = New OleDbCommand("select dev_name from vstp_details_pmt where vlan_id=" & vlnum & " and bridge_priority=" & rootpriority, Connection)
                drdev = que.ExecuteReader
                Do While drdev.Read
                    devname(UBound(devname)) = drdev.Item(0)
                    ReDim Preserve devname(UBound(devname) + 1)
                    z = z + 1
                Loop
                drdev.Close()
                ' z counts the names actually read. With a single name, its MAC is looked up
                ' directly.
                If z = 1 Then 'if there is only one device which has the minimal bridge-priority value for that vlan
                    rootdevname = devname(0)
                    que = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                    que.Parameters.AddWithValue("?", rootdevname)
                    drdev = que.ExecuteReader
                    If drdev.HasRows = True Then
                        drdev.Read()
                        rootmacadd = drdev.Item(0)
                    End If
                    drdev.Close()
                Else
                    For j = 0 To UBound(devname) - 1
                        que = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                        que.Parameters.AddWithValue("?", devname(j))
                        drdev = que.ExecuteReader
                        If drdev.HasRows = True Then
                            drdev.Read()
                            macadd(UBound(macadd)) = drdev.Item(0)
                        End If
                        drdev.Close()
                        ' A slot is added whether or not a MAC was found, keeping the spare last
                        ' slot, so the scan below stops at UBound - 1.
                        ReDim Preserve macadd(UBound(macadd) + 1)
                    Next
                    rootmacadd = macadd(0)
                    For j = 0 To UBound(macadd) - 1
                        If macadd(j) < rootmacadd Then
                            rootmacadd = macadd(j)
                        End If
                    Next
                    ' The root name is read back from the winning MAC and replaces the first
                    ' candidate taken from vstp_details_temp.
                    que = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
                    que.Parameters.AddWithValue("?", If(rootmacadd, ""))
                    drdev = que.ExecuteReader
                    If drdev.HasRows = True Then
                        drdev.Read()
                        rootdevname = drdev.Item(0)
                    End If
                    drdev.Close()
                End If
            ElseIf count = 1 Then
                ' With a single device at the minimum priority, the name from the first query
                ' stands and only its MAC is fetched.
                que = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                que.Parameters.AddWithValue("?", rootdevname)
                drdev = que.ExecuteReader
                If drdev.HasRows = True Then
                    drdev.Read()
                    rootmacadd = drdev.Item(0)
                End If
                drdev.Close()
            End If
        End If
        functofind_rootswitchforpvst = rootdevname & "#" & rootmacadd
    End Function

    ''' <summary>
    ''' Looks up the device number in stp_details_pmt rather than the VSTP tables. The result stays
    ''' 0 when no row matches, and callers splice it into dev_num queries.
    ''' </summary>
    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("select dev_num from stp_details_pmt where dev_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(dev_name, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows = True Then
            dr.Read()
            functofnddevid = dr.Item(0)
        End If
        dr.Close()
    End Function

End Module
