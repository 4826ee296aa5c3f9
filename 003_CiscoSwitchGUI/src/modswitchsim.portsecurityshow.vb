' Turns a parsed show command for the simulated switch into display text and leaves it in the
' shared buffer1, which each display overwrites rather than appends to. showcmddisplay rewrites
' the command forms that carry a number into fixed templates, takes the number from query_rec, and
' picks one display routine through an ElseIf chain. The interface and port-security displays read
' per-port values from the table named by swvblestbl, taking the column whose name matches
' deviceused case-insensitively. Some also read the port_security table, keyed by a device
' reference and a port string such as "0/5". Ports are fixed at FastEthernet0/1 to 0/12, and every
' per-port array is indexed 0 to 11 in that order.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Collections

Partial Module modswitchsim


    ''' <summary>
    ''' The number is taken from query_rec split on single spaces, so the positions match
    ''' CommandWords only when words are separated by exactly one space. For example, "show
    ''' port-security interface FastEthernet 0/5" gives strcmds(4) = "0/5".
    ''' </summary>
    Private Sub showcmddisplay(ByVal showquery As String)
        Dim strcmds() As String
        Dim portnums As String = ""
        Dim vln_num As Integer
        ' A router has no displays of its own: its show commands get the ones below, read from its column.
        showquery = Replace(showquery, "show Router ", "show Switch ")
        ' Each recognised form replaces showquery with a template that holds the literal
        ' placeholder "vln_num" or "port_num". The ElseIf chain below matches on that placeholder
        ' text, not on the real number.
        If CommandWords(1) = "spanning-tree" And CommandWords(2) = "vlan" Then
            showquery = "show Switch spanning-tree vlan vln_num"
            strcmds = Split(query_rec, " ")
            ' The word is converted implicitly to Integer, so "show spanning-tree vlan 10" gives
            ' vln_num = 10. A word that is not a number raises a conversion error here.
            vln_num = strcmds(3)
        End If

        If CommandWords(1) = "interfaces" And CommandWords(2) = "FastEthernet" And CommandWords(4) = "switchport" Then
            showquery = "show Switch interfaces FastEthernet port_num switchport"
            strcmds = Split(query_rec, " ")
            portnums = strcmds(3)
        End If

        If CommandWords(1) = "port-security" And CommandWords(2) = "interface" And UCase(CommandWords(3)) = "FASTETHERNET" Then
            showquery = "show Switch port-security interface FastEthernet port_num"
            strcmds = Split(query_rec, " ")
            portnums = strcmds(4)
        End If
        If CommandWords(1) = "vlan" And CommandWords(2) = "id" Then
            showquery = "show Switch vlan id port_num"
            strcmds = Split(query_rec, " ")
            portnums = strcmds(3)
        End If

        ' Matching is exact and case-sensitive, and it happens after the Router-to-Switch rewrite.
        ' A query that matches no branch leaves buffer1 as it was.
        If showquery = "show Switch ip interface brief" Then
            display_switchipintdet()
        ElseIf showquery = "show Switch spanning-tree" Then
            disp_spanningtree_info()
        ElseIf showquery = "show Switch spanning-tree vlan vln_num" Then
            ' VLAN 1 runs proctosel_desport before display_spanningtree_vlaninfo. Every other VLAN
            ' number goes straight to display_pvst_vlaninfo.
            If vln_num = 1 Then
                proctosel_desport()
                display_spanningtree_vlaninfo(vln_num)
            Else
                display_pvst_vlaninfo(vln_num)
            End If
        ElseIf showquery = "show Switch spanning-tree summary" Then
            ' The summary calls both preparatory routines, in this order, before
            ' display_stp_summary builds the text.
            proctosel_desport()
            proctosel_desport_forpvst()
            display_stp_summary()
        ElseIf showquery = "show Switch banner" Then
            disp_switchbanner()
        ElseIf showquery = "show Switch flash" Then
            disp_switchflashdet()
        ElseIf showquery = "show history" Then
            proctodisp_historycomand()
        ElseIf showquery = "show Switch mac-address-table" Then
            disp_switch_macaddtbldet()
        ElseIf showquery = "show Switch vlan" Then
            disp_switch_vlandet()
        ElseIf showquery = "show Switch vlan-membership" Then
            disp_switch_vlanmembershipdet()
        ElseIf showquery = "show Switch vtp status" Then
            disp_switch_vtpstatus()
        ElseIf showquery = "show Switch startup-config" Then
            disp_switch_startupconfig()
        ElseIf showquery = "show Switch running-config" Then
            disp_switch_running_config()
        ElseIf showquery = "show Switch version" Then
            disp_switch_versdet()
        ElseIf showquery = "show Switch interfaces trunk" Then
            disp_switcginterfacetrunkdet()
        ElseIf showquery = "show Switch interfaces FastEthernet port_num switchport" Then
            disp_switch_portdet(portnums)
        ElseIf showquery = "show Switch interfaces" Then
            disp_switchintdet()
        ElseIf showquery = "show Switch port-security interface FastEthernet port_num" Then
            disp_switch_portsecuritydet(portnums)
        ElseIf showquery = "show Switch port-security" Then
            disp_switchportsecurity()
        End If
    End Sub
    ''' <summary>
    ''' Builds the "show interfaces" text. It starts with one Vlan 1 block whose two status words
    ''' come from the FastEthernet1_line and FastEthernet1_prot rows, then adds twelve FastEthernet
    ''' blocks, each followed by the same fixed counter text.
    ''' </summary>
    Private Sub disp_switchintdet()
        Dim dattbl1 As DataTable = New DataTable
        Dim querystr As String
        Dim da1 As OleDbDataAdapter
        Dim k As Integer
        querystr = "select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_line' "
        da1 = New OleDbDataAdapter(querystr, Connection)
        da1.Fill(dattbl1)
        Dim Protocol_no As String = ""
        Dim hardwareadd As String = ""
        ' Only the first returned row is read, in the column named by deviceused. If there is no
        ' row or no such column, Protocol_no stays "". A DBNull cell would fail the conversion to
        ' String.
        For Each drow As DataRow In dattbl1.Rows
            For Each dcol As DataColumn In dattbl1.Columns
                If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                    Protocol_no = drow(dcol)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' The rows are cleared because Fill appends to a table that already holds data. Without
        ' the clear, the loop below would read the _line row again instead of the _prot row.
        dattbl1.Rows.Clear()
        querystr = "select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_prot' "
        da1 = New OleDbDataAdapter(querystr, Connection)
        da1.Fill(dattbl1)
        For Each drow As DataRow In dattbl1.Rows
            For Each dcol As DataColumn In dattbl1.Columns
                If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                    hardwareadd = drow(dcol)
                    Exit For
                End If
            Next
            Exit For
        Next

        Dim sw_lineno(), sw_protocolno(), sw_speeddet(), sw_duplextype() As String
        Dim portaddr() As String
        Dim portno As Integer
        Dim vlanstrbuff As String
        vlanstrbuff = ""
        portno = 1
        Dim tmpintstring1 As String
        tmpintstring1 = tmpintcont()
        ' The four per-port arrays and portaddr each hold 12 entries in port order. The loop runs
        ' k = 0 to UBound(sw_lineno) = 11, while portno runs from 1 to 12 alongside it.
        sw_lineno = fnd_fastethlinestate()
        sw_protocolno = fnd_fastethprotstate()
        sw_duplextype = fnd_fasteth_duplextype()
        sw_speeddet = fnd_fasteth_speed()
        portaddr = fetchportaddr()

        Dim tmpintstring As String
        tmpintstring = "Vlan 1 is " + Protocol_no + " , line protocol is " + hardwareadd + _
        vbCrLf + " Hardware is CPU Interface, address is 0005.7428.6123 (bia  0005.7428.6123)" + _
        vbCrLf + " MTU 1500 bytes, BW 1000000 Kbit, DLY 10 usec," + _
        vbCrLf + "    reliability 255/255, txload 1/255, rxload 1/255" + _
        vbCrLf + " Auto-duplex, Auto-speed" + _
        vbCrLf & tmpintstring1 & vbCrLf
        Dim vlanheading As String = tmpintstring
        For k = 0 To UBound(sw_lineno)
            ' With line value "up" and protocol value "down", k = 0 produces "FastEthernet0/1 is
            ' up , line protocol is down". A slot left as Nothing by a missing row concatenates as
            ' empty text.
            tmpintstring = "FastEthernet0/" + CStr(portno) + " is " + sw_lineno(k) + " , line protocol is " + sw_protocolno(k) + _
            vbCrLf + " Hardware is Fast Ethernet, address is  " + portaddr(k) + " (bia " + portaddr(k) + ")" + _
            vbCrLf + " MTU 1500 bytes, BW 10000 Kbit, DLY 1000 usec," + _
            vbCrLf + "    reliability 255/255, txload 1/255, rxload 1/255" + _
            vbCrLf + sw_duplextype(k) & " -duplex ," + sw_speeddet(k) + " -speed" + vbCrLf + tmpintstring1
            vlanstrbuff = vlanstrbuff + tmpintstring
            portno = portno + 1
        Next
        vlanheading = vlanheading + vlanstrbuff
        ' Everything built here replaces the previous contents of buffer1.
        buffer1 = vlanheading + vbCrLf
    End Sub
    ''' <summary>
    ''' Reads the speed value for each port from the row keyed "FastEthernet0/N_speed", with
    ''' port_num always equal to i + 1. The loop runs exactly 12 times, and a port with no row
    ''' leaves its slot as Nothing.
    ''' </summary>
    Private Function fnd_fasteth_speed() As String()
        Dim dattbl1 As DataTable = New DataTable
        Dim valuename As String
        Dim querystr As String
        Dim da1 As OleDbDataAdapter
        Dim str_nodup_versdet(11) As String
        Dim port_num, i As Integer
        port_num = 1
        i = 0
        Do
            valuename = "FastEthernet0/" & CStr(port_num) & "_speed"
            ' The value is passed as a positional "?" OLE DB parameter. The table name has to be
            ' concatenated into the text because it cannot be a parameter.
            querystr = "select * from " & swvblestbl & " where Config_Variable = ? "
            da1 = New OleDbDataAdapter(querystr, Connection)
            da1.SelectCommand.Parameters.AddWithValue("?", valuename)
            da1.Fill(dattbl1)
            For Each drow As DataRow In dattbl1.Rows
                For Each dcol As DataColumn In dattbl1.Columns
                    If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                        str_nodup_versdet(i) = drow(dcol)
                        Exit For
                    End If
                Next
                Exit For
            Next
            port_num = port_num + 1
            ' Fill appends to the reused table, so without this clear every later port would read
            ' port 1's row again.
            dattbl1.Rows.Clear()
            i = i + 1
        Loop Until i > 11
        Return str_nodup_versdet
    End Function
    ''' <summary>
    ''' Builds the detail text for one port, with port_num in the "0/N" form used by the
    ''' port_security table. Columns are read by ordinal: 1 is the last MAC, 2 sticky, 3 the enabled
    ''' flag, 4 the maximum, 5 the violation action and 7 the aging time. Any of these except the
    ''' flag and the aging time may hold the marker "UA", which is replaced by a default.
    ''' </summary>
    Private Sub disp_switch_portsecuritydet(ByVal port_num As String)
        Dim macaddr1 As String
        Dim action1 As String
        Dim portstatus As Boolean
        Dim enablstr As String = ""
        Dim portstatusstr As String = ""
        Dim refdeviceid As Integer
        refdeviceid = functoret_switchdevind()
        Dim agingtime As Integer
        Dim strbuff As String = ""
        Dim cmd As OleDbCommand
        Dim dattread As OleDbDataReader
        cmd = New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd.Parameters.AddWithValue("?", refdeviceid)
        cmd.Parameters.AddWithValue("?", port_num)
        dattread = cmd.ExecuteReader
        Dim stickstr, maxcnt As String
        ' Each row rebuilds strbuff from scratch, so only the last matching row is shown. With no
        ' rows, strbuff stays "" and buffer1 becomes just a line break.
        Do While dattread.Read
            macaddr1 = CStr(dattread(1))
            If macaddr1 = "UA" Then
                macaddr1 = "0000.0000.0000"
            End If
            action1 = CStr(dattread(5))
            If action1 = "UA" Then
                action1 = "shutdown"
            End If
            ' One flag drives two output lines. True gives "Enabled" with "Secure-up", and False
            ' gives "Disabled" with "Secure-down".
            portstatus = CBool(dattread(3))
            If portstatus = True Then
                enablstr = "Enabled"
                portstatusstr = "Secure-up"
            ElseIf portstatus = False Then
                enablstr = "Disabled"
                portstatusstr = "Secure-down"
            End If
            maxcnt = CStr(dattread(4))
            If maxcnt = "UA" Then
                maxcnt = "1"
            End If
            ' This is shown as a count. "UA" becomes "0", and any other stored value becomes "1"
            ' whatever it holds.
            stickstr = CStr(dattread(2))
            If stickstr = "UA" Then
                stickstr = "0"
            Else
                stickstr = "1"
            End If
            ' CInt is applied with no "UA" check, so this column must hold a number. A non-numeric
            ' value or DBNull raises a conversion error.
            agingtime = CInt(dattread(7))
            strbuff = "Port Security " & Space(13) & ": " & enablstr & _
            vbCrLf & "Port Status " & Space(15) & ": " & portstatusstr & _
            vbCrLf & "Violation Mode " & Space(12) & ": " & action1 & _
            vbCrLf & "Aging Time " & Space(16) & ": " & CStr(agingtime) & " Mins" & _
            vbCrLf & "Aging Type " & Space(16) & ": Absolute" & _
            vbCrLf & "SecureStatic Address Aging : Enabled" & _
            vbCrLf & "Maximum MAC Addresses      : " & maxcnt & _
            vbCrLf & "Total MAC Addresses        : 0" & _
            vbCrLf & "Configured MAC Addresses   : 0" & _
            vbCrLf & "Sticky MAC Addresses       : " & stickstr & _
            vbCrLf & "Last Source Address        : " & macaddr1 & _
            vbCrLf & "Security Violation Count   : 0"

        Loop
        ' The reader is closed before the method returns, because an open reader would block the
        ' next command on the shared Connection.
        dattread.Close()
        buffer1 = strbuff + vbCrLf
    End Sub
    ''' <summary>
    ''' Wraps the per-port rows from fetch_portsecuritydet in a fixed header and footer. The footer
    ''' totals are constant text, not computed values.
    ''' </summary>
    Private Sub disp_switchportsecurity()
        Dim headstr, secportdet As String
        secportdet = fetch_portsecuritydet()
        headstr = "Secure Port   MaxSecureAddr  CurrentAddr  SecurityViolation  Security Action  " & _
        vbCrLf & Space(17) & "(Count)" & Space(7) & "(Count)" & Space(11) & "(Count)" & _
        vbCrLf & "-------------------------------------------------------------------------------" & _
        vbCrLf & secportdet & _
        vbCrLf & "-------------------------------------------------------------------------------" & _
        vbCrLf & "Total Addresses in System (excluding one mac per port)     : 0" & _
        vbCrLf & "Max Addresses limit in System (excluding one mac per port) : 1024"

        buffer1 = headstr + vbCrLf

    End Sub
    ''' <summary>
    ''' Scans ports 1 to 12 and adds a row only where the "_security" value in the deviceused column
    ''' is exactly "enable". The valuename variable first holds the lookup key and is then
    ''' overwritten with the fetched value; the next pass rebuilds the key.
    ''' </summary>
    Private Function fetch_portsecuritydet() As String
        Dim dattbl2 As DataTable = New DataTable
        Dim gtquerystr As String
        Dim daob As OleDbDataAdapter
        Dim strbufr As String = ""
        Dim valuename As String
        Dim port_num As Integer
        port_num = 1

        Do
            valuename = "FastEthernet0/" & CStr(port_num) & "_security"
            gtquerystr = "select * from " & swvblestbl & " where Config_Variable = ? "
            daob = New OleDbDataAdapter(gtquerystr, Connection)
            daob.SelectCommand.Parameters.AddWithValue("?", valuename)
            daob.Fill(dattbl2)
            For Each drow As DataRow In dattbl2.Rows
                For Each dcol As DataColumn In dattbl2.Columns
                    If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                        valuename = drow(dcol)
                        If valuename = "enable" Then
                            Dim violationmode, maxmacaddr, macadd_cnt As String
                            violationmode = fetch_switch_violationmode(port_num)
                            maxmacaddr = fetch_switch_maxmacaddr(port_num)
                            macadd_cnt = fetch_current_macaddr(port_num)
                            ' Columns are padded to fixed widths. For port 5 with maximum "2" and
                            ' count "1", the line is six spaces, "Fa0/5", seven spaces, "2",
                            ' fourteen spaces, "1", thirteen spaces, "0", eighteen spaces, then
                            ' the mode. A maximum longer than 15 characters makes the Space count
                            ' negative, which throws.
                            strbufr = strbufr & Space(6) & "Fa0/" & CStr(port_num) & Space(8 - Len(CStr(port_num))) & maxmacaddr & _
                            Space(15 - Len(maxmacaddr)) & macadd_cnt & Space(14 - Len(macadd_cnt)) & _
                            "0" & Space(19 - Len("0")) & violationmode & vbCrLf
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            ' The rows are cleared for the same reason as in the array readers: Fill appends, so
            ' each port must start from an empty table.
            dattbl2.Rows.Clear()
            port_num = port_num + 1
        Loop Until port_num > 12
        Return strbufr
    End Function
    ''' <summary>
    ''' Reports the current address count as "0" or "1" only. It reads the first port_security row
    ''' for the device returned by functoret_finddeviceid and port "0/N", then checks whether its
    ''' MAC column holds a real value.
    ''' </summary>
    Private Function fetch_current_macaddr(ByVal inti As Integer) As String
        Dim macaddr_count As String = ""
        Dim tmpport As String
        Dim refsdevicid As Integer
        tmpport = "0/" & CStr(inti)
        refsdevicid = functoret_finddeviceid()
        Dim cmd As OleDbCommand
        Dim dattread As OleDbDataReader
        cmd = New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd.Parameters.AddWithValue("?", refsdevicid)
        cmd.Parameters.AddWithValue("?", tmpport)
        dattread = cmd.ExecuteReader
        If dattread.HasRows Then
            dattread.Read()
            macaddr_count = CStr(dattread(1))
        End If
        dattread.Close()
        ' An empty string here means no row was found. That case, and the "UA" marker, both give
        ' "0".
        If macaddr_count <> "UA" And macaddr_count <> "" Then
            macaddr_count = "1"
        Else
            macaddr_count = "0"
        End If
        Return macaddr_count
    End Function
    ''' <summary>
    ''' Returns the "_sec_max" value for port N from the deviceused column. If there is no row or no
    ''' matching column, it returns "", which the caller pads to a full blank column.
    ''' </summary>
    Private Function fetch_switch_maxmacaddr(ByVal inti As Integer) As String
        Dim dattbl4 As DataTable = New DataTable
        Dim returnstr As String = ""
        Dim gtquerystr As String
        Dim daob As OleDbDataAdapter
        Dim tmpstr As String
        tmpstr = "FastEthernet0/" & CStr(inti) & "_sec_max"
        gtquerystr = "select * from " & swvblestbl & " where Config_Variable = ? "
        daob = New OleDbDataAdapter(gtquerystr, Connection)
        daob.SelectCommand.Parameters.AddWithValue("?", tmpstr)
        daob.Fill(dattbl4)
        For Each drow As DataRow In dattbl4.Rows
            For Each dcol As DataColumn In dattbl4.Columns
                If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                    returnstr = drow(dcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return returnstr
    End Function
    ''' <summary>
    ''' Returns the "_sec_violat_mode" value for port N from the deviceused column. It returns ""
    ''' when no row or column matches, so the Security Action column is left blank.
    ''' </summary>
    Private Function fetch_switch_violationmode(ByVal inti As Integer) As String
        Dim dattbl4 As DataTable = New DataTable
        Dim tmpstr As String
        Dim gtquerystr As String
        Dim daob As OleDbDataAdapter
        Dim returnstr As String = ""
        tmpstr = "FastEthernet0/" & CStr(inti) & "_sec_violat_mode"
        gtquerystr = "select * from " & swvblestbl & " where Config_Variable = ? "
        daob = New OleDbDataAdapter(gtquerystr, Connection)
        daob.SelectCommand.Parameters.AddWithValue("?", tmpstr)
        daob.Fill(dattbl4)
        For Each drow As DataRow In dattbl4.Rows
            For Each dcol As DataColumn In dattbl4.Columns
                If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                    returnstr = drow(dcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return returnstr
    End Function
    ''' <summary>
    ''' Returns fixed address text for ports 1 to 12 at indexes 0 to 11, and gives the same values
    ''' on every call. The array is read in step with the other per-port arrays in
    ''' disp_switchintdet.
    ''' </summary>
    Private Function fetchportaddr() As String()
        Dim retvaladdr(11) As String
        retvaladdr(0) = "0005.6231.2512"
        retvaladdr(1) = "0005.3287.1045"
        retvaladdr(2) = "0005.6213.5612"
        retvaladdr(3) = "0005.8123.4578"
        retvaladdr(4) = "0005.7946.4876"
        retvaladdr(5) = "0005.8475.2548"
        retvaladdr(6) = "0005.2987.9871"
        retvaladdr(7) = "0005.4894.2187"
        retvaladdr(8) = "0005.8974.3014"
        retvaladdr(9) = "0005.6710.9127"
        retvaladdr(10) = "0005.7732.8847"
        retvaladdr(11) = "0005.6698.4475"
        Return retvaladdr
    End Function
    ''' <summary>
    ''' Same loop as fnd_fasteth_speed, but it reads the "_dtype" rows. The result supplies the
    ''' duplex word in each interface block.
    ''' </summary>
    Private Function fnd_fasteth_duplextype() As String()
        Dim dattbl1 As DataTable = New DataTable
        Dim valuename As String
        Dim querystr As String
        Dim da1 As OleDbDataAdapter
        Dim str_nodup_versdet(11) As String
        Dim port_num, i As Integer
        port_num = 1
        i = 0
        Do
            valuename = "FastEthernet0/" & CStr(port_num) & "_dtype"
            querystr = "select * from " & swvblestbl & " where Config_Variable = ? "
            da1 = New OleDbDataAdapter(querystr, Connection)
            da1.SelectCommand.Parameters.AddWithValue("?", valuename)
            da1.Fill(dattbl1)
            For Each drow As DataRow In dattbl1.Rows
                For Each dcol As DataColumn In dattbl1.Columns
                    If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                        str_nodup_versdet(i) = drow(dcol)
                        Exit For
                    End If
                Next
                Exit For
            Next
            port_num = port_num + 1
            dattbl1.Rows.Clear()
            i = i + 1
        Loop Until i > 11
        Return str_nodup_versdet
    End Function
    ''' <summary>
    ''' Same loop as fnd_fasteth_speed, but it reads the "_prot" rows. The result supplies each
    ''' port's "line protocol is" word.
    ''' </summary>
    Private Function fnd_fastethprotstate() As String()
        Dim dattbl1 As DataTable = New DataTable
        Dim valuename As String
        Dim querystr As String
        Dim da1 As OleDbDataAdapter
        Dim str_nodup_versdet(11) As String
        Dim port_num, i As Integer
        port_num = 1
        i = 0
        Do
            valuename = "FastEthernet0/" & CStr(port_num) & "_prot"
            querystr = "select * from " & swvblestbl & " where Config_Variable = ? "
            da1 = New OleDbDataAdapter(querystr, Connection)
            da1.SelectCommand.Parameters.AddWithValue("?", valuename)
            da1.Fill(dattbl1)
            For Each drow As DataRow In dattbl1.Rows
                For Each dcol As DataColumn In dattbl1.Columns
                    If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                        str_nodup_versdet(i) = drow(dcol)
                        Exit For
                    End If
                Next
                Exit For
            Next
            port_num = port_num + 1
            dattbl1.Rows.Clear()
            i = i + 1
        Loop Until i > 11
        Return str_nodup_versdet
    End Function
    ''' <summary>
    ''' Same loop as fnd_fasteth_speed, but it reads the "_line" rows. Its upper bound also sets how
    ''' many FastEthernet blocks disp_switchintdet prints.
    ''' </summary>
    Private Function fnd_fastethlinestate() As String()
        Dim dattbl1 As DataTable = New DataTable
        Dim valuename As String
        Dim da1 As OleDbDataAdapter
        Dim str_nodup_versdet(11) As String
        Dim port_num, i As Integer
        port_num = 1
        i = 0
        Do
            valuename = "FastEthernet0/" & CStr(port_num) & "_line"
            Dim querystr As String
            querystr = "select * from " & swvblestbl & " where Config_Variable = ? "
            da1 = New OleDbDataAdapter(querystr, Connection)
            da1.SelectCommand.Parameters.AddWithValue("?", valuename)
            da1.Fill(dattbl1)
            For Each drow As DataRow In dattbl1.Rows
                For Each dcol As DataColumn In dattbl1.Columns
                    If StrComp(dcol.ColumnName, deviceused, vbTextCompare) = 0 Then
                        str_nodup_versdet(i) = drow(dcol)
                        Exit For
                    End If
                Next
                Exit For
            Next
            port_num = port_num + 1
            dattbl1.Rows.Clear()
            i = i + 1
        Loop Until i > 11
        Return str_nodup_versdet
    End Function
    ''' <summary>
    ''' Fixed counter text that disp_switchintdet appends after the Vlan 1 block and after each port
    ''' block. It ends with a line break so that the next block starts on a new line.
    ''' </summary>
    Private Function tmpintcont() As String
        Dim retstring As String = " Encapsulation ARPA, loopback not set" + _
    vbCrLf + " ARP type: ARPA, ARP Timeout 04:00:00" + _
    vbCrLf + " Last input 02:29:44, output never, output hang never" + _
    vbCrLf + " Last clearing of ""show interface""counters never" + _
    vbCrLf + " Input queue: 0/75/0/0 (size/max/drops/flushes); Total output drops: 0" + _
    vbCrLf + " Queueing strategy: fifo" + _
    vbCrLf + " Output queue :0/40 (size/max)" + _
    vbCrLf + " 5 minute input rate 0 bits/sec, 0 packets/sec" + _
    vbCrLf + " 5 minute output rate 0 bits/sec, 0 packets/sec" + _
    vbCrLf + "     269 packets input, 71059 bytes, 0 no buffer" + _
    vbCrLf + "     Received 6 broadcasts, 0 runts, 0 giants, 0 throttles" + _
    vbCrLf + "     0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored" + _
    vbCrLf + "     7290 packets output, 429075 bytes, 0 underruns" + _
    vbCrLf + "     0 output errors, 3 interface resets" + _
    vbCrLf + "     0 output buffer failures, 0 output buffers swapped out" + vbCrLf

        Return retstring
    End Function

End Module
