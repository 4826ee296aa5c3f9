' Builds the text for simulated switch show commands and works out spanning-tree roles by querying
' an OLE DB database through the shared module-level Connection. Most show routines first turn
' system_device into its dev_num from dev_names. They then read interface, VLAN, PoE or OSPF rows
' keyed by that number and pad the values with Space into fixed-width columns. The STP routines
' compare bridge_priority values from stp_details_pmt and break ties by comparing MAC-related
' strings. insertupdatestptbl records the winning port of a link in tempstp, and
' functofind_rootswitch returns the chosen root as a 'name#mac' string. Values that come from
' outside are passed to createparamcommand as positional parameters, while numbers read from the
' database are written straight into the SQL text.
Imports System.Data.OleDb

Partial Module modsim
#Region "FUNCTIONS"
    '=========================================================================================================================================================================================
#Region "command with text values passed as parameters"
    Private Function createparamcommand(ByVal sqltext As String, ByVal ParamArray textvalues() As String) As OleDbCommand
        Dim paramcmd As New OleDbCommand(sqltext, Connection)
        Dim paramindex As Integer = 0
        For Each textvalue As String In textvalues
            paramcmd.Parameters.AddWithValue("@p" & paramindex, If(textvalue, ""))
            paramindex = paramindex + 1
        Next
        Return paramcmd
    End Function
#End Region
#Region "for re commands--------function to find the device name using bridge priority"
    ''' <summary>
    ''' Returns the dev_name of the first stp_details_pmt row whose bridge_priority equals the given
    ''' number, which is written into the SQL text as a literal. When several devices share the
    ''' priority, the row order decides which one is returned. With no match the result is the
    ''' string variable's default, Nothing.
    ''' </summary>
    Private Function functofinddevname(ByVal priority As Long) As String
        Dim tmpdevname As String
        Dim stpdetcmd As OleDbCommand
        Dim stpdetreader As OleDbDataReader
        stpdetcmd = New OleDbCommand("select dev_name from stp_details_pmt where bridge_priority=" & priority, Connection)
        stpdetreader = stpdetcmd.ExecuteReader
        If stpdetreader.HasRows Then
            stpdetreader.Read()
            tmpdevname = stpdetreader.Item(0)
        End If
        stpdetreader.Close()
        Return tmpdevname
    End Function
#End Region
#Region "function to find the switch bridge priority"
    ''' <summary>
    ''' Returns the device's bridge_priority, or 32768 when it has no stp_details_pmt row. This is
    ''' the same fallback insertupdatestptbl uses, so two devices without rows compare as equal.
    ''' </summary>
    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim togetpriority As Long
        Dim priocmd As OleDbCommand
        Dim prioreader As OleDbDataReader
        priocmd = createparamcommand("select bridge_priority from stp_details_pmt where dev_name=?", tmpdevname)
        prioreader = priocmd.ExecuteReader
        If prioreader.HasRows Then
            prioreader.Read()
            togetpriority = CLng(prioreader.Item(0))
            findswitchpriority = togetpriority
        Else
            togetpriority = 32768
            findswitchpriority = togetpriority
        End If
        prioreader.Close()
    End Function
