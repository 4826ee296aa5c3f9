' Builds per-VLAN spanning-tree port roles for a simulated switch in the temppvst table and
' formats them as show-command text. proctosel_desport_forpvst1 drives the build: it clears
' temppvst, marks every linked port of the root switch as designated through insert_pvsttable,
' then classifies each root neighbour's links through InsertUpdateStpTableForPvst, condfor_pvst
' and insertupdate_pvsttablefor_priorityzero. The display routines and
' fetch_pvstinfo_forrootswitch read temppvst afterwards, so the build must run first for the VLAN
' being shown. Links are found through temptbl rows keyed by a device index (ref) and its next_hop
' columns, skipping rows whose next hop is 'UA'.
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' Returns one text line per interface of the device at index tmpdevind that has no temppvst
    ''' row for vlannum, and so is neither root nor designated. Priorities are read for deviceused,
    ''' so tmpdevind is expected to be that device's index.
    ''' </summary>
    Private Function display_otherdesportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        Dim rd, rdstp, rd1 As OleDbDataReader
        Dim nxthopnm As String
        display_otherdesportdet = ""

        ' The array always carries one empty trailing slot after the last name, so the loop below
        ' stops at UBound - 1.
        Dim ntbrhopnbrnames(0) As String

        Dim sportpriority As Long
        Dim lensportpriority As Integer

        Dim i As Integer
        Dim scmd As OleDbCommand


        scmd = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", Connection)
        rd = scmd.ExecuteReader()
        Do While rd.Read

            ntbrhopnbrnames(UBound(ntbrhopnbrnames)) = rd(0)

            ReDim Preserve ntbrhopnbrnames(UBound(ntbrhopnbrnames) + 1)
        Loop

        rd.Close()


        ''''''FOR FINDING THE DESIGNATED PORT OF THE DESIGNATED SWITCH WHETHER NEED TO CHK OR DEL THE UNNECASSARY ROOTPORT OR NOT
        ''''''for designated port

        For i = 0 To UBound(ntbrhopnbrnames) - 1
            ' A port with no stp_portinfo row is shown with priority 128.
            scmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            scmd.Parameters.AddWithValue("?", If(deviceused, ""))
            scmd.Parameters.AddWithValue("?", ntbrhopnbrnames(i))
            rdstp = scmd.ExecuteReader()
            If rdstp.HasRows Then
                rdstp.Read()

                sportpriority = rdstp(0)

            Else
                sportpriority = 128

            End If

            rdstp.Close()


            ' The priority is turned into its digit count so the next column can be padded. For
            ' example, 128 gives 3 and is followed by Space(7); 32768 gives 5 and Space(5).
            lensportpriority = CStr(sportpriority)
            lensportpriority = Len(CStr(lensportpriority))


            ''checking whether the neighbor dev and intf is a designated port of that switch,for that vlan number.
            scmd = New OleDbCommand("select ports from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
            scmd.Parameters.AddWithValue("?", If(deviceused, ""))
            scmd.Parameters.AddWithValue("?", ntbrhopnbrnames(i))
            rdstp = scmd.ExecuteReader()
            ' Only ports that temppvst does not record for this VLAN reach the output; root and
            ' designated ports are skipped.
            If Not rdstp.HasRows Then
                rdstp.Read()

                scmd = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, Connection)
                scmd.Parameters.AddWithValue("?", ntbrhopnbrnames(i))
                rd = scmd.ExecuteReader()
                If rd.HasRows Then
                    rd.Read()
                    nxthopnm = rd(0)
                    ' A port whose neighbour runs PVST on this VLAN is shown as NDP, otherwise as
                    ' Altn; both are blocking.
                    scmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                    scmd.Parameters.AddWithValue("?", nxthopnm)
                    rd1 = scmd.ExecuteReader()
                    If rd1.HasRows Then
                        rd1.Read()
                        ' Cost is always printed as 19 and the link type as P2p. The priority
                        ' column is padded to ten characters in total.
                        display_otherdesportdet = display_otherdesportdet & ntbrhopnbrnames(i) & Space(2) & "NDP" & Space(5) & "BLK" & Space(3) & "19" & Space(4) & CStr(sportpriority) & Space(10 - lensportpriority) & "P2p" & vbCrLf
                    Else

                        display_otherdesportdet = display_otherdesportdet & ntbrhopnbrnames(i) & Space(2) & "Altn" & Space(4) & "BLK" & Space(3) & "19" & Space(4) & CStr(sportpriority) & Space(10 - lensportpriority) & "P2p" & vbCrLf

                    End If
                    rd1.Close()
                End If
                rd.Close()
            End If
            rdstp.Close()

        Next


    End Function

    ''' <summary>
    ''' Returns one line for each temppvst root port of deviceused, looking up its neighbour through
    ''' temptbl rows for index tmpdevind. The port is shown as RP forwarding when that neighbour
    ''' runs PVST on vlannum, and as Altn blocking otherwise.
    ''' </summary>
    Private Function display_rootportdet(ByVal tmpdevind As Integer, ByVal vlannum As Integer) As String
        display_rootportdet = ""
        Dim scmd As OleDbCommand
        Dim scmd1 As OleDbCommand
        Dim rd, rdstp, rd1 As OleDbDataReader
        Dim tempport, nxthopnm As String
        Dim sportpriority As Long
        Dim lensportpriority As Integer

        ' The query has no VLAN filter. proctosel_desport_forpvst1 empties temppvst before each
        ' build, so the table holds only the VLAN it last processed.
        scmd = New OleDbCommand("select ports from temppvst where devname=? and rootport=Yes", Connection)
        scmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = scmd.ExecuteReader()
        Do While rd.Read

            tempport = rd(0)
            scmd1 = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            scmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            scmd1.Parameters.AddWithValue("?", tempport)
            rdstp = scmd1.ExecuteReader()
            If rdstp.HasRows Then
                rdstp.Read()

                sportpriority = rdstp(0)

            Else
                ' Same 128 default as in display_otherdesportdet when the port has no stp_portinfo
                ' row.
                sportpriority = 128

            End If
            rdstp.Close()


            lensportpriority = CStr(sportpriority)
            lensportpriority = Len(CStr(lensportpriority))
            scmd1 = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & tmpdevind, Connection)
            scmd1.Parameters.AddWithValue("?", tempport)
            rdstp = scmd1.ExecuteReader()
            ' A root port with no temptbl row under tmpdevind produces no line at all.
            If rdstp.HasRows Then
                rdstp.Read()
                nxthopnm = rdstp(0)
                scmd1 = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                scmd1.Parameters.AddWithValue("?", nxthopnm)
                rd1 = scmd1.ExecuteReader()
                If rd1.HasRows Then
                    rd1.Read()
                    display_rootportdet = display_rootportdet & tempport & Space(2) & "RP" & Space(6) & "FWD" & Space(3) & "19" & Space(4) & CStr(sportpriority) & Space(10 - lensportpriority) & "P2p" & vbCrLf
                Else
                    display_rootportdet = display_rootportdet & tempport & Space(2) & "Altn" & Space(4) & "BLK" & Space(3) & "19" & Space(4) & CStr(sportpriority) & Space(10 - lensportpriority) & "P2p" & vbCrLf

                End If
                rd1.Close()
            End If
            rdstp.Close()

        Loop
        rd.Close()
    End Function

    ''' <summary>
    ''' Writes the root-bridge section for one VLAN into buffer1. This is a header built from the
    ''' '#' string returned by fetch_pvstinfo_forrootswitch, followed by one line per interface of
    ''' the root switch.
    ''' </summary>
    Private Sub display_spanningtree_pvstinfo_fordeviceused(ByVal vlannum As Integer, ByVal strpvstinfo As String, ByVal rtswintname() As String, ByVal rtmacaddr As String)
        ' Expected layout is name#hello#forward#maxage#priority; fewer than five fields makes the
        ' ary indexing throw.
        Dim ary() As String = Split(strpvstinfo, "#")
        Dim rswintname As String
        Dim rbrdgnw As String
        Dim rswitchname As String = ary(0)
        Dim rbrdghlotime As Integer = ary(1)
        Dim rbrdgfwdtime As Integer = ary(2)
        Dim rbrdgmaxage As Integer = ary(3)
        Dim rbrdgpriority As Long = ary(4)
        ' The root switch's device index is used as the temptbl ref when finding each interface's
        ' neighbour.
        Dim rswtch_indx As Integer = functofnddevid(rswitchname)

        ' vlannum.ToString("0000") pads the number, so VLAN 10 becomes VLAN0010. The root cost is
        ' always shown as 19.
        rbrdgnw = "VLAN" & vlannum.ToString("0000") & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & rbrdgpriority & vbCrLf & "Address " & rtmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & rbrdghlotime & " sec" & " Max Age " & rbrdgmaxage & " sec Forward Delay " & rbrdgfwdtime & " sec"
        rbrdgnw = rbrdgnw & vbCrLf & "Interface        Role    Sts   Cost  Prio.Nbr  Type"
        Dim scmd As OleDbCommand
        Dim sportpriority As Long
        Dim rd, rd1 As OleDbDataReader
        Dim lensportpriority As Integer
        Dim nxthopnm As String
        ' rtswintname is expected to end with an empty slot, like the arrays built in this module,
        ' so that slot is skipped.
        For i = 0 To UBound(rtswintname) - 1
            rswintname = rtswintname(i)
            scmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            scmd.Parameters.AddWithValue("?", rswitchname)
            scmd.Parameters.AddWithValue("?", If(rswintname, ""))
            rd = scmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()

                sportpriority = rd(0)

            Else
                sportpriority = 128

            End If
            rd.Close()
            lensportpriority = CStr(sportpriority)
            lensportpriority = Len(CStr(lensportpriority))
            scmd = New OleDbCommand("select next_hop_devname from temptbl where int_name=? and ref=" & rswtch_indx, Connection)
            scmd.Parameters.AddWithValue("?", If(rswintname, ""))

            rd = scmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                nxthopnm = rd(0)
                scmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
                scmd.Parameters.AddWithValue("?", nxthopnm)
                rd1 = scmd.ExecuteReader()

                If rd1.HasRows Then
                    rd1.Read()
                    ' Root switch ports facing a PVST neighbour are shown as designated
                    ' forwarding; the rest are shown as Altn blocking.
                    rbrdgnw = rbrdgnw & vbCrLf & rswintname & Space(2) & "Desg" & Space(4) & "FWD" & Space(3) & "19" & Space(4) & CStr(sportpriority) & Space(10 - lensportpriority) & "P2p"
                Else
                    rbrdgnw = rbrdgnw & vbCrLf & rswintname & Space(2) & "Altn" & Space(4) & "BLK" & Space(3) & "19" & Space(4) & CStr(sportpriority) & Space(10 - lensportpriority) & "P2p"
                End If
                rd1.Close()
            End If

            rd.Close()
        Next

        ' buffer1 is replaced rather than appended, so it holds only this VLAN's section.
        buffer1 = rbrdgnw & vbCrLf

    End Sub

    ''' <summary>
    ''' Reads the root switch recorded in temppvst for vlannum and returns its timers and priority
    ''' as name#hello#forward#maxage#priority.
    ''' </summary>
    Private Function fetch_pvstinfo_forrootswitch(ByVal vlannum As Integer) As String
        fetch_pvstinfo_forrootswitch = ""
        Dim rd, rdpvst As OleDbDataReader
        Dim rbrdgname As String
        Dim rbrdgpriority As Long
        Dim rbrdgmaxage, rbrdghlotime, rbrdgfwdtime As Integer
        rbrdgname = ""
        Dim scmd As New OleDbCommand("select devname from temppvst where rootswitch=Yes and vlannum=" & vlannum, Connection)
        rd = scmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            rbrdgname = rd(0)
            scmd = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
            scmd.Parameters.AddWithValue("?", rbrdgname)
            rdpvst = scmd.ExecuteReader()
            If rdpvst.HasRows Then
                rdpvst.Read()
                ' A timer stored as 0 is treated as unset and replaced by the default of 2, 15 or
                ' 20 seconds. The priority keeps its stored value, including 0.
                rbrdghlotime = rdpvst(0)
                rbrdgfwdtime = rdpvst(1)
                rbrdgmaxage = rdpvst(2)
                If rbrdghlotime = 0 Then
                    rbrdghlotime = 2
                End If
                If rbrdgfwdtime = 0 Then
                    rbrdgfwdtime = 15
                End If
                If rbrdgmaxage = 0 Then
                    rbrdgmaxage = 20
                End If
                rbrdgpriority = rdpvst(3)
            Else
                ' With no pvst_info row for the root, all four values take the defaults, with
                ' priority 32768.
                rbrdghlotime = 2
                rbrdgmaxage = 20
                rbrdgfwdtime = 15
                rbrdgpriority = 32768
            End If
            rdpvst.Close()
        End If
        rd.Close()
        ' Example: "SW1#2#15#20#32768". With no root row in temppvst, the name is empty and the
        ' numbers stay 0, giving "#0#0#0#0".
        Return rbrdgname & "#" & rbrdghlotime & "#" & rbrdgfwdtime & "#" & rbrdgmaxage & "#" & CStr(rbrdgpriority)

    End Function

    ''' <summary>
    ''' Rebuilds temppvst for one VLAN: designated ports on the root, root ports on its direct
    ''' neighbours, and a decision for each link that leaves a root neighbour.
    ''' </summary>
    Private Sub proctosel_desport_forpvst1(ByVal vlannum As Integer)
        Dim rd As OleDbDataReader
        Dim spvlannum As Integer
        Dim cmpstrnm As String
        Dim rbrdgname() As String

        Dim strnw As String = ""
        Dim tmpdevindx As Integer
        Dim NBRhopname(0) As String

        ' Clearing first keeps rows from an earlier VLAN out of the display routines, which do not
        ' all filter by VLAN.
        Dim scmd As OleDbCommand = New OleDbCommand("delete * from temppvst", Connection)
        scmd.ExecuteNonQuery()
        remove_redundant_connection()


        'temppvst table will contain Devname,Interfacename,DesPort(yes or no),RootPort(yes or no) & VlanNumber

        cmpstrnm = functoret_vlanname(vlannum)

        spvlannum = vlannum
        ' functofind_rootswitchforpvst returns a '#'-separated string whose first field is taken
        ' as the root's name.
        rbrdgname = Split(functofind_rootswitchforpvst(spvlannum), "#")

        ' The name is used only when the result has at least two fields; otherwise strnw stays
        ' empty and nothing is built.
        If UBound(rbrdgname) > 0 Then
            strnw = rbrdgname(0)

        End If

        tmpdevindx = functofnddevid(strnw)

        If strnw <> "" Then
            ' NBRhopname receives the root's next-hop device names, with an empty trailing slot; a
            ' device reached over two links appears twice.
            NBRhopname = insert_pvsttable(tmpdevindx, strnw, spvlannum)

            Dim desigport, p3, p4 As String
            Dim tmpdevindx1 As Integer
            Dim m As Boolean
            For indx = 0 To UBound(NBRhopname) - 1
                tmpdevindx1 = functofnddevid(NBRhopname(indx))

                ' Each root neighbour's own links are read, ignoring 'UA' next hops.
                scmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevindx1 & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                rd = scmd.ExecuteReader()

                Do While rd.Read()
                    m = False
                    desigport = rd(1)
                    ' A link that leads straight back to the root makes that interface the
                    ' neighbour's root port.
                    If desigport = strnw Then
                        'temppvst table will contain Devname,Interfacename,DesPort(yes or no),RootPort(yes or no) & VlanNumber
                        scmd = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", Connection)
                        scmd.Parameters.AddWithValue("?", NBRhopname(indx))
                        scmd.Parameters.AddWithValue("?", rd(0))
                        scmd.ExecuteNonQuery()

                    Else

                        ' A link between two root neighbours is settled by
                        ' InsertUpdateStpTableForPvst, which marks one end as designated.
                        For ind1 = 0 To UBound(NBRhopname) - 1

                            If desigport = NBRhopname(ind1) Then
                                p3 = NBRhopname(indx) & "#" & rd(0)

                                p4 = desigport & "#" & rd(2)
                                InsertUpdateStpTableForPvst(p3, p4, spvlannum)
                                m = True
                                Exit For

                            End If

                        Next

                        ' A link to a device that is not a root neighbour is handed to
                        ' condfor_pvst with that far device.
                        If m = False Then
                            condfor_pvst(desigport, NBRhopname, NBRhopname(indx), spvlannum)

                        End If
                    End If

                Loop

                rd.Close()

            Next
        End If


    End Sub

    ''' <summary>
    ''' Handles tmpnxthopdev, a device linked to root neighbour tmpdevname1. It marks the
    ''' tmpdevname1 end of their link as designated, and it collects the priority and MAC of every
    ''' root neighbour adjacent to tmpnxthopdev that runs PVST on this VLAN.
    ''' </summary>
    Private Sub condfor_pvst(ByVal tmpnxthopdev As String, ByVal tmpdevname() As String, ByVal tmpdevname1 As String, ByVal spvlannum As Integer)

        Dim nxthopdev_indx As Integer
        Dim minprprice As Long
        Dim scmd As OleDbCommand
        Dim rd, rd1 As OleDbDataReader
        Dim priotydev(0) As String
        Dim prpri(0) As Long

        Dim i As Integer
        nxthopdev_indx = functofnddevid(tmpnxthopdev)
        scmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & nxthopdev_indx & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
        rd = scmd.ExecuteReader()

        Do While rd.Read()
            ' Each adjacent link is matched against the root neighbours; Exit For stops after the
            ' first match, so a link contributes at most one entry.
            For i = 0 To UBound(tmpdevname) - 1
                If rd(1) = tmpdevname(i) Then
                    scmd = New OleDbCommand("select devname from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
                    scmd.Parameters.AddWithValue("?", rd(1))
                    rd1 = scmd.ExecuteReader()
                    If rd1.HasRows Then
                        rd1.Read()
                        prpri(UBound(prpri)) = func_tofindpriority(rd(1), spvlannum)

                        ReDim Preserve prpri(UBound(prpri) + 1)

                        priotydev(UBound(priotydev)) = functofndmacadd(rd(1))
                        ReDim Preserve priotydev(UBound(priotydev) + 1)

                        rd1.Close()
                        Exit For
                    End If
                    rd1.Close()

                End If


            Next

            ' The far side of this row, tmpdevname1 and its interface next_hop_intname, is
            ' inserted as a designated port.
            If rd(1) = tmpdevname1 Then
                scmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & spvlannum & ")", Connection)
                scmd.Parameters.AddWithValue("?", rd(1))
                scmd.Parameters.AddWithValue("?", rd(2))
                scmd.ExecuteNonQuery()

            End If


        Loop

        rd.Close()


        ' prpri ends with an unused slot. With no entries collected, prpri(0) is 0, and the
        ' default-priority branch runs with an empty MAC.
        minprprice = prpri(0)

        For i = 0 To UBound(prpri) - 1

            If prpri(i) < minprprice Then
                minprprice = prpri(i)

            End If
        Next
        Dim smallmacaddr As String
        ' The lowest MAC decides only when the lowest priority is 0 or 32768. When any neighbour
        ' has a lower nonzero priority, no root port is set here.
        If minprprice = 0 Or minprprice = 32768 Then
            minprprice = 32768
            smallmacaddr = priotydev(0)

            For i = 0 To UBound(priotydev) - 1

                ' MACs are compared as strings, so the winner is the first in ordinal order, not
                ' numeric order.
                If priotydev(i) < smallmacaddr Then
                    smallmacaddr = priotydev(i)
                End If
            Next

            insertupdate_pvsttablefor_priorityzero(tmpdevname1, tmpnxthopdev, spvlannum, smallmacaddr, nxthopdev_indx)

        End If



    End Sub


    ''' <summary>
    ''' Marks tmpnxthopdev's interface toward tmpdevname1 as its root port, but only when the device
    ''' owning smallmacaddr in switch_macaddr is tmpdevname1. Called once per neighbour, this leaves
    ''' at most one neighbour of tmpnxthopdev chosen for that device.
    ''' </summary>
    Private Sub insertupdate_pvsttablefor_priorityzero(ByVal tmpdevname1 As String, ByVal tmpnxthopdev As String, ByVal spvlannum As Integer, ByVal smallmacaddr As String, ByVal tmpdevind As Integer)
        Dim scmd As OleDbCommand
        Dim rd, rd1 As OleDbDataReader
        scmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
        scmd.Parameters.AddWithValue("?", If(smallmacaddr, ""))

        rd = scmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            If rd(0) = tmpdevname1 Then
                ' tmpdevind is tmpnxthopdev's index, so int_name here is tmpnxthopdev's own
                ' interface facing tmpdevname1.
                scmd = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, Connection)
                scmd.Parameters.AddWithValue("?", If(tmpdevname1, ""))

                rd1 = scmd.ExecuteReader()
                If rd1.HasRows Then
                    rd1.Read()
                    scmd = New OleDbCommand("insert into temppvst(devname,ports,rootport,vlannum) values(?,?," & True & "," & spvlannum & ")", Connection)
                    scmd.Parameters.AddWithValue("?", If(tmpnxthopdev, ""))
                    scmd.Parameters.AddWithValue("?", rd1(0))
                    scmd.ExecuteNonQuery()
                End If
                rd1.Close()

            End If
        End If
        rd.Close()

    End Sub


    ''' <summary>
    ''' s1 and s2 are "device#interface" for the two ends of a link between root neighbours. The end
    ''' whose switch has the lower PVST priority becomes designated; on equal priority, the lower
    ''' MAC string wins.
    ''' </summary>
    Private Sub InsertUpdateStpTableForPvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)
        'function to update the database 
        Dim strce1() As String = Split(s1, "#")

        Dim strce2() As String = Split(s2, "#")

        Dim rootswtch1 As String = strce1(0)
        Dim rootport1 As String = strce1(1)
        Dim rootswtch2 As String = strce2(0)
        Dim rootport2 As String = strce2(1)
        Dim desbid1, desbid2 As Long
        Dim scmd As OleDbCommand

        Dim rd As OleDbDataReader
        Dim mac1, mac2 As String
        ' A switch with no pvst_info row for the VLAN keeps priority 0, so it wins against any
        ' positive priority.
        scmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        scmd.Parameters.AddWithValue("?", rootswtch1)

        rd = scmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            desbid1 = rd(0)

        End If
        rd.Close()

        scmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        scmd.Parameters.AddWithValue("?", rootswtch2)

        rd = scmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            desbid2 = rd(0)

        End If


        rd.Close()

        'temppvst table will contain Devname,Interfacename,DesPort(yes or no),RootPort(yes or no) & VlanNumber
        If desbid1 < desbid2 Then
            ' The link is seen from both of its devices during the outer loop, so deleting before
            ' inserting keeps a single row per port. Example: priorities 4096 and 32768 mark the
            ' first end as designated both times.
            scmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
            scmd.Parameters.AddWithValue("?", rootswtch1)
            scmd.Parameters.AddWithValue("?", rootport1)
            scmd.ExecuteNonQuery()
            scmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
            scmd.Parameters.AddWithValue("?", rootswtch1)
            scmd.Parameters.AddWithValue("?", rootport1)
            scmd.ExecuteNonQuery()

        ElseIf desbid2 < desbid1 Then

            scmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
            scmd.Parameters.AddWithValue("?", rootswtch2)
            scmd.Parameters.AddWithValue("?", rootport2)
            scmd.ExecuteNonQuery()
            scmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
            scmd.Parameters.AddWithValue("?", rootswtch2)
            scmd.Parameters.AddWithValue("?", rootport2)
            scmd.ExecuteNonQuery()


        ElseIf desbid1 = desbid2 Then

            ' Equal priorities fall back to the MACs from functofndmacadd.
            mac1 = functofndmacadd(rootswtch1)
            mac2 = functofndmacadd(rootswtch2)
            ''''''''''''''''''''''''''''''''''''''''
            If mac1 < mac2 Then
                scmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum = " & vlannum, Connection)
                scmd.Parameters.AddWithValue("?", rootswtch1)
                scmd.Parameters.AddWithValue("?", rootport1)
                scmd.ExecuteNonQuery()
                scmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                scmd.Parameters.AddWithValue("?", rootswtch1)
                scmd.Parameters.AddWithValue("?", rootport1)
                scmd.ExecuteNonQuery()

            Else
                ' Equal MAC strings also land here, so the second end is chosen.
                scmd = New OleDbCommand("delete from temppvst where devname=? and ports=? and vlannum=" & vlannum, Connection)
                scmd.Parameters.AddWithValue("?", rootswtch2)
                scmd.Parameters.AddWithValue("?", rootport2)
                scmd.ExecuteNonQuery()
                scmd = New OleDbCommand("insert into temppvst(devname,ports,desport,vlannum) values(?,?," & True & "," & vlannum & ")", Connection)
                scmd.Parameters.AddWithValue("?", rootswtch2)
                scmd.Parameters.AddWithValue("?", rootport2)
                scmd.ExecuteNonQuery()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Inserts every non-'UA' link of the root switch into temppvst as both a root-switch row and a
    ''' designated port. It returns the next-hop device names in link order with an empty trailing
    ''' slot; with no links the array is a single empty slot and callers' loops do not run.
    ''' </summary>
    Private Function insert_pvsttable(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String, ByVal spvlannum As Integer) As String()
        Dim rd As OleDbDataReader
        Dim mithopname(0) As String
        Dim scmd1 As OleDbCommand

        scmd1 = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", Connection)
        rd = scmd1.ExecuteReader()
        Do While rd.Read()
            mithopname(UBound(mithopname)) = rd(1)
            'temppvst table will contain Devname,Interfacename,DesPort(yes or no),RootPort(yes or no) & VlanNumber
            scmd1 = New OleDbCommand("insert into temppvst(rootswitch,devname,ports,desport,vlannum) values(" & True & ",?,?," & True & "," & spvlannum & ")", Connection)
            scmd1.Parameters.AddWithValue("?", If(brdgdevname, ""))
            scmd1.Parameters.AddWithValue("?", rd(0))
            scmd1.ExecuteNonQuery()
            ReDim Preserve mithopname(UBound(mithopname) + 1)
        Loop
        rd.Close()

        Return mithopname
    End Function
    ''' <summary>
    ''' Returns the VLAN name that pvst_info stores for deviceused, or Nothing when there is no such
    ''' row.
    ''' </summary>
    Private Function functoret_vlanname(ByVal vlannum As Integer) As String


        Dim scmd As OleDbCommand
        Dim rd As OleDbDataReader

        scmd = New OleDbCommand("select vlan_name from pvst_info where vlan_num=" & vlannum & " and devname=?", Connection)
        scmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = scmd.ExecuteReader()


        If rd.HasRows Then

            rd.Read()

            functoret_vlanname = rd(0)

        End If

        rd.Close()


    End Function
    ''' <summary>
    ''' Reports whether VLAN vnum is configured on deviceused, looking up its device number in
    ''' SwitchDeviceTable first and then in the device table.
    ''' </summary>
    Private Function fnd_vlanexists(ByVal vnum As Integer) As Boolean

        Dim rd As OleDbDataReader
        Dim dev_index As Integer
        Dim scmd As OleDbCommand

        dev_index = 0


        scmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        scmd.Parameters.AddWithValue("?", If(deviceused, ""))

        rd = scmd.ExecuteReader()

        If rd.HasRows Then
            rd.Read()
            dev_index = rd(0)


        Else


            rd.Close()
            ' The fallback takes the first column of the device row as the index; if neither
            ' lookup finds the device, the index stays 0.
            scmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            scmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rd = scmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                dev_index = rd(0)
            End If


        End If

        rd.Close()


        ' VLAN 1 is reported as existing on every device without consulting vlan_info.
        If vnum = 1 Then

            fnd_vlanexists = True
            Exit Function

        End If
        'checking whether this vlan exists in this switch or not

        scmd = New OleDbCommand("select * from vlan_info where vlan_num=" & vnum & " and ref_dev=" & dev_index, Connection)
        ' Any vlan_info row for this VLAN and device index counts as existing.
        rd = scmd.ExecuteReader()

        If rd.HasRows Then
            rd.Read()
            fnd_vlanexists = True

        Else
            fnd_vlanexists = False

        End If

        rd.Close()


    End Function
End Module
