' Builds the text replies for a simulated switch's show commands by querying an OLE DB database
' through the shared connection con (modswitchsim.con in the root-switch lookup). The device in
' system_device and, where used, the interface name in commands(2) drive the queries. Most
' functions first turn the device name into dev_num through dev_names. They then read per-device
' tables and join the results into fixed-width columns, padding each field with Space so later
' columns line up. Readers are closed before the next command reuses the connection, except in the
' Ethernet-switching and VLAN listings, which run an inner query per outer row while the outer
' reader stays open.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the root switch as "name#mac". A row flagged root_switch=yes wins outright.
    ''' Otherwise the device with the lowest bridge_priority is chosen, and a tie is broken by MAC
    ''' address. For example, priorities 4096, 4096 and 32768 give a tie count of 2, so the MAC
    ''' query picks between the two 4096 devices.
    ''' </summary>
    Private Function functofind_rootswitch() As String
        Dim resstr As String
        Dim devpriority As Long
        Dim resname As String = ""
        Dim devnum As Integer
        Dim macaddr As String = ""
        ' Only the first flagged row is read, and only its dev_name (column 1) is used; any
        ' further flagged rows are ignored.
        Dim cmd = New OleDbCommand("select dev_num,dev_name from stp_details_pmt where root_switch=yes", modswitchsim.con)
        Dim cmdreader = cmd.ExecuteReader()
        If cmdreader.HasRows Then
            cmdreader.Read()
            resname = cmdreader.Item(1)
            cmdreader.Close()
            ' If the flagged device has no switch_macaddr row, macaddr keeps "" and the result is
            ' "name#".
            cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", modswitchsim.con)
            cmd.Parameters.AddWithValue("?", resname)
            cmdreader = cmd.ExecuteReader()
            If cmdreader.HasRows Then
                cmdreader.Read()
                macaddr = cmdreader.Item(0)
            End If
            cmdreader.Close()
            resstr = resname & "#" & macaddr
        Else
            ' The first reader is closed before the connection is reused for the fallback queries.
            cmdreader.Close()
            ' The subquery finds the lowest priority. When several devices share it, only the
            ' first returned row is kept here, and the count query below decides whether that row
            ' stands.
            Dim str As String = "select dev_num,dev_name,bridge_priority from stp_details_pmt where bridge_priority=(select min(bridge_priority) from stp_details_pmt)"
            cmd = New OleDbCommand(str, modswitchsim.con)
            cmdreader = cmd.ExecuteReader()
            If cmdreader.HasRows Then
                cmdreader.Read()
                devnum = cmdreader.Item(0)
                resname = cmdreader.Item(1)
                devpriority = cmdreader.Item(2)
            End If
            cmdreader.Close()
            'finding same priority count
            cmd = New OleDbCommand("select count(bridge_priority) from stp_details_pmt where bridge_priority=" & devpriority, modswitchsim.con)
            cmdreader = cmd.ExecuteReader()
            Dim prioritycount As Integer
            If cmdreader.HasRows Then
                cmdreader.Read()
                prioritycount = cmdreader.Item(0)
            End If
            cmdreader.Close()
            ' A count of 0 means no device matched, so neither MAC query runs and resname and
            ' macaddr keep their earlier values.
            If prioritycount <> 0 Then
                If prioritycount > 1 Then
                    ' A tie on the lowest priority is settled by the smallest mac_addr of the tied
                    ' devices in switch_macaddr. The order compares text, so it follows numeric
                    ' order only when all addresses share one width and letter case.
                    cmd = New OleDbCommand("select dev_name,mac_addr from switch_macaddr where dev_name in (select dev_name from stp_details_pmt where bridge_priority=?) order by mac_addr", modswitchsim.con)
                    cmd.Parameters.AddWithValue("?", devpriority)
                    cmdreader = cmd.ExecuteReader()
                    If cmdreader.HasRows Then
                        cmdreader.Read()
                        resname = cmdreader.Item(0)
                        macaddr = cmdreader.Item(1)
                    End If
                ElseIf prioritycount = 1 Then
                    'in one case dev having duplicate priority is not correct switch 
                    'means lower in order means will have lower mac addre and higoner(0 to 1) 
                    'minimum priority switch is correct root swicth
                    cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", modswitchsim.con)
                    cmd.Parameters.AddWithValue("?", resname)
                    cmdreader = cmd.ExecuteReader()
                    If cmdreader.HasRows Then
                        cmdreader.Read()
                        macaddr = cmdreader.Item(0)
                    End If
                End If
                ' Closes whichever reader the chosen branch opened.
                cmdreader.Close()
            End If
            resstr = resname & "#" & macaddr

        End If
        Return resstr
    End Function
    ''' <summary>
    ''' Returns a PoE table for the current device, or a fixed message for the models listed below.
    ''' There is one line per poe_intdetails_pmt row of the device. The oper-status,
    ''' power-consumption and last columns are constant text ("ON", "3.2w", "0").
    ''' </summary>
    Private Function functoret_poeinterfacedet() As String
        Dim resstr As String
        Dim devnum As Integer
        Dim devprio As Integer
        Dim stopcond As Boolean = False
        Dim tempstr As String
        Dim admin As Boolean
        Dim oper As Boolean
        Dim opstat As String
        Dim dtrd As OleDbDataReader
        Dim clas As String
        Dim maxpower As Decimal
        Dim power As Decimal

        If (device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL") Then
            resstr = "POE command is not supported for this device"
            Return resstr
        End If
        resstr = "Interface   Admin status   Oper status  Max power  Priority  Power consumption  Class"
        'getting dev no for given device name
        Dim cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader

        If dtrd.HasRows Then
            dtrd.Read()
            devnum = dtrd.Item(0)
        End If
        dtrd.Close()

        cmd = New OleDbCommand("select * from poe_intdetails_pmt where dev_num=" & devnum, con)
        dtrd = cmd.ExecuteReader
        While dtrd.Read
            ' Fields are read by position from select *: 0 is the interface name, 1 the admin
            ' flag, 2 the max power and 3 the class.
            admin = dtrd.Item(1)
            maxpower = dtrd.Item(2)
            clas = dtrd.Item(3)
            ' The Enabled/Disabled text from the admin flag is printed under the "Admin status"
            ' heading.
            If admin Then
                opstat = "Enabled"
            Else
                opstat = "Disabled"
            End If
            ' A stored max power of 0 gets a model default: 15.4 for EX3200-24T and EX3200-24P, 30
            ' for EX2200-24P-4G. Other models print 0.
            If maxpower = 0 Then
                If (device_cat = "EX3200-24T" Or device_cat = "EX3200-24P") Then
                    maxpower = 15.4D
                ElseIf (device_cat = "EX2200-24P-4G") Then
                    maxpower = 30
                    maxpower = Format(maxpower, "##.0")
                End If
            End If

            ' A class stored as "UA" is shown as "Low".
            If clas = "UA" Then
                clas = "Low"
            End If
            ' Each field is padded to a fixed width: interface to 12, status to 15, power plus "w"
            ' to 12, class to 10. For example, "ge-0/0/1" (8 chars) gets 4 spaces, and 15.4 prints
            ' as "15.4w" followed by 7 spaces.
            resstr = resstr & vbCrLf & dtrd.Item(0) & Space(12 - Len(dtrd.Item(0))) & opstat & Space(15 - Len(opstat)) & "ON" & Space(11) & maxpower & "w" & Space(11 - Len(CStr(maxpower))) & clas & Space(10 - Len(clas)) & "3.2w" & Space(15) & "0"
        End While
        dtrd.Close()
        Return resstr
    End Function
    ''' <summary>
    ''' Gathers the two variable values for the interface details of commands(2), the interface IP
    ''' and the switch MAC, and hands them to functodisp_intdet for the fixed layout.
    ''' </summary>
    Private Function functoret_interfaces_det_forswitch() As String
        Dim resstr As String
        Dim devnum As Integer
        Dim currentaddress As String = ""
        Dim hwaddress As String = ""
        Dim dtrd As OleDbDataReader

        Dim cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader
        dtrd.Read()
        ' dev_num is read by column name from the first row of dev_names.
        devnum = dtrd.Item("dev_num")
        dtrd.Close()

        'current/ip address
        cmd = New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & devnum & " and interface_name=?", con)
        cmd.Parameters.AddWithValue("?", commands(2))
        dtrd = cmd.ExecuteReader()
        If dtrd.HasRows Then
            dtrd.Read()
            currentaddress = dtrd.Item(0)
        End If
        dtrd.Close()

        'hardware address
        cmd = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader()
        If dtrd.HasRows Then
            dtrd.Read()
            hwaddress = dtrd.Item(0)
        End If
        dtrd.Close()

        resstr = functodisp_intdet(currentaddress, hwaddress)
        Return resstr
    End Function
    ''' <summary>
    ''' Fills a constant interface-detail template. Only the interface name from commands(2), the
    ''' current address and the hardware address vary; all flags, rates, counters and the timestamp
    ''' are fixed text.
    ''' </summary>
    Private Function functodisp_intdet(ByVal curaddr As String, ByVal hardwareadd As String) As String
        Dim resstr As String
        resstr = "Physical interface: " & commands(2) & ",Enabled, Physical link is Down" & vbCrLf & _
          "  Link-level type: Ethernet, MTU: 1514, Speed: Unspecified, Loopback: Disabled," & vbCrLf & _
          "  Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & _
          "  Remote fault: Online" & vbCrLf & _
          "  Device flags   : Present Running Down" & vbCrLf & _
          "  Interface flags: Hardware-Down SNMP-Traps Internal: 0x0" & vbCrLf & _
          "  CoS queues     : 8 supported, 8 maximum usable queues" & vbCrLf & _
          "  Current address: " & curaddr & ", Hardware address: " & hardwareadd & vbCrLf & _
          "  Last flapped   : 2008-01-16 11:40:53 UTC (4d 02:30 ago)" & vbCrLf & _
          "  Input rate     : 0 bps (0 pps)" & vbCrLf & _
          "  Output rate    : 0 bps (0 pps)" & vbCrLf & _
          "  Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & _
          "  Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & _
          "  Active alarms  : None" & vbCrLf & _
          "  Active defects : None" & vbCrLf & _
          vbCrLf & "Logical interface " & commands(2) & ".0 (Index 65) (SNMP ifIndex 22)" & vbCrLf & _
          "  Flags: SNMP-Traps" & vbCrLf & _
          "  Encapsulation: ENET2" & vbCrLf & _
          "  Input packets : 0 " & vbCrLf & _
          "  Output packets: 0" & vbCrLf & _
          "Protocol eth-switch" & vbCrLf & _
          "  Flags: None "
        Return resstr
    End Function
    ''' <summary>
    ''' Lists every interface of the device with ".0" appended, up or down from int_status, and its
    ''' VLAN from vlan_interfacedet_pmt or "Default" when it has none. The blocking column is always
    ''' "unblocked".
    ''' </summary>
    Private Function functoret_ethernetswitchdet() As String
        Dim resstr As String
        'checking given interface name  exists or not in database
        Dim cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim devnum As Integer
        Dim dtrd As OleDbDataReader

        dtrd = cmd.ExecuteReader
        dtrd.Read()
        devnum = dtrd.Item("dev_num")
        dtrd.Close()

        Dim sta As String
        Dim vlmember As String
        Dim blkstate As String
        Dim intname As String
        Dim disstr As String
        Dim sdtrd As OleDbDataReader


        disstr = "Interface         State  VLAN members      Blocking" & vbCrLf
        ' Here the device is matched by exact name in a join rather than by like, so both lookups
        ' must agree on the stored name.
        cmd = New OleDbCommand("select interface_details_pmt.interface_name,interface_details_pmt.int_status from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader
        Dim ostat As Boolean
        While dtrd.Read
            ostat = dtrd.Item(1)
            intname = dtrd.Item(0) & ".0"
            If ostat Then
                sta = "up"
            Else
                sta = "down"
            End If
            ' One extra query runs per interface while the outer reader is still open on the same
            ' connection.
            cmd = New OleDbCommand("select * from vlan_interfacedet_pmt where dev_ref=" & devnum & " and int_name=?", con)
            cmd.Parameters.AddWithValue("?", dtrd.Item(0))
            sdtrd = cmd.ExecuteReader
            If sdtrd.HasRows Then
                sdtrd.Read()
                ' Column 1 of the first matching row is shown, so an interface listed under
                ' several VLANs shows only one of them.
                vlmember = sdtrd.Item(1)
            Else
                vlmember = "Default"
            End If
            sdtrd.Close()
            ' Column widths are 18 for the name, 7 for the state and 18 for the VLAN, matching the
            ' header text above.
            disstr = disstr & intname & Space(18 - Len(intname)) & sta & Space(7 - Len(sta)) & vlmember & Space(18 - Len(vlmember)) & "unblocked" & vbCrLf
        End While
        dtrd.Close()
        resstr = disstr
        Return resstr
    End Function
    ''' <summary>
    ''' Prints a VLAN table. The first row is "Default" with every interface that has no
    ''' vlan_interfacedet_pmt entry, followed by one row per vlan_details_pmt row with its member
    ''' interfaces. Each list is comma-separated and wraps after every four names onto a line
    ''' indented by 30 spaces.
    ''' </summary>
    Private Function functoret_vlan_det() As String
        Dim cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        Dim devnum As Integer
        Dim dtrd As OleDbDataReader

        dtrd = cmd.ExecuteReader
        dtrd.Read()
        devnum = dtrd.Item("dev_num")
        dtrd.Close()

        Dim i As Integer
        i = 1
        Dim resstr As String
        resstr = "Name                Tag       Interfaces" & vbCrLf

        cmd = New OleDbCommand("select interface_details_pmt.interface_name from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader()
        ' The list starts with 10 spaces, which fill the Tag column for the Default row, since
        ' Default has no tag.
        Dim prolist As String = Space(10)
        Dim intname As String
        Dim str1 As String
        Dim sdtrd As OleDbDataReader

        While dtrd.Read
            intname = dtrd.Item(0)
            intname = dtrd.Item(0) & ".0"

            ' Only interfaces without any VLAN membership go into Default, and i counts how many
            ' have been added so far.
            If Not checkvlandetforinterface(devnum, dtrd.Item(0)) Then
                ' When i reaches 5, 9, 13 and so on, the trailing comma is cut and re-added before
                ' a line break and a 30-space indent. Five interfaces therefore print four on the
                ' first line and the fifth on the next.
                If i Mod 4 = 1 And i > 4 Then
                    prolist = Microsoft.VisualBasic.Left(prolist, Len(prolist) - 1)
                    prolist = prolist & "," & vbCrLf & Space(30) & intname & ","
                Else
                    prolist = prolist & intname & ","
                End If
                i = i + 1
            End If
        End While
        dtrd.Close()
        ' Removes the final trailing comma. If no interface was added, this instead removes one of
        ' the ten leading spaces.
        prolist = Microsoft.VisualBasic.Left(prolist, Len(prolist) - 1)
        resstr = resstr & "Default             " & prolist & vbCrLf & vbCrLf
        'sec part from vlan_pmt

        cmd = New OleDbCommand("select * from vlan_details_pmt where dev_ref=" & devnum, con)
        dtrd = cmd.ExecuteReader()
        While dtrd.Read()
            ' i restarts for each VLAN, so each member list wraps on its own count.
            i = 1
            Dim vname As String = dtrd.Item(1)
            Dim vno As Integer = dtrd.Item(0)
            ' Pads the tag column to 10 characters minus the VLAN number's digits. For example,
            ' VLAN 100 leaves 7 spaces before the first member.
            prolist = Space(10 - Len(CStr(vno)))
            ' Members are matched by vlan_name, so the name in vlan_details_pmt must match
            ' vlan_interfacedet_pmt exactly.
            cmd = New OleDbCommand("select int_name from vlan_interfacedet_pmt where dev_ref=" & devnum & " and vlan_name=?", con)
            cmd.Parameters.AddWithValue("?", vname)
            sdtrd = cmd.ExecuteReader

            While sdtrd.Read

                intname = sdtrd.Item(0) & ".0"

                If i Mod 4 = 1 And i > 4 Then
                    prolist = Microsoft.VisualBasic.Left(prolist, Len(prolist) - 1)
                    prolist = prolist & "," & vbCrLf & Space(30) & intname & ","
                Else
                    prolist = prolist & intname & ","
                End If
                i = i + 1
            End While
            sdtrd.Close()
            ' Same trailing-comma trim. A VLAN with no members loses one padding space instead.
            prolist = Microsoft.VisualBasic.Left(prolist, Len(prolist) - 1)
            ' The row is the VLAN name padded to 20, then the VLAN number, then the padded member
            ' list.
            resstr = resstr & vname & Space(20 - Len(vname)) & dtrd.Item(0) & prolist & vbCrLf
        End While
        dtrd.Close()
        Return resstr
    End Function
    ''' <summary>
    ''' True when at least one vlan_interfacedet_pmt row ties this interface name to the given
    ''' device number.
    ''' </summary>
    Private Function checkvlandetforinterface(ByVal intdevnum As Integer, ByVal devintname As String) As Boolean
        Dim cmd = New OleDbCommand("select * from vlan_interfacedet_pmt where dev_ref=" & intdevnum & " and int_name=?", con)
        cmd.Parameters.AddWithValue("?", devintname)
        Dim dtrd As OleDbDataReader
        dtrd = cmd.ExecuteReader
        Dim found As Boolean
        If dtrd.HasRows Then
            found = True
        Else
            found = False
        End If
        dtrd.Close()
        Return found
    End Function
    ''' <summary>
    ''' Prints an OSPF link-state database listing. Each OSPF interface of the device with an
    ''' assigned IP gives one Router line, grouped under a header per area. The sequence, age,
    ''' options, checksum and length fields are constant text.
    ''' </summary>
    Private Function functoret_ospfdatabase_det() As String
        Dim resstr As String = ""
        Dim areanum As Integer
        Dim areargn As String
        Dim arr As Integer()
        Dim dtrd As OleDbDataReader
        Dim add As String = "0.0.0.0"
        Dim prevarea As Integer = -1
        Dim cmd = New OleDbCommand("select distinct area_num from area_pmt inner join dev_names on dev_names.dev_num =area_pmt.dev_num where dev_names.dev_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader()
        Dim m As Integer = 0
        ' The array grows by one slot after every row, so it always ends with one extra slot: two
        ' areas give three elements, the last left at 0.
        ReDim arr(m)
        While dtrd.Read()
            arr(m) = dtrd.Item(0)
            m = m + 1
            ReDim Preserve arr(UBound(arr) + 1)
        End While
        dtrd.Close()

        ' Selects interfaces of this device marked with protocol 'o' whose IP is not "UA". Each is
        ' matched to its OSPF interface entry by name and to the area row of the same device
        ' through area_index. Sorting by area_num is what makes the single-header grouping below
        ' work.
        cmd = New OleDbCommand("select interface_details_pmt.interface_ip,dev_names.dev_num,area_pmt.area_num from ((interface_details_pmt inner join dev_names on interface_details_pmt.dev_num = dev_names.dev_num) inner join ospf_interfaces_pmt on ospf_interfaces_pmt.interface_name = interface_details_pmt.interface_name) inner join area_pmt on (area_pmt.area_index = ospf_interfaces_pmt.ref and area_pmt.dev_num = interface_details_pmt.dev_num) where dev_names.dev_name =? and interface_details_pmt.interface_protocol = 'o' and interface_details_pmt.interface_ip<> 'UA' order by area_pmt.area_num", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader()
        m = 0
        While dtrd.Read
            add = dtrd.Item(0)
            ' Each interface row carries the area its ospf_interfaces_pmt row belongs to, and the
            ' rows come sorted by area, so each area gets one header.
            If dtrd.Item(2) <> prevarea Then
                resstr = resstr & vbCrLf &
                "OSPF link state database, Area 0.0.0." & dtrd.Item(2) & vbCrLf &
                "Type      ID                    Adv Rtr               Seq            Age   Opt   Cksum   Len" & vbCrLf &
                "Router    *" & add & Space(22 - Len(add) - 1) & add & Space(22 - Len(add)) & "0x80000002     215   0x20  0xfeec  28" & vbCrLf
            Else
                resstr = resstr & "Router    *" & add & Space(22 - Len(add) - 1) & add & Space(22 - Len(add)) & "0x80000002     215   0x20  0xfeec  28" & vbCrLf
            End If
            prevarea = dtrd.Item(2)
            m = m + 1
        End While
        dtrd.Close()
        Return resstr
    End Function
    'legacy switch commands config below
    Private Function functoret_interfaces_det() As String
        Dim resstr As String
        Dim address As String = ""
        Dim wildcard As String = ""
        Dim dtrd As OleDbDataReader
        Dim adminstat As String = ""
        Dim operstat As String = ""
        Dim interfaceName As String
        Dim speed As String
        Dim devmodel As String = ""
        Dim fulname As String = ""
        Dim da() As String
        Dim speedstr As String = ""
        interfaceName = commands(2)
        ' "fe-0/0/1" splits into da(0) = "fe". A name without "-" leaves the whole name in da(0),
        ' and it is then not trimmed.
        da = Split(interfaceName, "-")
        If UBound(da) > 0 Then
            da(0) = Trim(da(0))
        End If
        speed = fndspeedofinterfacetype(interfaceName)
        'any problem write default condition else ""
        If speed <> "unassigned" And da(0) <> "so" Then
            speed = speed & "bps"
        End If
        devmodel = ""
        ' The model is found by matching devmodel_id to dev_num. devmodel_name is column 2, and it
        ' stays "" when there is no row, which rules out the ge template.
        Dim cmd = New OleDbCommand("select devmodel_info.devmodel_id,devmodel_info.dev_name,devmodel_info.devmodel_name" & _
                                    " from devmodel_info inner join dev_names" & _
                                    " on dev_names.dev_num = devmodel_info.devmodel_id where dev_names.dev_name =?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        dtrd = cmd.ExecuteReader
        If dtrd.HasRows Then
            dtrd.Read()
            devmodel = dtrd.Item(2)
        End If
        dtrd.Close()

        cmd = New OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.int_status,interface_details_pmt.next_interface_ip from interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=? and interface_details_pmt.interface_name=?", con)
        cmd.Parameters.AddWithValue("?", system_device)
        cmd.Parameters.AddWithValue("?", commands(2))
        dtrd = cmd.ExecuteReader
        If dtrd.HasRows Then
            dtrd.Read()
            address = dtrd.Item(0)
            ' next_interface_ip is what the templates print as "Destination".
            wildcard = dtrd.Item(2)
            ' A true int_status gives Enabled/up and false gives Disabled/down. If the interface
            ' has no row, both stay "" and the templates print blanks.
            If dtrd.Item(1) = True Then
                adminstat = "Enabled"
                operstat = "up"
            ElseIf dtrd.Item(1) = False Then
                adminstat = "Disabled"
                operstat = "down"
            End If
        End If
        dtrd.Close()
        If da(0) = "fe" Then
            fulname = "Physical interface: " & commands(2) & ", " & adminstat & ", Physical link is " & operstat & vbCrLf & _
           "Interface index: " & "128" & ", SNMP ifIndex: " & "22" & vbCrLf & _
           "Link-level type: Ethernet, MTU: 1514, Speed: " & speed & ", Loopback: Disabled, Source filtering: Disabled, Flow control: Enabled" & vbCrLf & _
            "Device flags   : Present Running" & vbCrLf & _
          "Interface flags: SNMP-Traps Internal: 0x4000" & vbCrLf & _
          "CoS queues     : 4 supported, 4 maximum usable queues" & vbCrLf & _
          "Current address: 00:05:85:02:38:00, Hardware address: 00:05:85:02:38:00" & vbCrLf & _
          "Last flapped   : 2006-01-20 14:50:58 PST (2w4d 00:44 ago)" & vbCrLf & _
          "Input rate     : 0 bps (0 pps)" & vbCrLf & _
          "Output rate    : 0 bps (0 pps)" & vbCrLf & _
          "Active alarms  : None" & vbCrLf & _
          "Active defects : None" & vbCrLf & _
          "Logical interface " & commands(2) & ".0" & " (Index 66) (SNMP ifIndex 198)" & vbCrLf & _
          "Flags: SNMP-Traps Encapsulation: ENET2" & vbCrLf & _
          "Protocol inet, MTU: 1500" & vbCrLf & _
          "Flags: None" & vbCrLf & _
          "Addresses, Flags: Is-Preferred Is-Primary" & vbCrLf & _
          "Destination: " & wildcard & " , Local: " & address & " , Broadcast: 10.10.10.255"
        ElseIf da(0) = "ge" And (devmodel = "M7i" Or devmodel = "M10i") Then
            fulname = "Physical interface:" & commands(2) & ", " & adminstat & ", Physical link is " & operstat & vbCrLf & _
           "Interface index : 167, SNMP ifIndex: 35" & vbCrLf & _
           "Link-level type : 52, MTU: 1522, Speed: " & speed & ", Loopback: Disabled," & vbCrLf & _
          "Source filtering: Disabled, Flow control: Enabled, Auto-negotiation: Enabled" & vbCrLf & _
          "Remote fault    : Online" & vbCrLf & _
          "Device flags    : Present RunningInterface flags: SNMP-Traps " & "Internal: 0x4000" & vbCrLf & _
          "CoS queues      : 4 supported, 4 maximum usable queues" & vbCrLf & _
          "Current address : 00:05:85:4a:e9:7c, Hardware address : 00:05:85:4a:e9:7c" & vbCrLf & _
          "Last flapped    : 2006-08-10 17:25:10 PDT (00:01:08 ago)" & vbCrLf & _
          "Input rate      : 0 bps (0 pps)" & vbCrLf & _
          "Output rate     : 0 bps (0 pps" & vbCrLf & _
          "Ingress rate at Packet Forwarding Engine      : 0 bps (0 pps)" & vbCrLf & _
          "Ingress drop rate at Packet Forwarding Engine : 0 bps (0 pps)" & vbCrLf & _
          "Active alarms  : None" & vbCrLf & _
          "Active defects : None" & vbCrLf & _
          "Logical interface " & commands(2) & ".0 (Index 72) (SNMP ifIndex 69) " & vbCrLf & _
          "  Flags: SNMP-Traps 0x4000VLAN-Tag [ 0x8100.512 0x8100.513 ] In(pop-swap 0x8100.530) Out(swap-push 0x8100.512 0x8100.513)" & vbCrLf & _
          "Encapsulation : VLAN-CCC" & vbCrLf & _
          "Input packets : 0 " & vbCrLf & _
          "Output packets: 0" & " Protocol ccc, MTU: 1522" & " Flags: Is-Primary "
        ElseIf da(0) = "so" Then
            fulname = "Physical interface:" & commands(2) & ", " & adminstat & ", Physical link is " & operstat & vbCrLf & _
          "  Interface index: xxx, SNMP ifIndex: xx" & vbCrLf & _
          "  Link-level type: PPP, MTU: 4474, Clocking: Internal, SDH mode, Speed: " & speed & "," & vbCrLf & _
          "  Loopback: None, FCS: 16, Payload scrambler: Enabled" & vbCrLf & _
          "  Device flags   : Present Running" & vbCrLf & _
          "  Interface flags: Point-To-Point " & vbCrLf & _
          "  Logical interface " & commands(2) & ".0 (Index xx) (SNMP ifIndex xx)  " & _
          "Flags: Point-To-Point " & "SNMP-Traps " & " 0x4000" & " Encapsulation: PPP" & vbCrLf & _
          "    Protocol inet, MTU: 4470" & vbCrLf & _
          "      Destination: " & wildcard & ", Local: " & address & ", Broadcast: 10.0.12.3" & vbCrLf & _
          "    Protocol iso, MTU: 4470" & vbCrLf & _
          Space(6) & "Flags: Protocol-Down" & vbCrLf & _
          "    Protocol mpls, MTU: 4458" & vbCrLf & _
          Space(6) & _
          "Flags: Protocol-Down, Is-Primary" & vbCrLf & vbCrLf & _
          "Output omitted for brevity"
        ElseIf da(0) = "se" Then
            fulname = "Physical interface: " & commands(2) & ", " & adminstat & ", Physical link is " & operstat & vbCrLf & _
          "  Interface index: 144, SNMP ifIndex: 41  Type: Serial, Link-level type: PPP, MTU: 1504, Maximum speed: " & speed & vbCrLf & _
          "  Device flags   : Present Running" & vbCrLf & _
          "  Interface flags: Point-To-Point Internal: 0x4000" & vbCrLf & _
          "  Link flags     : Keepalives" & vbCrLf & _
          "  Logical interface " & commands(2) & ".0 (Index 71) (SNMP ifIndex 45) " & vbCrLf & _
          "    Flags: Point-To-Point SNMP-Traps 0x4000 Encapsulation: PPP" & vbCrLf & _
          "    Protocol inet, MTU: 1500" & vbCrLf & _
          "        Destination: " & wildcard & ", Local: " & address & ", Broadcast: 12.0.0.3" & vbCrLf & vbCrLf & _
          "Output omitted for brevity"
        ElseIf da(0) = "t1" Then
            fulname = "Physical interface:" & commands(2) & ", " & adminstat & ", Physical link is " & operstat & vbCrLf & _
          "  Interface index: 149, SNMP ifIndex: 45" & vbCrLf & _
          "  Link-level type: PPP, MTU: 1504, Clocking: Internal, Speed: T1," & vbCrLf & _
          "  Loopback: None, FCS: 16, Framing: ESF" & vbCrLf & _
          "  Device flags   : Present Running  Interface flags: Point-To-Point " & vbCrLf & _
          "  Logical interface " & commands(2) & ".0 (Index 66) (SNMP ifIndex 51)" & _
          vbCrLf & "    Flags: Hardware-Down Point-To-Point SNMP-Traps Encapsulation: PPP" & vbCrLf & _
          "  Protocol inet, MTU: 1500" & vbCrLf & _
          "    Destination: " & wildcard & ", Local: " & address & ", Broadcast: 1.1.1.255" & vbCrLf & vbCrLf & _
          "Output omitted for brevity"
        ElseIf da(0) = "e1" Then
            fulname = "Physical interface:" & commands(2) & ", " & adminstat & ", Physical link is " & operstat & vbCrLf & _
                "  Interface index: 146, SNMP ifIndex: 37" & vbCrLf & _
                "  Link-level type: Frame-Relay, MTU: 1504, Clocking: Internal, Speed: E1," & vbCrLf & _
                "  Loopback: None, FCS: 16, Framing: G704" & vbCrLf & _
                "  Device flags   : Present Running" & vbCrLf & _
                "  Interface flags: Link-Layer-Down Point-To-Point SNMP-Traps 16384" & vbCrLf & _
                "  Logical interface " & commands(2) & ".0 (Index 72) (SNMP ifIndex 32) " & vbCrLf & _
                "  Protocol inet, MTU: 1500" & vbCrLf & _
                "    Destination: " & wildcard & ", Local: " & address & ", Broadcast: 10.1.3.255" & vbCrLf & vbCrLf & _
                "Output omitted for brevity"
        End If
        ' fulname is still "" when no template branch matched.
        resstr = fulname
        Return resstr
    End Function
End Class