#End Region
#Region "function to update the stp table based on the port grd and priority for ports dispaly"
    ''' <summary>
    ''' Marks the designated end of a link. s1 and s2 each hold 'device#port', and a value without
    ''' '#' has no index 1, so reading cmbps11(1) or cmbps22(1) throws. For example, s1 =
    ''' 'swA#ge-0/0/1' with priority 4096 and s2 = 'swB#ge-0/0/2' with no STP row (so 32768) makes
    ''' swA's port designated. The winning row is deleted before it is inserted, so calling this
    ''' again for the same link leaves one tempstp row rather than duplicates.
    ''' </summary>
    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)
        Dim cmbps11() As String
        cmbps11 = Split(s1, "#")
        Dim cmbps22() As String
        cmbps22 = Split(s2, "#")
        Dim q1swpriority, q2swpriority As Long
        Dim stpupdcmd As OleDbCommand
        Dim stpprioreader As OleDbDataReader
        Dim sw1name, sw1port, sw2name, sw2port As String
        ' Priorities start at the fallback so that a device without an stp_details_pmt row keeps
        ' 32768 when HasRows is False.
        q1swpriority = 32768
        q2swpriority = 32768
        sw1name = cmbps11(0)
        sw1port = cmbps11(1)
        sw2name = cmbps22(0)
        sw2port = cmbps22(1)
        stpupdcmd = createparamcommand("select bridge_priority from stp_details_pmt where dev_name=?", sw1name)
        stpprioreader = stpupdcmd.ExecuteReader
        If stpprioreader.HasRows Then
            stpprioreader.Read()
            q1swpriority = CLng(stpprioreader.Item(0))
        End If
        stpprioreader.Close()
        stpupdcmd = createparamcommand("select bridge_priority from stp_details_pmt where dev_name=?", sw2name)
        stpprioreader = stpupdcmd.ExecuteReader
        If stpprioreader.HasRows Then
            stpprioreader.Read()
            q2swpriority = CLng(stpprioreader.Item(0))
        End If
        stpprioreader.Close()
        ' The switch with the numerically lower bridge priority owns the designated port on this
        ' link. A device missing from stp_details_pmt counts as the default priority 32768.
        If q1swpriority < q2swpriority Then
            stpupdcmd = createparamcommand("delete from tempstp where devname=? and ports=?", sw1name, sw1port)
            stpupdcmd.ExecuteNonQuery()
            ' True is joined into the SQL text, so the statement contains the literal True for
            ' desport; only the device name and port are bound, in that order.
            stpupdcmd = createparamcommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", sw1name, sw1port)
            stpupdcmd.ExecuteNonQuery()
        ElseIf q2swpriority < q1swpriority Then
            stpupdcmd = createparamcommand("delete from tempstp where devname=? and ports=?", sw2name, sw2port)
            stpupdcmd.ExecuteNonQuery()
            stpupdcmd = createparamcommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", sw2name, sw2port)
            stpupdcmd.ExecuteNonQuery()
        ElseIf q1swpriority = q2swpriority Then
            Dim sw1macbasedname, sw2macbasedname As String
            sw1macbasedname = functofndmacadd(sw1name)
            sw2macbasedname = functofndmacadd(sw2name)
            If sw1macbasedname < sw2macbasedname Then
                stpupdcmd = createparamcommand("delete from tempstp where devname=? and ports=?", sw1name, sw1port)
                stpupdcmd.ExecuteNonQuery()
                stpupdcmd = createparamcommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", sw1name, sw1port)
                stpupdcmd.ExecuteNonQuery()
            Else
                stpupdcmd = createparamcommand("delete from tempstp where devname=? and ports=?", sw2name, sw2port)
                stpupdcmd.ExecuteNonQuery()
                stpupdcmd = createparamcommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", sw2name, sw2port)
                stpupdcmd.ExecuteNonQuery()
            End If
        End If
    End Sub
#End Region
#Region "to find the root switch to be displayed based on the rules.."
    ''' <summary>
    ''' Returns the root bridge as 'devname#mac'. A row with root_switch set to yes wins outright.
    ''' Otherwise the lowest bridge_priority wins, and among devices sharing that priority, the one
    ''' with the smallest mac_addr wins. A device with no switch_macaddr row leaves the part after
    ''' '#' empty, and an empty stp_details_pmt produces just '#'.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim stpcmd As OleDbCommand
        Dim stpdevreader As OleDbDataReader
        Dim seletedstring, stp_selstring As String
        Dim seldevname As String
        Dim selprio As Long
        Dim shtprioreccount, selpriorec As Integer
        Dim selshortestmac, selfinaldevandmac As String
        seldevname = ""
        selprio = 0
        selpriorec = 0
        selshortestmac = ""
        ' Only the first flagged row is read, so if several devices carry root_switch=yes, the row
        ' order decides which one is returned.
        stp_selstring = "select dev_num,dev_name from stp_details_pmt where root_switch=yes"
        stpcmd = New OleDbCommand(stp_selstring, Connection)
        stpdevreader = stpcmd.ExecuteReader()
        If stpdevreader.HasRows Then
            stpdevreader.Read()
            seldevname = stpdevreader.Item(1)
            stpdevreader.Close()
            stpcmd = createparamcommand("select mac_addr from switch_macaddr where dev_name=?", seldevname)
            stpdevreader = stpcmd.ExecuteReader
            If stpdevreader.HasRows Then
                stpdevreader.Read()
                selshortestmac = stpdevreader.Item(0)
            End If
            stpdevreader.Close()
            selfinaldevandmac = seldevname & "#" & selshortestmac
            functofind_rootswitch = selfinaldevandmac
        Else
            'get the minimum bridge priority set device
            stpdevreader.Close()
            ' The subquery returns every device at the minimum priority. Only the first row's name
            ' and priority are kept here, and the count query below decides whether that row is
            ' enough or a MAC comparison is needed.
            seletedstring = "select dev_num,dev_name,bridge_priority from stp_details_pmt where bridge_priority=(select min(bridge_priority) from stp_details_pmt)"
            stpcmd = New OleDbCommand(seletedstring, Connection)
            stpdevreader = stpcmd.ExecuteReader
            If stpdevreader.HasRows Then
                stpdevreader.Read()
                selpriorec = stpdevreader.Item(0)
                seldevname = stpdevreader.Item(1)
                selprio = stpdevreader.Item(2)
            End If
            stpdevreader.Close()
            'check for the no of the devices configured with the same bridge priority
            stpcmd = New OleDbCommand("select count(bridge_priority) from stp_details_pmt where bridge_priority=" & selprio, Connection)
            stpdevreader = stpcmd.ExecuteReader
            If stpdevreader.HasRows Then
                stpdevreader.Read()
                shtprioreccount = stpdevreader.Item(0)
            End If
            stpdevreader.Close()
            If shtprioreccount <> 0 Then
                If shtprioreccount > 1 Then 'if selcted device priority value is repeated
                    ' With several devices sharing the lowest priority, the tied device with the
                    ' smallest mac_addr in switch_macaddr becomes root.
                    stpcmd = New OleDbCommand("select dev_name,mac_addr from switch_macaddr where dev_name in (select dev_name from stp_details_pmt where bridge_priority=?) order by mac_addr", Connection)
                    ' The Long priority fills the single ? marker. Rows sort ascending by mac_addr
                    ' as stored, so the first row read is the smallest: between tied devices with
                    ' 'aa01' and 'ab00', 'aa01' wins. Tied devices without a switch_macaddr row
                    ' drop out of this query; if none of them have one, the name from the minimum
                    ' query is kept and the MAC stays empty.
                    stpcmd.Parameters.AddWithValue("?", selprio)
                    stpdevreader = stpcmd.ExecuteReader()
                    If stpdevreader.HasRows Then
                        stpdevreader.Read()
                        seldevname = stpdevreader.Item(0)
                        selshortestmac = stpdevreader.Item(1)
                    End If
                ElseIf shtprioreccount = 1 Then
                    stpcmd = createparamcommand("select mac_addr from switch_macaddr where dev_name=?", seldevname)
                    stpdevreader = stpcmd.ExecuteReader
                    If stpdevreader.HasRows Then
                        stpdevreader.Read()
                        selshortestmac = stpdevreader.Item(0)
                    End If
                End If
                ' One Close covers whichever reader the taken branch opened.
                stpdevreader.Close()
            End If
            selfinaldevandmac = seldevname & "#" & selshortestmac
            functofind_rootswitch = selfinaldevandmac
        End If
    End Function
