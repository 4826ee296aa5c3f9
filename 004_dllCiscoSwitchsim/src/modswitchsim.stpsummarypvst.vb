' Produces the spanning tree text of a simulated switch, per VLAN, using an OleDb database through
' the shared Connection and the device named in deviceused. proctosel_desport_forpvst rebuilds the
' temppvst table with root, designated and root ports for each VLAN, working from the link rows in
' temptbl. The display routines read temppvst, pvst_info, stp_info and stp_portinfo, and they put
' the finished text in buffer1 or an error message in response. display_stp_summary also reads
' temppvst, so its root VLAN list depends on that table having been filled first.
' display_pvst_vlaninfo runs one VLAN: it calls proctosel_desport_forpvst1 and then
' display_spanningtree_pvstinfo, which picks the formatter.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module modswitchsim
	
    ''' <summary>
    ''' Builds the summary for deviceused and leaves it in buffer1. The root VLAN list, the mode and
    ''' the three feature flags come first. Then there is one row per VLAN with blocking and
    ''' forwarding counts, listening and learning always 0, and STP Active equal to blocking plus
    ''' forwarding. A total row closes the table.
    ''' </summary>
    Private Sub display_stp_summary()
        Dim tmprtswt As String
        Dim tmpcost, tmptoblk, portcost As Integer
        Dim vlntbldspnam As Object
        Dim tmptocount, tocount As Integer ' tocount var used for printing total vlans when more than one vlans are printed
        Dim vlanid As Integer ' denotes vlan id
        Dim vlanname As String ' denotes vlan name
        Dim rootswitch As String ' denotes the root switch name for a particular vlan
        Dim backfast As String = "", uplinkfast As String = "", portfastfort As String = ""
        Dim improotsw As String = "", tmpprotol As String = ""
        Dim spvlan As Boolean
        Dim tmptocost As Integer
        Dim respsplit() As String
        Dim vlanstpblkports As Integer

        ' tmprtswt also acts as a flag. It stays "" only if neither tempstp nor temppvst names a
        ' root switch, and in that case buffer1 receives only a line break.
        tmprtswt = ""
        Dim oledbcmdtemp As New OleDbCommand("select devname from tempstp where rootswitch=Yes", Connection)
        Dim oledbdrtemp As OleDbDataReader = oledbcmdtemp.ExecuteReader
        If oledbdrtemp.HasRows Then
            oledbdrtemp.Read()
            tmprtswt = oledbdrtemp(0)
        End If
        oledbdrtemp.Close()
        ' If deviceused is the root in tempstp, the list starts with VLAN0001. Otherwise it starts
        ' as "none", which the first root VLAN name found below replaces.
        If tmprtswt = deviceused Then
            rootswitch = "VLAN0001"
        Else
            rootswitch = "none"
        End If

        Dim oledbcomd As New OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=?", Connection)
        oledbcomd.Parameters.AddWithValue("?", deviceused & "")
        oledbdrtemp = oledbcomd.ExecuteReader()

        While oledbdrtemp.Read
            vlanid = oledbdrtemp(0)
            vlanname = oledbdrtemp(1)
            ' For each PVST VLAN of the device, temppvst gives that VLAN's root. When the root is
            ' deviceused, the VLAN name is added with a comma. Example: being root in tempstp and
            ' for a VLAN named Sales gives "VLAN0001,Sales".
            Dim oledbcmdinner As New OleDbCommand("select devname from temppvst where vlannum=" & vlanid & " and rootswitch=Yes", Connection)
            Dim oledbdrinner As OleDbDataReader = oledbcmdinner.ExecuteReader
            Dim vlanroot As String = ""
            If oledbdrinner.HasRows Then
                oledbdrinner.Read()
                vlanroot = oledbdrinner(0)
                ' A root found here also sets tmprtswt, so the summary is still printed when
                ' tempstp has no root row.
                tmprtswt = vlanroot
            End If
            oledbdrinner.Close()
            If vlanroot = deviceused Then
                If rootswitch <> "none" Then
                    rootswitch = rootswitch & "," & vlanname
                Else
                    rootswitch = vlanname
                End If
            End If
        End While
        oledbdrtemp.Close()

        Dim oledbcmd1 As New OleDbCommand("select sp_mode from stp_info where devname=?", Connection)
        oledbcmd1.Parameters.AddWithValue("?", deviceused & "")
        oledbdrtemp = oledbcmd1.ExecuteReader()
        If oledbdrtemp.HasRows Then
            oledbdrtemp.Read()
            improotsw = oledbdrtemp(0)
        End If
        oledbdrtemp.Close()

        Dim oledbcmd2 As New OleDbCommand("select uplink_fast,backbone_fast,port_fast from stp_info where devname=?", Connection)
        oledbcmd2.Parameters.AddWithValue("?", deviceused & "")
        oledbdrtemp = oledbcmd2.ExecuteReader()
        If oledbdrtemp.HasRows Then
            oledbdrtemp.Read()
            ' Each flag becomes the word enabled or disabled. Without an stp_info row all three
            ' stay "", and the text reads, for example, "UplinkFast is " with nothing after it.
            If oledbdrtemp(0) = True Then
                uplinkfast = "enabled"
            Else
                uplinkfast = "disabled"
            End If
            If oledbdrtemp(1) = True Then
                backfast = "enabled"
            Else
                backfast = "disabled"
            End If
            If oledbdrtemp(2) = True Then
                portfastfort = "enabled"
            Else
                portfastfort = "disabled"
            End If
        End If
        oledbdrtemp.Close()


        If tmprtswt <> "" Then
            ' An sp_mode of "UA" leaves out the mode line. Any other value prints "Switch is in
            ' <value> mode" first.
            If improotsw = "UA" Then
                tmpprotol = "Root switch for vlans: " & rootswitch & vbNewLine & "Portfast is " & portfastfort & " for bridge." & vbNewLine & "UplinkFast is " & uplinkfast & vbNewLine & "Backbonefast is " & backfast & vbNewLine & vbNewLine & "Summary of connected spanning tree ports by vlan" & vbNewLine & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
            Else
                tmpprotol = "Switch is in " & improotsw & " mode" & vbNewLine & "Root switch for vlans: " & rootswitch & vbNewLine & "Portfast is " & portfastfort & " for bridge." & vbNewLine & "UplinkFast is " & uplinkfast & vbNewLine & "Backbonefast is " & backfast & vbNewLine & vbNewLine & "Summary of connected spanning tree ports by vlan" & vbNewLine & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
            End If
            tmpprotol = tmpprotol & vbNewLine & "--------------------------------------------------------------------------------"

            Dim oledbcmd As New OleDbCommand("select count(ports) from tempstp where devname=?", Connection)
            oledbcmd.Parameters.AddWithValue("?", deviceused & "")
            oledbdrtemp = oledbcmd.ExecuteReader
            If oledbdrtemp.HasRows Then
                oledbdrtemp.Read()
                ' The tempstp port count of the device is used as the VLAN1 forwarding count. The
                ' VLAN1 blocking count comes from func_tofindblockedport.
                tmpcost = oledbdrtemp(0)

                'code to display vlan1
                tmptocost = tmpcost
                ' tmptoblk, tmptocount and tmptocost start from the VLAN1 values, so the final
                ' total row includes VLAN1.
                tmptoblk = func_tofindblockedport(deviceused)
                tmptocount = tmptoblk
                portcost = tmpcost + tmptoblk
                ' Columns are padded by the digit count. Blocking 2 and forwarding 5 give "2" plus
                ' 10 spaces, then the fixed zeros, then "5" plus 12 spaces and an STP Active of 7.
                tmpprotol = tmpprotol & vbNewLine & "VLAN1     " & tmptoblk & Space(11 - Len(CStr(tmptoblk))) & "0           0         " & tmpcost & Space(13 - Len(CStr(tmpcost))) & portcost
            End If
            oledbdrtemp.Close()


            oledbcmd = New OleDbCommand("select vlan_num from pvst_info where devname=?", Connection)
            oledbcmd.Parameters.AddWithValue("?", deviceused & "")
            oledbdrtemp = oledbcmd.ExecuteReader
            Dim oledbcmdtmp As OleDbCommand
            Dim oledbdrouter As OleDbDataReader
            While oledbdrtemp.Read
                vlanid = oledbdrtemp(0)
                ' sp_endis decides whether a PVST VLAN gets a row. VLANs with spanning tree
                ' disabled are neither printed nor counted.
                oledbcmdtmp = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlanid, Connection)
                oledbcmdtmp.Parameters.AddWithValue("?", deviceused & "")
                oledbdrouter = oledbcmdtmp.ExecuteReader
                If oledbdrouter.HasRows Then
                    oledbdrouter.Read()
                    spvlan = oledbdrouter(0)
                End If
                oledbdrouter.Close()
                If spvlan = True Then
                    tocount = tocount + 1
                    'code to calculated summar of connected spanning tree ports
                    respsplit = Split(func_tofindfwdandblkedports(vlanid), "#")
                    If UBound(respsplit) > 0 Then
                        tmpcost = respsplit(0)
                        vlanstpblkports = respsplit(1)
                    End If
                    tmptocost = tmptocost + tmpcost
                    ' A VLAN's blocking count is the count from func_tofindblockedportforpvst plus
                    ' the VLAN's own blocked ports. Both it and the forwarding count add to the
                    ' running totals.
                    tmptoblk = func_tofindblockedportforpvst(deviceused)
                    tmptoblk = tmptoblk + vlanstpblkports
                    tmptocount = tmptocount + tmptoblk
                    vlntbldspnam = "VLAN" & vlanid
                    portcost = tmpcost + tmptoblk
                    ' The VLAN name is padded to 10 columns. VLAN12 has 6 characters, so 4 spaces
                    ' follow it.
                    tmpprotol = tmpprotol & vbNewLine & "VLAN" & vlanid & Space(10 - Len(vlntbldspnam)) & tmptoblk & Space(11 - Len(CStr(tmptoblk))) & "0           0         " & tmpcost & Space(13 - Len(CStr(tmpcost))) & portcost
                End If
            End While
            oledbdrtemp.Close()
            ' With no enabled PVST VLAN, the total row repeats the VLAN1 figures as "1 VLAN", and
            ' its STP Active is VLAN1 blocking plus forwarding.
            If tocount = 0 Then
                'code to calculated summary of connected spanning tree ports in temtbl
                portcost = tmptocount + tmptocost
                tmpprotol = tmpprotol & vbNewLine & "--------------------------------------------------------------------------------"
                tmpprotol = tmpprotol & vbNewLine & "1 VLAN    " & tmptoblk & Space(11 - Len(CStr(tmptoblk))) & "0           0         " & tmpcost & Space(13 - Len(CStr(tmpcost))) & portcost
            Else
                portcost = tmptocount + tmptocost
                ' Adding one counts VLAN1. Two enabled PVST VLANs give "3 VLANS", with blocking
                ' and forwarding summed over all three rows.
                tocount = tocount + 1
                tmpprotol = tmpprotol & vbNewLine & "--------------------------------------------------------------------------------"
                tmpprotol = tmpprotol & vbNewLine & tocount & " VLANS   " & tmptocount & Space(11 - Len(CStr(tmptocount))) & "0           0         " & tmptocost & Space(13 - Len(CStr(tmptocost))) & portcost
            End If
        End If
        ' buffer1 is replaced, not appended to.
        buffer1 = tmpprotol & vbNewLine
    End Sub

    ''' <summary>
    ''' Rebuilds temppvst for each nonzero VLAN of deviceused by walking out two hops from that
    ''' VLAN's root switch over temptbl links, where ref holds a device id and 'UA' next hops are
    ''' skipped. The root's ports become designated, and its neighbours' ports toward the root
    ''' become root ports. Links between two neighbours go to InsertUpdateStpTableForPvst. For a
    ''' switch two hops away, the neighbour chosen by lowest priority, or by lowest MAC at the
    ''' default priority, lets that far switch get a root port toward it.
    ''' </summary>
    Private Sub proctosel_desport_forpvst()
        Dim vlannum As Integer
        Dim rtswt, vlanname As String
        Dim tmp, tmpid1, deviceid, conncid As Integer
        Dim remdev() As String
        Dim continueflag As Boolean
        Dim local1, next1 As String
        Dim oledbdr, oledbdrtemp1, oledbdrouter, oledbcmddtemp1, oledbdrtemp21 As OleDbDataReader
        Dim out1 As String
        Dim definfy(0) As Long
        Dim definfrtmacadd(0) As String
        Dim lwstprior As Long
        Dim lwstadd As String

        rtswt = ""
        ' temppvst is emptied first, so each run replaces its rows. remove_redundant_connection
        ' then runs before any link is read.
        out1 = "delete * from temppvst"
        Dim oledbcmd2 As New OleDbCommand(out1, Connection)
        oledbcmd2.ExecuteNonQuery()


        Call remove_redundant_connection()
        Dim oledbcmdrouter As New OleDbCommand("select vlan_num,vlan_name from pvst_info where vlan_num<>0  and devname=? order by vlan_num ", Connection)
        oledbcmdrouter.Parameters.AddWithValue("?", deviceused & "")
        oledbdr = oledbcmdrouter.ExecuteReader

        While oledbdr.Read
            vlannum = oledbdr(0)
            vlanname = oledbdr(1)
            'finding root switch

            remdev = Split(functofind_rootswitchforpvst(vlannum), "#")
            If UBound(remdev) > 0 Then
                rtswt = remdev(0)
            Else
                rtswt = ""
            End If

            tmp = functofnddevid(rtswt)

            If rtswt <> "" Then
                'reading designated port information 
                Dim rembuff(0) As String
                ' rembuff collects the root's direct neighbours. It always keeps one unused slot
                ' at the end, which is why the loops over it stop at UBound - 1.
                Dim oledbcmdrouter1 As New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmp & " and next_hop_devname<>'UA'", Connection)
                oledbdrtemp1 = oledbcmdrouter1.ExecuteReader
                While oledbdrtemp1.Read

                    rembuff(UBound(rembuff)) = oledbdrtemp1(1)
                    ' Each root interface that leads to a neighbour is stored as a designated
                    ' port, with the rootswitch flag set, for this VLAN.
                    Dim oledbcmd999 As New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & vlannum & ")", Connection)
                    oledbcmd999.Parameters.AddWithValue("?", rtswt)
                    oledbcmd999.Parameters.AddWithValue("?", oledbdrtemp1(0) & "")
                    oledbcmd999.ExecuteNonQuery()
                    ReDim Preserve rembuff(UBound(rembuff) + 1)
                End While
                oledbdrtemp1.Close()

                For deviceid = 0 To UBound(rembuff) - 1
                    'code to next level devices in remdev variable 
                    conncid = functofnddevid(rembuff(deviceid))
                    ' A neighbour's links are read sorted by next hop name, which fixes the order
                    ' of the inserts that follow.
                    Dim oledbcmdrouter2 As New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & conncid & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                    oledbdrtemp1 = oledbcmdrouter2.ExecuteReader

                    While oledbdrtemp1.Read

                        continueflag = False
                        local1 = oledbdrtemp1(1)

                        'alloting d port info if local1=rtswt (root switch )
                        If local1 = rtswt Then
                            ' The neighbour's own interface toward the root becomes its root port
                            ' for this VLAN.
                            Dim oledbcmd9991 As New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                            oledbcmd9991.Parameters.AddWithValue("?", rembuff(deviceid) & "")
                            oledbcmd9991.Parameters.AddWithValue("?", oledbdrtemp1(0) & "")
                            oledbcmd9991.ExecuteNonQuery()
                        Else

                            For tmpid1 = 0 To UBound(rembuff) - 1

                                ' A link to another root neighbour is passed as "device#interface"
                                ' from both ends to InsertUpdateStpTableForPvst, and the loop
                                ' moves to the next link.
                                If local1 = rembuff(tmpid1) Then

                                    Dim tmpstr As String
                                    tmpstr = rembuff(deviceid) & "#" & oledbdrtemp1(0)
                                    next1 = local1 & "#" & oledbdrtemp1(2)
                                    Call InsertUpdateStpTableForPvst(tmpstr, next1, vlannum)
                                    continueflag = True
                                    Exit For
                                End If
                            Next tmpid1
                            If continueflag Then

                                Continue While

                            End If
                            'if local1 is not a neibor of remdev 
                            conncid = functofnddevid(oledbdrtemp1(1))
                            ' Otherwise local1 is a switch two hops from the root, and its links
                            ' are read. Each link to a root neighbour that has a pvst_info row for
                            ' this VLAN adds that neighbour's priority and MAC once, because Exit
                            ' For stops at the first match.
                            Dim oledbcmdtemp21 As New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & conncid & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                            oledbdrouter = oledbcmdtemp21.ExecuteReader
                            ' Both arrays are reset for each far switch and, like rembuff, keep
                            ' one unused trailing slot.
                            ReDim definfy(0)
                            ReDim definfrtmacadd(0)

                            While oledbdrouter.Read

                                For tmpid1 = 0 To (UBound(rembuff) - 1)

                                    If oledbdrouter(1) = rembuff(tmpid1) Then
                                        Dim oledbcmdtemp As New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                                        oledbcmdtemp.Parameters.AddWithValue("?", oledbdrouter(1) & "")
                                        oledbcmddtemp1 = oledbcmdtemp.ExecuteReader
                                        If oledbcmddtemp1.HasRows Then
                                            definfy(UBound(definfy)) = func_tofindpriority(CStr(oledbdrouter(1)), vlannum)
                                            ReDim Preserve definfy(UBound(definfy) + 1)

                                            definfrtmacadd(UBound(definfrtmacadd)) = functofndmacadd(oledbdrouter(1))
                                            ReDim Preserve definfrtmacadd(UBound(definfrtmacadd) + 1)
                                            oledbcmddtemp1.Close()
                                            Exit For
                                        End If
                                        oledbcmddtemp1.Close()

                                    End If
                                Next

                                If oledbdrouter(1) = rembuff(deviceid) Then
                                    'insert only designated port becoz the other port is blocking
                                    Dim oledbcmd999 As New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                                    ' The port stored is next_hop_intname of the far switch's row,
                                    ' which is the neighbour's end of the link.
                                    oledbcmd999.Parameters.AddWithValue("?", oledbdrouter(1) & "")
                                    oledbcmd999.Parameters.AddWithValue("?", oledbdrouter(2) & "")
                                    oledbcmd999.ExecuteNonQuery()
                                End If
                            End While
                            oledbdrouter.Close()
                            ' Finds the lowest collected priority. If nothing was collected,
                            ' definfy(0) is still 0, which leads into the MAC branch.
                            lwstprior = definfy(0)

                            For tmpid1 = 0 To UBound(definfy) - 1
                                If definfy(tmpid1) < lwstprior Then
                                    lwstprior = definfy(tmpid1)
                                End If
                            Next
                            ' A lowest priority of 0 or 32768 means the choice falls to the lowest
                            ' MAC, compared as strings. Example: priorities 4096 and 32768 give
                            ' 4096, which takes the Else branch.
                            If lwstprior = 0 Or lwstprior = 32768 Then
                                lwstprior = 32768
                                lwstadd = definfrtmacadd(0)
                                For tmpid1 = 0 To UBound(definfrtmacadd) - 1
                                    If definfrtmacadd(tmpid1) < lwstadd Then
                                        lwstadd = definfrtmacadd(tmpid1)
                                    End If
                                Next

                                ' The lowest MAC is mapped back to a device name through
                                ' switch_macaddr. Only if it is the current neighbour does the far
                                ' switch get a root port, on its own interface (int_name) that
                                ' faces that neighbour.
                                Dim oledbcmdtemp12 As New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
                                oledbcmdtemp12.Parameters.AddWithValue("?", lwstadd & "")
                                oledbdrouter = oledbcmdtemp12.ExecuteReader
                                If oledbdrouter.HasRows Then
                                    oledbdrouter.Read()
                                    If oledbdrouter(0) = rembuff(deviceid) Then
                                        'alloting d port info updating port to rootport since that port has lower priority
                                        Dim oledbcmdrouter8 As New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & conncid, Connection)
                                        oledbcmdrouter8.Parameters.AddWithValue("?", rembuff(deviceid) & "")
                                        oledbdrtemp21 = oledbcmdrouter8.ExecuteReader
                                        If oledbdrtemp21.HasRows Then
                                            oledbdrtemp21.Read()
                                            Dim oledbcmdtemp13 As New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                                            oledbcmdtemp13.Parameters.AddWithValue("?", local1 & "")
                                            oledbcmdtemp13.Parameters.AddWithValue("?", oledbdrtemp21(0) & "")
                                            oledbcmdtemp13.ExecuteNonQuery()
                                        End If
                                        oledbdrtemp21.Close()
                                    End If


                                End If
                                oledbdrouter.Close()

                            Else

                                ' The device is found from the priority value by
                                ' functofinddevname. The far switch's interface is then read from
                                ' the table named in swiptbl rather than from temptbl.
                                If functofinddevname(lwstprior) = rembuff(deviceid) Then
                                    Dim oledbcmdtemp12 As New OleDbCommand("select int_name,next_hop_intname from " & swiptbl & " where next_hop_devname=? and ref=" & conncid, Connection)
                                    oledbcmdtemp12.Parameters.AddWithValue("?", rembuff(deviceid) & "")
                                    oledbdrtemp21 = oledbcmdtemp12.ExecuteReader
                                    If oledbdrtemp21.HasRows Then
                                        oledbdrtemp21.Read()
                                        Dim oledbcmdtemp13 As New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                                        oledbcmdtemp13.Parameters.AddWithValue("?", local1 & "")
                                        oledbcmdtemp13.Parameters.AddWithValue("?", oledbdrtemp21(0) & "")
                                        oledbcmdtemp13.ExecuteNonQuery()
                                    End If
                                    oledbdrtemp21.Close()
                                End If
                            End If
                        End If
                    End While
                    oledbdrtemp1.Close()
                Next
            End If
        End While
        oledbdr.Close()

    End Sub

    ''' <summary>
    ''' Shows one VLAN for deviceused. Nothing is written when the VLAN has fewer than two devices
    ''' in pvst_info. A VLAN unknown to fnd_vlanexists sets response to an error message instead.
    ''' </summary>
    Private Sub display_pvst_vlaninfo(ByVal vlannum As Integer)
        Dim count As Integer

        If fnd_vlanexists(vlannum) Then

            Dim oledbcmd As New OleDbCommand("select count(devname) from pvst_info where vlan_num=" & vlannum, Connection)
            Dim oledbdr As OleDbDataReader = oledbcmd.ExecuteReader
            If oledbdr.HasRows Then
                oledbdr.Read()
                count = oledbdr(0)
                If count > 1 Then

                    ' proctosel_desport_forpvst1 is called before display_spanningtree_pvstinfo
                    ' for the same VLAN, and that order is kept.
                    Call proctosel_desport_forpvst1(vlannum)

                    ' code to display spanning tree info of a perticular vlan
                    Call display_spanningtree_pvstinfo(vlannum)

                Else
                    oledbdr.Close()
                    Exit Sub
                End If
            End If
            oledbdr.Close()

        Else
            response = "This Vlan number doesn't exist in the vlan database"
        End If
    End Sub

    ''' <summary>
    ''' Chooses how one VLAN is printed. fetch_pvstinfo_forrootswitch answers "#"-separated with the
    ''' root switch name first. Nothing is printed when there is no root name, or when sp_endis is
    ''' false or missing for deviceused on this VLAN. Otherwise it uses the root-device routine when
    ''' deviceused is the root, and the other-device routine when it is not.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo(ByVal vlannum As Integer)
        Dim pvstinfo As String
        Dim onlyrootswitchid As String = ""
        Dim rtmacaddress As String = ""
        Dim oledbdr As OleDbDataReader
        Dim spvlan As Boolean
        Dim rtswtports() As String

        pvstinfo = ""

        ReDim rtswtports(0)


        'checking where the spanning tree for vlan is enabled in devicetobeconfigured
        Dim oledbcmd1 As New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        oledbcmd1.Parameters.AddWithValue("?", deviceused & "")
        oledbdr = oledbcmd1.ExecuteReader()
        If oledbdr.HasRows Then
            oledbdr.Read()
            spvlan = oledbdr(0)
        End If
        oledbdr.Close()

        pvstinfo = fetch_pvstinfo_forrootswitch(vlannum)
        onlyrootswitchid = Split(pvstinfo, "#")(0)
        If onlyrootswitchid <> "" Then
            'here find related root switch macaddress
            rtmacaddress = find_macaddressof_switch(onlyrootswitchid)
            'finding root port
            Dim oledbcmd2 As New OleDbCommand("select ports from temppvst where devname=? and desport=Yes", Connection)
            oledbcmd2.Parameters.AddWithValue("?", onlyrootswitchid)
            oledbdr = oledbcmd2.ExecuteReader
            While oledbdr.Read
                ' The root switch's designated ports are gathered with one unused trailing slot
                ' and are passed only to the root-device routine. This query has no vlannum
                ' condition, so rows from every VLAN are included.
                rtswtports(UBound(rtswtports)) = oledbdr(0)
                ReDim Preserve rtswtports(UBound(rtswtports) + 1)
            End While

            If spvlan = True Then
                If onlyrootswitchid = deviceused Then
                    Call display_spanningtree_pvstinfo_fordeviceused(vlannum, pvstinfo, rtswtports, rtmacaddress)
                Else
                    Call display_spanningtree_pvstinfo_forotherdeviceused(vlannum, pvstinfo, rtmacaddress)
                End If
            End If

            ' The port reader stays open while the chosen display routine runs and is closed only
            ' afterwards.
            oledbdr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Prints the VLAN block when deviceused is not the root. The root ID block uses the root
    ''' switch's priority, MAC and timers. The bridge ID block uses deviceused's own values. The
    ''' port table comes from display_rootportdet and display_desportdet, both keyed by deviceused's
    ''' device id.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_forotherdeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtmacaddr As String)
        Dim rtsrtindex As Integer
        Dim hellotime, fwdtime, maxage As Integer
        Dim spvlanprio As Long
        Dim spvlanprtinfo As String

        rtsrtindex = functofnddevid(deviceused)

        ' The VLAN number is padded to four digits. For example, VLAN 5 prints as VLAN0005.
        Dim rootparam() As String
        spvlanprio = func_tofindpriority(Split(strpvstinfo, "#")(0), vlannum)
        ' functofindtimedelay answers "hello#forward#maxage", read in that order. An answer with
        ' fewer than three parts makes the indexing throw.
        rootparam = Split(functofindtimedelay(Split(strpvstinfo, "#")(0), vlannum), "#")
        hellotime = rootparam(0)
        fwdtime = rootparam(1)
        maxage = rootparam(2)
        ' The root path cost is always printed as 19, whatever the topology.
        spvlanprtinfo = "VLAN" & vlannum.ToString("0000") & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & spvlanprio & vbNewLine & "Address " & rtmacaddr & vbNewLine & "Cost 19" & vbNewLine & "Hello Time " & hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwdtime & " sec"

        'code to display info of only spanning tree enabled in tha device

        Dim macadd As String
        Dim priority As Long
        Dim vlanparam() As String

        macadd = functofndmacadd(deviceused)
        priority = func_tofindpriority(deviceused, vlannum)
        ' The timer variables are reused for deviceused. This is safe only because the root timers
        ' are already in the text.
        vlanparam = Split(functofindtimedelay(deviceused, vlannum), "#")
        hellotime = vlanparam(0)
        fwdtime = vlanparam(1)
        maxage = vlanparam(2)
        ' Aging Time is always printed as 300.
        spvlanprtinfo = spvlanprtinfo & vbNewLine & "Bridge ID Priority " & priority & vbNewLine & "Address " & macadd & vbNewLine & "Hello Time " & hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwdtime & " sec" & vbNewLine & "Aging Time 300"
        spvlanprtinfo = spvlanprtinfo & vbNewLine & "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        ' code to display designated & root port informaiton



        Dim rtportdet As String

        rtportdet = display_rootportdet(rtsrtindex, vlannum)
        spvlanprtinfo = spvlanprtinfo & vbNewLine & rtportdet

        'code to display designated port info

        Dim desportdet As String
        desportdet = display_desportdet(rtsrtindex, vlannum)
        spvlanprtinfo = spvlanprtinfo & vbNewLine & desportdet
        buffer1 = spvlanprtinfo & vbNewLine

    End Sub

    ''' <summary>
    ''' Builds the designated port lines of deviceused for one VLAN, with tmpdevind as the device id
    ''' matched against temptbl ref. A port is Desg FWD when the switch at the far end has this VLAN
    ''' in pvst_info, and Altn BLK otherwise. Cost is fixed at 19 and the type at P2p. Lines from
    ''' display_otherdesportdet follow.
    ''' </summary>
    Private Function display_desportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim tmppt As String
        Dim prio As Long
        Dim oledbdr, oledbdrtemp1, oledbdr2 As OleDbDataReader
        Dim tmppt1, port As String
        Dim tmpportl As Integer 'used to store length of port priority
        Dim localtmp As String

        tmppt = ""
        tmppt1 = ""
        Dim oledbcmd1 As New OleDbCommand("select ports from temppvst where devname=? and desport=Yes and vlannum=" & vlannum, Connection)
        oledbcmd1.Parameters.AddWithValue("?", deviceused & "")
        oledbdr = oledbcmd1.ExecuteReader
        While oledbdr.Read
            port = oledbdr(0)
            Dim oledbcmd3 As New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            oledbcmd3.Parameters.AddWithValue("?", deviceused & "")
            oledbcmd3.Parameters.AddWithValue("?", port & "")
            oledbdrtemp1 = oledbcmd3.ExecuteReader
            If oledbdrtemp1.HasRows Then
                oledbdrtemp1.Read()
                prio = oledbdrtemp1(0)
            Else
                ' A port without an stp_portinfo row gets priority 128.
                prio = 128
            End If
            oledbdrtemp1.Close()

            ' tmpportl first takes the priority value (converted under Option Strict Off) and then
            ' its digit count. Priority 128 gives 3, so 7 spaces pad Prio.Nbr to 10 columns.
            tmpportl = CStr(prio)
            tmpportl = Len(CStr(tmpportl))
            Dim oledbcmdrouter7 As New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, Connection)
            oledbcmdrouter7.Parameters.AddWithValue("?", port & "")
            oledbdrtemp1 = oledbcmdrouter7.ExecuteReader
            ' A designated port with no temptbl link row for this device id is left out of the
            ' list.
            If oledbdrtemp1.HasRows Then
                oledbdrtemp1.Read()
                localtmp = oledbdrtemp1(0)

                Dim oledbcmdrouterinner29 As New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                oledbcmdrouterinner29.Parameters.AddWithValue("?", localtmp & "")
                oledbdr2 = oledbcmdrouterinner29.ExecuteReader
                If oledbdr2.HasRows Then
                    oledbdr2.Read()
                    tmppt = tmppt & port & Space(2) & "Desg    FWD   19    " & prio & Space(10 - tmpportl) & "P2p" & vbNewLine

                Else
                    tmppt = tmppt & port & Space(2) & "Altn    BLK   19    " & prio & Space(10 - tmpportl) & "P2p" & vbNewLine
                End If
                oledbdr2.Close()
            End If
            oledbdrtemp1.Close()
        End While
        oledbdr.Close()
        tmppt1 = display_otherdesportdet(tmpdevind, vlannum)
        ' When both parts have text, a blank line separates them. Otherwise the result is only the
        ' display_otherdesportdet text.
        If tmppt <> "" Then
            tmppt = tmppt & vbNewLine & tmppt1
        Else
            tmppt = tmppt1
        End If
        display_desportdet = tmppt
    End Function

End Module
