' Builds simulated switch CLI output and spanning-tree port data from an OleDb database, using
' module-level state such as Connection, deviceused, swvblestbl, int_port and buffer1. For
' per-VLAN spanning tree, display_pvstinfo asks functofind_rootswitchforpvst for the root switch
' as a "name#mac" string. When the current device is not the root, it also asks
' functofindrootswitchdetforpvst for the root's "priority#hello#forward#maxage" string and prints
' those values beside the device's own. display_switchipintdet lays out an interface table into
' buffer1. proctosel_desport clears tempstp and then fills it with root-port and designated-port
' rows, passing links to insertupdate_desportdet, which gathers neighbour priorities and MACs for
' checkfor_priorityandmacaddress.
Imports System.Data.OleDb


Module modswitchsim



    ''' <summary>
    ''' Returns the spanning-tree text for one VLAN as seen from deviceused. The text has a root
    ''' section and a bridge section. If the root lookup finds no switch, the function never assigns
    ''' its result and so returns Nothing.
    ''' </summary>
    Private Function display_pvstinfo(spvlannum As Integer, ByVal spvlanname As String) As String

        Dim str() As String
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""
        Dim hellotime As Integer
        Dim maxage As Integer
        Dim fdagetime As Integer
        Dim bridgeprio As Long
        Dim str4 As String = ""
        ' A VLAN without rows comes back as "#", which splits into two empty strings, so str1
        ' stays "" and the whole body is skipped.
        str = Split(functofind_rootswitchforpvst(spvlannum), "#")
        If UBound(str) > 0 Then
            str1 = str(0)
            str2 = str(1)
        End If
        If Not str1 = "" Then
            ' When this device is the root, the root and bridge sections print the same priority,
            ' address and timers.
            If str1 = deviceused Then

                ' Column order here is hello, max age, forward, priority, so dr(3) is the
                ' priority; the other two queries order these columns differently.
                Dim comm As New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
                comm.Parameters.AddWithValue("?", str1)
                Dim dr As OleDbDataReader = comm.ExecuteReader
                If dr.HasRows = True Then
                    dr.Read()

                    hellotime = dr(0)
                    ' A stored zero means unset, so the timers fall back to 2, 20 and 15 seconds;
                    ' this same rule is repeated in every timer read below.
                    If hellotime = 0 Then
                        hellotime = 2
                    End If
                    maxage = dr(1)
                    If maxage = 0 Then
                        maxage = 20
                    End If
                    fdagetime = dr(2)
                    If fdagetime = 0 Then
                        fdagetime = 15
                    End If
                    bridgeprio = dr(3)
                End If
                dr.Close()

                ' str2 is the root MAC returned by the root lookup, so it is printed as both the
                ' root and the bridge address.
                str3 = spvlanname & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & bridgeprio & vbCrLf & "        Address " & str2 & vbCrLf _
                        & "This bridge is the root" & vbCrLf & "Hello time " & hellotime & " sec " & "Max Age " & maxage & " sec " & "Forward Delay " & fdagetime & " sec" & vbCrLf _
                        & "Bridge ID Priority " & bridgeprio & vbCrLf & "        Address " & str2 & vbCrLf & "Hello time " & hellotime & " sec " & "Max Age " & maxage & " sec " _
                        & "Forward Delay " & fdagetime & " sec" & vbCrLf & "[output omitted for brevity]"
                display_pvstinfo = str3
            Else

                ' Non-root case: this device's own MAC fills the bridge section, and str4 stays ""
                ' when switch_macaddr has no row for it.
                Dim comm As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                comm.Parameters.AddWithValue("?", If(deviceused, ""))
                Dim dr As OleDbDataReader = comm.ExecuteReader
                If dr.HasRows = True Then
                    dr.Read()
                    str4 = dr(0)
                End If
                dr.Close()

                ' These are this device's own values, read as priority, hello, max age, forward;
                ' they differ from the root's values fetched below.
                Dim comm1 As New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
                comm1.Parameters.AddWithValue("?", If(deviceused, ""))
                Dim dr1 As OleDbDataReader = comm1.ExecuteReader

                If dr1.HasRows = True Then
                    dr1.Read()
                    bridgeprio = dr1(0)
                    hellotime = dr1(1)
                    If hellotime = 0 Then
                        hellotime = 2
                    End If
                    maxage = dr1(2)
                    If maxage = 0 Then
                        maxage = 20
                    End If
                    fdagetime = dr1(3)
                    If fdagetime = 0 Then
                        fdagetime = 15
                    End If
                End If
                dr1.Close()

                ' The root string is "priority#hello#forward#maxage", so index 1 is hello, 2 is
                ' forward delay and 3 is max age, which is why str5(3) is printed as Max Age. The
                ' helper always returns three separators, so the check passes.
                Dim str5 As Object = Split(functofindrootswitchdetforpvst(str1, spvlannum), "#")
                If UBound(str5) > 0 Then
                    str3 = spvlanname & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & str5(0) _
                   & vbCrLf & "        Address " & str2 & vbCrLf & "Hello time " & str5(1) & " sec" & " Max Age " & str5(3) & " sec " & "Forward Delay " & str5(2) & " sec" & vbCrLf _
                   & "Bridge ID Priority " & bridgeprio & vbCrLf & "        Address " & str4 & vbCrLf & "Hello time " & hellotime & " sec" & " Max Age " & maxage & " sec " & "Forward Delay " & fdagetime & " sec" & vbCrLf & "[output omitted for brevity]"
                End If
                display_pvstinfo = str3
            End If
        End If

    End Function


    ''' <summary>
    ''' Returns the given switch's VLAN settings as "priority#hello#forward#maxage", for example
    ''' "32768#2#15#20".
    ''' </summary>
    Private Function functofindrootswitchdetforpvst(ByVal dev_name As String, vlannum As Integer)

        Dim rpriority As Long
        Dim hellotime As Integer
        Dim fdagetime As Integer
        Dim maxage As Integer

        Dim comm As New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        comm.Parameters.AddWithValue("?", If(dev_name, ""))
        Dim dr As OleDbDataReader = comm.ExecuteReader
        ' The zero-to-default rule applies only inside this block, so a device with no row yields
        ' "0#0#0#0".
        If dr.HasRows Then
            dr.Read()
            rpriority = dr(0)
            hellotime = dr(1)
            fdagetime = dr(2)
            maxage = dr(3)
            If hellotime = 0 Then
                hellotime = 2
            End If
            If maxage = 0 Then
                maxage = 20
            End If
            If fdagetime = 0 Then
                fdagetime = 15
            End If
        End If
        dr.Close()
        functofindrootswitchdetforpvst = rpriority & "#" & hellotime & "#" & fdagetime & "#" & maxage
    End Function


    ''' <summary>
    ''' Picks the VLAN root. A row flagged root_switch wins outright. Otherwise the lowest
    ''' switch_priority wins, and when more than one switch has it, the lowest MAC among those
    ''' devices decides. The result is "name#mac", or "#" when the VLAN has no rows.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(vlnum As Integer) As String

        Dim priority As Long
        Dim rootname As String = ""
        Dim int As Integer
        Dim rootmac As String = ""
        Dim a(), b(), mincomm As String
        ReDim a(0)
        ReDim b(0)

        ' A row flagged root_switch settles the result at once, and only the first flagged row is
        ' used.
        Dim comm As New OleDbCommand("select devnum,devname from pvst_info where root_switch=Yes and vlan_num=" & vlnum, Connection)
        Dim dr As OleDbDataReader = comm.ExecuteReader
        Dim n As Integer
        Dim cnt As Integer
        If dr.HasRows = True Then
            dr.Read()
            rootname = dr(1)
            rootmac = find_macaddressof_switch(rootname)
            functofind_rootswitchforpvst = rootname & "#" & rootmac
            dr.Close()
        Else
            dr.Close()

            ' The subquery and the outer filter both take vlnum through positional "?" markers, so
            ' the two parameters must be added in this order.
            mincomm = "select devnum,devname,switch_priority from pvst_info" _
            & " where switch_priority=(select min(switch_priority) from pvst_info where vlan_num=?) and vlan_num=?"
            Dim comm1 As New OleDbCommand(mincomm, Connection)
            comm1.Parameters.AddWithValue("?", vlnum)
            comm1.Parameters.AddWithValue("?", vlnum)
            dr = comm1.ExecuteReader

            If dr.HasRows = True Then

                ' Only the first lowest-priority row is kept here; the count below decides whether
                ' a MAC tie-break is needed.
                dr.Read()
                n = dr(0)
                rootname = dr(1)
                priority = dr(2)
            End If
            dr.Close()

            ' If the VLAN had no rows, priority is still 0, the count comes back 0, and the result
            ' falls through to "#".
            Dim comm2 As New OleDbCommand("select count(switch_priority) from pvst_info where switch_priority=" & priority & " and vlan_num=" & vlnum, Connection)
            dr = comm2.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                cnt = dr(0)
            End If
            dr.Close()

            If Not cnt = 0 Then

                If cnt > 1 Then
                    ' Collects the names of the VLAN's devices that have the lowest priority. The
                    ' array keeps one unused last slot, which is why int counts the rows and the
                    ' loops stop at UBound - 1.
                    Dim comm3 As New OleDbCommand("select devname from pvst_info where vlan_num=" & vlnum & " and switch_priority=?", Connection)
                    comm3.Parameters.AddWithValue("?", priority)

                    dr = comm3.ExecuteReader
                    Do While dr.Read
                        a(UBound(a)) = dr(0)
                        ReDim Preserve a(UBound(a) + 1)
                        int = int + 1
                    Loop
                    dr.Close()
                    If int = 1 Then
                        rootname = a(0)
                        Dim comm4 As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                        comm4.Parameters.AddWithValue("?", rootname)
                        dr = comm4.ExecuteReader
                        If dr.HasRows = True Then
                            dr.Read()
                            rootmac = dr(0)
                            dr.Close()
                        End If
                    Else

                        ' Looks up each tied device's MAC into b, which keeps the same unused last
                        ' slot as a, so both loops stop before UBound.
                        For n = 0 To UBound(a) - 1

                            Dim co As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                            co.Parameters.AddWithValue("?", a(n))
                            dr = co.ExecuteReader
                            If dr.HasRows = True Then
                                dr.Read()
                                b(UBound(b)) = dr(0)

                            End If
                            dr.Close()
                            ReDim Preserve b(UBound(b) + 1)

                        Next

                        dr.Close()

                        ' The lowest MAC is picked by string comparison; for example,
                        ' "0017.aaaa.0001" beats "0019.aaaa.0001" at the fourth character.
                        rootmac = b(0)
                        For n = 0 To UBound(b) - 1
                            If b(n) < rootmac Then
                                rootmac = b(n)
                            End If
                        Next

                        ' The winning MAC is mapped back to a device name, so the name printed
                        ' always matches the chosen MAC.
                        Dim comm8 As New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
                        comm8.Parameters.AddWithValue("?", If(rootmac, ""))

                        dr = comm8.ExecuteReader
                        If dr.HasRows = True Then
                            dr.Read()
                            rootname = dr(0)
                        End If
                        dr.Close()
                    End If

                Else
                    ' A single lowest-priority switch needs no tie-break; only its MAC is fetched,
                    ' using the name read earlier.
                    If cnt = 1 Then
                        Dim comm9 As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                        comm9.Parameters.AddWithValue("?", rootname)

                        dr = comm9.ExecuteReader
                        If dr.HasRows = True Then
                            dr.Read()
                            rootmac = dr(0)
                        End If
                        dr.Close()
                    End If
                End If
            End If
            functofind_rootswitchforpvst = rootname & "#" & rootmac
        End If


    End Function

    ''' <summary>
    ''' Builds an interface summary for deviceused into buffer1. It lists a "vlan 1" line followed
    ''' by twelve port lines.
    ''' </summary>
    Private Sub display_switchipintdet()
        Dim vlanifa1ip As String = ""
        Dim vlanifa1line As String = ""
        Dim vlanifa1prot As String = ""
        Dim n As Integer
        Dim str As String
        Dim strbuffer As String
        Dim dt As New DataTable
        Dim arr(15) As String

        Dim devicetype As String = fetchdevplatform(deviceused)


        str = "Interface             IP-Address            OK?     Method      Status    Protocol"

        strbuffer = str
        ' swvblestbl holds one row per config variable and one column per device. Each lookup
        ' reads only the first row, from the column whose name matches deviceused, ignoring case.
        Dim da0 As New OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        da0.Fill(dt)

        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    vlanifa1ip = dr(dc)
                    Exit For
                End If

            Next dc
            Exit For
        Next dr
        ' The DataTable is reused for every query, so its rows are cleared after each read; the
        ' next Fill's first row then belongs to the new query.
        dt.Rows.Clear()
        Dim da0_1 As New OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable= 'FastEthernet1_line ' ", Connection)

        da0_1.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    vlanifa1line = dr(dc)
                    Exit For
                End If

            Next dc
            Exit For
        Next dr
        dt.Rows.Clear()

        Dim da0_2 As New OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable= 'FastEthernet1_prot ' ", Connection)

        da0_2.Fill(dt)
        For Each dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    vlanifa1prot = dr(dc)
                    Exit For
                End If

            Next dc
            Exit For
        Next dr
        dt.Rows.Clear()

        ' The padding puts the status at a fixed column. Space rejects a negative count, so the IP
        ' must be at most 22 characters and the line value at most 11.
        str = "vlan 1                " + vlanifa1ip + Space(22 - Len(vlanifa1ip)) + "YES     Manual       " + vlanifa1line + Space(11 - Len(vlanifa1line)) + vlanifa1prot
        strbuffer = strbuffer + vbCrLf + str
        ' int_port is module-level, so after these loops it holds the last key built,
        ' "FastEthernet0/12_prot".
        For n = 1 To 12
            int_port = "FastEthernet0/" & n & "_line"
            Dim da1 As New OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable = '" + int_port + "' ", Connection)
            da1.Fill(dt)

            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        arr(n) = dr(dc)
                        Exit For
                    End If

                Next dc
                Exit For
            Next dr
            dt.Rows.Clear()

        Next n

        Dim arr1(15) As String

        dt.Rows.Clear()
        For n = 1 To 12
            int_port = "FastEthernet0/" & n & "_prot"
            Dim da1 As New OleDbDataAdapter("select * from " + swvblestbl + " where Config_Variable = '" + int_port + "' ", Connection)
            da1.Fill(dt)

            For Each dr As DataRow In dt.Rows
                For Each dc As DataColumn In dt.Columns
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        arr1(n) = dr(dc)
                        Exit For
                    End If

                Next dc
                Exit For
            Next dr
            dt.Rows.Clear()
        Next n

        ' The single extra space for ports 1–9 lines them up with two-digit ports. For example,
        ' "GigabitEthernet0/5" is 18 characters, plus 1 space, plus 22−19=3 spaces, reaching 22
        ' characters, the same as "GigabitEthernet0/12" plus 3 spaces.
        If devicetype = "2970G-24T" Then
            For n = 1 To 9

                str = "GigabitEthernet0/" & n & " " + Space(22 - Len("GigabitEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + arr(n) _
                    + Space(11 - Len(arr(n))) + arr1(n)

                strbuffer = strbuffer + vbCrLf + str

            Next

            For n = 10 To 12
                str = "GigabitEthernet0/" & n & Space(22 - Len("GigabitEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + arr(n) _
                    + Space(11 - Len(arr(n))) + arr1(n)
                strbuffer = strbuffer + vbCrLf + str

            Next n

        Else

            For n = 1 To 9

                str = "FastEthernet0/" & n & " " + Space(22 - Len("FastEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + arr(n) _
                    + Space(11 - Len(arr(n))) + arr1(n)


                strbuffer = strbuffer + vbCrLf + str
            Next
            For n = 10 To 12
                str = "FastEthernet0/" & n & Space(22 - Len("FastEthernet0/12")) + "Unassigned" + Space(12) + "YES     Manual       " + arr(n) _
                    + Space(11 - Len(arr(n))) + arr1(n)
                strbuffer = strbuffer + vbCrLf + str
            Next
        End If
        ' The finished table, ending in a line break, is handed back through the module-level
        ' buffer1 rather than returned.
        buffer1 = strbuffer & vbCrLf

    End Sub


    ''' <summary>
    ''' Rebuilds tempstp. For each device listed next to the root, it marks the port that faces the
    ''' root as a root port and passes the other links on to be sorted out.
    ''' </summary>
    Private Sub proctosel_desport()
        Dim tmpcon As OleDbDataReader
        Dim rootname As String
        Dim n As Integer
        Dim arr(), arr2() As String
        Dim rootdevid As Integer
        Dim devid As Integer = 0
        Dim flag As Boolean
        Dim tmpdevname As String = ""
        rootname = ""

        ' tempstp is emptied first, so each run starts from scratch and earlier marks do not pile
        ' up.
        Dim comm13 As New OleDbCommand("delete * from tempstp", Connection)
        comm13.ExecuteNonQuery()
        remove_redundant_connection()
        ' Only the name part of the "name#…" result is used; if the lookup yields no name, nothing
        ' below runs.
        arr2 = Split(functofind_rootswitch(), "#")
        If UBound(arr2) > 0 Then
            rootname = arr2(0)

        End If
        rootdevid = functofnddevid(rootname)

        If Not rootname = ("") Then

            ReDim arr(0)

            arr = functo_retnexthopdevnames(rootdevid, rootname)


            ' The last slot of arr is skipped, the same trailing-slot layout used for the arrays
            ' in this module.
            For n = 0 To UBound(arr) - 1

                devid = functofnddevid(arr(n))

                ' Links whose next hop is 'UA' are left out, and rows are ordered by neighbour
                ' name.
                Dim comm7 As New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & devid & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                tmpcon = comm7.ExecuteReader

                Do While tmpcon.Read = True

                    flag = False
                    tmpdevname = tmpcon(1)

                    ' A link straight to the root marks this device's local port as its root port.
                    ' The True flag is written into the SQL text as a literal.
                    If tmpdevname = rootname Then

                        Dim comm13_1 As New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                        comm13_1.Parameters.AddWithValue("?", If(arr(n), ""))
                        comm13_1.Parameters.AddWithValue("?", tmpcon(0).ToString())

                        comm13_1.ExecuteNonQuery()

                    Else
                        ' When the neighbour is another device in the same list, both ends are
                        ' passed as "device#port" strings to insertupdatestptbl.
                        For inner As Integer = 0 To UBound(arr) - 1
                            If tmpdevname = arr(inner) Then
                                Dim tmpdevname1 As String
                                Dim tmpnxthopdevname As String
                                tmpdevname1 = arr(n) & "#" & tmpcon(0)
                                tmpnxthopdevname = tmpdevname & "#" & tmpcon(2)
                                insertupdatestptbl(tmpdevname1, tmpnxthopdevname)

                                flag = True
                                Exit For
                            End If
                        Next

                        ' A neighbour outside the list is examined from its own side, using its
                        ' id, the current device and the full list.
                        If flag = False Then
                            devid = functofnddevid(tmpcon(1))
                            insertupdate_desportdet(devid, arr(n), arr, tmpdevname)
                        End If
                    End If

                Loop
                tmpcon.Close()
            Next n

        End If
    End Sub


    ''' <summary>
    ''' Reads the links of the device with id tmpdevind. For each link whose far end is in
    ''' tmpdevname, it collects that device's priority and MAC, and it marks tmpdevname1's facing
    ''' port as designated.
    ''' </summary>
    Private Sub insertupdate_desportdet(ByVal tmpdevind As Integer, tmpdevname1 As String, tmpdevname() As String, ByVal tmpnxthopdevname As String)
        Dim tmpcon As OleDbDataReader
        Dim m As Integer
        Dim pricomparr(0) As Long
        Dim macaddarr(0) As String

        Dim comm7 As New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
        tmpcon = comm7.ExecuteReader

        Do While tmpcon.Read = True
            ' pricomparr and macaddarr grow together, so index i in both always refers to the same
            ' device. Each keeps a trailing unused slot, and with no matches each holds one
            ' default entry.
            For m = 0 To UBound(tmpdevname) - 1
                If tmpcon(1) = tmpdevname(m) Then
                    pricomparr(UBound(pricomparr)) = findswitchpriority(tmpcon(1))
                    ReDim Preserve pricomparr(UBound(pricomparr) + 1)

                    macaddarr(UBound(macaddarr)) = functofndmacadd(tmpcon(1))
                    ReDim Preserve macaddarr(UBound(macaddarr) + 1)
                    Exit For

                End If
            Next m

            ' The far end here is tmpdevname1, so its name and interface, not this device's, are
            ' written with desport True.
            If tmpcon(1) = tmpdevname1 Then
                Dim comm13_1 As New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
                comm13_1.Parameters.AddWithValue("?", tmpcon(1).ToString())
                comm13_1.Parameters.AddWithValue("?", tmpcon(2).ToString())
                comm13_1.ExecuteNonQuery()

            End If

        Loop
        tmpcon.Close()

        ' The comparison runs after the reader is closed, once both arrays are complete.
        checkfor_priorityandmacaddress(pricomparr, macaddarr, tmpdevname1, tmpdevind, tmpnxthopdevname)
    End Sub

End Module