#End Region
#Region "for show poe interface command"
    ''' <summary>
    ''' Produces the PoE table for the current device, or a fixed refusal message when device_cat is
    ''' one of the listed categories. Each poe_intdetails_pmt row for the device's dev_num becomes
    ''' one line. Column 0 gives the interface name, column 1 the Admin status, column 2 the maximum
    ''' power and column 3 the priority. The Oper status, Power consumption and Class columns print
    ''' constant text.
    ''' </summary>
    Private Function functoret_poeinterfacedet() As String
        Dim tmp_int_num As Integer
        Dim poeintcommand As OleDbCommand
        Dim poeintreader As OleDbDataReader
        Dim returner_poeintdet As String
        Dim retprio As String
        If device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
            functoret_poeinterfacedet = "POE command is not supported for this device"
        Else
            Dim f_admstate As String
            Dim f_operstate As Boolean
            Dim f_maxpower As Decimal
            returner_poeintdet = "Interface   Admin status   Oper status  Max power  Priority  Power consumption  Class"
            ' The like pattern is system_device as given, and the first matching dev_num is used.
            ' With no match, tmp_int_num stays 0 and the detail query below runs with dev_num=0.
            poeintcommand = createparamcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
            poeintreader = poeintcommand.ExecuteReader
            If poeintreader.HasRows Then
                poeintreader.Read()
                tmp_int_num = CInt(poeintreader.Item(0))
            End If
            poeintreader.Close()
            poeintcommand = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & tmp_int_num, Connection)
            poeintreader = poeintcommand.ExecuteReader
            While poeintreader.Read()
                f_operstate = CBool(poeintreader.Item(1))
                f_maxpower = CDec(poeintreader.Item(2))
                retprio = poeintreader.Item(3)
                If f_operstate = True Then
                    f_admstate = "Enabled"
                Else
                    f_admstate = "Disabled"
                End If
                ' A stored maximum power of 0 is replaced by a per-category value: 15.4 for two
                ' categories and 30 for another, while any other category prints 0. For 30, Format
                ' gives "30.0", and converting that back to Decimal keeps one decimal place, so
                ' the column prints 30.0 rather than 30.
                If f_maxpower = 0 Then
                    If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
                        f_maxpower = 15.4
                    ElseIf device_cat = "EX2200-24P-4G" Then
                        f_maxpower = 30
                        f_maxpower = Format(f_maxpower, "##.0")
                    End If
                End If
                ' A stored priority of "UA" is shown as Low, and any other value is printed
                ' unchanged.
                If retprio = "UA" Then
                    retprio = "Low"
                End If
                ' Columns are padded to fixed widths: name to 12, admin status to 15, power plus
                ' "w" to 12 and priority to 10. For example, ge-0/0/1 (8 characters) gets 4
                ' spaces. A value longer than its width gives Space a negative count, which
                ' throws.
                returner_poeintdet = returner_poeintdet & vbCrLf & poeintreader.Item(0) & Space(12 - Len(poeintreader.Item(0))) & f_admstate & Space(15 - Len(f_admstate)) & "ON" & Space(11) & f_maxpower & "w" & Space(11 - Len(CStr(f_maxpower))) & retprio & Space(10 - Len(retprio)) & "3.2w" & Space(15) & "0"
            End While
            poeintreader.Close()
            functoret_poeinterfacedet = returner_poeintdet
        End If
    End Function
#End Region
#Region "for show configured interface command"
    ''' <summary>
    ''' Produces show-interface output for the interface named in commands(2). It reads that
    ''' interface's interface_ip for the current device and the device's mac_addr, then passes both
    ''' to functodisp_intdet. A missing interface or MAC row leaves that address as an empty string.
    ''' </summary>
    Private Function functoret_interfaces_det_forswitch() As String
        Dim intdetcmd, hardwareaddcmd As OleDbCommand
        Dim intdetreader, hardwareaddreader As OleDbDataReader
        Dim tmpaddress, tmphardadd As String
        Dim tmpintnum As Integer
        tmpaddress = ""
        tmphardadd = ""
        intdetcmd = createparamcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        intdetreader = intdetcmd.ExecuteReader
        ' The result of this first Read is not checked, so system_device must match a dev_names
        ' row; with no match, reading dev_num throws.
        intdetreader.Read()
        tmpintnum = CInt(intdetreader.Item("dev_num"))
        intdetreader.Close()
        ' dev_num is written into the SQL as a number, and the interface name from commands(2) is
        ' bound to the single ? marker.
        intdetcmd = createparamcommand("select interface_ip from interface_details_pmt where dev_num=" & tmpintnum & " and interface_name=?", commands(2))
        intdetreader = intdetcmd.ExecuteReader
        If intdetreader.HasRows Then
            intdetreader.Read()
            tmpaddress = intdetreader.Item(0)
        End If
        intdetreader.Close()
        hardwareaddcmd = createparamcommand("select mac_addr from switch_macaddr where dev_name=?", system_device)
        hardwareaddreader = hardwareaddcmd.ExecuteReader
        If hardwareaddreader.HasRows Then
            hardwareaddreader.Read()
            tmphardadd = hardwareaddreader.Item(0)
        End If
        hardwareaddreader.Close()
        functoret_interfaces_det_forswitch = functodisp_intdet(tmpaddress, tmphardadd)
    End Function
