' Works out, for one VLAN, which ports of a simulated switch network become root ports and
' designated ports, and turns the outcome into a text table for the current device.
' proctosel_desport_forvstp first empties tempvstp and picks the root bridge by lowest bridge
' priority, with the lowest MAC as tiebreak. It then walks the links one and two hops away from
' that root and writes one tempvstp row per chosen port. Links between two of the root's
' neighbours are settled by insertupdatestptblforpvst, which compares priority and then MAC.
' functo_retvstpinfo reads tempvstp back, so the computation must run first for the same VLAN.
' Every query goes through the form's shared OleDb connection con.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the tempvstp rows for one VLAN. Each of the root's interfaces becomes designated,
    ''' each root neighbour gets root ports toward the root, and switches two hops out get a root
    ''' port toward whichever neighbour wins on priority and MAC.
    ''' </summary>
    Private Sub proctosel_desport_forvstp(ByVal vlannum As Integer)
        Dim rootswitch As String = ""
        Dim id, connected_id As Integer
        Dim x() As String
        Dim nextdevcommand As OleDbCommand
        Dim connreader As OleDbDataReader
        Dim connectedrootswitch As String
        Dim existing As Boolean
        Dim table_root, table_designated As String
        Dim z, z1, i As Integer
        Dim priority(0) As Long
        Dim macs(0) As String

        Dim tempquery As String
        ' Empties the table for every VLAN, not just this one, so each run starts from nothing and
        ' earlier results are discarded.
        tempquery = "delete * from tempvstp"
        Dim temp As OleDbCommand
        temp = New OleDbCommand(tempquery, con)
        temp.ExecuteNonQuery()


        ' The result has the form "name#mac", and only the name is used. When no root is found the
        ' name is empty, and the method returns after the delete, leaving tempvstp empty.
        Dim str As String = functofind_rootswitchforpvst(vlannum)
        Dim rootparts() As String
        rootparts = Split(str, "#")
        If UBound(rootparts) > 0 Then
            rootswitch = rootparts(0)
        End If

        id = functofnddevid(rootswitch)
        If rootswitch = "" Then
            Return
        End If

        ' x collects the root's neighbour names and always ends with one spare empty slot from the
        ' ReDim Preserve. For example, two neighbours give three slots, so the loops below run z =
        ' 0 to 1.
        ReDim x(0)

        nextdevcommand = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & id & " and next_dev<>'UA'", con)
        connreader = nextdevcommand.ExecuteReader
        While connreader.Read

            x(UBound(x)) = connreader.Item(1)
            Dim tempquery1 As String
            Dim ins As OleDbCommand

            ' Each linked root interface is stored with both rootswitch and desport set to True,
            ' under the root's name.
            tempquery1 = "insert into tempvstp(rootswitch,devname,ports,desport,vlannum) values" & "(" & True & ",?,?," & True & "," & vlannum & ")"

            ins = New OleDbCommand(tempquery1, con)
            ins.Parameters.AddWithValue("?", rootswitch)
            ins.Parameters.AddWithValue("?", connreader.Item(0))
            ins.ExecuteNonQuery()


            ReDim Preserve x(UBound(x) + 1)
        End While

        connreader.Close()
        ' For each direct neighbour of the root, every one of its links is classified by what sits
        ' at the far end.
        For z = 0 To UBound(x) - 1


            connected_id = functofnddevid(x(z))
            nextdevcommand = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & connected_id & " and next_dev<>'UA' order by next_dev", con)
            connreader = nextdevcommand.ExecuteReader

            While connreader.Read
                existing = False

                connectedrootswitch = connreader.Item(1)

                ' A link straight back to the root becomes this neighbour's root port. Two
                ' parallel links to the root would give two root port rows.
                If connectedrootswitch = rootswitch Then

                    Dim tempquery1 As String
                    Dim ins As OleDbCommand

                    tempquery1 = "insert into tempvstp(devname,ports,rootport,vlannum) values" & "(?,?," & True & "," & vlannum & ")"

                    ins = New OleDbCommand(tempquery1, con)
                    ins.Parameters.AddWithValue("?", x(z))
                    ins.Parameters.AddWithValue("?", connreader.Item(0))
                    ins.ExecuteNonQuery()
                Else

                    ' The far end is another root neighbour, so the two sides of this link compete
                    ' for the designated role.
                    For z1 = 0 To UBound(x) - 1


                        If connectedrootswitch = x(z1) Then

                            ' Packs "device#interface" for both ends, e.g. "sw2#p3" and "sw3#p1".
                            ' Each such link is met once from each side with the arguments
                            ' swapped. Because the callee deletes before it inserts, the winner
                            ' keeps a single row.
                            table_root = x(z) & "#" & connreader.Item(0)
                            table_designated = connectedrootswitch & "#" & connreader.Item(2)
                            insertupdatestptblforpvst(table_root, table_designated, vlannum)
                            existing = True

                            Exit For
                        End If
                    Next

                    ' The far end is two hops from the root. Its own links decide whether x(z) is
                    ' its preferred path toward the root.
                    If Not (existing) Then
                        ReDim priority(0)
                        ReDim macs(0)

                        connected_id = functofnddevid(connreader.Item(1))
                        Dim cmd1 As New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & connected_id & " and next_dev<>'UA' order by next_dev", con)

                        Dim reader1 As OleDbDataReader = cmd1.ExecuteReader

                        ' Scans the peer's links. Each far end that is a root neighbour with a
                        ' vstp_details_temp row for this VLAN adds its priority and MAC to
                        ' priority and macs at the same index.
                        While reader1.Read

                            For z1 = 0 To UBound(x) - 1


                                ' The comparison is made against the whole neighbour list, and
                                ' Exit For stops after the first match for this link.
                                If reader1.Item(1) = x(z1) Then

                                    Dim cmd2 As New OleDbCommand("select dev_name from vstp_details_temp where dev_name=? and vlan_id=" & vlannum, con)
                                    cmd2.Parameters.AddWithValue("?", reader1.Item(1))
                                    Dim reader2 As OleDbDataReader
                                    reader2 = cmd2.ExecuteReader
                                    If reader2.HasRows Then

                                        reader2.Read()
                                        priority(UBound(priority)) = func_tofindpriority(reader1.Item(1), vlannum)

                                        ReDim Preserve priority(UBound(priority) + 1)
                                        macs(UBound(macs)) = functofndmacadd(reader1.Item(1))
                                        ReDim Preserve macs(UBound(macs) + 1)
                                        reader2.Close()
                                        Exit For
                                    End If
                                    reader2.Close()
                                End If
                            Next
                            ' The peer's link back to x(z) makes x(z)'s interface, taken from
                            ' next_interface_name, a designated port on x(z).
                            If reader1.Item(1) = x(z) Then

                                Dim tempquery1 As String
                                Dim ins As OleDbCommand

                                tempquery1 = "insert into tempvstp(devname,ports,desport,vlannum) values" & "(?,?," & True & "," & vlannum & ")"

                                ins = New OleDbCommand(tempquery1, con)
                                ins.Parameters.AddWithValue("?", reader1.Item(1))
                                ins.Parameters.AddWithValue("?", reader1.Item(2))
                                ins.ExecuteNonQuery()

                            End If
                        End While
                        reader1.Close()
                        Dim lowest_priority As Long
                        ' If no candidate was collected, priority(0) still holds the 0 from ReDim,
                        ' so lowest_priority is 0.
                        lowest_priority = priority(0)
                        For i = 0 To UBound(priority) - 1
                            If priority(i) < lowest_priority Then
                                lowest_priority = priority(i)
                            End If
                        Next


                        ' Both 0 (nothing collected, or a missing priority row read as 0) and
                        ' 32768 take this path. Here the lowest MAC among all collected candidates
                        ' decides, whatever their priority.
                        If lowest_priority = 0 Or lowest_priority = 32768 Then


                            lowest_priority = 32768



                            ' MACs are compared as text, e.g. "00:11" sorts before "00:12", so the
                            ' smaller string wins.
                            connectedrootswitch = macs(0)
                            For i = 0 To UBound(macs) - 1
                                If macs(i) < connectedrootswitch Then
                                    connectedrootswitch = macs(i)
                                End If
                            Next
                            ' Maps the winning MAC back to its device. Only when that device is
                            ' x(z) does the peer get a root port toward it.
                            cmd1 = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                            cmd1.Parameters.AddWithValue("?", If(connectedrootswitch, ""))
                            reader1 = cmd1.ExecuteReader
                            If reader1.HasRows Then
                                reader1.Read()
                                If reader1.Item(0) = x(z) Then

                                    ' connected_id now holds the peer's id from the lookup above,
                                    ' so this finds the peer's interface that faces x(z).
                                    Dim cmd2 As New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & connected_id, con)
                                    cmd2.Parameters.AddWithValue("?", x(z))
                                    Dim reader2 As OleDbDataReader


                                    reader2 = cmd2.ExecuteReader
                                    If reader2.HasRows Then

                                        reader2.Read()
                                        Dim tempquery1 As String
                                        Dim ins As OleDbCommand

                                        tempquery1 = "insert into tempvstp(devname,ports,rootport,vlannum) values" & "(?,?," & True & "," & vlannum & ")"

                                        ins = New OleDbCommand(tempquery1, con)
                                        ' connreader.Item(1) is the peer's name, so the root port
                                        ' row belongs to the peer, not to x(z).
                                        ins.Parameters.AddWithValue("?", connreader.Item(1))
                                        ins.Parameters.AddWithValue("?", reader2.Item(0))
                                        ins.ExecuteNonQuery()

                                    End If
                                    reader2.Close()


                                End If

                            End If
                            reader1.Close()

                        Else


                            ' Only candidates sharing the lowest priority compete, and the lowest
                            ' MAC among them wins. For example, priorities 4096, 8192 and 4096
                            ' leave the first and third to compare MACs.
                            connectedrootswitch = ""
                            For i = 0 To UBound(priority) - 1
                                If priority(i) = lowest_priority And (connectedrootswitch = "" Or macs(i) < connectedrootswitch) Then
                                    connectedrootswitch = macs(i)
                                End If
                            Next
                            ' Compares MACs directly rather than mapping the winner back to a
                            ' device name as the other branch does.
                            If connectedrootswitch = functofndmacadd(x(z)) Then


                                Dim cmd2 As New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & connected_id, con)
                                cmd2.Parameters.AddWithValue("?", x(z))
                                reader1 = cmd2.ExecuteReader
                                If reader1.HasRows Then
                                    reader1.Read()
                                    Dim tempquery1 As String
                                    Dim ins As OleDbCommand

                                    tempquery1 = "insert into tempvstp(devname,ports,rootport,vlannum) values" & "(?,?," & True & "," & vlannum & ")"


                                    ins = New OleDbCommand(tempquery1, con)
                                    ins.Parameters.AddWithValue("?", connreader.Item(1))
                                    ins.Parameters.AddWithValue("?", reader1.Item(0))
                                    ins.ExecuteNonQuery()
                                End If
                                reader1.Close()

                            End If




                        End If
                    End If

                End If


            End While
            connreader.Close()

        Next

    End Sub

    ''' <summary>
    ''' Returns the device's bridge priority for the VLAN as an untyped Object. When there is no row
    ''' it returns Nothing, which becomes 0 once stored in the caller's Long array.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, ByVal vlannum As Integer)
        Dim priority
        Dim cmd As New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", If(tdevname, ""))
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            priority = reader.Item(0)

        End If
        reader.Close()
        Return priority


    End Function

    ''' <summary>
    ''' Returns the first device, in any VLAN, whose bridge priority equals the given value, or
    ''' Nothing when none matches.
    ''' </summary>
    Private Function functofinddevnameforvstp(ByVal priority As Long) As String
        Dim cmd As New OleDbCommand("select dev_name from vstp_details_pmt where bridge_priority=" & priority, con)
        Dim reader As OleDbDataReader
        Dim devname As String
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devname = reader.Item(0)

        End If
        reader.Close()
        Return devname


    End Function
    ''' <summary>
    ''' Settles one link between two root neighbours. The side with the lower priority, or on equal
    ''' priority the lower MAC, gets its interface stored as a designated port. The losing side gets
    ''' no row here.
    ''' </summary>
    Private Sub insertupdatestptblforpvst(ByVal s1 As String, ByVal s2 As String, ByVal vlannum As Integer)

        Dim x() As String
        Dim y() As String


        ' Both arguments must contain "#". Without it, x(1) or y(1) raises an index error.
        x = Split(s1, "#")
        y = Split(s2, "#")
        Dim rootdev, rootinterface, designatedswitch, designatedinterface As String
        Dim prio, prio1 As Long
        Dim priority1, priority2 As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader

        rootdev = x(0)
        rootinterface = x(1)
        designatedswitch = y(0)
        designatedinterface = y(1)

        ' A device with no priority row for the VLAN leaves its priority at 0, which then beats
        ' any stored value.
        cmd = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", rootdev)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            prio = reader.Item(0)
        End If
        reader.Close()

        cmd = New OleDbCommand("select bridge_priority from vstp_details_pmt where dev_name=? and vlan_id=" & vlannum, con)
        cmd.Parameters.AddWithValue("?", designatedswitch)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            prio1 = reader.Item(0)
        End If
        reader.Close()

        ' Deleting before inserting replaces any earlier row for that interface, so repeated
        ' visits of the same link do not pile up rows.
        If prio < prio1 Then

            cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, con)
            cmd.Parameters.AddWithValue("?", rootdev)
            cmd.Parameters.AddWithValue("?", rootinterface)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values" & "(?,?," & True & "," & vlannum & ")", con)
            cmd.Parameters.AddWithValue("?", rootdev)
            cmd.Parameters.AddWithValue("?", rootinterface)
            cmd.ExecuteNonQuery()
        ElseIf prio1 < prio Then

            cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, con)
            cmd.Parameters.AddWithValue("?", designatedswitch)
            cmd.Parameters.AddWithValue("?", designatedinterface)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values" & "(?,?," & True & "," & vlannum & ")", con)
            cmd.Parameters.AddWithValue("?", designatedswitch)
            cmd.Parameters.AddWithValue("?", designatedinterface)
            cmd.ExecuteNonQuery()
        ElseIf prio = prio1 Then

            'if mac address is less
            priority1 = functofndmacadd(rootdev)

            priority2 = functofndmacadd(designatedswitch)

            ' Equal MACs fall to the Else branch, so a complete tie goes to the designatedswitch
            ' side.
            If priority1 < priority2 Then
                cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum = " & vlannum, con)
                cmd.Parameters.AddWithValue("?", rootdev)
                cmd.Parameters.AddWithValue("?", rootinterface)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values" & "(?,?," & True & "," & vlannum & ")", con)
                cmd.Parameters.AddWithValue("?", rootdev)
                cmd.Parameters.AddWithValue("?", rootinterface)
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("delete from tempvstp where devname=? and ports=? and vlannum=" & vlannum, con)
                cmd.Parameters.AddWithValue("?", designatedswitch)
                cmd.Parameters.AddWithValue("?", designatedinterface)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("insert into tempvstp(devname,ports,desport,vlannum) values" & "(?,?," & True & "," & vlannum & ")", con)
                cmd.Parameters.AddWithValue("?", designatedswitch)
                cmd.Parameters.AddWithValue("?", designatedinterface)
                cmd.ExecuteNonQuery()


            End If
        End If
    End Sub


    ''' <summary>
    ''' Finds the VLAN's root bridge and returns "name#mac". Lowest bridge priority wins, and when
    ''' several devices share it, the lowest MAC string decides.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(ByVal vlnum As Integer) As String

        Dim str As String
        Dim devid, count As Integer
        Dim priority As Long
        Dim rootdev As String = ""
        Dim rootdevmacadd As String = ""
        Dim i As Integer
        Dim tempmacadd As String
        Dim rootdev_arr(0) As String

        Dim tempmacarr(0) As String
        ' Takes the first vstp_details_temp row whose priority equals the minimum in
        ' vstp_details_pmt. With no such row, rootdev stays empty and priority stays 0.
        str = "select dev_num,dev_name,bridge_priority from vstp_details_temp where vlan_id=" & vlnum & " and bridge_priority=(select min(bridge_priority) from vstp_details_pmt where vlan_id=" & vlnum & ")"

        Dim cmd As New OleDbCommand(str, con)
        Dim count1 As Integer
        Dim reader As OleDbDataReader
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devid = reader.Item(0)
            rootdev = reader.Item(1)
            priority = reader.Item(2)

        End If
        reader.Close()

        ' The number of devices holding that priority decides whether a MAC tiebreak is needed.
        cmd = New OleDbCommand("select count(bridge_priority) from vstp_details_pmt where bridge_priority=" & priority & " and vlan_id=" & vlnum, con)
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            count = reader.Item(0)
        End If
        reader.Close()
        ' With a count of 0 the values from the first query are kept, and the MAC part stays
        ' empty.
        If count = 0 Then


        ElseIf count > 1 Then
            ' Gathers every device at the lowest priority, again with one spare slot at the end of
            ' rootdev_arr.
            cmd = New OleDbCommand("select dev_name from vstp_details_pmt where vlan_id=" & vlnum & " and bridge_priority=" & priority, con)
            reader = cmd.ExecuteReader
            While reader.Read
                rootdev_arr(UBound(rootdev_arr)) = reader.Item(0)
                ReDim Preserve rootdev_arr(UBound(rootdev_arr) + 1)
                count1 = count1 + 1
            End While
            reader.Close()

            If count1 = 1 Then


                rootdev = rootdev_arr(0)
                cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                cmd.Parameters.AddWithValue("?", rootdev)
                reader = cmd.ExecuteReader
                If reader.HasRows Then
                    reader.Read()
                    rootdevmacadd = reader.Item(0)
                End If
                reader.Close()

            Else

                ' Fetches each candidate's MAC into tempmacarr at the same index as its name.
                For i = 0 To UBound(rootdev_arr) - 1
                    cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
                    cmd.Parameters.AddWithValue("?", rootdev_arr(i))
                    reader = cmd.ExecuteReader
                    If reader.HasRows Then
                        reader.Read()
                        tempmacarr(UBound(tempmacarr)) = reader.Item(0)
                    End If
                    reader.Close()
                    ReDim Preserve tempmacarr(UBound(tempmacarr) + 1)


                Next

                ' Keeps the smallest MAC string and maps it back to a device name through
                ' switch_macaddr.
                rootdevmacadd = tempmacarr(0)
                For i = 0 To UBound(tempmacarr) - 1
                    If tempmacarr(i) < rootdevmacadd Then
                        rootdevmacadd = tempmacarr(i)
                    End If
                Next
                cmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                cmd.Parameters.AddWithValue("?", If(rootdevmacadd, ""))
                reader = cmd.ExecuteReader
                If reader.HasRows Then
                    reader.Read()
                    rootdev = reader.Item(0)
                End If
                reader.Close()
            End If

        ElseIf count = 1 Then



            ' With a single lowest-priority device, only its MAC is looked up.
            cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
            cmd.Parameters.AddWithValue("?", rootdev)
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                rootdevmacadd = reader.Item(0)
            End If
            reader.Close()


        End If

        ' For example, "sw1" with MAC "00:11" yields "sw1#00:11", which the caller splits on "#".
        tempmacadd = rootdev & "#" & rootdevmacadd
        Return tempmacadd


    End Function
    ''' <summary>
    ''' Looks the name up in stp_details_pmt and returns 0 when there is no row. Callers then query
    ''' interfaces with dev_num 0.
    ''' </summary>
    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim cmd As New OleDbCommand("select dev_num from stp_details_pmt where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", If(dev_name, ""))
        Dim reader As OleDbDataReader
        Dim devnum As Integer
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devnum = reader.Item(0)

        End If
        reader.Close()
        Return devnum
    End Function

    ''' <summary>
    ''' Renders the spanning tree port table for system_device and the VLAN in commands(4). Ports
    ''' with a tempvstp row come first, followed by the device's other linked ports.
    ''' </summary>
    Private Function functo_retvstpinfo() As String
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim s As String
        Dim table_port, table_desport, table_roleinfo As String
        Dim table_priority As Long
        Dim table1_desfordesignatedports As String
        Dim devid As Integer
        Dim desport() As String

        ' system_device is used as a LIKE pattern and the first match is taken. If nothing
        ' matches, devid stays 0.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", If(system_device, ""))
        reader = cmd.ExecuteReader

        If reader.HasRows Then
            reader.Read()

            devid = reader.Item(0)

        End If
        reader.Close()

        ReDim desport(0)
        Dim m As Integer
        table_desport = ""
        table_roleinfo = ""
        table1_desfordesignatedports = ""
        table_port = ""
        ' commands(4) is the VLAN number. Val turns non-numeric text into 0, which matches no
        ' computed rows.
        s = "Spanning tree interface parameters for VLAN " & commands(4) & vbNewLine
        s = s & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbNewLine
        ' The designated bridge ID column always shows this device's own MAC on every line.
        table1_desfordesignatedports = functofndmacadd(system_device)

        cmd = New OleDbCommand("select * from tempvstp where devname=? and vlannum=?", con)
        cmd.Parameters.AddWithValue("?", If(system_device, ""))
        cmd.Parameters.AddWithValue("?", Val(commands(4)))
        reader = cmd.ExecuteReader()
        While reader.Read()

            ' Columns are read by position, so this relies on ports, rootport and desport being
            ' the third, fourth and fifth columns of tempvstp.
            table_port = reader.Item(2) & ".0"
            table_priority = findportpriority(reader.Item(2))
            Dim roothelp As Boolean
            Dim deshelp As Boolean
            roothelp = reader.Item(3)
            deshelp = reader.Item(4)
            ' The root port flag is checked first, so a row with both flags set shows as RP.
            If roothelp = True Then
                table_roleinfo = "RP"
                table_desport = "FWD"
            ElseIf deshelp = True Then
                table_roleinfo = "DESG"
                table_desport = "FWD"
            End If

            ' The computed role is printed only when findnextdevexistin_samevlan accepts the port.
            ' Otherwise the line shows BLK and DIS.
            If findnextdevexistin_samevlan(reader.Item(2), devid) Then
                ' Columns are padded to widths 13, 9, 20, 22, 11 and 7. For example, "p12.0" gets
                ' 8 spaces to reach 13. Text at or beyond a width gives Space a negative count,
                ' which it rejects with an exception. The port cost is fixed at "19".
                s = s & table_port & Space(13 - Len(table_port)) & table_priority & Space(9 - Len(CStr(table_priority))) & table_priority & Space(20 - Len(CStr(table_priority))) & table1_desfordesignatedports & Space(22 - Len(table1_desfordesignatedports)) & "19" & Space(11 - Len("19")) & table_desport & Space(7 - Len(table_desport)) & table_roleinfo & vbNewLine
            Else
                s = s & table_port & Space(13 - Len(table_port)) & table_priority & Space(9 - Len(CStr(table_priority))) & table_priority & Space(20 - Len(CStr(table_priority))) & table1_desfordesignatedports & Space(22 - Len(table1_desfordesignatedports)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbNewLine
            End If

        End While
        reader.Close()

        ' Lists every linked interface of the device so the loop below can find ports that
        ' received no row.
        cmd = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'UA'", con)
        Dim nextinter_spanningreader As OleDbDataReader
        nextinter_spanningreader = cmd.ExecuteReader
        While nextinter_spanningreader.Read
            desport(UBound(desport)) = nextinter_spanningreader.Item(0)
            ReDim Preserve desport(UBound(desport) + 1)
        End While

        nextinter_spanningreader.Close()
        ' Linked ports with no tempvstp row for this device and VLAN are listed as blocked.
        For m = 0 To UBound(desport) - 1


            Dim cmd1 As New OleDbCommand("select ports from tempvstp where devname=? and ports=? and vlannum=?", con)
            cmd1.Parameters.AddWithValue("?", If(system_device, ""))
            cmd1.Parameters.AddWithValue("?", desport(m))
            cmd1.Parameters.AddWithValue("?", Val(commands(4)))
            reader = cmd1.ExecuteReader
            If Not (reader.HasRows) Then
                reader.Read()
                table_port = desport(m)
                table_priority = findportpriority(table_port)
                table_port = desport(m) + ".0"
                s = s & table_port & Space(13 - Len(table_port)) & table_priority & Space(9 - Len(CStr(table_priority))) & table_priority & Space(20 - Len(CStr(table_priority))) & table1_desfordesignatedports & Space(22 - Len(table1_desfordesignatedports)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbNewLine
            End If
            reader.Close()

        Next
        ' Assigning to the function name sets the return value to the finished table text.
        functo_retvstpinfo = s

    End Function


End Class
