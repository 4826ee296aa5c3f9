' Handles the simulator's show commands and the port-security displays, and also checks whether a
' source and a destination sit behind neighbours with the same VLAN and matching trunk settings.
' Configuration is read from swvblestbl, where each setting is a row keyed by Config_Variable and
' each device has its own column. MAC counts come from the port_security table. All of it shares
' the module-level Connection, deviceused, query_rec, CommandWords and DestinationIpAddress.
' Display routines return nothing: each writes its text into buffer1 for the caller to print.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Returns True when the VLAN numbers of the two neighbours match and
    ''' checkfor_trunking_enabled_betswitches agrees. The source neighbour is found by device name
    ''' (deviceused) and the destination neighbour by destination IP. The function also returns True
    ''' whenever vlan_info is empty.
    ''' </summary>
    Private Function checkforsamevlan() As Boolean

        Dim src_nxt_dev, des_nxt_dev As String
        Dim srcnextdevice_vlannum, desnextdevice_vlannum As Integer
        Dim tempstr As String
        src_nxt_dev = ""
        des_nxt_dev = ""
        ' The default of True is what is returned when vlan_info has no rows, because the whole
        ' comparison below is skipped.
        checkforsamevlan = True
        Dim samevlanflg As Boolean = True
        Dim cmdvlanentry As New OleDbCommand("select * from vlan_info", Connection)
        Dim rsvlaninfo As OleDbDataReader
        Dim cmdswitchint1, cmdswitchint As OleDbCommand
        Dim rsswint1, rsswint As OleDbDataReader
        ' Only the presence of rows matters here. The reader is closed at once so the connection
        ' is free for the commands that follow.
        rsvlaninfo = cmdvlanentry.ExecuteReader()
        Dim hasvlanrows As Boolean = rsvlaninfo.HasRows
        rsvlaninfo.Close()
        If hasvlanrows Then
            ' Lists every real neighbour of deviceused, since rows whose next_hop_devname is 'UA'
            ' are filtered out. Each row names the neighbour device and the interface on that
            ' neighbour.
            cmdswitchint1 = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA' ", Connection)
            cmdswitchint1.Parameters.AddWithValue("?", If(deviceused, ""))
            rsswint1 = cmdswitchint1.ExecuteReader
            ' Each qualifying row overwrites the earlier values, so the last neighbour read
            ' decides both src_nxt_dev and its VLAN number.
            While rsswint1.Read
                src_nxt_dev = rsswint1.Item(0)
                Dim src_nxt_inf_dev As String = rsswint1.Item(1)
                Dim src_nextdevice_num As Integer
                src_nextdevice_num = rsswint1.Item(3)
                tempstr = src_nxt_inf_dev & "_vlan"
                ' The VLAN is looked up only when fetch_deviceid returns 2. It is read from the
                ' neighbour's column under the config variable "<interface>_vlan", for example
                ' "FastEthernet0/3_vlan".
                If fetch_deviceid(src_nxt_dev) = 2 Then
                    srcnextdevice_vlannum = srcvlan_numfor_switch(tempstr, src_nxt_dev)
                End If
            End While
            rsswint1.Close()
            ' Same join, but it matches the row whose interface IP equals DestinationIpAddress,
            ' giving the neighbour on the destination side.
            cmdswitchint = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip,dev_no FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & swiptbl & "].[ip] = ? and next_hop_devname <>'UA'", Connection)
            cmdswitchint.Parameters.AddWithValue("?", If(DestinationIpAddress, ""))
            rsswint = cmdswitchint.ExecuteReader
            While rsswint.Read
                des_nxt_dev = rsswint.Item(0)
                Dim des_nxt_inf_dev As String = rsswint.Item(1)
                Dim des_nextdevice_num As Integer
                des_nextdevice_num = rsswint.Item(3)
                tempstr = des_nxt_inf_dev & "_vlan"
                Dim tempstr1 As String = des_nxt_inf_dev & "_trunk_opmode"

                ' This test uses des_nxt_dev from this row.
                If fetch_deviceid(des_nxt_dev) = 2 Then
                    desnextdevice_vlannum = srcvlan_numfor_switch(tempstr, des_nxt_dev)
                End If
            End While
            rsswint.Close()
            ' Runs even if either neighbour name is still empty. In that case the trunk check
            ' finds no rows for that side and keeps its default of True.
            samevlanflg = checkfor_trunking_enabled_betswitches(src_nxt_dev, des_nxt_dev)
            ' Example: source VLAN 10 and destination VLAN 10 with trunk flag True gives True.
            ' VLAN 10 against 20 gives False. If no qualifying row was seen on either side, both
            ' numbers stay 0 and compare equal.
            If srcnextdevice_vlannum = desnextdevice_vlannum And samevlanflg = True Then
                checkforsamevlan = True
            Else
                checkforsamevlan = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Gathers trunk mode, VTP password and VTP domain from the neighbours of each named device,
    ''' then compares the two sets. It returns False only when both trunk modes were found and the
    ''' two sides do not both say "trunk" with equal password and domain.
    ''' </summary>
    Private Function checkfor_trunking_enabled_betswitches(ByVal nxtdev_used As String, ByVal nxtdev_used1 As String) As Boolean
        Dim nxt_dev As String = ""
        Dim nxt_intdev As String
        ' Stays True when either side produced no trunk mode, for example because it had no
        ' neighbour for which fetch_deviceid returns 2.
        checkfor_trunking_enabled_betswitches = True

        Dim nxtdev_trunk_oprmode As String = ""
        Dim nxtdev_vtppass As String = ""
        Dim nxtdev_vtpdomain As String = ""
        Dim nxt_dev1 As String = ""
        Dim nxt_intdev1 As String = ""
        Dim nxtdev_trunk_oprmode1 As String = ""
        Dim nxtdev_vtpdomain1 As String = ""
        Dim nxtdev_vtppass1 As String = ""
        Dim cmdswitchint As OleDbCommand
        Dim rsswint1 As OleDbDataReader
        cmdswitchint = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
        cmdswitchint.Parameters.AddWithValue("?", If(nxtdev_used, ""))
        rsswint1 = cmdswitchint.ExecuteReader
        ' As in checkforsamevlan, the last qualifying row overwrites the mode, password and
        ' domain, so only one neighbour per side counts.
        While rsswint1.Read
            nxt_dev = rsswint1.Item(0)
            nxt_intdev = rsswint1.Item(1)
            If fetch_deviceid(nxt_dev) = 2 Then
                nxtdev_trunk_oprmode = functoret_trunkmode_forswitch(nxt_intdev & "_trunk_opmode", nxt_dev)
                nxtdev_vtppass = fetch_vtppass(nxt_dev)
                nxtdev_vtpdomain = fetch_vtpdomainname(nxt_dev)
            End If
        End While
        rsswint1.Close()
        cmdswitchint = New OleDbCommand("SELECT next_hop_devname,next_hop_intname,next_hopip FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and next_hop_devname<> 'UA'", Connection)
        cmdswitchint.Parameters.AddWithValue("?", If(nxtdev_used1, ""))
        rsswint1 = cmdswitchint.ExecuteReader
        While rsswint1.Read
            nxt_dev1 = rsswint1.Item(0)
            nxt_intdev1 = rsswint1.Item(1)
            If fetch_deviceid(nxt_dev1) = 2 Then
                nxtdev_trunk_oprmode1 = functoret_trunkmode_forswitch(nxt_intdev1 & "_trunk_opmode", nxt_dev1)
                nxtdev_vtppass1 = fetch_vtppass(nxt_dev1)
                nxtdev_vtpdomain1 = fetch_vtpdomainname(nxt_dev1)
            End If
        End While
        rsswint1.Close()
        ' Both modes must be non-empty before any comparison is made. If either is empty, the
        ' default result stands.
        If nxtdev_trunk_oprmode <> "" And nxtdev_trunk_oprmode1 <> "" Then
            ' Example: domains equal, passwords equal, both modes "trunk" gives True. If one mode
            ' is "access" or the passwords differ, the result is False.
            If nxtdev_vtppass = nxtdev_vtppass1 And nxtdev_vtpdomain = nxtdev_vtpdomain1 And (nxtdev_trunk_oprmode = "trunk" And nxtdev_trunk_oprmode1 = "trunk") Then
                checkfor_trunking_enabled_betswitches = True
            Else
                checkfor_trunking_enabled_betswitches = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the device's vtp_domain value by finding the column whose name equals strdevname.
    ''' Returns "" when there is no row or no such column.
    ''' </summary>
    Private Function fetch_vtpdomainname(ByVal strdevname As String) As String
        Dim rstblvtpdomain As New DataTable
        Dim tempdata As String = ""
        Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_domain' ", Connection)

        cmd.Fill(rstblvtpdomain)

        For Each ww As DataRow In rstblvtpdomain.Rows
            For Each wx As DataColumn In rstblvtpdomain.Columns
                ' StrComp uses its default comparison here, unlike the lookups below that pass
                ' CompareMethod.Text and ignore case.
                If StrComp(wx.ColumnName, strdevname) = 0 Then
                    tempdata = ww.Item(wx)
                    GoTo a111
                End If
            Next
            ' Reached only when the first row has no matching column, so later rows are never
            ' examined.
            Exit For
        Next
a111:
        fetch_vtpdomainname = tempdata
    End Function
    ''' <summary>
    ''' Same lookup as fetch_vtpdomainname, but for the vtp_pass setting.
    ''' </summary>
    Private Function fetch_vtppass(ByVal devname As String) As String
        Dim rstblvtppass As New DataTable
        Dim tempdata As String = ""
        Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_pass' ", Connection)

        cmd.Fill(rstblvtppass)

        For Each ww As DataRow In rstblvtppass.Rows
            For Each wx As DataColumn In rstblvtppass.Columns
                If StrComp(wx.ColumnName, devname) = 0 Then
                    tempdata = ww.Item(wx)
                    GoTo a111
                End If
            Next
