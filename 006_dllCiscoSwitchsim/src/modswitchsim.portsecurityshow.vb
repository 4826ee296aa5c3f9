' Answers switch "show" commands and decides whether a source device and a destination address
' connect through neighbours that report the same VLAN and pass a trunk check, all through the
' shared OLE DB Connection. Most lookups read the swvblestbl table, where each row is one
' Config_Variable name and each device has its own column. A value is found by filtering on the
' variable and then picking the column whose name matches a device. Per-port address data comes
' from the port_security table, keyed by the current device's id and a port such as "0/3".
' showcmddisplay turns the parsed command in CommandWords and query_rec into a fixed query string
' and dispatches it, and the port-security displays write their text into the shared buffer1.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb
Partial Module modswitchsim
#Region "Switch Commands"
    ''' <summary>
    ''' Returns True when the VLAN table is empty. Otherwise it returns True only if the VLAN read
    ''' on the source side equals the one read on the destination side and
    ''' checkfor_trunking_enabled_betswitches approves the two neighbour devices found. Example:
    ''' both neighbours hold 5 for their "&lt;interface&gt;_vlan" variable and trunking passes,
    ''' giving True; if one holds 10 instead, the result is False.
    ''' </summary>
    Private Function checkforsamevlan() As Boolean
        Dim com, com0, com11 As OleDb.OleDbCommand
        Dim record, record0, record11 As OleDb.OleDbDataReader
        Dim nextdev_used, nextdev_usedint, nextdev_used1, nextdev_usedint1, vlan_num1, vlan_num2 As String
        Dim str, vlannum1, vlannum2 As Integer
        nextdev_used = ""
        nextdev_used1 = ""
        checkforsamevlan = True
        ' Only whether vlan_info has any rows is used, and the reader is closed at once. With no
        ' rows the function keeps its default True.
        com0 = New OleDb.OleDbCommand("select * from vlan_info", Connection)
        record0 = com0.ExecuteReader()
        Dim vlan_hasrows As Boolean = record0.HasRows
        record0.Close()
        If vlan_hasrows = True Then
            ' Source side: the neighbour rows of the interfaces of the device named deviceused,
            ' skipping next hops recorded as "UA".
            com = New OleDb.OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & SwitchDeviceTable & " INNER JOIN " + swiptbl + " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA' ", Connection)
            com.Parameters.AddWithValue("?", If(deviceused, ""))
            record = com.ExecuteReader
            ' With several neighbour rows, the values left after the loop come from the last row
            ' read. nextdev_used is updated for every row, but vlannum1 changes only when
            ' fetch_deviceid returns 2 for the neighbour, so it stays 0 if none does.
            Do While record.Read()
                nextdev_used = record(0)
                nextdev_usedint = record(1)
                str = CInt(record(3))
                vlan_num1 = nextdev_usedint & "_vlan"
                If fetch_deviceid(nextdev_used) = 2 Then
                    vlannum1 = srcvlan_numfor_switch(vlan_num1, nextdev_used)
                End If
            Loop
            record.Close()
            ' Destination side: the same join, but matched on the interface address equal to
            ' DestinationIp1 rather than on a device name.
            com11 = New OleDb.OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & SwitchDeviceTable & " INNER JOIN " + swiptbl + " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? and next_hop_devname <>'UA'", Connection)
            com11.Parameters.AddWithValue("?", If(DestinationIp1, ""))
            record11 = com11.ExecuteReader
            ' Same last-row-wins rule as the source loop. vlannum2 also defaults to 0, so two
            ' sides without any qualifying neighbour compare equal and only the trunk check
            ' decides.
            Do While record11.Read()
                nextdev_used1 = record11(0)
                nextdev_usedint1 = record11(1)
                str = CInt(record11(3))
                vlan_num2 = nextdev_usedint1 & "_vlan"
                Dim vlan_numtmp1 As String = nextdev_usedint1 & "_trunk_opmode"
                If fetch_deviceid(nextdev_used1) = 2 Then
                    vlannum2 = srcvlan_numfor_switch(vlan_num2, nextdev_used1)
                End If
            Loop
            record11.Close()
            ' Passes the last neighbour names seen on each side, whether or not they passed the
            ' fetch_deviceid test.
            Dim chk_trk_ena As Boolean = checkfor_trunking_enabled_betswitches(nextdev_used, nextdev_used1)
            If vlannum1 = vlannum2 And chk_trk_ena = True Then
                checkforsamevlan = True
            Else
                checkforsamevlan = False
            End If
        End If
    End Function
    ''' <summary>
    ''' For each of the two device names, finds the neighbours whose fetch_deviceid result is 2 and
    ''' reads their trunk operating mode, VTP password and VTP domain, keeping the values from the
    ''' last such neighbour. The result defaults to True. It is False only when both trunk modes
    ''' were found and either the sides differ in password or domain, or either mode is not exactly
    ''' "trunk".
    ''' </summary>
    Private Function checkfor_trunking_enabled_betswitches(ByVal nxtdev_used As String, ByVal nxtdev_used1 As String) As Boolean
        Dim com, com0, com11 As OleDb.OleDbCommand
        Dim record, record0, record11 As OleDb.OleDbDataReader
        Dim nextdev_used, nextdev_used1, nextdev_usedint, nextdev_usedint1 As String
        Dim trunkmode As String = ""
        Dim trunkmode1 As String = ""
        Dim str As Integer
        Dim vtppass_name As String = ""
        Dim vtppass_name1 As String = ""
        Dim vtpdet_name As String = ""
        Dim vtpdet_name1 As String = ""
        nextdev_used = ""
        nextdev_used1 = ""
        checkfor_trunking_enabled_betswitches = True
        com = New OleDb.OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & SwitchDeviceTable & " INNER JOIN " + swiptbl + " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
        com.Parameters.AddWithValue("?", If(nxtdev_used, ""))
        record = com.ExecuteReader
        Do While record.Read()
            nextdev_used = record(0)
            nextdev_usedint = record(1)
            If fetch_deviceid(nextdev_used) = 2 Then
                ' Trunk mode is stored per interface under "<interface>_trunk_opmode" in the
                ' neighbour's column.
                Dim intvlan_num As String = nextdev_usedint & "_trunk_opmode"
                trunkmode = functoret_trunkmode_forswitch(intvlan_num, nextdev_used)
                ' The "1" suffixes are crossed between the two loops, which has no effect because
                ' the final test only compares each pair for equality.
                vtppass_name1 = fetch_vtppass(nextdev_used)
                vtpdet_name1 = fetch_vtpdomainname(nextdev_used)
            End If
        Loop
        record.Close()
        com11 = New OleDb.OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & SwitchDeviceTable & " INNER JOIN " + swiptbl + " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname<> 'UA'", Connection)
        com11.Parameters.AddWithValue("?", If(nxtdev_used1, ""))
        record11 = com11.ExecuteReader
        Do While record11.Read()
            nextdev_used1 = record11(0)
            nextdev_usedint1 = record11(1)
            If fetch_deviceid(nextdev_used1) = 2 Then
                Dim intvlan_num As String = nextdev_usedint1 & "_trunk_opmode"
                trunkmode1 = functoret_trunkmode_forswitch(intvlan_num, nextdev_used1)
                vtppass_name = fetch_vtppass(nextdev_used1)
                vtpdet_name = fetch_vtpdomainname(nextdev_used1)
            End If
        Loop
        record11.Close()
        ' An empty mode on either side skips the comparison and leaves the default True in place.
        If trunkmode <> "" And trunkmode1 <> "" Then
            If vtppass_name = vtppass_name1 And vtpdet_name = vtpdet_name1 And trunkmode = "trunk" And trunkmode1 = "trunk" Then
                checkfor_trunking_enabled_betswitches = True
            Else
                checkfor_trunking_enabled_betswitches = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the 'vtp_domain' row and returns the value in the column named like strdevname, or ""
    ''' when nothing matches. Only the first row is examined. StrComp gets no compare argument here,
    ''' unlike srcvlan_numfor_switch, so the match follows the Option Compare setting rather than
    ''' ignoring case.
    ''' </summary>
    Private Function fetch_vtpdomainname(ByVal strdevname As String) As String
        Dim dt As New DataTable
        Dim strvlannum As String = ""
        fetch_vtpdomainname = ""
        Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_domain' ", Connection)
        da.Fill(dt)
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                If StrComp(c.ColumnName, strdevname) = 0 Then
                    strvlannum = r(c)
                    Exit For
                End If
            Next
            Exit For
        Next
        fetch_vtpdomainname = strvlannum
    End Function
    ''' <summary>
    ''' Same lookup for the 'vtp_pass' row, but the outer loop has no Exit For. If several rows
    ''' share that variable, the match in the last row is returned.
    ''' </summary>
    Private Function fetch_vtppass(ByVal devname As String) As String
        Dim dt As New DataTable
        Dim strvlannum As String = ""
        fetch_vtppass = ""
        Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_pass' ", Connection)
        da.Fill(dt)
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                If StrComp(c.ColumnName, devname) = 0 Then
                    strvlannum = r(c)
                    Exit For
                End If
            Next
        Next
        fetch_vtppass = strvlannum
    End Function
    ''' <summary>
    ''' Reads the row whose Config_Variable equals fndvlannum, such as "&lt;interface&gt;_vlan".
    ''' Returns the value in the column named like nxtdev_used, ignoring case. With no row or no
    ''' matching column the result is 0.
    ''' </summary>
    Private Function srcvlan_numfor_switch(ByVal fndvlannum As String, ByVal nxtdev_used As String) As Integer
        Dim dt As New DataTable
        Dim strvlannum As Integer
        Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", If(fndvlannum, ""))
        da.Fill(dt)

        If dt.Rows.Count > 0 Then
            For Each r As DataRow In dt.Rows
                For Each c As DataColumn In dt.Columns
                    If StrComp(c.ColumnName, nxtdev_used, vbTextCompare) = 0 Then
                        ' Option Strict Off lets the cell value convert implicitly to Integer
                        ' here.
                        strvlannum = r(c)
                        Exit For
                    End If
                Next
                Exit For
            Next
        End If
        srcvlan_numfor_switch = strvlannum
    End Function
    ''' <summary>
    ''' Commands that carry an argument are first rewritten to a template string with a placeholder,
    ''' and the argument is pulled from query_rec by word position. Every other command must already
    ''' arrive as one of the exact strings in the Select Case, and anything unmatched produces no
    ''' output.
    ''' </summary>
    Private Sub showcmddisplay(ByVal showquery As String)
        Dim portnum As String = ""
        Dim vlan_num As Integer
        ' The word at index 3 of query_rec becomes vlan_num through an implicit conversion to
        ' Integer.
        If CommandWords(1) = "spanning-tree" And CommandWords(2) = "vlan" Then
            showquery = "show Switch spanning-tree vlan vln_num"
            Dim data_arr() As String = Split(query_rec, " ")
            vlan_num = data_arr(3)
        End If
        ' CommandWords(3), the port, is not tested. The port text such as "0/4" is taken from
        ' query_rec index 3 and passed on unchanged.
        If CommandWords(1) = "interfaces" And CommandWords(2) = "FastEthernet" And CommandWords(4) = "switchport" Then
            showquery = "show Switch interfaces FastEthernet port_num switchport"
            Dim data_arr() As String = Split(query_rec, " ")
            portnum = data_arr(3)
        End If
        ' Here the port sits one word later, at query_rec index 4.
        If CommandWords(1) = "port-security" And CommandWords(2) = "interface" And CommandWords(3) = "FastEthernet" Then
            showquery = "show Switch port-security interface FastEthernet port_num"
            Dim data_arr() As String = Split(query_rec, " ")
            portnum = data_arr(4)
        End If
        Select Case showquery
            Case "show Switch ip interface brief"
                Call display_switchipintdet()
            Case "show Switch spanning-tree"
                Call disp_spanningtree_info()
            Case "show Switch spanning-tree vlan vln_num"
                ' VLAN 1 runs proctosel_desport and then its own display routine. Every other VLAN
                ' number goes straight to display_pvst_vlaninfo.
                If vlan_num = 1 Then
                    'display spanning tree of vlan 1
                    Call proctosel_desport()
                    Call display_spanningtree_vlaninfo(vlan_num)
                Else
                    'display other vlan number
                    Call display_pvst_vlaninfo(vlan_num)
                End If
            Case "show Switch spanning-tree summary"
                ' Both proctosel routines run before display_stp_summary, in this order.
                Call proctosel_desport()
                Call proctosel_desport_forpvst()
                Call display_stp_summary()
            Case "show Switch banner"
                Call disp_switchbanner()
            Case "show Switch flash"
                Call disp_switchflashdet()
            Case "show history"
                Call proctodisp_historycomand()
            Case "show Switch mac-address-table"
                Call disp_switch_macaddtbldet()
            Case "show Switch vlan"
                Call disp_switch_vlandet()
            Case "show Switch vlan-membership"
                Call disp_switch_vlanmembershipdet()
            Case "show Switch vtp status"
                Call disp_switch_vtpstatus()
            Case "show Switch startup-config"
                Call disp_switch_startupconfig()
            Case "show Switch running-config"
                Call disp_switch_running_config()
            Case "show Switch version"
                Call disp_switch_versdet()
            Case "show Switch interfaces trunk"
                Call disp_switcginterfacetrunkdet()
            Case "show Switch interfaces FastEthernet port_num switchport"
                Call disp_switch_portdet(portnum)
            Case "show Switch interfaces"
                Call disp_switchintdet()
            Case "show Switch port-security"
                Call disp_switchportsecurity()
            Case "show Switch port-security interface FastEthernet port_num"
                Call disp_switch_portsecurity_interfacedet(portnum)
        End Select
    End Sub
    ''' <summary>
    ''' portnum arrives as text like "0/5". The number after the slash (5) keys the swvblestbl
    ''' lookups, while the full "0/5" keys the port_security table. Port status, aging, last source
    ''' address and violation count are fixed text, so only the status, violation mode, maximum and
    ''' the three address counts come from the data.
    ''' </summary>
    Private Sub disp_switch_portsecurity_interfacedet(ByVal portnum As String)
        ' A port string without a slash has no element 1, and this line raises an error.
        Dim int_portnum As Integer = Split(portnum, "/")(1)
        Dim portsecuritystatus As String = fetch_portsecuritystatus(int_portnum)
        Dim violationmode As String = fetch_switch_violationmode(int_portnum)
        Dim maxaddress As String = fetch_switch_maxmacaddr(int_portnum)
        Dim totmacaddr As String = fetch_totmacaddr(portnum)
        Dim confipaddr As String = fetch_confmacaddr(portnum)
        Dim stickyaddr As String = fetch_stickymacaddr(portnum)
        ' Only the exact stored value "enable" shows as Enabled. An empty or any other value shows
        ' as Disabled.
        If portsecuritystatus = "enable" Then
            portsecuritystatus = "Enabled"
        Else
            portsecuritystatus = "Disabled"
        End If
        buffer1 = "Port Security" + Space(15) + ":  " + portsecuritystatus + Chr(13) + Chr(10) + "Port Status" + Space(17) + ":  Secure - Down" + Chr(13) + Chr(10) + "Violation Mode" + Space(14) + ":  " + violationmode + Chr(13) + Chr(10) + "Aging Time" + Space(18) + ":  0 mins" + Chr(13) + Chr(10) + "Aging Type" + Space(18) + ":  Absolute" + Chr(13) + Chr(10) + "SecureStatic Address Aging  :  Disabled" + Chr(13) + Chr(10) + "Maximum MAC Addresses" + Space(7) + ":  " + maxaddress + Chr(13) + Chr(10) + "Total MAC Addresses" + Space(9) + ":  " + totmacaddr + Chr(13) + Chr(10) + "Configured MAC Addresses" + Space(4) + ":  " + confipaddr + Chr(13) + Chr(10) + "Sticky MAC Addresses" + Space(8) + ":  " + stickyaddr + Chr(13) + Chr(10) + "Last SourceAddress" + Space(10) + ":  0000.0000.0000" + Chr(13) + Chr(10) + "Security Violation Count" + Space(4) + ":  " + "0" + Chr(13) + Chr(10)
    End Sub
    ''' <summary>
    ''' Counts the addresses in the port's port_security row: columns 1 and 2 each add one when they
    ''' hold something other than "UA" or an empty string. Example: "UA" in column 1 and an address
    ''' in column 2 gives "1", and no row gives "0". The result therefore equals the configured
    ''' count plus the sticky count.
    ''' </summary>
    Private Function fetch_totmacaddr(ByVal strport As String) As String
        Dim cmd As OleDbCommand
        Dim record As OleDbDataReader
        Dim strval As String = ""
        Dim secondaddr As String = ""
        Dim inttotcount As Integer = 0
        Dim intrefno As Integer
        ' The row is keyed by the current device's id from functoret_finddeviceid, and only the
        ' first matching row is read.
        intrefno = functoret_finddeviceid()
        cmd = New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd.Parameters.AddWithValue("?", intrefno)
        cmd.Parameters.AddWithValue("?", If(strport, ""))
        record = cmd.ExecuteReader()
        If record.HasRows = True Then
            record.Read()
            strval = record(1)
            secondaddr = record(2)
        End If
        record.Close()
        If strval <> "UA" And strval <> "" Then
            inttotcount = 1
        Else
            inttotcount = 0
        End If
        If secondaddr <> "UA" And secondaddr <> "" Then
            inttotcount = inttotcount + 1
        End If
        strval = inttotcount
        fetch_totmacaddr = strval
    End Function
    ''' <summary>
    ''' Counts only column 1 of the port_security row, giving "1" or "0".
    ''' </summary>
    Private Function fetch_confmacaddr(ByVal strport As String) As String
        Dim cmd As OleDbCommand
        Dim record As OleDbDataReader
        Dim strval As String = ""
        Dim inttotcount As Integer = 0
        Dim intrefno As Integer
        intrefno = functoret_finddeviceid()
        cmd = New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd.Parameters.AddWithValue("?", intrefno)
        cmd.Parameters.AddWithValue("?", If(strport, ""))
        record = cmd.ExecuteReader()
        If record.HasRows = True Then
            record.Read()
            strval = record(1)
        End If
        record.Close()
        If strval <> "UA" And strval <> "" Then
            inttotcount = 1
        Else
            inttotcount = 0
        End If

        strval = inttotcount
        fetch_confmacaddr = strval
    End Function
    ''' <summary>
    ''' Counts only column 2 of the port_security row. The Integer 1 or 0 is returned as its string
    ''' form through implicit conversion.
    ''' </summary>
    Private Function fetch_stickymacaddr(ByVal strport As String) As String
        Dim cmd As OleDbCommand
        Dim record As OleDbDataReader
        Dim strval As String = ""
        Dim inttotcount As Integer = 0
        Dim intrefno As Integer
        intrefno = functoret_finddeviceid()
        cmd = New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd.Parameters.AddWithValue("?", intrefno)
        cmd.Parameters.AddWithValue("?", If(strport, ""))
        record = cmd.ExecuteReader()
        If record.HasRows = True Then
            record.Read()
            strval = record(2)
        End If
        record.Close()
        If strval <> "UA" And strval <> "" Then
            inttotcount = inttotcount + 1
        Else
            inttotcount = 0
        End If
        fetch_stickymacaddr = inttotcount
    End Function
    ''' <summary>
    ''' Looks up "FastEthernet0/&lt;n&gt;_security" in the deviceused column (case-insensitive) of
    ''' the first matching row. Returns "" when absent, which the caller shows as Disabled.
    ''' </summary>
    Private Function fetch_portsecuritystatus(ByVal intportnum As Integer) As String
        Dim dt As New DataTable
        Dim portmode As String = ""
        Dim portnumber As String = "FastEthernet0/" & intportnum & "_security"
        fetch_portsecuritystatus = ""
        Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", portnumber)
        da.Fill(dt)
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                If StrComp(c.ColumnName, deviceused, vbTextCompare) = 0 Then
                    portmode = r(c)
                    Exit For
                End If
            Next
            Exit For
        Next
        fetch_portsecuritystatus = portmode
    End Function
    ''' <summary>
    ''' The per-port lines come from fetch_portsecuritydet. The two system totals at the bottom are
    ''' fixed values, not computed.
    ''' </summary>
    Private Sub disp_switchportsecurity()
        Dim portsecdetstr As String = fetch_portsecuritydet()
        buffer1 = "Secure Port   MaxSecureAddr  CurrentAddr  SecurityViolation  Security Action  " & Chr(13) & Chr(10) & Space(17) & "(Count)" & Space(7) & "(Count)" & Space(11) & "(Count)" & Chr(13) & Chr(10) & "-------------------------------------------------------------------------------" & Chr(13) & Chr(10) & portsecdetstr & Chr(13) & Chr(10) & "-------------------------------------------------------------------------------" & Chr(13) & Chr(10) & "Total Addresses in System (excluding one mac per port)     : 0" & Chr(13) & Chr(10) & "Max Addresses limit in System (excluding one mac per port) : 1024" & Chr(13) & Chr(10)
    End Sub
    ''' <summary>
    ''' Walks ports 1 through 12 and adds a table line for each port whose security variable in the
    ''' deviceused column is "enable". Other ports add nothing, so the result is "" when no port is
    ''' enabled.
    ''' </summary>
    Private Function fetch_portsecuritydet() As String
        Dim dt As New DataTable
        Dim i As Integer
        Dim portmode, portnumber As String
        Dim portsecdet As String = ""
        i = 1
        Do
            portnumber = "FastEthernet0/" & i & "_security"
            Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            da.SelectCommand.Parameters.AddWithValue("?", portnumber)
            ' Fill appends to the same DataTable on each pass, and only the first row is read. The
            ' rows must be cleared below, or every later port would reread the first row left from
            ' an earlier port.
            da.Fill(dt)
            For Each r As DataRow In dt.Rows
                For Each c As DataColumn In dt.Columns
                    If StrComp(c.ColumnName, deviceused, vbTextCompare) = 0 Then
                        portmode = r(c)
                        If portmode = "enable" Then
                            Dim violationmode = fetch_switch_violationmode(i)
                            Dim maxaddress = fetch_switch_maxmacaddr(i)
                            Dim currentaddr = fetch_current_macaddr(i)
                            ' Padding keeps the columns aligned: for i = 3 the port takes "Fa0/3"
                            ' plus 7 spaces, for i = 12 plus 6, and maxaddress "1" gets 14 spaces.
                            ' A value longer than its field width gives Space a negative count,
                            ' which raises an error.
                            portsecdet = portsecdet + Space(6) & "Fa0/" & i & Space(8 - Len(CStr(i))) & maxaddress & Space(15 - Len(maxaddress)) & currentaddr & Space(14 - Len(currentaddr)) & "0" & Space(19 - Len("0")) & violationmode & Chr(13) & Chr(10)
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            ' Only the rows are cleared. The columns created by the first Fill stay and are reused
            ' by later fills.
            dt.Rows.Clear()
            i = i + 1
        Loop While (i <= 12)
        fetch_portsecuritydet = portsecdet
    End Function
    ''' <summary>
    ''' Builds the port name "0/&lt;n&gt;" to match port_security rows. Reports "1" when column 1
    ''' holds a value other than "UA" or empty, and "0" otherwise, so it counts the same column as
    ''' fetch_confmacaddr.
    ''' </summary>
    Private Function fetch_current_macaddr(ByVal inti As Integer) As String
        Dim cmd As OleDbCommand
        Dim record As OleDbDataReader
        Dim strval As String = ""
        Dim portname As String = "0/" & inti
        Dim intrefno As Integer
        intrefno = functoret_finddeviceid()
        cmd = New OleDbCommand("select * from port_security where ref=? and port=?", Connection)
        cmd.Parameters.AddWithValue("?", intrefno)
        cmd.Parameters.AddWithValue("?", portname)
        record = cmd.ExecuteReader()
        If record.HasRows = True Then
            record.Read()
            strval = record(1)
        End If
        record.Close()
        If strval <> "UA" And strval <> "" Then
            strval = "1"
        Else
            strval = "0"
        End If
        fetch_current_macaddr = strval
    End Function
    ''' <summary>
    ''' Returns the "FastEthernet0/&lt;n&gt;_sec_max" value from the deviceused column of the first
    ''' matching row, or "" if there is none.
    ''' </summary>
    Private Function fetch_switch_maxmacaddr(ByVal inti As Integer) As String
        Dim dt As New DataTable
        Dim maxaddr As String = ""
        Dim portnum As String = "FastEthernet0/" & inti & "_sec_max"
        fetch_switch_maxmacaddr = ""
        Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", portnum)
        da.Fill(dt)
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                If StrComp(c.ColumnName, deviceused, vbTextCompare) = 0 Then
                    maxaddr = r(c)
                    Exit For
                End If
            Next
            Exit For
        Next
        fetch_switch_maxmacaddr = maxaddr
    End Function
    ''' <summary>
    ''' Same lookup for "FastEthernet0/&lt;n&gt;_sec_violat_mode". The text is shown as stored, so
    ''' an empty result leaves the Violation Mode field and the Security Action column blank.
    ''' </summary>
    Private Function fetch_switch_violationmode(ByVal inti As Integer) As String
        Dim dt As New DataTable
        Dim violatmode As String = ""
        Dim portnum As String = "FastEthernet0/" & inti & "_sec_violat_mode"
        fetch_switch_violationmode = ""
        Dim da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", portnum)
        da.Fill(dt)
        For Each r As DataRow In dt.Rows
            For Each c As DataColumn In dt.Columns
                If StrComp(c.ColumnName, deviceused, vbTextCompare) = 0 Then
                    violatmode = r(c)
                    Exit For
                End If
            Next
            Exit For
        Next
        fetch_switch_violationmode = violatmode
    End Function
#End Region
End Module
