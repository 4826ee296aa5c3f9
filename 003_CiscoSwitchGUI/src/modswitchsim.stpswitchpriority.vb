' Builds a simulated spanning tree in database tables and renders one switch's spanning-tree
' summary as text. remove_redundant_connection rebuilds temptbl from swiptbl so that each device
' keeps one link per neighbour. It uses functofinddevandintname and the checkfor_switchpriority
' pair to pick which parallel link survives. The other routines write root-switch, root-port and
' designated-port rows into tempstp, with the winner chosen by switch priority and then by bridge
' MAC string; 32768 and 128 are the default switch and port priorities. display_stpsummary and
' functoret_otherstpdet build their output in the shared buffer1 string, and all queries run on
' the shared Connection.
Imports System
Imports System.Data.Odbc
Imports System.Data.oledb
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Partial Module modswitchsim
    'checking for priority vals,if not checking mac addrs and set port as root port if it belongs to device straight away

    Private Sub checkfor_priorityandmacaddress(ByVal tmppriority() As Long, ByVal tmpmacaddr() As String, ByVal tmpdevname1 As String, ByVal tmpdevind As Integer, ByVal tmpnxthopdevname As String)
        Dim tmpcmd As OleDbCommand
        Dim tmpdevname As String
        Dim tmp123 As OleDbDataReader
        Dim tmp1234 As OleDbDataReader
        Dim tmp6, tmpstr As String
        Dim tmp5 As Long
        Dim i As Integer
        tmpstr = ""
        ' The scan stops at UBound - 1, so the last slot is left out, as in the arrays this module
        ' builds with a spare empty slot at the end. Index 0 seeds the minimum. Example: {4096,
        ' 32768, 0}, where the 0 is the spare slot, gives 4096.
        tmp5 = tmppriority(0)
        For i = 0 To UBound(tmppriority) - 1
            If tmppriority(i) < tmp5 Then
                tmp5 = tmppriority(i)
            End If
        Next
        ' A lowest value of 0 or 32768 does not decide the root. In that case the smallest MAC
        ' string in tmpmacaddr, compared as text and with the same last-slot rule, picks the
        ' device instead.
        If tmp5 = 0 Or tmp5 = 32768 Then
            tmp5 = 32768
            tmp6 = tmpmacaddr(0)
            For i = 0 To UBound(tmpmacaddr) - 1
                If tmpmacaddr(i) < tmp6 Then
                    tmp6 = tmpmacaddr(i)
                End If
            Next
            ' A root port is written only when the owner of that MAC is tmpdevname1. It takes the
            ' int_name of the first temptbl row with ref tmpdevind whose next hop is tmpdevname1
            ' and records it under tmpnxthopdevname.
            tmpcmd = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
            addsqlparam(tmpcmd, tmp6)
            tmp123 = tmpcmd.ExecuteReader
            If tmp123.HasRows Then
                tmp123.Read()
                If tmp123(0) = tmpdevname1 Then
                    tmpcmd = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, Connection)
                    addsqlparam(tmpcmd, tmpdevname1)
                    tmp1234 = tmpcmd.ExecuteReader
                    If tmp1234.HasRows Then
                        tmp1234.Read()
                        ' The Boolean is concatenated into the SQL text as the literal True for
                        ' rootport, while the two ? markers take the device name and then the
                        ' port.
                        tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                        addsqlparam(tmpcmd, tmpnxthopdevname)
                        addsqlparam(tmpcmd, tmp1234(0))
                        tmpcmd.ExecuteNonQuery()
                    End If
                    tmp1234.Close()
                End If
            End If
            tmp123.Close()
        Else
            ' Here the device is found by the lowest priority value itself, and the link is read
            ' from swiptbl rather than temptbl. The row written has the same form as in the MAC
            ' branch.
            tmpdevname = functofinddevname(tmp5)
            If tmpdevname = tmpdevname1 Then
                tmpcmd = New OleDbCommand("select int_name,next_hop_intname from " & swiptbl & " where next_hop_devname=? and ref=" & tmpdevind, Connection)
                addsqlparam(tmpcmd, tmpdevname1)
                tmp123 = tmpcmd.ExecuteReader
                If tmp123.HasRows Then
                    tmp123.Read()
                    tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                    addsqlparam(tmpcmd, tmpnxthopdevname)
                    addsqlparam(tmpcmd, tmp123(0))
                    tmpcmd.ExecuteNonQuery()
                End If
                tmp123.Close()
            End If
        End If
    End Sub
    'it serches priority of root devid and returns corresponding devname

    Private Function functofinddevname(ByVal priority As Long) As String
        Dim tmpcmd As OleDbCommand
        Dim tmp123 As OleDbDataReader
        ' Returns devname from the first stp_info row whose port_priority equals the argument;
        ' with no match the result stays Nothing.
        tmpcmd = New OleDbCommand("select devname from stp_info where port_priority=" & priority, Connection)
        tmp123 = tmpcmd.ExecuteReader
        If tmp123.HasRows Then
            tmp123.Read()
            functofinddevname = tmp123(0)
        End If
        tmp123.Close()
    End Function

    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim tmpcmd As OleDbCommand
        Dim tmp123 As OleDbDataReader
        ' A device without an stp_info row gets 32768, the default bridge priority.
        tmpcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", Connection)
        addsqlparam(tmpcmd, tmpdevname)
        tmp123 = tmpcmd.ExecuteReader
        If tmp123.HasRows Then
            tmp123.Read()
            findswitchpriority = tmp123(0)
        Else
            findswitchpriority = 32768
        End If
        tmp123.Close()
    End Function

    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)
        Dim tmpstrsplt(), tmpstrsplt1() As String
        Dim tmpdevname, tmpdevint, tmpdevname1, tmpdevint1 As String
        Dim tmppriority, tmppriority1 As Long
        Dim tmpbrdgmacaddr, tmpbrdgmacaddr1 As String
        Dim tmpcmd As OleDbCommand
        Dim tmp123 As OleDbDataReader
        ' s1 and s2 are the two ends of one link, each as "device#interface", and each needs a '#'
        ' for index 1 to exist. Example: "SW1#Fa0/1" gives device SW1 and port Fa0/1.
        tmpstrsplt = Split(s1, "#")
        tmpstrsplt1 = Split(s2, "#")
        tmpdevname = tmpstrsplt(0)
        tmpdevint = tmpstrsplt(1)
        tmpdevname1 = tmpstrsplt1(0)
        tmpdevint1 = tmpstrsplt1(1)
        ' A device without an stp_info row keeps the Long default 0, so it wins the comparison
        ' below.
        tmpcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", Connection)
        addsqlparam(tmpcmd, tmpdevname)
        tmp123 = tmpcmd.ExecuteReader
        If tmp123.HasRows Then
            tmp123.Read()
            tmppriority = tmp123(0)
        End If
        tmp123.Close()
        tmpcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", Connection)
        addsqlparam(tmpcmd, tmpdevname1)
        tmp123 = tmpcmd.ExecuteReader
        If tmp123.HasRows Then
            tmp123.Read()
            tmppriority1 = tmp123(0)
        End If
        tmp123.Close()
        ' The end with the lower switch priority gets the designated port. Any tempstp row for
        ' that device and port is deleted first, so the pair ends with exactly one row flagged
        ' desport. Example: priorities 4096 and 32768 mark s1's port.
        If tmppriority < tmppriority1 Then
            tmpcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", Connection)
            addsqlparam(tmpcmd, tmpdevname)
            addsqlparam(tmpcmd, tmpdevint)
            tmpcmd.ExecuteNonQuery()
            tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
            addsqlparam(tmpcmd, tmpdevname)
            addsqlparam(tmpcmd, tmpdevint)
            tmpcmd.ExecuteNonQuery()
        ElseIf tmppriority1 < tmppriority Then
            tmpcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", Connection)
            addsqlparam(tmpcmd, tmpdevname1)
            addsqlparam(tmpcmd, tmpdevint1)
            tmpcmd.ExecuteNonQuery()
            tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
            addsqlparam(tmpcmd, tmpdevname1)
            addsqlparam(tmpcmd, tmpdevint1)
            tmpcmd.ExecuteNonQuery()
        ElseIf tmppriority = tmppriority1 Then
            ' On equal priorities the lower bridge MAC string wins. Equal MAC strings fall to the
            ' Else branch and mark s2's port.
            tmpbrdgmacaddr = functofndmacadd(tmpdevname)
            tmpbrdgmacaddr1 = functofndmacadd(tmpdevname1)
            If tmpbrdgmacaddr < tmpbrdgmacaddr1 Then
                tmpcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", Connection)
                addsqlparam(tmpcmd, tmpdevname)
                addsqlparam(tmpcmd, tmpdevint)
                tmpcmd.ExecuteNonQuery()
                tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
                addsqlparam(tmpcmd, tmpdevname)
                addsqlparam(tmpcmd, tmpdevint)
                tmpcmd.ExecuteNonQuery()
            Else
                tmpcmd = New OleDbCommand("delete from tempstp where devname=? and ports=?", Connection)
                addsqlparam(tmpcmd, tmpdevname1)
                addsqlparam(tmpcmd, tmpdevint1)
                tmpcmd.ExecuteNonQuery()
                tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
                addsqlparam(tmpcmd, tmpdevname1)
                addsqlparam(tmpcmd, tmpdevint1)
                tmpcmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    'it takes in devid and returns list of root port devnames

    Private Function functo_retnexthopdevnames(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String) As String()
        Dim tmpstrarry() As String
        ReDim tmpstrarry(0)
        Dim tmpcmd As OleDbCommand
        Dim tmp123 As OleDbDataReader
        ' Each temptbl link of device number brdgdev_ind becomes a tempstp row that flags
        ' brdgdevname as root switch with that port designated. The link's next-hop device name is
        ' added to the result.
        tmpcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", Connection)
        tmp123 = tmpcmd.ExecuteReader
        While tmp123.Read()
            tmpstrarry(UBound(tmpstrarry)) = tmp123(1)
            tmpcmd = New OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", Connection)
            addsqlparam(tmpcmd, brdgdevname)
            addsqlparam(tmpcmd, tmp123(0))
            tmpcmd.ExecuteNonQuery()
            ' The array grows after every row, so the returned array always ends with one empty
            ' slot; with no links it is that single slot. Callers must read indices 0 to UBound -
            ' 1.
            ReDim Preserve tmpstrarry(UBound(tmpstrarry) + 1)
        End While
        tmp123.Close()
        Return tmpstrarry
    End Function

    Private Sub remove_redundant_connection()
        Dim tmpstrarry() As String
        Dim tmpdevname As String
        Dim mystr() As String
        Dim tmpcmd As OleDbCommand
        Dim tmp123, tmp1234 As OleDbDataReader
        Dim tmpsw As Boolean
        Dim m As Integer
        ' temptbl is rebuilt from scratch on every call, so its old rows never mix with the new
        ' copy from swiptbl.
        tmpcmd = New OleDbCommand("delete * from temptbl", Connection)
        tmpcmd.ExecuteNonQuery()
        ' Devices are walked in devnum, then devname order. For each device, tmpstrarry collects
        ' the next-hop names already seen and is reset per device.
        tmpcmd = New OleDbCommand("select devnum,devname from stp_info order by devnum,devname", Connection)
        tmp123 = tmpcmd.ExecuteReader
        While tmp123.Read()
            ' ref is bound to the devnum of the outer row.
            tmpcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & swiptbl & " where ref=? and next_hop_devname<>'UA'", Connection)
            addsqlparam(tmpcmd, tmp123(0))
            tmp1234 = tmpcmd.ExecuteReader
            ReDim tmpstrarry(0)
            While tmp1234.Read()
                tmpsw = False
                ' A next hop seen before means parallel links between the same two devices. The
                ' earlier temptbl row is then replaced by the one link chosen by
                ' functofinddevandintname, whose result is "neighbour port#own port", so mystr(1)
                ' becomes int_name and mystr(0) becomes next_hop_intname. A third parallel link
                ' repeats the replacement, so the pair still ends with one row. For the first link
                ' the loop does not run.
                For m = 0 To UBound(tmpstrarry) - 1
                    tmpsw = False
                    If UBound(tmpstrarry) > 0 Then
                        If tmp1234(1) = tmpstrarry(m) Then
                            tmpdevname = functofinddevandintname(tmp1234(1), tmp123(1))
                            mystr = Split(tmpdevname, "#")
                            tmpcmd = New OleDbCommand("delete from temptbl where next_hop_devname=? and ref=?", Connection)
                            addsqlparam(tmpcmd, tmp1234(1))
                            addsqlparam(tmpcmd, tmp123(0))
                            tmpcmd.ExecuteNonQuery()
                            tmpcmd = New OleDbCommand("insert into temptbl(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?,?)", Connection)
                            addsqlparam(tmpcmd, mystr(1))
                            addsqlparam(tmpcmd, tmp1234(1))
                            addsqlparam(tmpcmd, mystr(0))
                            addsqlparam(tmpcmd, tmp123(0))
                            tmpcmd.ExecuteNonQuery()
                            tmpsw = True
                            Exit For
                        End If
                    End If
                Next
                ' The name goes into the spare last slot before the array grows, so the duplicate
                ' scan only covers earlier links of this device.
                tmpstrarry(UBound(tmpstrarry)) = tmp1234(1)
                ' A link to a new neighbour is copied unchanged, with ref set to the device
                ' number.
                If tmpsw = False Then
                    tmpcmd = New OleDbCommand("insert into temptbl(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?,?)", Connection)
                    addsqlparam(tmpcmd, tmp1234(0))
                    addsqlparam(tmpcmd, tmp1234(1))
                    addsqlparam(tmpcmd, tmp1234(2))
                    addsqlparam(tmpcmd, tmp123(0))
                    tmpcmd.ExecuteNonQuery()
                End If
                ReDim Preserve tmpstrarry(UBound(tmpstrarry) + 1)
            End While
            tmp1234.Close()
        End While
        tmp123.Close()
    End Sub
    'it takes in nxthop devname and current devname and returns devname of the last bridge and interface name corresponding to direct link

    Private Function functofinddevandintname(ByVal devname As String, ByVal devname1 As String) As String
        Dim tmpmacaddr, tmpmacaddr1 As String
        Dim tmpdev_ind As Integer
        Dim tmpstr As String
        ' The device with the lower MAC string, compared as text, decides the link from its own
        ' port priorities and interface names; equal MACs let devname1 decide. Both branches
        ' return "port on devname#port on devname1", where devname is the neighbour passed in.
        tmpmacaddr = find_macaddressof_switch(devname)
        tmpmacaddr1 = find_macaddressof_switch(devname1)
        If tmpmacaddr < tmpmacaddr1 Then
            tmpdev_ind = functofnddevid(devname)
            tmpstr = checkfor_switchpriority(devname, devname1, tmpdev_ind)
            Return tmpstr
        Else
            tmpdev_ind = functofnddevid(devname1)
            tmpstr = checkfor_switchpriority1(devname, devname1, tmpdev_ind)
            Return tmpstr
        End If
    End Function
    'it takes in bridge name and returns corresponding devid

    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim tmpcmd As OleDbCommand
        Dim tmp123 As OleDbDataReader
        ' Returns 0 when the device has no stp_info row, because the Integer result is never
        ' assigned.
        tmpcmd = New OleDbCommand("select devnum from stp_info where devname=?", Connection)
        addsqlparam(tmpcmd, dev_name)
        tmp123 = tmpcmd.ExecuteReader
        If tmp123.HasRows Then
            tmp123.Read()
            functofnddevid = tmp123(0)
        End If
        tmp123.Close()
    End Function
    'it takes in both bridge names and returns port no of the last bridge that forms a direct connection to the current bridge connected to nxthop device

    Private Function checkfor_switchpriority(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim tmpcmd, tmpcmd1 As OleDbCommand
        Dim tmp123, tmp1234 As OleDbDataReader
        Dim tmpsw As Boolean = False
        Dim tmppriority() As Long
        ReDim tmppriority(0)
        ' tmpdevind is devname's number, so this lists devname's interfaces that lead to devname1,
        ' one per parallel link.
        tmpcmd = New OleDbCommand("select int_name from " & swiptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", Connection)
        addsqlparam(tmpcmd, devname1)
        tmp123 = tmpcmd.ExecuteReader()
        While tmp123.Read()
            ' The priority comes from stp_portinfo for devname. A port without a row counts as
            ' 128, the default port priority.
            tmpcmd1 = New OleDbCommand("select port_priority from stp_portinfo where ports=? and devname=?", Connection)
            addsqlparam(tmpcmd1, tmp123(0))
            addsqlparam(tmpcmd1, devname)
            tmp1234 = tmpcmd1.ExecuteReader()
            If tmp1234.HasRows Then
                tmp1234.Read()
                tmppriority(UBound(tmppriority)) = tmp1234(0)
                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            Else
                tmppriority(UBound(tmppriority)) = 128
                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            End If
            tmp1234.Close()
        End While
        tmp123.Close()
        Dim smallpriority As Long
        ' With no matching ports the array holds only its spare slot, so smallpriority is 0 and
        ' the loop does not run.
        smallpriority = tmppriority(0)
        ' tmpsw ends True when the lowest value is seen again after being reached. In that case
        ' the link is chosen by the lowest int_name instead of by port priority.
        For x = 1 To UBound(tmppriority) - 1
            ' StrComp compares the two numbers as text, which for whole numbers equals numeric
            ' equality. Example: {128, 64, 64} ends with 64 and tmpsw True, so the lowest int_name
            ' decides. {64, 128} keeps tmpsw False, and the port with priority 64 is looked up.
            If StrComp(smallpriority, tmppriority(x), CompareMethod.Text) = 0 Then
                smallpriority = tmppriority(x)
                tmpsw = True
            Else
                If tmppriority(x) < smallpriority Then
                    smallpriority = tmppriority(x)
                    tmpsw = False
                End If
            End If
        Next
        If tmpsw = True Then
            Dim tmpstrng As String
            tmpstrng = functoret_switchinterface(devname, devname1, tmpdevind)
            Return tmpstrng
        Else
            Dim tmpstrng As String
            tmpstrng = functoret_switchinterface1(devname, devname1, tmpdevind, smallpriority)
            Return tmpstrng
        End If
    End Function

    'we reverse the values of devname and devname1,when it comes to an equivalency in the above fuunction

    Private Function checkfor_switchpriority1(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim tmpcmd, tmpcmd1 As OleDbCommand
        Dim tmp123, tmp1234 As OleDbDataReader
        Dim tmpsw As Boolean = False
        Dim tmppriority() As Long
        ReDim tmppriority(0)
        ' This mirrors checkfor_switchpriority for the case where devname1 decides. tmpdevind is
        ' devname1's number, so devname1's ports toward devname are listed and their priorities
        ' are read for devname1.
        tmpcmd = New OleDbCommand("select int_name from " & swiptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", Connection)
        addsqlparam(tmpcmd, devname)
        tmp123 = tmpcmd.ExecuteReader()
        While tmp123.Read()
            tmpcmd1 = New OleDbCommand("select port_priority from stp_portinfo where ports=? and devname=?", Connection)
            addsqlparam(tmpcmd1, tmp123(0))
            addsqlparam(tmpcmd1, devname1)
            tmp1234 = tmpcmd1.ExecuteReader()
            If tmp1234.HasRows Then
                tmp1234.Read()
                tmppriority(UBound(tmppriority)) = tmp1234(0)
                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            Else
                tmppriority(UBound(tmppriority)) = 128
                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            End If
            tmp1234.Close()
        End While
        tmp123.Close()
        Dim smallpriority As Long
        smallpriority = tmppriority(0)
        For x = 1 To UBound(tmppriority) - 1
            If StrComp(smallpriority, tmppriority(x), CompareMethod.Text) = 0 Then
                smallpriority = tmppriority(x)
                tmpsw = True
            Else
                If tmppriority(x) < smallpriority Then
                    smallpriority = tmppriority(x)
                    tmpsw = False
                End If
            End If
        Next
        ' The result keeps the order of checkfor_switchpriority: devname's port first.
        If tmpsw = True Then
            Dim tmpstrng As String
            tmpstrng = functoret_switchinterface(devname1, devname, tmpdevind)
            ' The helper returns devname1's port first, so the two parts are swapped. Example:
            ' "Gi0/2#Fa0/5" becomes "Fa0/5#Gi0/2".
            Return Split(tmpstrng, "#")(1) & "#" & Split(tmpstrng, "#")(0)
        Else
            Dim tmpstrng As String
            tmpstrng = functoret_switchinterface1(devname1, devname, tmpdevind, smallpriority)
            Return Split(tmpstrng, "#")(1) & "#" & Split(tmpstrng, "#")(0)
        End If
    End Function

    Private Function functoret_switchinterface1(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer, ByVal smallpriority As Long) As String
        Dim tmpstrng, tmpstrng1 As String
        Dim tmpcmd As OleDbCommand
        Dim tmp1234 As OleDbDataReader
        tmpstrng = ""
        tmpstrng1 = ""
        ' Only ports of devname that link to devname1 are considered, and a port with no
        ' stp_portinfo row counts as priority 128. If several match, the first row returned is
        ' used. If none match, an empty interface name is looked up and the result is "#".
        tmpcmd = New OleDbCommand("select s.int_name from " & swiptbl & " as s where s.ref=" & tmpdevind & " and s.next_hop_devname=? and (exists (select * from stp_portinfo as p where p.devname=? and p.ports=s.int_name and p.port_priority=" & smallpriority & ") or (" & smallpriority & "=128 and not exists (select * from stp_portinfo as p where p.devname=? and p.ports=s.int_name)))", Connection)
        ' The three ? markers take devname1, then devname twice, in that order. smallpriority is
        ' written into the SQL text as a number.
        addsqlparam(tmpcmd, devname1)
        addsqlparam(tmpcmd, devname)
        addsqlparam(tmpcmd, devname)
        tmp1234 = tmpcmd.ExecuteReader()
        If tmp1234.HasRows Then
            tmp1234.Read()
            tmpstrng = tmp1234(0)
        End If
        tmp1234.Close()
        ' Reads the far-end interface of the chosen link, so the result is "port on devname#port
        ' on devname1". If the first query found nothing, tmpstrng stays "" and is bound as such
        ' here.
        tmpcmd = New OleDbCommand("select next_hop_intname from " & swiptbl & " where ref=" & tmpdevind & " and next_hop_devname=? and int_name=?", Connection)
        addsqlparam(tmpcmd, devname1)
        addsqlparam(tmpcmd, tmpstrng)
        tmp1234 = tmpcmd.ExecuteReader()
        If tmp1234.HasRows Then
            tmp1234.Read()
            tmpstrng1 = tmp1234(0)
        End If
        tmp1234.Close()
        Return tmpstrng & "#" & tmpstrng1
    End Function

    'interface whose int_name is mini is returned

    Private Function functoret_switchinterface(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim tmpstrng, tmpstrng1 As String
        Dim tmpcmd As OleDbCommand
        Dim tmp1234 As OleDbDataReader
        tmpstrng = ""
        tmpstrng1 = ""
        ' MIN over the text column follows text ordering, so for example "Fa0/10" comes before
        ' "Fa0/2".
        tmpcmd = New OleDbCommand("select min(int_name) from " & swiptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", Connection)
        addsqlparam(tmpcmd, devname1)
        tmp1234 = tmpcmd.ExecuteReader
        If tmp1234.HasRows Then
            tmp1234.Read()
            tmpstrng = tmp1234(0)
        End If
        tmp1234.Close()
        ' This is the same far-end lookup as in functoret_switchinterface1 and gives "port on
        ' devname#port on devname1".
        tmpcmd = New OleDbCommand("select next_hop_intname from " & swiptbl & " where ref=" & tmpdevind & " and next_hop_devname=? and int_name=?", Connection)
        addsqlparam(tmpcmd, devname1)
        addsqlparam(tmpcmd, tmpstrng)
        tmp1234 = tmpcmd.ExecuteReader
        If tmp1234.HasRows Then
            tmp1234.Read()
            tmpstrng1 = tmp1234(0)
        End If
        tmp1234.Close()
        Return tmpstrng & "#" & tmpstrng1
    End Function

    Private Sub display_stpsummary(ByVal swmode As String, ByVal strtemp As String, ByVal spvlannum As Integer)
        Dim mylst As String
        Dim tmpuplinkfast, tmpbkbonfast, tmpportfastconfg As String
        ' fetch_fromstptable's result is split on '#': field 0 is UplinkFast, 1 is Backbonefast
        ' and 2 is Portfast, so it needs at least three fields.
        mylst = fetch_fromstptable()
        Dim strarry() As String
        strarry = Split(mylst, "#")
        tmpuplinkfast = strarry(0)
        tmpbkbonfast = strarry(1)
        tmpportfastconfg = strarry(2)
        Dim str1 As String
        ' swmode "UA" leaves out the "Switch is in ... mode" line; the rest of the text is
        ' identical.
        If swmode = "UA" Then
            str1 = "Root switch for vlans: " & strtemp & vbCrLf & "Portfast is " & tmpportfastconfg & " for bridge." & vbCrLf & "UplinkFast is " & tmpuplinkfast & vbCrLf & "Backbonefast is " & tmpbkbonfast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
        Else
            str1 = "Switch is in " & swmode & " mode" & vbCrLf & "Root switch for vlans: " & strtemp & vbCrLf & "Portfast is " & tmpportfastconfg & " for bridge." & vbCrLf & "UplinkFast is " & tmpuplinkfast & vbCrLf & "Backbonefast is " & tmpbkbonfast & vbCrLf & vbCrLf & "Summary of connected spanning tree ports by vlan" & vbCrLf & "Name      Blocking   Listening   Learning  Forwarding   STP Active"
        End If
        ' buffer1 is overwritten here, so earlier output is dropped. The header ends with the
        ' column titles that the padded rows below line up with.
        buffer1 = str1
        str1 = functoret_blkedandfwdport()
        buffer1 = buffer1 & vbCrLf & str1
        ' functoret_otherstpdet appends its per-VLAN and total rows to buffer1 while it runs, so
        ' those rows come before the line breaks this statement adds.
        str1 = functoret_otherstpdet(spvlannum)
        buffer1 = buffer1 & vbCrLf & str1 & vbCrLf
    End Sub

    Private Function functoret_otherstpdet(ByVal spvlannum As Integer) As String
        Dim str1 As String
        Dim tmp1234 As OleDbCommand
        Dim tmp2345 As OleDbDataReader
        Dim tmp3456 As OleDbDataReader
        str1 = ""
        Dim FWDports, BlockedPorts, BlockedPortsFor1Vlan, tmpvlancount, LisProb, TotBlcPorts, totVlanonBr As Integer
        Dim vlanstr As String
        ' Walks every VLAN of deviceused in pvst_info. spvlannum is reassigned with each VLAN
        ' number read.
        tmp1234 = New OleDbCommand("select vlan_num from pvst_info where devname=?", Connection)
        addsqlparam(tmp1234, deviceused)
        tmp2345 = tmp1234.ExecuteReader
        While tmp2345.Read()
            spvlannum = tmp2345(0)
            Dim spstate As Boolean
            tmp1234 = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
            addsqlparam(tmp1234, deviceused)
            tmp3456 = tmp1234.ExecuteReader
            If tmp3456.HasRows Then
                tmp3456.Read()
                spstate = tmp3456(0)
            End If
            ' Only VLANs with sp_endis True are counted and printed.
            If spstate = True Then
                tmpvlancount = tmpvlancount + 1
                Dim tmpstrng1, tmpstrsplt2() As String
                ' The result is "count#count". Field 0 is used as the forwarding ports and field 1
                ' is added to the blocked ports. Only a result that contains '#' updates the two
                ' values; otherwise the previous VLAN's values remain.
                tmpstrng1 = func_tofindfwdandblkedports(spvlannum)
                tmpstrsplt2 = Split(tmpstrng1, "#")
                If UBound(tmpstrsplt2) > 0 Then
                    TotBlcPorts = tmpstrsplt2(0)
                    LisProb = tmpstrsplt2(1)
                End If
                FWDports = FWDports + TotBlcPorts
                ' Blocked ports for a VLAN are func_tofindblockedportforpvst plus field 1, and the
                ' STP Active column is forwarding plus blocked.
                BlockedPortsFor1Vlan = func_tofindblockedportforpvst(deviceused)
                BlockedPortsFor1Vlan = BlockedPortsFor1Vlan + LisProb
                BlockedPorts = BlockedPorts + BlockedPortsFor1Vlan
                vlanstr = "VLAN" & spvlannum
                totVlanonBr = TotBlcPorts + BlockedPortsFor1Vlan
                ' Space pads each column to the header: the name to 10 characters, blocked to 11,
                ' then fixed zeros for listening and learning, and forwarding to 13. Example:
                ' VLAN10 with 2 blocked and 3 forwarding gives "VLAN10", 4 spaces, "2", 10 spaces,
                ' the zeros, "3", 12 spaces, "5".
                str1 = "VLAN" & spvlannum & Space(10 - Len(vlanstr)) & BlockedPortsFor1Vlan & Space(11 - Len(CStr(BlockedPortsFor1Vlan))) & "0           0         " & TotBlcPorts & Space(13 - Len(CStr(TotBlcPorts))) & totVlanonBr
                buffer1 = buffer1 & vbCrLf & str1
            End If
        End While
        ' With no enabled VLAN, the total row is labelled "1 VLAN" and uses the per-VLAN
        ' variables, which are still 0. Otherwise it sums blocked and forwarding ports over the
        ' printed VLANs.
        If tmpvlancount = 0 Then
            totVlanonBr = BlockedPorts + FWDports
            buffer1 = buffer1 & vbCrLf & str1
            str1 = "1 VLAN" & "    " & BlockedPortsFor1Vlan & Space(11 - Len(CStr(BlockedPortsFor1Vlan))) & "0           0         " & TotBlcPorts & Space(13 - Len(CStr(TotBlcPorts))) & totVlanonBr
            buffer1 = buffer1 & vbCrLf & str1
        Else
            totVlanonBr = BlockedPorts + FWDports
            tmpvlancount = tmpvlancount + 1
            buffer1 = buffer1 & vbCrLf
            str1 = tmpvlancount & " VLANS" & "   " & BlockedPorts & Space(11 - Len(CStr(BlockedPorts))) & "0           0         " & FWDports & Space(13 - Len(CStr(FWDports))) & totVlanonBr
            buffer1 = buffer1 & vbCrLf & str1
        End If
    End Function

    Private Function func_tofindblockedportforpvst(ByVal devname As String) As Integer
        Dim tmpstr() As String
        Dim tmpcmd As OleDbCommand
        Dim tmp123 As OleDbDataReader
        Dim tmpnoports, k As Integer
        Dim devid As Integer
        devid = functofnddevid(deviceused)
        ReDim tmpstr(0)
        ' Both this query and the temppvst lookup key on deviceused. The sorted interface names go
        ' into an array with a spare last slot.
        tmpcmd = New OleDbCommand("select int_name from temptbl where ref=" & devid & " order by int_name", Connection)
        tmp123 = tmpcmd.ExecuteReader
        While tmp123.Read()
            tmpstr(UBound(tmpstr)) = tmp123(0)
            ReDim Preserve tmpstr(UBound(tmpstr) + 1)
        End While
        tmp123.Close()
        ' A port counts as blocked when temppvst has no row for deviceused and that port. Example:
        ' temptbl ports Fa0/1, Fa0/2 and Fa0/3 with only Fa0/1 in temppvst give 2. Neither query
        ' filters by VLAN, so every VLAN row gets the same count.
        For k = 0 To UBound(tmpstr) - 1
            tmpcmd = New OleDbCommand("select ports from temppvst where devname=? and ports=?", Connection)
            addsqlparam(tmpcmd, deviceused)
            addsqlparam(tmpcmd, tmpstr(k))
            tmp123 = tmpcmd.ExecuteReader
            If tmp123.HasRows = False Then
                tmp123.Read()
                tmpnoports = tmpnoports + 1
            End If
            tmp123.Close()
        Next
        Return tmpnoports
    End Function

    Private Sub addsqlparam(ByVal tmpcmd As OleDbCommand, ByVal sqlvalue As Object)
        ' OleDb binds ? markers by position, not by the "?" name, so callers must add values in
        ' the order the markers appear. Nothing and DBNull become "", so the query compares
        ' against an empty string rather than NULL.
        If sqlvalue Is Nothing OrElse IsDBNull(sqlvalue) Then
            sqlvalue = ""
        End If
        tmpcmd.Parameters.AddWithValue("?", sqlvalue)
    End Sub
End Module