#End Region
#Region "function to display the iterface of the system"
    ''' <summary>
    ''' Fills a fixed text block with three inputs: the interface name from commands(2) and the two
    ''' addresses. Link state, flags, rates, counters and indexes are constant text, so the output
    ''' does not change with any other database content.
    ''' </summary>
    Private Function functodisp_intdet(ByVal curaddr As String, ByVal hardwareadd As String) As String
        Dim interface_det As String
        interface_det = "Physical interface: " & commands(2) & ",Enabled, Physical link is Down" + vbCrLf + _
                        "  Link-level type: Ethernet, MTU: 1514, Speed: Unspecified, Loopback: Disabled," + vbCrLf + _
                        "  Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" + vbCrLf + _
                        "  Remote fault: Online" + vbCrLf + _
                        "  Device flags   : Present Running Down" + vbCrLf + _
                        "  Interface flags: Hardware-Down SNMP-Traps Internal: 0x0" + vbCrLf + _
                        "  CoS queues     : 8 supported, 8 maximum usable queues" + vbCrLf + _
                        "  Current address: " & curaddr & ", Hardware address: " & hardwareadd + vbCrLf + _
                        "  Last flapped   : 2008-01-16 11:40:53 UTC (4d 02:30 ago)" + vbCrLf + _
                        "  Input rate     : 0 bps (0 pps)" + vbCrLf + _
                        "  Output rate    : 0 bps (0 pps)" + vbCrLf + _
                        "  Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" + vbCrLf + _
                        "  Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" + vbCrLf + _
                        "  Active alarms  : None" + vbCrLf + _
                        "  Active defects : None" + vbCrLf + vbCrLf + _
                        "Logical interface " & commands(2) & ".0 (Index 65) (SNMP ifIndex 22)" + vbCrLf + _
                        "  Flags: SNMP-Traps" + vbCrLf + _
                        "  Encapsulation: ENET2" + vbCrLf + _
                        "  Input packets : 0 " + vbCrLf + _
                        "  Output packets: 0" + vbCrLf + _
                        "Protocol eth-switch" + vbCrLf + _
                        "  Flags: None "
        Return interface_det
    End Function
#End Region
#Region "to display the command show ethernet switching table"
    ''' <summary>
    ''' Lists every interface of the current device with its state and VLAN, appending '.0' to each
    ''' name, so ge-0/0/3 becomes ge-0/0/3.0. A true int_status gives up, and anything else gives
    ''' down. The VLAN name is column 1 of the first vlan_interfacedet_pmt row for the interface, or
    ''' Default when there is none. The Blocking column always reads unblocked.
    ''' </summary>
    Private Function functoret_ethernetswitchdet() As String
        Dim tmp_sysintnum As Integer
        Dim getintnamecmd, getvlandetforintcmd As OleDbCommand
        Dim getintnamereader, getvlandetreader As OleDbDataReader
        Dim tmpportup As Boolean
        Dim tmpintnam, tmpvlanname, tmpportstatus As String
        getintnamecmd = createparamcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        getintnamereader = getintnamecmd.ExecuteReader
        ' As in the other show routines, system_device must exist in dev_names; an unchecked Read
        ' with no row makes the Item call throw.
        getintnamereader.Read()
        tmp_sysintnum = CInt(getintnamereader.Item("dev_num"))
        getintnamereader.Close()
        Dim rettext As String
        rettext = "Interface         State  VLAN members      Blocking" + vbCrLf
        ' Interfaces are found by an exact dev_name match in the join, while dev_num above came
        ' from a like match on the same name.
        getintnamecmd = createparamcommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", system_device)
        getintnamereader = getintnamecmd.ExecuteReader
        While getintnamereader.Read()
            tmpportup = CBool(getintnamereader.Item(1))
            tmpintnam = getintnamereader.Item(0) & ".0"
            If tmpportup = True Then
                tmpportstatus = "up"
            Else
                tmpportstatus = "down"
            End If
            getvlandetforintcmd = createparamcommand("select * from vlan_interfacedet_pmt where dev_ref=" & tmp_sysintnum & " and int_name=?", Convert.ToString(getintnamereader.Item(0)))
            getvlandetreader = getvlandetforintcmd.ExecuteReader
            If getvlandetreader.HasRows Then
                getvlandetreader.Read()
                tmpvlanname = getvlandetreader.Item(1)
            Else
                tmpvlanname = "Default"
            End If
            getvlandetreader.Close()
            ' Widths are 18 for the interface, 7 for the state and 18 for the VLAN name; a longer
            ' value makes Space throw.
            rettext = rettext & tmpintnam & Space(18 - Len(tmpintnam)) + tmpportstatus + Space(7 - Len(tmpportstatus)) + tmpvlanname + Space(18 - Len(tmpvlanname)) + "unblocked" + vbCrLf
        End While
        getintnamereader.Close()
        functoret_ethernetswitchdet = rettext
    End Function
#End Region
#Region "to return vlan detail"
    ''' <summary>
    ''' Builds the VLAN table in two parts. The first is a Default line listing every interface of
    ''' the device that has no vlan_interfacedet_pmt row. The second is one line per
    ''' vlan_details_pmt row, showing its name (column 1), tag (column 0) and member interfaces from
    ''' vlan_interfacedet_pmt.
    ''' </summary>
    Private Function functoret_vlan_det() As String
        Dim vlancount As Integer
        Dim tmp_put_devname As Integer
        Dim rettext As String
        Dim devintcmd, vlancmd, vlanintcmd As OleDbCommand
        Dim devintreader, vlanreader, vlanintreader As OleDbDataReader
        Dim tmpvalint As String
        Dim tmpvlanid As Integer
        Dim tmpvlanname As String
        Dim curvlanname As String
        devintcmd = createparamcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        devintreader = devintcmd.ExecuteReader
        devintreader.Read()
        tmp_put_devname = CInt(devintreader.Item("dev_num"))
        devintreader.Close()
        vlancount = 1
        rettext = "Name                Tag       Interfaces" + vbCrLf
        devintcmd = createparamcommand("select interface_details_pmt.interface_name from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", system_device)
        devintreader = devintcmd.ExecuteReader
        ' The 10 leading spaces fill the Tag column for the Default line, so the interface list
        ' starts under the Interfaces heading after the 20-character name field.
        tmpvlanname = Space(10)
        While devintreader.Read()
            tmpvalint = devintreader.Item(0) & ".0"
            If checkvlandetforinterface(tmp_put_devname, devintreader.Item(0)) = False Then
                ' Wraps the list every four entries. For the 5th, 9th and later entries, the
                ' trailing comma is cut and re-added with a line break and a 30-space indent. With
                ' five interfaces, the first line holds four names and the fifth starts a new
                ' indented line.
                If (vlancount Mod 4 = 1) And vlancount > 4 Then
                    tmpvlanname = Left(tmpvlanname, Len(tmpvlanname) - 1)
                    tmpvlanname = tmpvlanname + "," + vbCrLf + Space(30) & tmpvalint & ","
                Else
                    tmpvlanname = tmpvlanname + tmpvalint + ","
                End If
                vlancount = vlancount + 1
            End If
        End While
        devintreader.Close()
        ' Removes the final trailing comma; if no interface was listed, it removes one of the
        ' leading spaces instead.
        tmpvlanname = Left(tmpvlanname, Len(tmpvlanname) - 1)
        rettext = rettext + "Default             " + tmpvlanname + vbCrLf + vbCrLf
        vlancmd = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & tmp_put_devname, Connection)
        vlanreader = vlancmd.ExecuteReader
        While vlanreader.Read()
            ' The wrap counter restarts for each VLAN so that every line of members is broken
            ' independently.
            vlancount = 1
            curvlanname = vlanreader.Item(1)
            tmpvlanid = vlanreader.Item(0)
            ' Pads after the tag so that tag plus spaces fill 10 characters; tag 100 gets 7
            ' spaces. A tag of more than 10 digits would make Space throw.
            tmpvlanname = Space(10 - Len(CStr(tmpvlanid)))
            vlanintcmd = createparamcommand("select int_name from vlan_interfacedet_pmt where dev_ref=" & tmp_put_devname & " and vlan_name=?", curvlanname)
            vlanintreader = vlanintcmd.ExecuteReader
            While vlanintreader.Read()
                tmpvalint = vlanintreader.Item(0) & ".0"
                If (vlancount Mod 4 = 1) And vlancount > 4 Then
                    tmpvlanname = Left(tmpvlanname, Len(tmpvlanname) - 1)
                    tmpvlanname = tmpvlanname + "," + vbCrLf + Space(30) & tmpvalint & ","
                Else
                    tmpvlanname = tmpvlanname + tmpvalint + ","
                End If
                vlancount = vlancount + 1
            End While
            vlanintreader.Close()
            ' Same trailing-comma trim as the Default line; a VLAN without members loses one
            ' padding space instead.
            tmpvlanname = Left(tmpvlanname, Len(tmpvlanname) - 1)
            ' The VLAN name is padded to 20 characters, and the tag and member list follow it.
            rettext = rettext & curvlanname & Space(20 - Len(curvlanname)) & vlanreader.Item(0) & tmpvlanname & vbCrLf
        End While
        vlanreader.Close()
        Return rettext
    End Function
#End Region
#Region "check interface details"
    ''' <summary>
    ''' True when at least one vlan_interfacedet_pmt row links the device number to the named
    ''' interface. functoret_vlan_det uses a False result to list the interface under the Default
    ''' VLAN.
    ''' </summary>
    Private Function checkvlandetforinterface(ByVal intdevnum As Integer, ByVal devintname As String) As Boolean
        Dim vlandetforint As OleDbCommand
        Dim vlandetforintreader As OleDbDataReader
        vlandetforint = createparamcommand("select * from vlan_interfacedet_pmt where dev_ref=" & intdevnum & " and int_name=?", devintname)
        vlandetforintreader = vlandetforint.ExecuteReader
        If vlandetforintreader.HasRows Then
            checkvlandetforinterface = True
        Else
            checkvlandetforinterface = False
        End If
        vlandetforintreader.Close()
    End Function