' This label sits inside the row loop, so the GoTo only ends the column search. Every row is still
' visited, and the last row with a matching column supplies the value.
a111:
        Next
        fetch_vtppass = tempdata
    End Function
    ''' <summary>
    ''' Returns the integer stored for config variable fndvlannum in the column named nxtdev_used.
    ''' It returns 0 when there is no row or no such column, and only the first row is searched.
    ''' </summary>
    Private Function srcvlan_numfor_switch(ByVal fndvlannum As String, ByVal nxtdev_used As String) As Integer
        Dim rsvlannum As New DataTable
        Dim tempdata As Integer
        Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        cmd.SelectCommand.Parameters.AddWithValue("?", If(fndvlannum, ""))
        cmd.Fill(rsvlannum)
        If rsvlannum.Rows.Count > 0 Then
            For Each ww As DataRow In rsvlannum.Rows
                For Each wx As DataColumn In rsvlannum.Columns
                    ' CompareMethod.Text makes the column match ignore case.
                    If StrComp(wx.ColumnName, nxtdev_used, CompareMethod.Text) = 0 Then
                        tempdata = ww.Item(wx)
                        GoTo a111
                    End If
                Next
                Exit For
            Next
        End If
a111:
        srcvlan_numfor_switch = tempdata
    End Function
    ''' <summary>
    ''' Normalises a show query into a fixed template and calls the matching display routine.
    ''' Commands that carry an argument are rewritten to a placeholder form, with the argument taken
    ''' from query_rec by word position. A query that matches no template leaves buffer1 untouched.
    ''' </summary>
    Private Sub showcmddisplay(ByVal showquery As String)
        Dim portnum As String = ""
        Dim vlnnum As Integer
        ' A router has no displays of its own: its show commands get the ones below, read from its column.
        showquery = Replace(showquery, "show Router ", "show Switch ")
        ' Example: "show spanning-tree vlan 10" splits so that word 3 is "10", giving vlnnum = 10.
        If CommandWords(1) = "spanning-tree" And CommandWords(2) = "vlan" Then
            showquery = "show Switch spanning-tree vlan vln_num"
            vlnnum = Split(query_rec, " ")(3)
        End If
        ' Example: "show interfaces FastEthernet 0/5 switchport" yields portnum "0/5" from word 3.
        If CommandWords(1) = "interfaces" And CommandWords(2) = "FastEthernet" And CommandWords(4) = "switchport" Then
            showquery = "show Switch interfaces FastEthernet port_num switchport"
            portnum = Split(query_rec, " ")(3)
        End If
        ' Example: "show port-security interface FastEthernet 0/5" has one more word before the
        ' port, so portnum comes from word 4.
        If CommandWords(1) = "port-security" And CommandWords(2) = "interface" And CommandWords(3) = "FastEthernet" Then
            showquery = "show Switch port-security interface FastEthernet port_num"
            portnum = Split(query_rec, " ")(4)
        End If
        If showquery = "show Switch ip interface brief" Then
            display_switchipintdet()
        ElseIf showquery = "show Switch spanning-tree" Then
            disp_spanningtree_info()

        ElseIf showquery = "show Switch spanning-tree vlan vln_num" Then
            ' VLAN 1 first runs proctosel_desport and then display_spanningtree_vlaninfo. Any
            ' other VLAN number is shown by display_pvst_vlaninfo without that step.
            If vlnnum = 1 Then
                proctosel_desport()
                display_spanningtree_vlaninfo(vlnnum)
            Else
                display_pvst_vlaninfo(vlnnum)
            End If

        ElseIf showquery = "show Switch spanning-tree summary" Then
            ' The summary runs both selection steps before display_stp_summary.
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
            disp_switch_portdet(portnum)
        ElseIf showquery = "show Switch interfaces" Then
            disp_switchintdet()
        ElseIf showquery = "show Switch port-security" Then
            disp_switchportsecurity()
        ElseIf showquery = "show Switch port-security interface FastEthernet port_num" Then
            disp_switch_portsecurity_interfacedet(portnum)
        End If
    End Sub
    ''' <summary>
    ''' Wraps the per-port rows from fetch_portsecuritydet in a fixed header and footer. The
    ''' system-wide totals in the footer are constant text, not computed values.
    ''' </summary>
    Private Sub disp_switchportsecurity()
        Dim strportsecuritydet As String = fetch_portsecuritydet()

        buffer1 = "Secure Port   MaxSecureAddr  CurrentAddr  SecurityViolation  Security Action  " & vbCrLf &
                   Space(17) & "(Count)" & Space(7) & "(Count)" & Space(11) & "(Count)" & vbCrLf &
                   "-------------------------------------------------------------------------------" & vbCrLf &
                    strportsecuritydet & vbCrLf &
                   "-------------------------------------------------------------------------------" & vbCrLf &
                   "Total Addresses in System (excluding one mac per port)     : 0" & vbCrLf &
                   "Max Addresses limit in System (excluding one mac per port) : 1024" & vbCrLf
    End Sub
    ''' <summary>
    ''' Builds one table row for each of FastEthernet0/1 to 0/12 whose "_security" setting in
    ''' deviceused's column is "enable". Ports without that setting, or without the column, add
    ''' nothing, and "" is returned when no port qualifies.
    ''' </summary>
    Private Function fetch_portsecuritydet() As String
        Dim rstblportsecurity As New DataTable
        Dim qryvale As String
        Dim macaddrval As String = ""
        Dim i As Integer
        For i = 1 To 12
            qryvale = "FastEthernet0/" & i & "_security"
            Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & qryvale & "' ", Connection)
            Dim secu_violmode As String
            Dim max_macaddr As String
            Dim curr_macaddr As String

            ' Fill appends to rstblportsecurity, which is reused for all twelve ports. Clearing it
            ' at the end of each pass keeps the first row belonging to the current port.
            cmd.Fill(rstblportsecurity)

            For Each ww As DataRow In rstblportsecurity.Rows
                For Each wx As DataColumn In rstblportsecurity.Columns
                    ' Only the first row is searched. Once the device's column is found, the GoTo
                    ' ends the search whether or not the value is "enable".
                    If StrComp(wx.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        If CStr(ww.Item(wx)) = "enable" Then
                            secu_violmode = fetch_switch_violationmode(i)
                            max_macaddr = fetch_switch_maxmacaddr(i)
                            curr_macaddr = fetch_current_macaddr(i)
                            ' Widths keep the columns aligned. For port 5 with max "2" and current
                            ' "1", the row is 6 spaces, "Fa0/5", 7 spaces, "2", 14 spaces, "1", 13
                            ' spaces, "0", 18 spaces, then the violation mode. The violation count
                            ' column is always "0".
                            macaddrval = macaddrval & Space(6) & "Fa0/" & i & Space(8 - Len(CStr(i))) & max_macaddr & Space(15 - Len(max_macaddr)) & curr_macaddr & Space(14 - Len(curr_macaddr)) & "0" & Space(19 - Len("0")) & secu_violmode & vbCrLf
                        End If
                        GoTo a111
                    End If
                Next
                Exit For
            Next
a111:
            rstblportsecurity.Rows.Clear()
        Next
        fetch_portsecuritydet = macaddrval
    End Function
    ''' <summary>
    ''' Returns "1" if port "0/&lt;inti&gt;" of the current device has a value in the second column
    ''' of port_security, and "0" if the value is missing, empty or "UA". Only the first matching
    ''' row is read.
    ''' </summary>
    Private Function fetch_current_macaddr(ByVal inti As Integer) As String
        Dim devnum As Integer
        Dim cmmdportsec As OleDbCommand
        Dim rsportsec As OleDbDataReader
        Dim tempdata As String = ""
        Dim tempstr As String = "0/" & inti
        devnum = functoret_finddeviceid()
        cmmdportsec = New OleDbCommand("select * from port_security where ref=" & devnum & " and port='" & tempstr & "'", Connection)
        rsportsec = cmmdportsec.ExecuteReader
        If rsportsec.HasRows Then
            rsportsec.Read()
            tempdata = rsportsec.Item(1)

        End If
        rsportsec.Close()
        If tempdata <> "UA" And tempdata <> "" Then
            tempdata = "1"
        Else
            tempdata = "0"
        End If
        fetch_current_macaddr = tempdata
    End Function
    ''' <summary>
    ''' Returns the "_sec_max" value for the port from deviceused's column, as text. Returns "" when
    ''' the setting or column is absent. Only the first row is searched.
    ''' </summary>
    Private Function fetch_switch_maxmacaddr(ByVal inti As Integer) As String
        Dim rstblmaxmac As New DataTable
        Dim tempdata As String = ""
        Dim qryvale As String = "FastEthernet0/" & inti & "_sec_max"

        Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & qryvale & "' ", Connection)

        cmd.Fill(rstblmaxmac)

        For Each ww As DataRow In rstblmaxmac.Rows
            For Each wx As DataColumn In rstblmaxmac.Columns
                If StrComp(wx.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    tempdata = ww.Item(wx)
                    GoTo a111
                End If
            Next
            Exit For
        Next
a111:
        fetch_switch_maxmacaddr = tempdata

    End Function
    ''' <summary>
    ''' Same lookup as fetch_switch_maxmacaddr, for the "_sec_violat_mode" setting.
    ''' </summary>
    Private Function fetch_switch_violationmode(ByVal inti As Integer) As String
        Dim rstblsecviolat As New DataTable
        Dim tempdata As String = ""
        Dim qryvale As String = "FastEthernet0/" & inti & "_sec_violat_mode"

        Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & qryvale & "' ", Connection)

        cmd.Fill(rstblsecviolat)

        For Each ww As DataRow In rstblsecviolat.Rows
            For Each wx As DataColumn In rstblsecviolat.Columns
                If StrComp(wx.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    tempdata = ww.Item(wx)
                    GoTo a111
                End If
            Next
            Exit For
        Next
a111:
        fetch_switch_violationmode = tempdata

    End Function
    ''' <summary>
    ''' Builds the detail view for one port from the settings and port_security lookups below. Port
    ''' status, aging, last source address and violation count are fixed text.
    ''' </summary>
    Private Sub disp_switch_portsecurity_interfacedet(ByVal portnum As String)
        ' portnum arrives as "0/5". The number after the slash, 5, keys the swvblestbl settings,
        ' while the full "0/5" string keys the port_security queries.
        Dim intportnum As Integer = Split(portnum, "/")(1)
        Dim strportsecurity As String = fetch_portsecuritystatus(intportnum)
        Dim strviolatmode As String = fetch_switch_violationmode(intportnum)
        Dim strmaxmacaddr As String = fetch_switch_maxmacaddr(intportnum)
        Dim strtotmacaddr As String = fetch_totmacaddr(portnum)
        Dim confmacaddr As String = fetch_confmacaddr(portnum)
        Dim stickymac As String = fetch_stickymacaddr(portnum)
        ' Any value other than "enable", including an empty lookup, is shown as Disabled.
        If strportsecurity = "enable" Then
            strportsecurity = "Enabled"
        Else
            strportsecurity = "Disabled"
        End If

        buffer1 = "Port Security" & Space(15) & ":  " & strportsecurity & vbCrLf & _
        "Port Status" & Space(17) & ":  Secure - Down" & vbCrLf & _
        "Violation Mode" & Space(14) & ":  " & strviolatmode & vbCrLf & _
        "Aging Time" & Space(18) & ":  0 mins" & vbCrLf & _
        "Aging Type" & Space(18) & ":  Absolute" & vbCrLf & _
        "SecureStatic Address Aging  :  Disabled" & vbCrLf & _
        "Maximum MAC Addresses" & Space(7) & ":  " & strmaxmacaddr & vbCrLf & _
        "Total MAC Addresses" & Space(9) & ":  " & strtotmacaddr & vbCrLf & _
        "Configured MAC Addresses" & Space(4) & ":  " & confmacaddr & vbCrLf & _
        "Sticky MAC Addresses" & Space(8) & ":  " & stickymac & vbCrLf & _
        "Last SourceAddress" & Space(10) & ":  0000.0000.0000" & vbCrLf & _
        "Security Violation Count" & Space(4) & ":  0" & vbCrLf
    End Sub
    ''' <summary>
    ''' Counts the port's addresses as configured plus sticky, each contributing 1 when its column
    ''' holds something other than "" or "UA", so the result is 0, 1 or 2.
    ''' </summary>
    Private Function fetch_totmacaddr(ByVal strport As String) As String
        Dim strconfmacadd As String = ""
        Dim strstickymacadd As String = ""
        Dim intval As Integer = 0
        Dim deviceid As Integer
        Dim cmmdportsec As OleDbCommand
        Dim rsportsec As OleDbDataReader
        deviceid = functoret_finddeviceid()
        cmmdportsec = New OleDbCommand("select * from port_security where ref=" & deviceid & " and port=?", Connection)
        cmmdportsec.Parameters.AddWithValue("?", If(strport, ""))
        rsportsec = cmmdportsec.ExecuteReader
        If rsportsec.HasRows Then
            rsportsec.Read()
            strconfmacadd = rsportsec.Item(1)
            strstickymacadd = rsportsec.Item(2)
        End If
        rsportsec.Close()
        If strconfmacadd <> "UA" And strconfmacadd <> "" Then
            intval = 1
        Else
            intval = 0
        End If
        If strstickymacadd <> "UA" And strstickymacadd <> "" Then
            intval = intval + 1
        End If
        ' Example: configured MAC present and sticky "UA" gives 1. Both present gives 2. The
        ' integer is turned back into text for display.
        strconfmacadd = intval
        fetch_totmacaddr = strconfmacadd
    End Function
    ''' <summary>
    ''' Returns "1" or "0" for the configured-address column (the second column) of the port's
    ''' port_security row.
    ''' </summary>
    Private Function fetch_confmacaddr(ByVal strport As String) As String
        Dim strconfmacadd As String = ""
        Dim intval As Integer = 0
        Dim deviceid As Integer
        Dim cmmdportsec As OleDbCommand
        Dim rsportsec As OleDbDataReader
        deviceid = functoret_finddeviceid()
        cmmdportsec = New OleDbCommand("select * from port_security where ref=" & deviceid & " and port=?", Connection)
        cmmdportsec.Parameters.AddWithValue("?", If(strport, ""))
        rsportsec = cmmdportsec.ExecuteReader
        If rsportsec.HasRows Then
            rsportsec.Read()
            strconfmacadd = rsportsec.Item(1)
        End If
        rsportsec.Close()
        If strconfmacadd <> "UA" And strconfmacadd <> "" Then
            intval = 1
        Else
            intval = 0
        End If
        strconfmacadd = intval
        fetch_confmacaddr = strconfmacadd
    End Function
    ''' <summary>
    ''' Same as fetch_confmacaddr, but reads the sticky column (the third column). The Integer
    ''' result converts to "1" or "0".
    ''' </summary>
    Private Function fetch_stickymacaddr(ByVal strport As String) As String
        Dim strstickymacadd As String = ""
        Dim intval As Integer = 0
        Dim deviceid As Integer
        Dim cmmdportsec As OleDbCommand
        Dim rsportsec As OleDbDataReader
        deviceid = functoret_finddeviceid()
        cmmdportsec = New OleDbCommand("select * from port_security where ref=" & deviceid & " and port=?", Connection)
        cmmdportsec.Parameters.AddWithValue("?", If(strport, ""))
        rsportsec = cmmdportsec.ExecuteReader
        If rsportsec.HasRows Then
            rsportsec.Read()
            strstickymacadd = rsportsec.Item(2)
        End If
        rsportsec.Close()
        If strstickymacadd <> "UA" And strstickymacadd <> "" Then
            intval = intval + 1
        Else
            intval = 0
        End If

        fetch_stickymacaddr = intval
    End Function
    ''' <summary>
    ''' Returns the raw "_security" value for the port from deviceused's column, or "" when there is
    ''' none. disp_switch_portsecurity_interfacedet treats only "enable" as on.
    ''' </summary>
    Private Function fetch_portsecuritystatus(ByVal intportnum As Integer) As String
        Dim rstblportsecurity As New DataTable
        Dim tempdata As String = ""
        Dim qryvale As String = "FastEthernet0/" & intportnum & "_security"
        Dim cmd As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & qryvale & "' ", Connection)

        cmd.Fill(rstblportsecurity)

        For Each ww As DataRow In rstblportsecurity.Rows
            For Each wx As DataColumn In rstblportsecurity.Columns
                If StrComp(wx.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    tempdata = ww.Item(wx)
                    GoTo a111
                End If
            Next
            Exit For
        Next
a111:
        fetch_portsecuritystatus = tempdata
    End Function
End Module
