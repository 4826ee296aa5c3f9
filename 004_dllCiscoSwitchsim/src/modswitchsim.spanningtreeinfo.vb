' Builds the text of a simulated switch's spanning-tree display into buffer1 from OleDb tables.
' stp_info and pvst_info hold per-switch and per-VLAN timers and priorities, stp_portinfo holds
' port priorities, switch_macaddr holds bridge addresses, and tempstp holds the elected root and
' per-port roles. disp_spanningtree_info elects a root with functofind_rootswitch and rewrites
' tempstp with that root. It then renders either the root view or the non-root view, plus each
' enabled VLAN. display_spanningtree_vlaninfo renders a per-port table from the root stored in
' tempstp, so tempstp must already hold a root row when it runs. Helpers pass results as
' "#"-joined strings that callers split by position, and a missing or zero timer falls back to 2,
' 15 or 20 seconds.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' Writes the VLAN0001 summary and port table for deviceused into buffer1. Nothing is written
    ''' when tempstp has no root row. The root branch replaces buffer1, while the non-root branch
    ''' appends to whatever buffer1 already holds.
    ''' </summary>
    Private Sub display_spanningtree_vlaninfo(Optional ByVal vlannum As Integer = 0)
        Dim dest_removecmd, macaddr, tmpstr2 As String
        Dim portname As String
        Dim rootswpriority As Long
        Dim rh As Integer
        Dim rf As Integer
        Dim ra As Integer
        Dim ports() As String
        Dim portscnt As Integer
        Dim intvar As Integer
        Dim rpport, dpport As String
        Dim portpriority As Long
        Dim spdetaail() As String

        dest_removecmd = ""
        macaddr = ""
        ReDim ports(0)

        'find out the root switch and its root switch details
        spdetaail = Split(functoret_rootswitchdet(), "#")
        ' The split fields come from functoret_rootswitchdet in this order: root name, hello time,
        ' forward delay, max age, root priority. With no root, the name is empty and the other
        ' fields are 0.
        dest_removecmd = spdetaail(0)
        rh = spdetaail(1)
        rf = spdetaail(2)
        ra = spdetaail(3)
        rootswpriority = spdetaail(4)

        If dest_removecmd <> "" Then
            macaddr = find_macaddressof_switch(dest_removecmd)
            ' ports ends with one empty slot, so the loop below stops at UBound - 1. With no
            ' designated ports, UBound is 0 and no row is printed.
            ports = functoret_desportinterfaces(dest_removecmd) 'finds out the desginated port
            ' When deviceused is the root, every listed port is shown as a designated forwarding
            ' port and no Bridge ID block is printed.
            If dest_removecmd = deviceused Then
                tmpstr2 = "VLAN0001" & vbNewLine & _
                "Spanning tree enabled protocol ieee" & vbNewLine & _
                "Root ID Priority " & rootswpriority & vbNewLine & _
                "Address " & macaddr & vbNewLine & _
                "Cost 19" & vbNewLine & _
                "Hello Time " & rh & " sec Max Age " & ra & " sec Forward Delay " & rf & " sec"
                buffer1 = tmpstr2

                tmpstr2 = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
                buffer1 = buffer1 & vbNewLine & tmpstr2

                For intvar = 0 To UBound(ports) - 1
                    portname = ports(intvar)
                    portpriority = functo_retportpriority(dest_removecmd, portname)
                    portscnt = portpriority
                    ' portscnt is reused to hold the digit count of the priority, which keeps the
                    ' P2p column aligned. For example, priority 128 has 3 digits and gets
                    ' Space(7), while priority 64 has 2 digits and gets Space(8).
                    portscnt = Len(CStr(portscnt))
                    tmpstr2 = portname & Space(2) & "Desg    FWD   19    " & portpriority & Space(10 - portscnt) & "P2p"
                    ' Each row adds a newline before and after itself, so consecutive rows end up
                    ' separated by a blank line.
                    buffer1 = buffer1 & vbNewLine & tmpstr2 & vbNewLine
                Next
            Else
                Dim selfdevnum As Integer
                ' selfdevnum is the device id that functoretdesportdet matches against temptbl.ref
                ' to list this switch's interfaces.
                selfdevnum = functofnddevid(deviceused)
                tmpstr2 = "VLAN0001" & vbNewLine & _
                "Spanning tree enabled protocol ieee" & vbNewLine & _
                "Root ID Priority " & rootswpriority & vbNewLine & _
                "Address " & macaddr & vbNewLine & _
                "Cost 19" & vbNewLine & _
                "Hello Time " & rh & " sec Max Age " & ra & " sec Forward Delay " & rf & " sec"
                buffer1 = buffer1 & vbNewLine & tmpstr2

                Dim spmacadd As String
                spmacadd = functofndmacadd(deviceused)
                Dim tmppriority As Long
                tmppriority = func_tofindpriority(deviceused)
                Dim tmptime() As String
                ' The device's own timers come back as hello#forward#maxage and overwrite the
                ' root's rh, rf and ra. The root values were already written into the Root ID
                ' block above.
                tmptime = Split(functofindtimedelay(deviceused), "#")
                rh = tmptime(0)
                rf = tmptime(1)
                ra = tmptime(2)

                tmpstr2 = "Bridge ID Priority " & tmppriority & vbNewLine & _
                "Address " & spmacadd & vbNewLine & _
                "Hello Time " & rh & " sec Max Age " & ra & " sec Forward Delay " & rf & " sec" & vbNewLine & _
                "Aging Time 300"
                buffer1 = buffer1 & vbNewLine & tmpstr2

                tmpstr2 = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
                buffer1 = buffer1 & vbNewLine & tmpstr2

                ' functoretrootportdet prefixes each root-port row with a newline, so a blank line
                ' follows the header when a root port exists. With no root port, rpport is empty
                ' and only the extra newline is added.
                rpport = functoretrootportdet() 'to find the root port of the device if any
                buffer1 = buffer1 & vbNewLine & rpport

                ' Ports that tempstp lists as neither root nor designated for this switch are
                ' shown here as NDP BLK.
                dpport = functoretdesportdet(selfdevnum)
                buffer1 = buffer1 & vbNewLine & dpport & vbNewLine
            End If
        End If
    End Sub

    ''' <summary>
    ''' This builds the port lines for the current device. The first loop formats the tempstp ports
    ''' marked desport as Desg FWD. The second loop takes every temptbl interface whose ref equals
    ''' tmpdevind and tests whether it has a tempstp row for deviceused. A port with no such row is
    ''' formatted as NDP BLK. All formatted lines are returned, joined by newlines.
    ''' </summary>
    Private Function functoretdesportdet(ByVal tmpdevind As Integer) As String
        Dim ports() As String
        Dim intvar As Integer
        Dim portname, tmpstr1 As String
        tmpstr1 = ""
        Dim portscnt As Integer
        Dim portpriority As Long
        ' Rows are read for deviceused, not for tmpdevind; tmpdevind only selects the interfaces
        ' in the second part.
        Dim selcmd As New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", Connection)
        selcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim rd As OleDbDataReader
        rd = selcmd.ExecuteReader()
        While rd.Read
            portname = rd(0)
            Dim selcmd1 As New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            selcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            selcmd1.Parameters.AddWithValue("?", portname)
            Dim rd1 As OleDbDataReader
            rd1 = selcmd1.ExecuteReader()
            If rd1.HasRows Then
                rd1.Read()
                portpriority = rd1(0)
            Else
                ' A port with no stp_portinfo row is printed with priority 128.
                portpriority = 128
            End If
            rd1.Close()
            portscnt = portpriority
            portscnt = Len(CStr(portscnt))
            ' The If(tmpstr1 = "", ...) adds a newline only between rows, so the result has no
            ' leading or trailing newline.
            tmpstr1 = tmpstr1 & If(tmpstr1 = "", "", vbNewLine) & portname & Space(2) & "Desg    FWD   19    " & portpriority & Space(10 - portscnt) & "P2p"
        End While
        rd.Close()

        ReDim ports(0)
        ' tmpdevind is concatenated into the SQL text, and order by int_name lists the blocked
        ' rows in interface-name order.
        Dim selcmd2 As New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", Connection)
        rd = selcmd2.ExecuteReader()
        While rd.Read
            ' Each read fills the last slot and then grows the array by one, leaving an empty slot
            ' at the end that the loop below skips.
            ports(UBound(ports)) = rd(0)
            ReDim Preserve ports(UBound(ports) + 1)
        End While
        rd.Close()

        For intvar = 0 To UBound(ports) - 1
            Dim selcmd1 As New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            selcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            selcmd1.Parameters.AddWithValue("?", If(ports(intvar), ""))
            rd = selcmd1.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                portpriority = rd(0)
            Else
                portpriority = 128
            End If
            rd.Close()
            portscnt = portpriority
            portscnt = Len(CStr(portscnt))
            Dim selcmd3 As New OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
            selcmd3.Parameters.AddWithValue("?", If(deviceused, ""))
            selcmd3.Parameters.AddWithValue("?", If(ports(intvar), ""))
            rd = selcmd3.ExecuteReader()
            ' A port gets a blocked line only when it has no tempstp row at all for deviceused,
            ' whether root or designated. Its priority is still looked up above in every case.
            If Not rd.HasRows Then
                rd.Read()
                tmpstr1 = tmpstr1 & If(tmpstr1 = "", "", vbNewLine) & ports(intvar) & Space(2) & "NDP     BLK   19    " & portpriority & Space(10 - portscnt) & "P2p"
            End If
            rd.Close()
        Next
        functoretdesportdet = tmpstr1
    End Function

    ''' <summary>
    ''' Builds one RP FWD row for each tempstp port flagged rootport for deviceused, using priority
    ''' 128 when stp_portinfo has no row. Each row is prefixed with a newline, so a non-empty result
    ''' always starts with a newline.
    ''' </summary>
    Private Function functoretrootportdet() As String
        Dim rd, rd1 As OleDbDataReader
        Dim rpport As String
        Dim portpriority As Long
        Dim portscnt As Integer
        Dim ret As String
        ret = ""

        Dim selcmd As New OleDbCommand("select ports from tempstp where devname=? and rootport=Yes", Connection)
        selcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = selcmd.ExecuteReader()
        While rd.Read
            rpport = rd(0)
            Dim selcmd1 As New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
            selcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            selcmd1.Parameters.AddWithValue("?", rpport)
            rd1 = selcmd1.ExecuteReader()
            If rd1.HasRows Then
                rd1.Read()
                portpriority = rd1(0)
            Else
                portpriority = 128
            End If
            rd1.Close()
            portscnt = portpriority
            portscnt = Len(CStr(portscnt))
            ret = ret & vbNewLine & rpport & Space(2) & "RP      FWD   19    " & portpriority & Space(10 - portscnt) & "P2p"
        End While
        rd.Close()
        functoretrootportdet = ret
    End Function

    ''' <summary>
    ''' Returns tdevname's timers as hello#forward#maxage, read from stp_info when vlannum is 0 and
    ''' from pvst_info for that VLAN otherwise. A stored 0 becomes 2, 15 or 20, and a missing row
    ''' gives "2#15#20". For example, a row of 0, 10, 0 yields "2#10#20".
    ''' </summary>
    Private Function functofindtimedelay(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0) As String
        Dim rh, rf, ra As Integer
        Dim rd As OleDbDataReader
        If vlannum = 0 Then
            Dim slctcmd As OleDbCommand
            slctcmd = New OleDbCommand("select hello_time,forward_time,max_age from stp_info where devname=?", Connection)
            slctcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = slctcmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                rh = rd(0)
                rf = rd(1)
                ra = rd(2)

                If rh = 0 Then rh = 2
                If rf = 0 Then rf = 15
                If ra = 0 Then ra = 20

                functofindtimedelay = rh & "#" & rf & "#" & ra
            Else
                functofindtimedelay = 2 & "#" & 15 & "#" & 20
            End If
            rd.Close()
        Else
            Dim slctcmd As OleDbCommand
            ' vlannum is concatenated into the SQL text, while the device name is bound as a
            ' parameter.
            slctcmd = New OleDbCommand("select hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
            slctcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = slctcmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                rh = rd(0)
                rf = rd(1)
                ra = rd(2)

                If rh = 0 Then rh = 2
                If rf = 0 Then rf = 15
                If ra = 0 Then ra = 20

                functofindtimedelay = rh & "#" & rf & "#" & ra
            Else
                functofindtimedelay = 2 & "#" & 15 & "#" & 20
            End If
            rd.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns switch_priority from stp_info, or from pvst_info when vlannum is non-zero. With no
    ''' declared return type the result is an Object. With no row it stays Nothing, which becomes 0
    ''' when the caller stores it in a Long.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0)
        Dim rd As OleDbDataReader
        If vlannum = 0 Then
            Dim slctcmd As OleDbCommand
            slctcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", Connection)
            slctcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = slctcmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                func_tofindpriority = rd(0)
            End If
            rd.Close()
        Else
            Dim slctcmd As OleDbCommand
            slctcmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
            slctcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            rd = slctcmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                func_tofindpriority = rd(0)
            End If
            rd.Close()
        End If
    End Function

    ''' <summary>
    ''' Looks up one port's priority for a device, returning 128 when stp_portinfo has no matching
    ''' row. Only the first matching row is used.
    ''' </summary>
    Private Function functo_retportpriority(ByVal strdevname As String, ByVal ports As String) As Long
        Dim selcmd As New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", Connection)
        selcmd.Parameters.AddWithValue("?", If(strdevname, ""))
        selcmd.Parameters.AddWithValue("?", If(ports, ""))
        Dim rd As OleDbDataReader
        Dim portpriority As Long
        rd = selcmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            portpriority = rd(0)
        Else
            portpriority = 128
        End If
        rd.Close()
        functo_retportpriority = portpriority
    End Function

    ''' <summary>
    ''' Returns the tempstp ports flagged desport for the device, in an array with one trailing
    ''' empty slot, so callers loop to UBound - 1. For example, two rows give a length-3 array with
    ''' index 2 empty.
    ''' </summary>
    Private Function functoret_desportinterfaces(ByVal strdevname As String) As String()
        Dim rd As OleDbDataReader
        Dim ports() As String
        ReDim ports(0)
        Dim selcmd As New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", Connection)
        selcmd.Parameters.AddWithValue("?", If(strdevname, ""))
        rd = selcmd.ExecuteReader()
        While rd.Read
            ports(UBound(ports)) = rd(0)
            ReDim Preserve ports(UBound(ports) + 1)
        End While
        rd.Close()
        functoret_desportinterfaces = ports
    End Function

    ''' <summary>
    ''' The result is name#hello#forward#maxage#priority, taken from the root row that
    ''' disp_spanningtree_info wrote to tempstp. A root with no stp_info row gets 2, 15, 20 and
    ''' 32768, and a stored 0 timer gets its default, so 0, 15, 0, 4096 becomes S1#2#15#20#4096.
    ''' With no root row the result is "#0#0#0#0".
    ''' </summary>
    Private Function functoret_rootswitchdet() As String
        'This function returns the root switch name along with its root switch details
        Dim rd, rd2 As OleDbDataReader
        Dim sp_devname, ret As String
        Dim rh, rf, ra As Integer
        Dim slctcmd As OleDbCommand
        Dim tmppriority As Long
        sp_devname = ""

        ' Only the first rootswitch row is read.
        slctcmd = New OleDbCommand("select devname from tempstp where rootswitch=yes", Connection)
        rd = slctcmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            sp_devname = rd(0)
            Dim slctcmd1 As New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from stp_info where devname=?", Connection)
            slctcmd1.Parameters.AddWithValue("?", sp_devname)
            rd2 = slctcmd1.ExecuteReader()
            If rd2.HasRows Then
                rd2.Read()
                rh = rd2(0)
                rf = rd2(1)
                ra = rd2(2)
                If rh = 0 Then rh = 2
                If rf = 0 Then rf = 15
                If ra = 0 Then ra = 20
                tmppriority = rd2(3)
            Else
                rh = 2
                ra = 20
                rf = 15
                tmppriority = 32768
            End If
            rd2.Close()
        End If
        rd.Close()
        ret = sp_devname & "#" & rh & "#" & rf & "#" & ra & "#" & tmppriority
        functoret_rootswitchdet = ret
    End Function
    ''' <summary>
    ''' Renders the full spanning-tree display into buffer1, replacing its earlier content. When no
    ''' root can be elected, buffer1 ends up as a single newline.
    ''' </summary>
    Private Sub disp_spanningtree_info()
        Dim destswitch_cmd, destswitch_mac As String
        Dim sptslctrd As OleDbDataReader
        Dim slctcmd1 As OleDbCommand
        Dim rd As OleDbDataReader
        Dim tmparray() As String
        destswitch_cmd = ""
        destswitch_mac = ""

        Dim tmpswvlan As Integer
        Dim tmpstr As String
        Dim tmpstr1, tmpstr2 As String
        Dim vlan_name As String
        Dim statusflag As Boolean
        tmpstr2 = ""

        tmpstr = functofind_rootswitch()
        tmparray = Split(tmpstr, "#")
        ' functofind_rootswitch returns name#mac, so index 0 is the root's name and index 1 its
        ' address.
        If UBound(tmparray) > 0 Then
            destswitch_cmd = tmparray(0)
            destswitch_mac = tmparray(1)
        End If

        ' tempstp is emptied on each call and then given only the new root row.
        ' functoret_spanningtreeswitchdet1 and later port-role readers therefore see this election
        ' and no earlier one.
        Dim delcmd As New OleDbCommand("delete * from tempstp", Connection)
        delcmd.ExecuteNonQuery()

        If destswitch_cmd <> "" Then
            ' The Boolean True is concatenated into the SQL text as the word True, while the
            ' device name is passed as a parameter.
            Dim inscmd As New OleDbCommand("insert into tempstp(rootswitch,devname) values(" & True & ",?)", Connection)
            inscmd.Parameters.AddWithValue("?", destswitch_cmd)
            inscmd.ExecuteNonQuery()

            If destswitch_cmd = deviceused Then
                tmpstr2 = functoret_spanningtreeswitchdet(destswitch_cmd, destswitch_mac)
            Else
                ' This must run after the insert above, because it finds the root through that
                ' tempstp row.
                tmpstr2 = functoret_spanningtreeswitchdet1()
            End If

            ' Rows with vlan_num 0 are skipped, and the remaining VLANs are visited in ascending
            ' order.
            slctcmd1 = New OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=? and vlan_num<>0 order by vlan_num", Connection)
            slctcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            sptslctrd = slctcmd1.ExecuteReader()
            While sptslctrd.Read
                tmpswvlan = sptslctrd(0)
                vlan_name = sptslctrd(1)
                tmpstr1 = display_pvstinfo(tmpswvlan, vlan_name)
                ' sp_endis decides whether the VLAN text already built by display_pvstinfo is
                ' appended; each enabled VLAN goes after a newline.
                Dim selcmd1 As New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & tmpswvlan, Connection)
                selcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
                rd = selcmd1.ExecuteReader()
                If rd.HasRows Then
                    rd.Read()
                    statusflag = rd(0)
                End If
                rd.Close()
                If statusflag = True Then tmpstr2 = tmpstr2 & vbNewLine & tmpstr1
            End While
            sptslctrd.Close()
        End If
        buffer1 = tmpstr2 & vbNewLine
    End Sub
    ''' <summary>
    ''' Elects the root and returns name#mac. An stp_info row flagged root_switch wins outright.
    ''' Otherwise the lowest switch_priority value wins, and a tie goes to the switch whose
    ''' switch_macaddr entry sorts first. With priorities 32768, 4096 and 4096, tot is 2 and the two
    ''' 4096 switches are compared by address.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim slctcmd As OleDbCommand
        Dim rd, sptslctrd As OleDbDataReader
        Dim sp_devname, sp_macaddr, strquery As String
        Dim devnum As Integer
        Dim tot As Integer
        Dim tmppriority As Long
        sp_devname = ""
        sp_macaddr = ""
        slctcmd = New OleDbCommand("select devnum,devname from stp_info where root_switch=Yes", Connection)
        rd = slctcmd.ExecuteReader()
        ' Only the first flagged row is used if several are flagged.
        If rd.HasRows Then
            rd.Read()
            sp_devname = rd(1)
            sp_macaddr = find_macaddressof_switch(sp_devname)
            functofind_rootswitch = sp_devname & "#" & sp_macaddr
            rd.Close()
        Else
            rd.Close()
            ' The subquery finds the lowest priority value, and whichever switch holding it comes
            ' back first is the one read here.
            strquery = "select devnum,devname,switch_priority from stp_info where switch_priority=(select min(switch_priority) from stp_info)"
            slctcmd = New OleDbCommand(strquery, Connection)
            rd = slctcmd.ExecuteReader()
            If rd.HasRows Then
                rd.Read()
                devnum = rd(0)
                sp_devname = rd(1)
                tmppriority = rd(2)
            End If
            rd.Close()
            ' The count picks between the tie-break and the single-winner path. On an empty
            ' stp_info the subquery yields no row, tmppriority stays 0, tot is 0 and the result is
            ' "#".
            Dim slctcmd1 As New OleDbCommand("select count(switch_priority) from stp_info where switch_priority=" & tmppriority, Connection)
            sptslctrd = slctcmd1.ExecuteReader()
            If sptslctrd.HasRows Then
                sptslctrd.Read()
                tot = sptslctrd(0)
            End If
            sptslctrd.Close()
            If tot <> 0 Then
                If tot > 1 Then 'more than one switch exists with max priority
                    ' This compares only the switches that tied, lowest mac_addr first.
                    Dim selcmd1 As New OleDbCommand("select dev_name,mac_addr from switch_macaddr where dev_name in (select devname from stp_info where switch_priority=?) order by mac_addr", Connection)
                    ' The tied priority is bound into the subquery. If none of the tied switches
                    ' has a switch_macaddr row, the name from the earlier query is kept with an
                    ' empty address.
                    selcmd1.Parameters.AddWithValue("?", tmppriority)
                    sptslctrd = selcmd1.ExecuteReader()
                    If sptslctrd.HasRows Then
                        sptslctrd.Read()
                        sp_devname = sptslctrd(0)
                        sp_macaddr = sptslctrd(1)
                    End If
                    sptslctrd.Close()
                ElseIf tot = 1 Then 'only one switch has the max priority
                    sp_macaddr = find_macaddressof_switch(sp_devname)
                End If
            End If
            functofind_rootswitch = sp_devname & "#" & sp_macaddr
        End If
    End Function

    ''' <summary>
    ''' Builds the non-root view. The Root ID block comes from the tempstp root through
    ''' functofindrootswitchdet, and the Bridge ID block from deviceused's own stp_info row and
    ''' address. If deviceused has no stp_info row, its priority and timers print as 0.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet1() As String
        Dim slctcmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim sp_macaddr, tmpstr1, tmpstr As String
        sp_macaddr = ""
        tmpstr = ""

        sp_macaddr = find_macaddressof_switch(deviceused)
        Dim tmppriority As Long
        Dim rh, ra, rf As Integer
        ' Columns come back as priority, hello, max age, forward, which is why ra is read before
        ' rf here.
        slctcmd = New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from stp_info where devname=?", Connection)
        slctcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        rd = slctcmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            tmppriority = rd(0)
            rh = rd(1)
            If rh = 0 Then rh = 2
            ra = rd(2)
            If ra = 0 Then ra = 20
            rf = rd(3)
            If rf = 0 Then rf = 15
        End If
        rd.Close()
        Dim tmparray() As String
        ' The split fields are mac, priority, hello, forward, max age, so index 4 prints as Max
        ' Age and index 3 as Forward Delay.
        tmparray = Split(functofindrootswitchdet(), "#")
        If UBound(tmparray) > 0 Then
            tmpstr1 = "VLAN0001" & vbNewLine & _
            "Spanning tree enabled protocol ieee" & vbNewLine & _
            "Root ID Priority " & tmparray(1) & vbNewLine & _
            "        Address " & tmparray(0) & vbNewLine & _
            "Hello time " & tmparray(2) & " sec Max Age " & tmparray(4) & " sec Forward Delay " & tmparray(3) & " sec" & vbNewLine & _
            "Bridge ID Priority " & tmppriority & vbNewLine & _
            "        Address " & sp_macaddr & vbNewLine & _
            "Hello time " & rh & " sec Max Age " & ra & " sec Forward Delay " & rf & " sec"
            tmpstr = tmpstr1

            tmpstr1 = "[output omitted for brevity]"
            tmpstr = tmpstr & vbNewLine & tmpstr1 & vbNewLine
        End If
        functoret_spanningtreeswitchdet1 = tmpstr

    End Function

    '---------------------------------
    'find out mac address of the switch
    '--------------------------------
    Private Function find_macaddressof_switch(ByVal strswdevname As String) As String
        Dim sp_macaddress As String
        Dim slctcmd As OleDbCommand
        Dim rd As OleDbDataReader
        sp_macaddress = ""

        ' Returns the first stored address for the device, or an empty string when switch_macaddr
        ' has none.
        slctcmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
        slctcmd.Parameters.AddWithValue("?", If(strswdevname, ""))
        rd = slctcmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            sp_macaddress = rd(0)
        End If
        rd.Close()
        find_macaddressof_switch = sp_macaddress
    End Function

    ''' <summary>
    ''' Returns the tempstp root's details as mac#priority#hello#forward#maxage. This differs from
    ''' functoret_rootswitchdet, which starts with the name and puts priority last. Without a root
    ''' row the result is "#0#0#0#0", and a root without an stp_info row gives its mac followed by
    ''' four zeros.
    ''' </summary>
    Private Function functofindrootswitchdet() As String
        Dim selcmd As OleDbCommand
        Dim sp_devname, tmpstr, macaddr As String
        Dim rd, sptslctrd As OleDbDataReader
        Dim tmppriority As Long
        Dim rh, rf, ra As Integer
        sp_devname = ""
        tmpstr = ""
        macaddr = ""

        selcmd = New OleDbCommand("select devname from tempstp where rootswitch=Yes ", Connection)
        rd = selcmd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            sp_devname = rd(0)
        End If
        rd.Close()
        If sp_devname <> "" Then
            Dim selcmd1 As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
            selcmd1.Parameters.AddWithValue("?", sp_devname)
            sptslctrd = selcmd1.ExecuteReader()
            If sptslctrd.HasRows Then
                sptslctrd.Read()
                macaddr = sptslctrd(0)
            End If
            sptslctrd.Close()
            ' Stored zero timers are defaulted only when this stp_info row exists.
            Dim selcmd2 As New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from stp_info where devname=?", Connection)
            selcmd2.Parameters.AddWithValue("?", sp_devname)
            sptslctrd = selcmd2.ExecuteReader()
            If sptslctrd.HasRows Then
                sptslctrd.Read()
                tmppriority = sptslctrd(0)
                rh = sptslctrd(1)
                rf = sptslctrd(2)
                ra = sptslctrd(3)
                If rh = 0 Then rh = 2
                If ra = 0 Then ra = 20
                If rf = 0 Then rf = 15
            End If
            sptslctrd.Close()
        End If
        functofindrootswitchdet = macaddr & "#" & tmppriority & "#" & rh & "#" & rf & "#" & ra
    End Function
    ''' <summary>
    ''' Builds the view for a switch that is itself the root, so the Root ID and Bridge ID blocks
    ''' print the same priority, address and timers. The address is the one passed in from the
    ''' election rather than looked up again.
    ''' </summary>
    Private Function functoret_spanningtreeswitchdet(ByVal swdevname As String, ByVal sp_macaddr As String) As String
        Dim tmpstr As String
        Dim rf, ra, rh As Integer
        Dim tmppriority As Long
        Dim slctcmd1 As OleDbCommand
        Dim rd As OleDbDataReader
        ' Columns come back as hello, max age, forward, priority; with no row, every number prints
        ' as 0.
        slctcmd1 = New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from stp_info where devname=?", Connection)
        slctcmd1.Parameters.AddWithValue("?", If(swdevname, ""))
        rd = slctcmd1.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            rh = rd(0)
            If rh = 0 Then rh = 2
            ra = rd(1)
            If ra = 0 Then ra = 20
            rf = rd(2)
            If rf = 0 Then rf = 15
            tmppriority = rd(3)
        End If
        rd.Close()
        tmpstr = "VLAN0001" & vbNewLine & _
        "Spanning tree enabled protocol ieee" & vbNewLine & _
        "Root ID Priority " & tmppriority & vbNewLine & _
        "        Address " & sp_macaddr & vbNewLine & _
        "This bridge is the root" & vbNewLine & _
        "Hello time " & rh & " sec Max Age " & ra & " sec Forward Delay " & rf & " sec" & vbNewLine & _
        "Bridge ID Priority " & tmppriority & vbNewLine & _
        "        Address " & sp_macaddr & vbNewLine & _
        "Hello time " & rh & " sec Max Age " & ra & " sec Forward Delay " & rf & " sec"
        functoret_spanningtreeswitchdet = tmpstr
        tmpstr = "[output omitted for brevity]"
        ' The result ends with a newline, and disp_spanningtree_info appends any enabled VLAN
        ' blocks after it.
        functoret_spanningtreeswitchdet = functoret_spanningtreeswitchdet & vbNewLine & tmpstr & vbNewLine
    End Function

End Module
