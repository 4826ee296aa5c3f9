' Produces the simulated switch's per-VLAN spanning-tree console output and builds the per-VLAN
' port roles that output reads. proctosel_desport_forpvst empties temppvst and refills it from the
' link table temptbl. For each VLAN it marks the root's ports as designated, then gives root and
' designated ports to the root's neighbours and to the switches beyond them. The display routines
' read temppvst, tempstp, pvst_info and stp_info for the current device in deviceused. They put
' the finished text in buffer1, or an error message in response. All queries share Connection, and
' most are built by NewParameterizedCommand, whose positional ? markers must match the order of
' the values passed.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module modswitchsim
    ''' <summary>
    ''' Builds a spanning-tree summary report in buffer1. It holds a header with the root VLAN list
    ''' and feature flags, a VLAN1 row from tempstp, one row per enabled PVST VLAN, and a totals
    ''' row. If no root switch is recorded in tempstp or temppvst, buffer1 gets only a line break.
    ''' </summary>
    Private Sub display_stp_summary()
        Dim tmpname As String = ""
        Dim fwdcnt, blkcnt As Integer
        Dim roovlanname As String
        Dim noofvlans As Integer = 0
        Dim tmpuplinkfast As String = ""
        Dim tmpbackbonefast As String = ""
        Dim tmpportfast As String = ""
        Dim vlannum As Integer
        Dim pvstblkcnt As Integer
        Dim rsched As OleDbCommand
        Dim rsspan As OleDbDataReader
        Dim objvlanname As Object
        Dim spmode As String = ""
        Dim tot_csptports As Integer
        Dim tot_blkports As Integer
        Dim totfwdprts As Integer
        Dim temp As String
        Dim uspan, vlanname As String
        Dim isarraypresent() As String
        Dim isspan As Boolean

        uspan = ""
        ' tempstp holds the single shared tree; if the current device is its root, VLAN0001 starts
        ' the root list, otherwise "none" marks the list as empty until a PVST VLAN name replaces
        ' it.
        rsched = New OleDbCommand("select devname from tempstp where rootswitch=Yes", Connection)
        rsspan = rsched.ExecuteReader()
        If rsspan.HasRows Then
            rsspan.Read()
            tmpname = rsspan(0)
        End If
        rsspan.Close()
        If tmpname = deviceused Then
            roovlanname = "VLAN0001"
        Else
            roovlanname = "none"
        End If
        rsched = NewParameterizedCommand("select vlan_num,vlan_name from pvst_info where devname=?", deviceused)
        rsspan = rsched.ExecuteReader()
        While rsspan.Read()
            vlannum = rsspan(0)
            vlanname = rsspan(1)
            ' Each VLAN's root comes from temppvst, so temppvst must already be filled by a
            ' port-selection pass for these names to appear.
            rsched = New OleDbCommand("select devname from temppvst where vlannum=" & vlannum & " and rootswitch=Yes", Connection)
            Dim dr As OleDbDataReader
            Dim pvstroot As String = ""
            dr = rsched.ExecuteReader()
            If dr.HasRows Then
                dr.Read()
                pvstroot = dr(0)
                ' tmpname is overwritten by any PVST root found, so the check before the report
                ' body passes when either table has a root, even if tempstp has none.
                tmpname = pvstroot
            End If
            dr.Close()
            If pvstroot = deviceused Then
                ' Example: starting from "none", VLANs named v10 and v20 rooted here give "v10"
                ' and then "v10,v20"; with a tempstp root it becomes "VLAN0001,v10,v20".
                If roovlanname <> "none" Then
                    roovlanname = roovlanname & "," & vlanname
                Else
                    roovlanname = vlanname
                End If
            End If
        End While
        rsspan.Close()
        rsched = NewParameterizedCommand("select sp_mode from stp_info where devname=?", deviceused)
        rsspan = rsched.ExecuteReader()
        If rsspan.HasRows Then
            rsspan.Read()
            spmode = rsspan(0)
        End If
        rsspan.Close()

        ' With no stp_info row the three flag strings stay empty, so the header lines end with
        ' nothing after "is".
        rsched = NewParameterizedCommand("select uplink_fast,backbone_fast,port_fast from stp_info where devname=?", deviceused)
        rsspan = rsched.ExecuteReader()
        If rsspan.HasRows Then
            rsspan.Read()
            If rsspan(0) = True Then
                tmpuplinkfast = "enabled"
            Else
                tmpuplinkfast = "disabled"
            End If
            If rsspan(1) = True Then
                tmpbackbonefast = "enabled"
            Else
                tmpbackbonefast = "disabled"
            End If
            If rsspan(2) = True Then
                tmpportfast = "enabled"
            Else
                tmpportfast = "disabled"
            End If
        End If
        rsspan.Close()
        If tmpname <> "" Then
            ' Only sp_mode "UA" suppresses the "Switch is in ... mode" line; any other value,
            ' including empty when stp_info has no row, prints it.
            If spmode = "UA" Then
                uspan = "Root switch for vlans: " & roovlanname & vbCrLf & "Portfast is " & tmpportfast & " for bridge." & vbCrLf & "UplinkFast is " & tmpuplinkfast & vbCrLf & "Backbonefast is " & tmpbackbonefast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
            Else
                uspan = "Switch is in " & spmode & " mode" & vbCrLf & "Root switch for vlans: " & roovlanname & vbCrLf & "Portfast is " & tmpportfast & " for bridge." & vbCrLf & "UplinkFast is " & tmpuplinkfast & vbCrLf & "Backbonefast is " & tmpbackbonefast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
            End If
            uspan = uspan & vbCrLf & "--------------------------------------------------------------------------------"
            ' The count of this device's tempstp ports is reported as its VLAN1 forwarding ports,
            ' and blocked ports come from func_tofindblockedport; Listening and Learning columns
            ' are always 0.
            rsched = NewParameterizedCommand("select count(ports) from tempstp where devname=?", deviceused)
            rsspan = rsched.ExecuteReader()
            If rsspan.HasRows Then
                rsspan.Read()
                fwdcnt = rsspan(0)
                totfwdprts = fwdcnt
                blkcnt = func_tofindblockedport(deviceused)
                tot_blkports = blkcnt
                tot_csptports = fwdcnt + blkcnt
                ' "VLAN1     " is 10 characters to fill the Name column; blocking is padded to 11
                ' and forwarding to 13, so blkcnt 3 is followed by 10 spaces.
                uspan = uspan & vbCrLf & "VLAN1     " & blkcnt & Space(11 - Len(CStr(blkcnt))) & "0           0         " & fwdcnt & Space(13 - Len(CStr(fwdcnt))) & tot_csptports
            End If
            rsspan.Close()
            rsched = NewParameterizedCommand("select vlan_num from pvst_info where devname=?", deviceused)
            rsspan = rsched.ExecuteReader()
            While rsspan.Read()
                vlannum = rsspan(0)
                ' sp_endis is checked per VLAN; a missing row counts as disabled and the VLAN gets
                ' no row and is not counted.
                rsched = NewParameterizedCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlannum, deviceused)
                Dim rssp As OleDbDataReader
                rssp = rsched.ExecuteReader()
                If rssp.HasRows Then
                    rssp.Read()
                    isspan = rssp(0)
                Else
                    isspan = False
                End If
                rssp.Close()
                If isspan = True Then
                    noofvlans = noofvlans + 1
                    ' func_tofindfwdandblkedports returns "forwarding#blocked"; without a '#',
                    ' fwdcnt and pvstblkcnt keep the previous row's values (the VLAN1 values on
                    ' the first row).
                    temp = func_tofindfwdandblkedports(vlannum)
                    isarraypresent = Split(temp, "#")
                    If UBound(isarraypresent) > 0 Then
                        fwdcnt = isarraypresent(0)
                        pvstblkcnt = isarraypresent(1)
                    End If
                    totfwdprts = totfwdprts + fwdcnt
                    ' func_tofindblockedportforpvst is called with the device, not the VLAN, so
                    ' the same device-level count is added to each VLAN's own blocked count.
                    blkcnt = func_tofindblockedportforpvst(deviceused)
                    blkcnt = blkcnt + pvstblkcnt
                    tot_blkports = tot_blkports + blkcnt
                    ' objvlanname is only measured for padding: "VLAN20" is 6 characters, so 4
                    ' spaces fill the 10-wide Name column.
                    objvlanname = "VLAN" & vlannum
                    ' tot_csptports holds the row total here and is recomputed as the grand total
                    ' after the loop.
                    tot_csptports = fwdcnt + blkcnt
                    uspan = uspan & vbCrLf & "VLAN" & vlannum & Space(10 - Len(objvlanname)) & blkcnt & Space(11 - Len(CStr(blkcnt))) & "0           0         " & fwdcnt & Space(13 - Len(CStr(fwdcnt))) & tot_csptports
                End If
            End While
            rsspan.Close()
            ' With no enabled PVST VLAN, the totals row repeats the last blkcnt and fwdcnt, which
            ' are the VLAN1 values when the tempstp count was read.
            If noofvlans = 0 Then
                tot_csptports = tot_blkports + totfwdprts
                uspan = uspan & vbCrLf & "--------------------------------------------------------------------------------"
                uspan = uspan & vbCrLf & "1 VLAN    " & blkcnt & Space(11 - Len(CStr(blkcnt))) & "0           0         " & fwdcnt & Space(13 - Len(CStr(fwdcnt))) & tot_csptports
            Else
                tot_csptports = tot_blkports + totfwdprts
                ' Adds one for the VLAN1 row, so two enabled PVST VLANs give "3 VLANS".
                noofvlans = noofvlans + 1
                uspan = uspan & vbCrLf & "--------------------------------------------------------------------------------"
                uspan = uspan & vbCrLf & noofvlans & " VLANS   " & tot_blkports & Space(11 - Len(CStr(tot_blkports))) & "0           0         " & totfwdprts & Space(13 - Len(CStr(totfwdprts))) & tot_csptports
            End If
        End If
        buffer1 = uspan & vbCrLf
    End Sub
    ''' <summary>
    ''' Recomputes per-VLAN port roles into temppvst from scratch, after remove_redundant_connection
    ''' has run, for every non-zero VLAN of the current device.
    ''' </summary>
    Private Sub proctosel_desport_forpvst()
        Dim rscmd As OleDbCommand
        Dim rs, rss, rsother, rspo As OleDbDataReader
        Dim rootdev_ind As String = ""
        Dim vlannum As Integer
        Dim rtvlanname, tmpstr As String
        Dim isarraypresent() As String
        Dim tmpdevind As Integer
        Dim nexthopdevname As String
        Dim tmpdesig() As String
        Dim isfewlink As Boolean
        Dim blinkeddesig As String
        Dim blinkedroot As String
        Dim pr() As Long
        Dim ma() As String
        Dim pryt As Long
        Dim mayt As String
        Dim f As Integer
        Dim ff As Integer
        Dim port As String
        ' pr and ma are parallel lists of candidate priorities and MAC addresses; each grows one
        ' slot after every store, so the last slot is unused and the loops stop at UBound - 1.
        ReDim pr(0)
        ReDim ma(0)
        rscmd = New OleDbCommand("delete * from temppvst", Connection)
        rscmd.ExecuteNonQuery()
        Call remove_redundant_connection()
        ' VLAN 0 is excluded, and ordering by vlan_num fixes the order rows are inserted.
        rscmd = NewParameterizedCommand("select vlan_num,vlan_name from pvst_info where vlan_num<>0  and devname=? order by vlan_num ", deviceused)
        rs = rscmd.ExecuteReader()
        While rs.Read()
            vlannum = rs(0)
            rtvlanname = rs(1)
            tmpstr = functofind_rootswitchforpvst(vlannum)
            isarraypresent = Split(tmpstr, "#")
            ' The root lookup returns '#'-separated fields with the device name first. Without a
            ' '#', rootdev_ind is cleared.
            If UBound(isarraypresent) > 0 Then
                'root switch for the vlan is got
                rootdev_ind = isarraypresent(0)
            Else
                rootdev_ind = ""
            End If
            ' The device id is looked up before the empty check but is only used when a root was
            ' found.
            tmpdevind = functofnddevid(rootdev_ind)
            If rootdev_ind <> "" Then
                ReDim tmpdesig(0)
                ' Each root link whose next hop is not 'UA' becomes a designated port on the root,
                ' flagged as root switch; the neighbour names fill tmpdesig in read order, leaving
                ' one trailing empty slot.
                rscmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA'", Connection)
                rss = rscmd.ExecuteReader()
                While rss.Read()
                    tmpdesig(UBound(tmpdesig)) = rss(1)
                    rscmd = NewParameterizedCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & vlannum & ")", rootdev_ind, rss(0))
                    rscmd.ExecuteNonQuery()
                    ReDim Preserve tmpdesig(UBound(tmpdesig) + 1)
                End While
                rss.Close()
                ' Second tier: each direct neighbour of the root is examined through its own
                ' links.
                For i As Integer = 0 To UBound(tmpdesig) - 1
                    tmpdevind = functofnddevid(tmpdesig(i))
                    'search for switches that are linked to this switch
                    rscmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                    rss = rscmd.ExecuteReader()
                    While rss.Read()
                        isfewlink = False
                        nexthopdevname = rss(1)
                        ' A link straight back to the root becomes the neighbour's root port for
                        ' this VLAN.
                        If nexthopdevname = rootdev_ind Then
                            rscmd = NewParameterizedCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", tmpdesig(i), rss(0))
                            rscmd.ExecuteNonQuery()
                        Else
                            ' A link between two root neighbours goes to
                            ' InsertOrUpdateStpTableForPvst as "device#port" for each end, and
                            ' that routine settles the roles; the link is met again from its other
                            ' end when that neighbour is processed.
                            For j As Integer = 0 To UBound(tmpdesig) - 1
                                If nexthopdevname = tmpdesig(j) Then
                                    blinkeddesig = tmpdesig(i) & "#" & rss(0)
                                    blinkedroot = nexthopdevname & "#" & rss(2)
                                    Call InsertOrUpdateStpTableForPvst(blinkeddesig, blinkedroot, vlannum)
                                    isfewlink = True
                                    Exit For
                                End If
                            Next j
                            ' The neighbour is farther from the root, so its links are scanned to
                            ' find which root neighbours it could use as a path to the root.
                            If isfewlink = False Then
                                tmpdevind = functofnddevid(rss(1))
                                'find whether rootport is connected to any designated port
                                rscmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                                ReDim pr(0)
                                ReDim ma(0)
                                rsother = rscmd.ExecuteReader()
                                While rsother.Read
                                    For j As Integer = 0 To UBound(tmpdesig) - 1
                                        ' Only root neighbours that have a pvst_info row for this
                                        ' VLAN become candidates, and Exit For stops at the first
                                        ' tmpdesig match.
                                        If rsother(1) = tmpdesig(j) Then
                                            rscmd = NewParameterizedCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, rsother(1))
                                            rspo = rscmd.ExecuteReader()
                                            If rspo.HasRows Then
                                                pr(UBound(pr)) = func_tofindpriority(rsother(1), vlannum)
                                                ReDim Preserve pr(UBound(pr) + 1)
                                                ma(UBound(ma)) = functofndmacadd(rsother(1))
                                                ReDim Preserve ma(UBound(ma) + 1)
                                                rspo.Close()
                                                Exit For
                                            End If
                                            rspo.Close()
                                        End If
                                    Next j
                                    ' The farther switch's link back to tmpdesig(i) makes a
                                    ' designated port on tmpdesig(i), named by next_hop_intname,
                                    ' the port on tmpdesig(i)'s side.
                                    If rsother(1) = tmpdesig(i) Then
                                        rscmd = NewParameterizedCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", rsother(1), rsother(2))
                                        rscmd.ExecuteNonQuery()
                                    End If
                                End While
                                rsother.Close()
                                ' Takes the lowest recorded priority; with pr = {32768, 4096,
                                ' unused}, the loop over slots 0 and 1 gives 4096 and the else
                                ' branch runs.
                                pryt = pr(0)
                                For f = 0 To UBound(pr) - 1
                                    If pr(f) < pryt Then
                                        pryt = pr(f)
                                    End If
                                Next
                                ' 0 means no candidate was recorded, since pr(0) keeps its
                                ' default; 32768 means the best is the default priority. Either
                                ' way the lowest MAC by string comparison breaks the tie. With no
                                ' candidates ma(0) is Nothing, which NewParameterizedCommand sends
                                ' as an empty string.
                                If pryt = 0 Or pryt = 32768 Then
                                    pryt = 32768
                                    mayt = ma(0)
                                    For ff = 0 To UBound(ma) - 1
                                        If ma(ff) < mayt Then
                                            mayt = ma(ff)
                                        End If
                                    Next ff
                                    rscmd = NewParameterizedCommand("select dev_name from switch_macaddr where mac_addr=?", mayt)
                                    rsother = rscmd.ExecuteReader()
                                    If rsother.HasRows Then
                                        rsother.Read()
                                        ' Only when tmpdesig(i) owns the winning MAC does the
                                        ' farther switch get its root port on its link to
                                        ' tmpdesig(i); the other candidates make the same test in
                                        ' their own iterations.
                                        If rsother(0) = tmpdesig(i) Then
                                            rscmd = NewParameterizedCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, tmpdesig(i))
                                            rspo = rscmd.ExecuteReader()
                                            If rspo.HasRows Then
                                                rspo.Read()
                                                rscmd = NewParameterizedCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", nexthopdevname, rspo(0))
                                                rscmd.ExecuteNonQuery()
                                            End If
                                            rspo.Close()
                                        End If
                                    End If
                                    rsother.Close()
                                Else
                                    ' functofinddevname is given only the winning priority, so
                                    ' which device it names when two candidates share that
                                    ' priority depends on that function.
                                    port = functofinddevname(pryt)
                                    If port = tmpdesig(i) Then
                                        ' This lookup reads the table named by swiptbl, not
                                        ' temptbl, to find the farther switch's port toward
                                        ' tmpdesig(i).
                                        rscmd = NewParameterizedCommand("select int_name,next_hop_intname from " & swiptbl & " where next_hop_devname=? and ref=" & tmpdevind, tmpdesig(i))
                                        rspo = rscmd.ExecuteReader()
                                        If rspo.HasRows Then
                                            rspo.Read()
                                            rscmd = NewParameterizedCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", nexthopdevname, rspo(0))
                                            rscmd.ExecuteNonQuery()
                                        End If
                                        rspo.Close()
                                    End If

                                End If
                            End If
                        End If

                    End While
                    rss.Close()
                Next i
            End If
        End While
        rs.Close()
    End Sub
    ''' <summary>
    ''' Shows one VLAN only when at least two devices have pvst_info rows for it; with one or none
    ''' it returns without writing buffer1. Port roles for the VLAN are recomputed by
    ''' proctosel_desport_forpvst1 before rendering.
    ''' </summary>
    Private Sub display_pvst_vlaninfo(ByVal vlannum As Integer)
        If fnd_vlanexists(vlannum) Then
            Dim rscmd As OleDbCommand
            Dim rs As OleDbDataReader
            rscmd = New OleDbCommand("select count(devname) from pvst_info where vlan_num=" & vlannum, Connection)
            rs = rscmd.ExecuteReader()
            If rs.HasRows Then
                Dim cnt As Integer
                rs.Read()
                cnt = rs(0)
                If cnt > 1 Then
                    Call proctosel_desport_forpvst1(vlannum)
                    Call display_spanningtree_pvstinfo(vlannum)
                Else
                    rs.Close()
                    Return
                End If

            End If
            rs.Close()
        Else
            response = "This Vlan number doesn't exist in the vlan database"
        End If
    End Sub
    ''' <summary>
    ''' Renders the VLAN only when sp_endis is true for this device (false if no row) and
    ''' fetch_pvstinfo_forrootswitch names a root in its first '#'-separated field. Root devices and
    ''' other devices use different renderers.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo(ByVal vlannum As Integer)
        Dim rscmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim tmpstr As String
        Dim infoarray() As String
        Dim isvlanonforpvst As Boolean
        Dim rtdevname, rootmacaddr As String
        Dim arrayportnames(0) As String
        rscmd = NewParameterizedCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlannum, deviceused)
        rs = rscmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            isvlanonforpvst = rs(0)
        End If
        rs.Close()
        tmpstr = fetch_pvstinfo_forrootswitch(vlannum)
        infoarray = Split(tmpstr, "#")
        rtdevname = infoarray(0)
        If rtdevname <> "" Then
            rootmacaddr = find_macaddressof_switch(rtdevname)
            ' The root's designated ports are collected with a trailing empty slot and passed only
            ' to the renderer for the root device itself.
            rscmd = NewParameterizedCommand("select ports from temppvst where devname=? and desport=Yes", rtdevname)
            rs = rscmd.ExecuteReader()
            While rs.Read()
                arrayportnames(UBound(arrayportnames)) = rs(0)
                ReDim Preserve arrayportnames(UBound(arrayportnames) + 1)
            End While
            If isvlanonforpvst Then
                If rtdevname = deviceused Then
                    Call display_spanningtree_pvstinfo_fordeviceused(vlannum, tmpstr, arrayportnames, rootmacaddr)
                Else
                    Call display_spanningtree_pvstinfo_forotherdeviceused(vlannum, tmpstr, rootmacaddr)
                End If
            End If
            rs.Close()
        End If

    End Sub
    ''' <summary>
    ''' Renders the view for a non-root bridge: Root ID from the root's priority and timers, Bridge
    ''' ID from the current device, then the port table. Cost is fixed at 19 and Aging Time at 300.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_forotherdeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtmacaddr As String)
        Dim tmpdevid As Integer
        tmpdevid = functofnddevid(deviceused)
        Dim rtpriority As Long
        Dim rthello, rtfwd, rtmaxage As Integer
        Dim bridgehello, bridgefwd, bridgemaxage As Integer
        Dim delaysplit() As String
        Dim tmpstartstr As String
        Dim rtsplit() As String
        rtsplit = Split(strpvstinfo, "#")
        rtpriority = func_tofindpriority(rtsplit(0), vlannum)
        ' functofindtimedelay returns "hello#forward#maxage", split in that order for both root
        ' and bridge.
        delaysplit = Split(functofindtimedelay(rtsplit(0), vlannum), "#")
        rthello = delaysplit(0)
        rtfwd = delaysplit(1)
        rtmaxage = delaysplit(2)
        ' Format pads the VLAN number to four digits, so VLAN 20 prints as VLAN0020.
        tmpstartstr = "VLAN" & Format(vlannum, "0000") & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & rtpriority & vbCrLf & "Address " & rtmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & rthello & " sec Max Age " & rtmaxage & " sec Forward Delay " & rtfwd & " sec"
        Dim selmacaddr As String
        Dim selprio As Long
        Dim seltime As String
        selmacaddr = functofndmacadd(deviceused)
        selprio = func_tofindpriority(deviceused, vlannum)
        seltime = functofindtimedelay(deviceused, vlannum)
        delaysplit = Split(seltime, "#")
        bridgehello = delaysplit(0)
        bridgefwd = delaysplit(1)
        bridgemaxage = delaysplit(2)
        tmpstartstr = tmpstartstr & vbCrLf & "Bridge ID Priority " & selprio & vbCrLf & "Address " & selmacaddr & vbCrLf & "Hello Time " & bridgehello & " sec Max Age " & bridgemaxage & " sec Forward Delay " & bridgefwd & " sec" & vbCrLf & "Aging Time 300"
        tmpstartstr = tmpstartstr & vbCrLf & "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        '***display the root port
        Dim tmprtport As String
        ' The root port line comes first and the designated port lines follow; both helpers take
        ' the device id rather than the name.
        tmprtport = display_rootportdet(tmpdevid, vlannum)
        tmpstartstr = tmpstartstr & vbCrLf & tmprtport
        Dim tmpdespdesc As String
        tmpdespdesc = display_desportdet(tmpdevid, vlannum)
        tmpstartstr = tmpstartstr & vbCrLf & tmpdespdesc
        buffer1 = tmpstartstr & vbCrLf
    End Sub
    ''' <summary>
    ''' Lists the current device's designated ports for the VLAN. A port is Desg FWD when the
    ''' neighbour across it runs the VLAN and Altn BLK when it does not. Ports with no temptbl link
    ''' row are left out, and lines from display_otherdesportdet are appended.
    ''' </summary>
    Private Function display_desportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim rsdesig As OleDbDataReader
        Dim rs, rsother As OleDbDataReader
        Dim rscmd As OleDbCommand
        Dim tmpdesport As String
        Dim tmpprio As Long
        Dim precnt As String
        Dim pretocnt As Integer
        Dim tmpdesigdevname As String
        Dim tmpstr As String = ""
        rscmd = NewParameterizedCommand("select ports from temppvst where devname=? and desport=Yes and vlannum=" & vlannum, deviceused)
        rsdesig = rscmd.ExecuteReader()
        While rsdesig.Read()
            tmpdesport = rsdesig(0)
            rscmd = NewParameterizedCommand("select port_priority from stp_portinfo where devname=? and ports=?", deviceused, tmpdesport)
            rs = rscmd.ExecuteReader()
            If rs.HasRows Then
                rs.Read()
                tmpprio = rs(0)
            Else
                ' A port with no stp_portinfo row reports the default priority 128.
                tmpprio = 128
            End If
            rs.Close()
            precnt = tmpprio
            ' The priority's text length sets the padding: 128 has 3 characters, so 7 spaces keep
            ' the Type column aligned.
            pretocnt = Len(precnt)
            rscmd = NewParameterizedCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, tmpdesport)
            rs = rscmd.ExecuteReader()
            If rs.HasRows Then
                rs.Read()
                tmpdesigdevname = rs(0)
                rscmd = NewParameterizedCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, tmpdesigdevname)
                rsother = rscmd.ExecuteReader()
                If rsother.HasRows Then
                    rsother.Read()
                    tmpstr = tmpstr & tmpdesport & Space(2) & "Desg    FWD   19    " & tmpprio & Space(10 - pretocnt) & "P2p" & vbCrLf
                Else
                    tmpstr = tmpstr & tmpdesport & Space(2) & "Altn    BLK   19    " & tmpprio & Space(10 - pretocnt) & "P2p" & vbCrLf
                End If
                rsother.Close()
            End If
            rs.Close()
        End While
        rsdesig.Close()
        Dim othertmpstr As String
        othertmpstr = display_otherdesportdet(tmpdevind, vlannum)
        ' Each line already ends with a line break, so the added vbCrLf leaves a blank line before
        ' the other ports; with no designated lines only the other output is returned.
        If tmpstr <> "" Then
            tmpstr = tmpstr & vbCrLf & othertmpstr
        Else
            tmpstr = othertmpstr
        End If
        Return tmpstr
    End Function
    ''' <summary>
    ''' Creates a command on the shared Connection and binds each value to the next ? marker by
    ''' position, so values must follow the markers' order; the name "?" plays no part in binding.
    ''' Nothing and DBNull become an empty string. Values joined into the SQL text, such as vlannum
    ''' and True, are not parameters.
    ''' </summary>
    Private Function NewParameterizedCommand(ByVal sql As String, ByVal ParamArray values() As Object) As OleDbCommand
        Dim cmd As New OleDbCommand(sql, Connection)
        For Each value As Object In values
            If value Is Nothing OrElse IsDBNull(value) Then
                cmd.Parameters.AddWithValue("?", "")
            Else
                cmd.Parameters.AddWithValue("?", value)
            End If
        Next
        Return cmd
    End Function
End Module
