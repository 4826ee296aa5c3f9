' Builds the text of a simulated spanning-tree display in buffer1 from OleDb tables.
' disp_spanningtree_info elects the root switch with functofind_rootswitch, clears tempstp and
' records the root there. It then picks the root-bridge or non-root layout and appends the
' sections of enabled VLANs. display_spanningtree_vlaninfo instead reads an already filled tempstp
' (root, root-port and designated-port flags) and lists interfaces with role, state and port
' priority. Lookups return '#'-joined strings that callers split by position, and a stored timer
' of 0 falls back to hello 2, forward delay 15 and max age 20.
Imports System.Data.OleDb
Partial Module modswitchsim
    ''' <summary>
    ''' Writes the port-role view for deviceused into buffer1. The root comes from tempstp through
    ''' functoret_rootswitchdet, so tempstp must already hold a row flagged rootswitch. With none,
    ''' the name is empty and the sub exits without touching buffer1. The header always names
    ''' VLAN0001.
    ''' </summary>
    Private Sub display_spanningtree_vlaninfo(Optional ByVal vlannum As Integer = 0)
        Dim rootsw As String = ""
        Dim strvalue As String
        Dim str() As String
        Dim switchpri As Long
        Dim strswmacaddr As String = ""
        Dim desport() As String
        Dim tstr, tstr1 As String
        Dim ind As Integer
        ReDim desport(0)
        strvalue = functoret_rootswitchdet()
        ' Fields are positional: name, hello, forward delay, max age, priority. With no root row
        ' the string is '#0#0#0#0', so the conversions below still succeed before the empty-name
        ' check.
        str = Split(strvalue, "#")
        rootsw = str(0)
        Dim hello_time, forward_time, max_age As Integer
        hello_time = CInt(str(1))
        forward_time = CInt(str(2))
        max_age = CInt(str(3))
        switchpri = CLng(str(4))
        If rootsw = "" Then Exit Sub
        strswmacaddr = find_macaddressof_switch(rootsw)
        ' The returned array ends with an empty slot, so the loop stops at UBound - 1. With no
        ' designated ports UBound is 0 and no port rows are written.
        desport = functoret_desportinterfaces(rootsw)
        ' When this device is the root, every listed port is shown as designated and forwarding,
        ' and buffer1 is replaced rather than appended to.
        If rootsw = deviceused Then
            tstr = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " &
                    switchpri & vbCrLf & "Address " & strswmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & hello_time & " sec Max Age " &
                    max_age & " sec Forward Delay " & forward_time & " sec"
            buffer1 = tstr
            tstr = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
            buffer1 = buffer1 & vbCrLf & tstr
            For ind = 0 To UBound(desport) - 1
                tstr = ""
                tstr1 = ""
                Dim portpri As Long
                Dim pip As Integer
                Dim numdig As Integer
                portpri = functo_retportpriority(rootsw, desport(ind))
                pip = CInt(CStr(portpri))
                numdig = Len(CStr(pip))
                ' The priority column is padded to ten characters: priority 128 has three digits,
                ' so seven spaces follow it before P2p.
                tstr = desport(ind) & Space(2) & "Desg    FWD   19    " & portpri & Space(10 - numdig) & "P2p"
                ' Each row gets a trailing line break and the next row a leading one, so the rows
                ' end up separated by a blank line.
                buffer1 = buffer1 & vbCrLf & tstr & vbCrLf
            Next
        Else
            Dim tmpdevindex As Integer
            ' This index matches temptbl's ref column; functoretdesportdet uses it to list this
            ' device's interfaces.
            tmpdevindex = functofnddevid(deviceused)
            tstr = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " &
                   switchpri & vbCrLf & "Address " & strswmacaddr & vbCrLf & "Cost 19" & vbCrLf & "Hello Time " & hello_time & " sec Max Age " &
                   max_age & " sec Forward Delay " & forward_time & " sec"
            ' This branch appends to whatever buffer1 already holds, while the root branch above
            ' assigns it.
            buffer1 = buffer1 & vbCrLf & tstr
            Dim my_mac_addr As String = functofndmacadd(deviceused)
            Dim prio As Long
            Dim strprio As String
            Dim arr() As String
            ' func_tofindpriority returns Nothing when stp_info has no row for the device, and
            ' CLng turns that into 0.
            prio = CLng(func_tofindpriority(deviceused, 0))
            strprio = functofindtimedelay(deviceused, 0)
            ' functofindtimedelay returns hello#forward#maxage with 2, 15 and 20 already applied.
            ' These overwrite the root's timers, which were already written into buffer1 above.
            arr = Split(strprio, "#")
            hello_time = CInt(arr(0))
            forward_time = CInt(arr(1))
            max_age = CInt(arr(2))
            tstr = "Bridge ID Priority " & prio & vbCrLf & "Address " & my_mac_addr & vbCrLf & "Hello Time " &
                     hello_time & " sec Max Age " & max_age & " sec Forward Delay " & forward_time & " sec" & vbCrLf & "Aging Time 300"
            buffer1 = buffer1 & vbCrLf & tstr
            tstr = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
            buffer1 = buffer1 & vbCrLf & tstr
            Dim tstr2 As String
            ' The root-port text starts with its own line break, so a blank line follows the
            ' column heading. It is empty when tempstp flags no root port for this device.
            tstr2 = functoretrootportdet()
            buffer1 = buffer1 & vbCrLf & tstr2
            Dim tstr3 As String
            tstr3 = functoretdesportdet(tmpdevindex)
            buffer1 = buffer1 & vbCrLf & tstr3 & vbCrLf
        End If
    End Sub
    ''' <summary>
    ''' Builds the designated and blocked rows for deviceused. Every tempstp port flagged desport
    ''' becomes a Desg FWD row. Then every temptbl interface for tmpdevind that has no tempstp row
    ''' at all becomes an NDP BLK row. A port flagged only as root port matches neither case and is
    ''' printed by functoretrootportdet instead.
    ''' </summary>
    Private Function functoretdesportdet(ByVal tmpdevind As Integer) As String
        Dim prt, strval As String
        Dim prio As Long
        strval = ""
        Dim cmd As New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim rd As OleDbDataReader
        rd = cmd.ExecuteReader
        Do While rd.Read
            prt = rd(0)
            ' cmd is replaced for the inner lookup, but the outer loop keeps reading from the
            ' already open reader rd.
            cmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(prt, ""))
            Dim rd1 As OleDbDataReader
            Dim numdigit As Integer
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                prio = CLng(rd1(0))
            Else
                ' 128 is the fallback when stp_portinfo has no row for the port, the same value
                ' functo_retportpriority uses.
                prio = 128
            End If
            rd1.Close()
            numdigit = CInt(CStr(prio))
            numdigit = Len(CStr(prio))
            ' strval starts empty, so a line break goes only between rows and the result has no
            ' leading break.
            If strval <> "" Then strval = strval & vbCrLf
            strval = strval & prt & Space(2) & "Desg    FWD   19    " & prio & Space(10 - numdigit) & "P2p"
        Loop
        rd.Close()
        Dim strports() As String
        ReDim strports(0)
        ' tmpdevind is an Integer, so it enters the SQL text as a plain number. Sorting by
        ' int_name sets the order of the blocked rows.
        cmd = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", Connection)
        rd = cmd.ExecuteReader
        Do While rd.Read
            ' Fill-then-grow always leaves one empty slot at the end, hence the loop to UBound -
            ' 1.
            strports(UBound(strports)) = rd(0)
            ReDim Preserve strports(UBound(strports) + 1)
        Loop
        rd.Close()
        For i As Integer = 0 To UBound(strports) - 1
            cmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(strports(i), ""))
            rd = cmd.ExecuteReader
            Dim numd As Integer
            If rd.HasRows Then
                rd.Read()
                prio = CLng(rd(0))
            Else
                prio = 128
            End If
            rd.Close()
            numd = CInt(CStr(prio))
            numd = Len(CStr(prio))
            cmd = New OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(strports(i), ""))
            Dim rd1 As OleDbDataReader
            rd1 = cmd.ExecuteReader
            ' Only HasRows decides here: an interface with no tempstp row for this device is shown
            ' as non-designated and blocking.
            If rd1.HasRows = False Then
                rd1.Read()
                If strval <> "" Then strval = strval & vbCrLf
                strval = strval & strports(i) & Space(2) & "NDP     BLK   19    " & prio & Space(10 - numd) & "P2p"
            End If
            rd1.Close()
        Next
        functoretdesportdet = strval
    End Function
    ''' <summary>
    ''' Lists each tempstp port flagged rootport for deviceused as an RP FWD row, with priority
    ''' defaulting to 128. Every row is prefixed with a line break, so a non-empty result starts
    ''' with one, and no root port gives an empty string.
    ''' </summary>
    Private Function functoretrootportdet() As String
        Dim rp As String
        Dim strval As String
        Dim prio As Long
        Dim nump As Integer
        strval = ""
        Dim cmd As New OleDbCommand("select ports from tempstp where devname=? and rootport=Yes", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim rd As OleDbDataReader
        rd = cmd.ExecuteReader
        Do While rd.Read
            rp = rd(0)
            cmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd.Parameters.AddWithValue("?", If(rp, ""))
            Dim rd1 As OleDbDataReader
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                prio = CLng(rd1(0))
            Else
                prio = 128
            End If
            rd1.Close()
            nump = CInt(CStr(prio))
            nump = Len(CStr(prio))
            strval = strval & vbCrLf & rp & Space(2) & "RP      FWD   19    " & prio & Space(10 - nump) & "P2p"
        Loop
        rd.Close()
        Return strval
    End Function
    ''' <summary>
    ''' Returns 'hello#forward#maxage' for a device, from stp_info when vlannum is 0 and otherwise
    ''' from pvst_info for that VLAN. A zero field or a missing row falls back to 2, 15 and 20, so
    ''' there are always three numeric fields. Example: a row of 0, 10, 0 gives '2#10#20'.
    ''' </summary>
    Private Function functofindtimedelay(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0) As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim hellotime, fwtime, maxage As Integer
        Dim tstr As String
        If vlannum = 0 Then
            cmd = New OleDbCommand("select hello_time,forward_time,max_age from stp_info where devname=?", Connection)
            cmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                hellotime = CInt(rd(0))
                fwtime = CInt(rd(1))
                maxage = CInt(rd(2))
                ' A stored 0 is treated as unset; 2, 15 and 20 are the defaults used throughout
                ' this module.
                If hellotime = 0 Then hellotime = 2
                If fwtime = 0 Then fwtime = 15
                If maxage = 0 Then maxage = 20
                tstr = CStr(hellotime) & "#" & CStr(fwtime) & "#" & CStr(maxage)
                functofindtimedelay = tstr
            Else
                tstr = CStr(2) & "#" & CStr(15) & "#" & CStr(20)
                functofindtimedelay = tstr
            End If
            rd.Close()
        Else
            ' vlannum is an Integer and enters the SQL text as a number; only the device name is
            ' passed as a parameter.
            cmd = New OleDbCommand("select hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
            cmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                hellotime = CInt(rd(0))
                fwtime = CInt(rd(1))
                maxage = CInt(rd(2))
                If hellotime = 0 Then hellotime = 2
                If fwtime = 0 Then fwtime = 15
                If maxage = 0 Then maxage = 20
                tstr = CStr(hellotime) & "#" & CStr(fwtime) & "#" & CStr(maxage)
                functofindtimedelay = tstr
            Else
                tstr = CStr(2) & "#" & CStr(15) & "#" & CStr(20)
                functofindtimedelay = tstr
            End If
            rd.Close()
        End If
    End Function
    ''' <summary>
    ''' Returns the raw switch_priority field as an Object, from stp_info or from pvst_info for the
    ''' given VLAN. With no matching row the return value is never assigned, so callers receive
    ''' Nothing.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0) As Object
        'finds the priority of switches along with vlan information
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        If vlannum = 0 Then
            cmd = New OleDbCommand("select switch_priority from stp_info where devname=?", Connection)
            cmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                func_tofindpriority = rd(0)
            End If
            rd.Close()
        Else
            cmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
            cmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                func_tofindpriority = rd(0)
            End If
            rd.Close()
        End If
    End Function
    ''' <summary>
    ''' Looks up one port's priority in stp_portinfo, or returns 128 when there is no row. Only the
    ''' first matching row is read.
    ''' </summary>
    Private Function functo_retportpriority(ByVal strdevname As String, ByVal ports As String) As Long
        Dim prio As Long
        Dim cmd As New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
        cmd.Parameters.AddWithValue("?", If(strdevname, ""))
        cmd.Parameters.AddWithValue("?", If(ports, ""))
        Dim rd As OleDbDataReader
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            prio = CLng(rd(0))
        Else
            prio = 128
        End If
        rd.Close()
        Return prio
    End Function
    ''' <summary>
    ''' Returns a device's designated ports from tempstp in reader order, in an array whose last
    ''' slot is always empty. Two ports give UBound 2 with str(2) empty, so callers iterate to
    ''' UBound - 1.
    ''' </summary>
    Private Function functoret_desportinterfaces(ByVal strdevname As String) As String()
        Dim str() As String
        ReDim str(0)
        Dim cmd As New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", Connection)
        cmd.Parameters.AddWithValue("?", If(strdevname, ""))
        Dim rd As OleDbDataReader
        rd = cmd.ExecuteReader
        Do While rd.Read
            str(UBound(str)) = rd(0)
            ReDim Preserve str(UBound(str) + 1)
        Loop
        rd.Close()
        functoret_desportinterfaces = str
    End Function
    ''' <summary>
    ''' Reads the root recorded in tempstp and returns 'name#hello#forward#maxage#priority'. Zero
    ''' timers become 2, 15 and 20, and a root with no stp_info row gets those plus priority 32768.
    ''' With no root in tempstp the name is empty and every number stays 0, giving '#0#0#0#0'.
    ''' </summary>
    Private Function functoret_rootswitchdet() As String
        Dim tdevname, tstr As String
        Dim cmd As OleDbCommand
        Dim rd, rd1 As OleDbDataReader
        Dim prio As Long
        Dim hellotime, maxage, fwtime As Integer
        tdevname = ""
        tstr = ""
        cmd = New OleDbCommand("select devname from tempstp where rootswitch=yes", Connection)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            ' Only the first flagged row is used if tempstp holds more than one.
            tdevname = rd(0)
            cmd = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from stp_info where devname=?", Connection)
            cmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                hellotime = CInt(rd1(0))
                fwtime = CInt(rd1(1))
                maxage = CInt(rd1(2))
                If hellotime = 0 Then hellotime = 2
                If fwtime = 0 Then fwtime = 15
                If maxage = 0 Then maxage = 20
                prio = CLng(rd1(3))
            Else
                hellotime = 2 : maxage = 20 : fwtime = 15 : prio = 32768
            End If
            rd1.Close()
        End If
        rd.Close()
        tstr = tdevname & "#" & CStr(hellotime) & "#" & CStr(fwtime) & "#" & CStr(maxage) & "#" & CStr(prio)
        Return tstr
    End Function
    ''' <summary>
    ''' Top-level display. It elects the root, rebuilds tempstp with just a root row, and writes
    ''' either the root-bridge or the non-root summary into buffer1, followed by each enabled VLAN
    ''' section. Without a root, tempstp is left empty and buffer1 becomes a single line break.
    ''' </summary>
    Private Sub disp_spanningtree_info()
        Dim cmd As OleDbCommand
        Dim rd1 As OleDbDataReader
        Dim strval1 As String
        Dim str() As String
        Dim tstr, tstr1, tstr2 As String
        strval1 = functofind_rootswitch()
        str = Split(strval1, "#")
        tstr = ""
        tstr1 = ""
        tstr2 = ""
        ' functofind_rootswitch always includes a '#', so this check holds. An empty stp_info
        ' yields '#' with an empty name, which skips the block below.
        If UBound(str) > 0 Then
            tstr = str(0)
            tstr1 = str(1)
        End If
        ' After clearing, the following lookups see exactly one rootswitch row.
        ' functoret_spanningtreeswitchdet1 reads that row back through functofindrootswitchdet, so
        ' the insert must come first.
        cmd = New OleDbCommand("delete * from tempstp", Connection) ' delete the tempstp table
        cmd.ExecuteNonQuery()
        If tstr <> "" Then
            Dim vltr As String
            Dim int1 As Integer
            ' True is concatenated into the SQL text as the literal True, while the device name
            ' goes in as a parameter.
            cmd = New OleDbCommand("insert into tempstp(rootswitch,devname) values(" & True & ",?)", Connection)
            cmd.Parameters.AddWithValue("?", tstr)
            cmd.ExecuteNonQuery()
            ' The root layout uses the MAC returned by the election, while the non-root layout
            ' looks the root up again in tempstp.
            If tstr = deviceused Then
                tstr2 = functoret_spanningtreeswitchdet(tstr, tstr1)
            Else
                tstr2 = functoret_spanningtreeswitchdet1()
            End If
            Dim vlanenable As Boolean
            ' Rows with vlan_num 0 are left out; the rest are visited in ascending VLAN number,
            ' which sets the order of the sections.
            cmd = New OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=? and vlan_num<>0 order by vlan_num", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            rd1 = cmd.ExecuteReader
            Do While rd1.Read
                int1 = CInt(rd1(0))
                vltr = rd1(1)
                Dim strtmp As String
                strtmp = display_pvstinfo(int1, vltr)
                cmd = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & int1, Connection)
                cmd.Parameters.AddWithValue("?", If(deviceused, ""))
                Dim rd2 As OleDbDataReader
                rd2 = cmd.ExecuteReader
                If rd2.HasRows Then
                    rd2.Read()
                    vlanenable = CBool(rd2(0))
                End If
                rd2.Close()
                ' display_pvstinfo runs for every VLAN, but its text is kept only when that VLAN's
                ' sp_endis is true.
                If vlanenable = True Then tstr2 = tstr2 & vbCrLf & strtmp
            Loop
            rd1.Close()
        End If
        buffer1 = tstr2 & vbCrLf
    End Sub
    ''' <summary>
    ''' Elects the root and returns 'name#mac'. A switch flagged root_switch in stp_info wins
    ''' outright; otherwise the lowest switch_priority wins, with ties settled as noted below.
    ''' Example: priorities 4096, 4096 and 32768 give mintotal 2, so the 4096 switch with the
    ''' smaller mac_addr is chosen. With an empty stp_info, prio stays 0, the count is 0 and the
    ''' result is '#'.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim strname As String = ""
        Dim conti As Integer
        Dim cmdstr As String
        Dim tstr As String = ""
        Dim mintotal As Integer
        Dim prio As Long
        Dim macaddr As String = ""
        cmd = New OleDbCommand("select devnum,devname from stp_info where root_switch=Yes", Connection)
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            strname = rd(1)
            macaddr = find_macaddressof_switch(strname)
            tstr = strname & "#" & macaddr
            functofind_rootswitch = tstr
            rd.Close()
        Else
            cmdstr = "select devnum,devname,switch_priority from stp_info where switch_priority=(select min(switch_priority) from stp_info)"
            cmd = New OleDbCommand(cmdstr, Connection)
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                conti = rd(0)
                strname = rd(1)
                prio = CLng(rd(2))
            End If
            rd.Close()
            ' prio is a Long and enters the SQL text as a number; it is 0 when the query above
            ' found no rows.
            cmd = New OleDbCommand("select count(switch_priority) from stp_info where switch_priority=" & prio, Connection)
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                mintotal = rd(0)
            End If
            rd.Close()
            If mintotal <> 0 Then
                ' On a priority tie, the name and MAC come from the tied switch with the lowest
                ' mac_addr in switch_macaddr, compared as text. This replaces the name read above.
                If mintotal > 1 Then
                    cmd = New OleDbCommand("select dev_name,mac_addr from switch_macaddr where dev_name in (select devname from stp_info where switch_priority=?) order by mac_addr", Connection)
                    cmd.Parameters.AddWithValue("?", prio)
                    rd = cmd.ExecuteReader
                    ' If no tied switch has a switch_macaddr row, the first minimum-priority name
                    ' is kept and the MAC stays empty.
                    If rd.HasRows Then
                        rd.Read()
                        strname = rd(0)
                        macaddr = rd(1)
                    End If
                    rd.Close()
                ElseIf mintotal = 1 Then
                    macaddr = find_macaddressof_switch(strname)
                End If
            End If
            tstr = strname & "#" & macaddr
            Return tstr
        End If
    End Function
    ''' <summary>
    ''' Non-root summary for deviceused. Root fields come from functofindrootswitchdet and bridge
    ''' fields from the device's own stp_info row. With no such row, the device's priority and
    ''' timers print as 0, because the defaults are applied only inside the HasRows branch.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet1() As String
        Dim rd As OleDbDataReader
        Dim tstrmacaddr As String
        Dim my_mac_addr As String
        tstrmacaddr = ""
        my_mac_addr = find_macaddressof_switch(deviceused)
        Dim hellotime, fwtime, maxage As Integer
        Dim priority As Long
        Dim tstr1 As String
        Dim cmd As New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from stp_info where devname=?", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            priority = CLng(rd(0))
            hellotime = CInt(rd(1))
            If hellotime = 0 Then hellotime = 2
            maxage = CInt(rd(2))
            If maxage = 0 Then maxage = 20
            fwtime = CInt(rd(3))
            If fwtime = 0 Then fwtime = 15
        End If
        rd.Close()
        Dim tstr2 As String
        tstr2 = functofindrootswitchdet()
        Dim str() As String
        str = Split(tstr2, "#")
        ' functofindrootswitchdet always returns four '#' separators, so this branch always runs.
        ' The fields are mac, priority, hello, forward delay and max age, which is why str(4)
        ' prints as Max Age and str(3) as Forward Delay.
        If UBound(str) > 0 Then
            tstr1 = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & str(1) &
            vbCrLf & "        Address " & str(0) & vbCrLf & "Hello time " & str(2) & " sec Max Age " & str(4) & " sec Forward Delay " &
            str(3) & " sec" & vbCrLf & "Bridge ID Priority " & priority & vbCrLf & "        Address " & my_mac_addr & vbCrLf & "Hello time " &
            hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwtime & " sec"
            tstrmacaddr = tstr1
            tstr1 = "[output omitted for brevity]"
            tstrmacaddr = tstrmacaddr & vbCrLf & tstr1 & vbCrLf
        End If
        functoret_spanningtreeswitchdet1 = tstrmacaddr
    End Function
    ''' <summary>
    ''' Returns a switch's MAC from switch_macaddr, taking the first row if several match, or an
    ''' empty string when the switch has none.
    ''' </summary>
    Private Function find_macaddressof_switch(ByVal strswdevname As String) As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim macaddr As String
        macaddr = ""
        cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(strswdevname, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            macaddr = rd(0)
        End If
        rd.Close()
        Return macaddr
    End Function
    ''' <summary>
    ''' Returns the tempstp root as 'mac#priority#hello#forward#maxage'. Zero timers become 2, 20
    ''' and 15 only when stp_info has a row. With no such row, or no root in tempstp, the numbers
    ''' stay 0, as in '#0#0#0#0'.
    ''' </summary>
    Private Function functofindrootswitchdet() As String
        Dim tdevname, mac_addr, strmacaddr As String
        tdevname = ""
        mac_addr = ""
        strmacaddr = ""
        Dim prio As Long
        Dim hellotime, fwtime, maxage As Integer
        Dim cmd As New OleDbCommand("select devname from tempstp where rootswitch=Yes ", Connection)
        Dim rd As OleDbDataReader
        Dim rd1 As OleDbDataReader
        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            tdevname = rd(0)
        End If
        rd.Close()
        If tdevname <> "" Then
            cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
            cmd.Parameters.AddWithValue("?", tdevname)
            rd = cmd.ExecuteReader
            If rd.HasRows Then
                rd.Read()
                mac_addr = rd(0)
            End If
            rd.Close()
            cmd = New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from stp_info where devname=?", Connection)
            cmd.Parameters.AddWithValue("?", tdevname)
            rd1 = cmd.ExecuteReader
            If rd1.HasRows Then
                rd1.Read()
                prio = CLng(rd1(0))
                hellotime = CInt(rd1(1))
                fwtime = CInt(rd1(2))
                maxage = CInt(rd1(3))
                If hellotime = 0 Then hellotime = 2
                If maxage = 0 Then maxage = 20
                If fwtime = 0 Then fwtime = 15
            End If
            rd1.Close()
        End If
        strmacaddr = mac_addr & "#" & prio & "#" & hellotime & "#" & fwtime & "#" & maxage
        Return strmacaddr
    End Function
    ''' <summary>
    ''' Root-bridge summary. Root ID and Bridge ID show the same priority, timers and passed MAC,
    ''' since this device is the root. A missing stp_info row leaves priority and timers at 0.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet(ByVal swdevname As String, ByVal sp_macaddr As String) As String
        Dim rd1 As OleDbDataReader
        Dim hellotime, fwtime, maxage As Integer
        Dim priority As Long
        Dim tstr, tstr1 As String
        Dim cmd As New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from stp_info where devname=?", Connection)
        cmd.Parameters.AddWithValue("?", If(swdevname, ""))
        rd1 = cmd.ExecuteReader()
        If rd1.HasRows Then
            rd1.Read()
            hellotime = CInt(rd1(0))
            If hellotime = 0 Then hellotime = 2
            maxage = CInt(rd1(1))
            If maxage = 0 Then maxage = 20
            fwtime = CInt(rd1(2))
            If fwtime = 0 Then fwtime = 15
            priority = CLng(rd1(3))
        End If
        rd1.Close()
        tstr = "VLAN0001" & vbCrLf & "Spanning tree enabled protocol ieee" & vbCrLf & "Root ID Priority " & priority &
        vbCrLf & "        Address " & sp_macaddr & vbCrLf & "This bridge is the root" & vbCrLf & "Hello time " &
        hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwtime &
        " sec" & vbCrLf & "Bridge ID Priority " & priority & vbCrLf & "        Address " & sp_macaddr & vbCrLf & "Hello time " &
        hellotime & " sec Max Age " & maxage & " sec Forward Delay " & fwtime & " sec"
        tstr1 = tstr
        tstr = "[output omitted for brevity]"
        tstr1 = tstr1 & vbCrLf & tstr & vbCrLf
        Return tstr1
    End Function
End Module