#End Region
#Region "show ospf database detail command for RE"
    ''' <summary>
    ''' Builds OSPF database text for the current device, with one Router line per interface whose
    ''' protocol is 'o' and whose interface_ip is not 'UA'. The lines are grouped under an area
    ''' header each time the area number changes. Both the ID and Adv Rtr columns show the
    ''' interface's own address, and the remaining columns are constant text.
    ''' </summary>
    Private Function functoret_ospfdatabase_det() As String
        Dim tcount As Integer
        Dim tmparnum() As Integer
        Dim arcmd, ospfintcmd As OleDbCommand
        Dim arreader, ospfintreader As OleDbDataReader
        Dim retext, lnetaddr As String
        Dim tmparcount As Integer
        retext = "" : lnetaddr = "0.0.0.0" : tmparcount = -1
        arcmd = createparamcommand("select distinct area_num from area_pmt inner join dev_names on dev_names.dev_num =area_pmt.dev_num where dev_names.dev_name=?", system_device)
        arreader = arcmd.ExecuteReader
        tcount = 0
        ReDim tmparnum(0)
        While arreader.Read()
            tmparnum(tcount) = CInt(arreader.Item(0))
            tcount = tcount + 1
            ReDim Preserve tmparnum(UBound(tmparnum) + 1)
        End While
        arreader.Close()
        ' The joins match each interface to its ospf_interfaces_pmt row by name and to that row's
        ' area through area_index and the same dev_num; ordering by area_num keeps each area's
        ' rows together.
        ospfintcmd = createparamcommand("select interface_details_pmt.interface_ip,dev_names.dev_num,area_pmt.area_num from ((interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num) inner join ospf_interfaces_pmt on ospf_interfaces_pmt.interface_name = interface_details_pmt.interface_name) inner join area_pmt on (area_pmt.area_index = ospf_interfaces_pmt.ref and area_pmt.dev_num = interface_details_pmt.dev_num) where dev_names.dev_name =? and interface_details_pmt.interface_protocol = 'o' and interface_details_pmt.interface_ip<> 'UA' order by area_pmt.area_num", system_device)
        ospfintreader = ospfintcmd.ExecuteReader
        tcount = 0
        While ospfintreader.Read()
            lnetaddr = ospfintreader.Item(0)
            ' Each interface row carries the area its ospf_interfaces_pmt row belongs to, and the
            ' rows come sorted by area. A header is written only when the area differs from the
            ' previous row's, and tmparcount starts at -1 so the first row always gets one.
            If ospfintreader.Item(2) <> tmparcount Then
                retext = retext + vbCrLf + "OSPF link state database, Area 0.0.0." & ospfintreader.Item(2) & vbCrLf + _
                "Type      ID                    Adv Rtr               Seq            Age   Opt   Cksum   Len" + vbCrLf + _
                "Router    *" & lnetaddr & Space(22 - Len(lnetaddr) - 1) & lnetaddr & Space(22 - Len(lnetaddr)) + "0x80000002     215   0x20  0xfeec  28" + vbCrLf
            Else
                retext = retext + "Router    *" & lnetaddr & Space(22 - Len(lnetaddr) - 1) & lnetaddr & Space(22 - Len(lnetaddr)) + "0x80000002     215   0x20  0xfeec  28" + vbCrLf
            End If
            ' Remembering this row's area lets the next row with the same area skip the header.
            tmparcount = ospfintreader.Item(2)
            tcount = tcount + 1
        End While
        ospfintreader.Close()
        functoret_ospfdatabase_det = retext
    End Function
#End Region
#End Region
End Module
