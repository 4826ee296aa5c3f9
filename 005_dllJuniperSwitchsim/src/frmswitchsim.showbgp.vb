' Builds the text shown for a simulated switch's "show" commands by reading the device's rows from
' the OleDb database on the form's shared connection `con`. The VLAN, BGP neighbor, BGP summary,
' BGP group and spanning-tree builders all start the same way: they turn the current device name
' `system_device` into its `dev_num` through `dev_names`, then query tables keyed by that number.
' The small helpers do single lookups, such as the local AS number, counts of groups and peers,
' and the local address or interface that faces a given peer. Each builder pads or indents fixed
' labels around the database values and returns one string with CrLf line breaks. Most status
' fields, such as BGP state, prefix counts and port cost, are constant text rather than data.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Emits one `vlans{ ... }` block per row of `vlan_details_pmt` for the device, indented with
    ''' 6, 11, 15, 10 and 5 spaces. The result is empty when the device has no VLAN rows.
    ''' </summary>
    Private Function functo_retvlanconfdet() As String
        Dim devnum As Integer
        Dim tmpstr As String = ""
        Dim tmpcmd3 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd3.Parameters.AddWithValue("@devname", system_device & "")
        Dim tmprd3 As OleDbDataReader
        tmprd3 = tmpcmd3.ExecuteReader
        tmprd3.Read()
        ' Uses the first row the name lookup returns; with `like ?` the name matches exactly
        ' unless it contains wildcard characters.
        devnum = tmprd3.Item("dev_num")
        tmprd3.Close()
        ' The numeric `Item` indexes below follow this select list: 0 is vlan_id, 1 is vlan_name,
        ' and so on up to 6, which is l3interface.
        Dim tmpcmd2 As New OleDbCommand("select vlan_id,vlan_name,primary_vlanname,vlan_range,description,mac_table_aging,l3interface from vlan_details_pmt where dev_ref=" & devnum, con)
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd2.ExecuteReader
        While tmprd2.Read
            ' Keys are written in a fixed order that differs from the column order; vlan_name
            ' (Item 1) becomes the inner block's heading.
            tmpstr = tmpstr & "      vlans{" & vbCrLf & Space(11) & tmprd2.Item(1) & "{" & vbCrLf & Space(15) & "description = " & tmprd2.Item(4) & vbCrLf & Space(15) & "l3-interface = " & tmprd2.Item(6) & vbCrLf & Space(15) & "mac-table-aging-time = " & tmprd2.Item(5) & vbCrLf & Space(15) & "primary-vlan = " & tmprd2.Item(2) & vbCrLf & Space(15) & "vlan-id = " & tmprd2.Item(0) & vbCrLf & Space(15) & "vlan-range = " & tmprd2.Item(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}" & vbCrLf
        End While
        tmprd2.Close()
        functo_retvlanconfdet = tmpstr
    End Function

    ''' <summary>
    ''' Produces one neighbor paragraph per row of `BGP_negdetails_pmt`. The local side comes from
    ''' the device's own AS and from the interface whose next hop is the peer.
    ''' </summary>
    Private Function functo_retBGPneighbordet() As String
        Dim tmpstr As String = ""
        Dim tmpcmd2 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd2.Parameters.AddWithValue("@devname", system_device & "")
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd2.ExecuteReader
        tmprd2.Read()
        Dim devnum As Integer
        devnum = tmprd2.Item("dev_num")
        tmprd2.Close()

        Dim bgpas As Int64
        bgpas = functoret_localas(devnum)
        Dim peeraddress As String
        Dim bgptype As String
        ' `select *` means the ordinals read below (1 type, 2 peer AS, 3 peer address, 4, 6 hold
        ' time) depend on the table's physical column order.
        Dim tmpcmd3 As New OleDbCommand("select * from BGP_negdetails_pmt where dev_num=" & devnum, con)
        tmprd2 = tmpcmd3.ExecuteReader
        Dim negfield As Int64
        Dim peerholdtime As Int64
        Dim localaddress As String
        Dim keepaliveinterval As Int64
        Dim localinterface As String
        While tmprd2.Read
            bgptype = tmprd2.Item(1)
            peeraddress = tmprd2.Item(3)
            negfield = tmprd2.Item(4)
            peerholdtime = tmprd2.Item(6)
            ' A stored hold time of 0 is treated as unset and replaced by 90, so the keepalive
            ' computed next is 90 / 3 = 30.
            If peerholdtime = 0 Then
                peerholdtime = 90
            End If
            ' `/` yields a Double that is rounded when stored in the Int64, e.g. a hold time of
            ' 100 gives 33.
            keepaliveinterval = peerholdtime / 3
            ' Both lookups match the peer address against `next_interface_ip` of this device's
            ' interfaces, found by name. If nothing matches they return Nothing, which
            ' concatenates as empty text.
            localaddress = functo_retlocaladdr(devnum, peeraddress)
            localinterface = functo_retlocalint(devnum, peeraddress)
            ' Only the peer, AS numbers, type, local address, hold time, keepalive and interface
            ' vary; state, flags and prefix counts are literal text. The interface name gets ".0"
            ' appended as its unit.
            tmpstr = tmpstr & "Peer: " & tmprd2.Item(3) & " AS " & tmprd2.Item(2) & " Local: " & localaddress & " AS " & bgpas & vbCrLf & "  Type:" & bgptype & " State: Established " & "Flags: <sync> " & vbCrLf & "  Last State: Idle          Last Event: Start " & vbCrLf & "  Last Error: None" & vbCrLf & "  Options: <Preference PeerAS Refresh>" & vbCrLf & "  Holdtime: " & peerholdtime & " Preference: 170" & vbCrLf & "  Number of flaps: NA" & vbCrLf & "  Peer ID: " & tmprd2.Item(3) & " Local ID: " & localaddress & " Active Holdtime: " & peerholdtime & vbCrLf & "  Keepalive Interval: " & keepaliveinterval & " Peer index: 0" & vbCrLf & "  BFD: disabled, down" & vbCrLf & vbCrLf & "  Local Interface: " & localinterface & ".0" & vbCrLf & "  output omitted for brevity" & vbCrLf & "  Peer supports  4 byte AS extension (peer-as " & tmprd2.Item(2) & ")" & vbCrLf & "  RIB State: BGP restart is complete" & vbCrLf & "  Send state: in sync" & vbCrLf & "  Active prefixes: 0 " & vbCrLf & "  Received prefixes: 0" & vbCrLf & "  Accepted prefixes 0 " & vbCrLf & "  Suppressed due to damping: 0" & vbCrLf & "  Advertised prefixes: 0" & vbCrLf
        End While
        tmprd2.Close()
        If tmpstr <> "" Then
            tmpstr = tmpstr
        End If
        functo_retBGPneighbordet = tmpstr
    End Function
    ''' <summary>
    ''' Returns the `interface_ip` of the first interface of `system_device` whose next hop equals
    ''' `peeradd`, skipping rows whose IP is 'UA'. The function's String default, Nothing, is
    ''' returned when there is no such row.
    ''' </summary>
    Private Function functo_retlocaladdr(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim tmpcmd1 As New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_ip<> 'UA' and interface_details_pmt.next_interface_ip=?", con)
        tmpcmd1.Parameters.AddWithValue("@devname", system_device & "")
        tmpcmd1.Parameters.AddWithValue("@peeradd", peeradd & "")
        Dim tmprd1 As OleDbDataReader
        tmprd1 = tmpcmd1.ExecuteReader

        If tmprd1.HasRows Then
            tmprd1.Read()
            functo_retlocaladdr = tmprd1.Item(0)
        End If
        tmprd1.Close()
    End Function
    ''' <summary>
    ''' Same lookup as `functo_retlocaladdr`, but returns `interface_name` and filters out rows
    ''' whose name is 'UA'.
    ''' </summary>
    Private Function functo_retlocalint(ByVal dev_num As Integer, ByVal peeradd As String) As String
        Dim tmpcmd1 As New OleDbCommand("select interface_details_pmt.interface_name,dev_names.dev_num from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num where dev_names.dev_name =? and interface_details_pmt.interface_name<> 'UA' and interface_details_pmt.next_interface_ip=?", con)
        tmpcmd1.Parameters.AddWithValue("@devname", system_device & "")
        tmpcmd1.Parameters.AddWithValue("@peeradd", peeradd & "")
        Dim tmprd1 As OleDbDataReader
        tmprd1 = tmpcmd1.ExecuteReader

        If tmprd1.HasRows Then
            tmprd1.Read()
            functo_retlocalint = tmprd1.Item(0)
        End If
        tmprd1.Close()
    End Function
    ''' <summary>
    ''' Builds the BGP summary: a header with the group and peer totals, then one row per neighbor
    ''' holding the peer address and AS, with the traffic counters shown as "NA".
    ''' </summary>
    Private Function functo_retBGPsummarydet() As String
        Dim tmpstr As String
        Dim tmpcmd2 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd2.Parameters.AddWithValue("@devname", system_device & "")
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd2.ExecuteReader
        tmprd2.Read()
        Dim devnum As Integer
        devnum = tmprd2.Item("dev_num")
        tmprd2.Close()
        Dim totgrps As Integer
        Dim totpeers As Integer
        totgrps = functo_rettotalgroups(devnum)
        totpeers = functo_rettotalpeers(devnum)
        tmpstr = "Groups: " & totgrps & " Peers: " & totpeers & " Down peers: NA" & vbCrLf & "Table Tot Paths Act Paths Suppressed History Samp State Pending" & vbCrLf & "inet. 0 0 0 0 0 0"
        tmpstr = tmpstr & vbCrLf & "peer              AS     InPkt  OutPkt  OutQ  Flaps  "
        Dim tmpcmd1 As New OleDbCommand("select peer_as,peer_address from BGP_negdetails_pmt where dev_num=" & devnum, con)
        tmprd2 = tmpcmd1.ExecuteReader
        While tmprd2.Read
            Dim peeraddress As String
            Dim peeras As Int64
            peeras = tmprd2.Item(0)
            peeraddress = tmprd2.Item(1)
            tmpstr = tmpstr & vbCrLf & tmprd2.Item(1) & Space(Math.Max(0, 18 - Len(peeraddress))) & peeras & Space(Math.Max(0, 7 - Len(CStr(peeras)))) & "NA     " & "NA      " & "NA    " & "NA"
        End While
        tmprd2.Close()
        ' `tmpstr` already holds the header from above, so this trailer is appended even when the
        ' device has no neighbors.
        If tmpstr <> "" Then
            tmpstr = tmpstr & vbCrLf & "Output omitted for brevity"
        End If
        functo_retBGPsummarydet = tmpstr
    End Function
    ''' <summary>
    ''' Builds the BGP group report: one section per group with its type, hold time and member
    ''' peers, followed by device-wide totals from the counting helpers.
    ''' </summary>
    Private Function functo_retBGPgroupdet() As String
        Dim total_peers As Integer
        Dim tmpstr As String = ""
        Dim devnum As Integer
        Dim total_grps As Integer
        Dim total_externalneg As Integer
        Dim total_internalneg As Integer
        Dim bgpas As Int64
        Dim tmpcmd2 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd2.Parameters.AddWithValue("@devname", system_device & "")
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd2.ExecuteReader
        tmprd2.Read()
        devnum = tmprd2.Item("dev_num")
        tmprd2.Close()
        bgpas = functoret_localas(devnum)

        total_grps = functo_rettotalgroups(devnum)
        total_peers = functo_rettotalpeers(devnum)
        total_internalneg = functo_rettotalinternalneg(devnum)
        total_externalneg = functo_rettotalexternalneg(devnum)

        Dim holdtime As Int64
        Dim negtype As String
        Dim grpname As String
        ' DISTINCT applies to the whole (group_name, type_name, hold_time) triple, so a group
        ' whose peers carry different hold times or types yields one section per combination.
        Dim tmpcmd1 As New OleDbCommand("select distinct(group_name),type_name,hold_time from BGP_negdetails_pmt where dev_num=" & devnum & " and group_name<>'UA' and type_name<>'UA'", con)
        tmprd2 = tmpcmd1.ExecuteReader
        While tmprd2.Read
            grpname = tmprd2.Item(0)
            negtype = tmprd2.Item(1)
            holdtime = tmprd2.Item(2)
            ' Same rule as in the neighbor report: a hold time of 0 is shown as 90.
            If holdtime = 0 Then
                holdtime = 90
            End If

            Dim totalpeers As Integer
            ' Counts the group's peers for the header line; the same number is reported as
            ' Established.
            Dim tmpcmd5 As New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & devnum & " and group_name=? and peer_address <>'UA'", con)
            tmpcmd5.Parameters.AddWithValue("@grpname", grpname & "")
            Dim tmprd5 As OleDbDataReader
            tmprd5 = tmpcmd5.ExecuteReader
            If tmprd5.HasRows Then
                tmprd5.Read()
                totalpeers = tmprd5.Item(0)
            End If
            tmprd5.Close()

            ' A second query over the same filter lists each peer address on its own line under
            ' the group header.
            Dim tmpcmd4 As New OleDbCommand("select peer_address from BGP_negdetails_pmt where dev_num=" & devnum & " and group_name=? and peer_address <>'UA'", con)
            tmpcmd4.Parameters.AddWithValue("@grpname", grpname & "")
            tmprd5 = tmpcmd4.ExecuteReader

            tmpstr = tmpstr & vbCrLf & "Group Type: " & negtype & " Local AS: " & bgpas & vbCrLf & "Name: " & grpname & " Index: 0 Flags: NA" & vbCrLf & "Holdtime: " & holdtime & vbCrLf & "Total peers: " & totalpeers & " Established: " & totalpeers
            While tmprd5.Read
                tmpstr = tmpstr & vbCrLf & tmprd5.Item(0)
            End While
            tmprd5.Close()
        End While
        tmprd2.Close()
        ' The totals trailer is added only when at least one group section was written; otherwise
        ' the result is empty.
        If tmpstr <> "" Then
            tmpstr = tmpstr & vbCrLf & "inet. 0: 0/0/0/0" & vbCrLf & "Groups: " & total_grps & " Peers: " & total_peers & " External: " & total_externalneg & " Internal: " & total_internalneg & " Down peers: 0  Flaps: 0" & vbCrLf & "Table Tot Paths Act Paths Suppressed History Damp State Pending" & vbCrLf & "inet. 0 0 0 0 0 0"
        End If
        functo_retBGPgroupdet = tmpstr
    End Function
    ''' <summary>
    ''' Returns the device's AS number from `BGP_details_pmt`, or 0 (the Long default) when the
    ''' device has no row.
    ''' </summary>
    Private Function functoret_localas(ByVal dev_num As Integer) As Long
        Dim tmpcmd1 As New OleDbCommand("select as_number from BGP_details_pmt where dev_num=" & dev_num, con)
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd1.ExecuteReader

        If tmprd2.HasRows Then
            tmprd2.Read()
            functoret_localas = tmprd2.Item("as_number")
        End If
        tmprd2.Close()
    End Function
    ''' <summary>
    ''' Counts distinct group names by stepping through the result rows. Groups whose type_name is
    ''' 'UA' are counted here, although the group report leaves them out.
    ''' </summary>
    Private Function functo_rettotalgroups(ByVal dev_num As Integer) As Integer
        Dim tmpcount As Integer
        tmpcount = 0
        Dim tmpcmd As New OleDbCommand("select distinct group_name from BGP_negdetails_pmt where dev_num=" & dev_num & " and group_name<>'UA'", con)
        Dim tmprd As OleDbDataReader
        tmprd = tmpcmd.ExecuteReader
        While tmprd.Read
            tmpcount = tmpcount + 1
        End While

        functo_rettotalgroups = tmpcount
        tmprd.Close()
    End Function
    Private Function functo_rettotalpeers(ByVal dev_num As Integer) As Integer
        ' Peer rows whose address is 'UA' are not counted.
        Dim tmpcmd1 As New OleDbCommand("select count(peer_address) from BGP_negdetails_pmt where dev_num=" & dev_num & " and peer_address<>'UA'", con)
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd1.ExecuteReader
        If tmprd2.HasRows Then
            tmprd2.Read()
            functo_rettotalpeers = tmprd2.Item(0)
        End If
        tmprd2.Close()
    End Function
    Private Function functo_rettotalinternalneg(ByVal dev_num As Integer) As Integer
        ' Only an exact type_name of 'internal' is counted; with the external count below, rows of
        ' any other type are in neither total.
        Dim tmpcmd1 As New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='internal'", con)
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd1.ExecuteReader
        If tmprd2.HasRows Then
            tmprd2.Read()
            functo_rettotalinternalneg = tmprd2.Item(0)
        End If
        tmprd2.Close()
    End Function
    Private Function functo_rettotalexternalneg(ByVal dev_num As Integer) As Integer
        Dim tmpcmd1 As New OleDbCommand("select count(*) from BGP_negdetails_pmt where dev_num=" & dev_num & " and type_name='external'", con)
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd1.ExecuteReader
        If tmprd2.HasRows Then
            tmprd2.Read()
            functo_rettotalexternalneg = tmprd2.Item(0)
        End If
        tmprd2.Close()
    End Function
    ''' <summary>
    ''' Builds the spanning-tree interface table. When `commands(4)` is 1 it lists VLAN 1 ports from
    ''' `tempstp`; for any other VLAN number it delegates to the VSTP routines.
    ''' </summary>
    Private Function functoret_spanningtree_interfacevlanid() As String
        Dim tmpstr As String = ""
        Dim tmpstr5 As String = ""
        Dim devnum As Integer
        Dim tmpcmd2 As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd2.Parameters.AddWithValue("@devname", system_device & "")
        Dim tmprd2 As OleDbDataReader
        tmprd2 = tmpcmd2.ExecuteReader
        If tmprd2.HasRows Then
            tmprd2.Read()
            devnum = tmprd2.Item(0)
        End If
        tmprd2.Close()
        If commands(4) = 1 Then
            Dim portnums(0) As String

            ' Runs before `tempstp` is read for this device.
            proctosel_desport()
            Dim mpstr = ""
            tmpstr = "Spanning tree interface parameters for VLAN 1" & vbCrLf
            tmpstr = tmpstr & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
            Dim portnum As String
            Dim maxd As Boolean
            Dim designet As Boolean
            Dim bridgeid As String

            bridgeid = functofndmacadd(system_device)

            Dim tmpcmd1 As New OleDbCommand("select * from tempstp where devname=?", con)
            tmpcmd1.Parameters.AddWithValue("@devname", system_device & "")
            tmprd2 = tmpcmd1.ExecuteReader()
            While tmprd2.Read
                Dim portid As Long
                portnum = tmprd2.Item(2)
                ' The same port priority value is printed in both the Port ID and Designated port
                ' ID columns.
                portid = findportpriority(portnum)
                portnum = tmprd2.Item(2) & ".0"

                ' Columns 3 and 4 of `tempstp` pick the role: the first flag gives RP/FWD,
                ' otherwise the second gives DESG/FWD. If neither is set, the role and state keep
                ' the previous row's values, which start empty.
                maxd = tmprd2.Item(3)
                designet = tmprd2.Item(4)
                If maxd = True Then
                    mpstr = "RP"
                    tmpstr5 = "FWD"
                ElseIf designet = True Then
                    mpstr = "DESG"
                    tmpstr5 = "FWD"
                End If

                ' Fixed-width columns of 13, 9, 20, 22, 11 and 7 characters, each filled up to
                ' width with `Space`; the port cost is always 19.
                tmpstr = tmpstr & portnum & Space(13 - Len(portnum)) & portid & Space(9 - Len(CStr(portid))) & portid & Space(20 - Len(CStr(portid))) & bridgeid & Space(22 - Len(bridgeid)) & "19" & Space(11 - Len("19")) & tmpstr5 & Space(7 - Len(tmpstr5)) & mpstr & vbCrLf
            End While
            tmprd2.Close()

            Dim tmpcmd3 As New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devnum & " and next_dev<>'UA'", con)
            tmprd2 = tmpcmd3.ExecuteReader
            While tmprd2.Read
                ' Each name fills the last slot and then grows the array by one, so it always ends
                ' with one unused slot; the loop below therefore stops at `UBound - 1`.
                portnums(UBound(portnums)) = tmprd2.Item(0)
                ReDim Preserve portnums(UBound(portnums) + 1)
            End While
            tmprd2.Close()
            For i As Integer = 0 To UBound(portnums) - 1
                Dim tmpcmd6 As New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
                tmpcmd6.Parameters.AddWithValue("@devname", system_device & "")
                tmpcmd6.Parameters.AddWithValue("@ports", portnums(i) & "")
                tmprd2 = tmpcmd6.ExecuteReader()
                ' Ports that have a neighbouring device but no `tempstp` row are listed as blocked
                ' (BLK) with the DIS role.
                If tmprd2.HasRows Then
                Else
                    tmprd2.Read()
                    portnum = portnums(i)
                    Dim portid As Long
                    portid = findportpriority(portnum)
                    portnum = portnums(i) & ".0"
                    tmpstr = tmpstr & portnum & Space(13 - Len(portnum)) & portid & Space(9 - Len(CStr(portid))) & portid & Space(20 - Len(CStr(portid))) & bridgeid & Space(22 - Len(bridgeid)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
                End If
                tmprd2.Close()
            Next i
        Else
            ' `display_vstp_vlaninfo` runs first, and then `functo_retvstpinfo` supplies the text
            ' that is returned.
            display_vstp_vlaninfo(commands(4))
            tmpstr = functo_retvstpinfo()
        End If
        functoret_spanningtree_interfacevlanid = tmpstr
    End Function
    ''' <summary>
    ''' Counts the `vstp_details_pmt` rows for the VLAN and calls `proctosel_desport_forvstp` only
    ''' when more than one device is in it.
    ''' </summary>
    Private Sub display_vstp_vlaninfo(ByVal vlannum As Integer)
        Dim numofdevs As Integer
        Dim tmpcmd5 As New OleDbCommand("select count(dev_name) from vstp_details_pmt where vlan_id=" & vlannum, con)
        Dim tmprd5 As OleDbDataReader
        tmprd5 = tmpcmd5.ExecuteReader
        If tmprd5.HasRows Then
            tmprd5.Read()
            numofdevs = tmprd5.Item(0)
            If numofdevs > 1 Then
                proctosel_desport_forvstp(vlannum)
            End If
        End If
        tmprd5.Close()
    End Sub

End Class
