' Builds the text of simulated switch show commands (interface details, switchport details,
' version, trunk summary and running configuration) and leaves each result in buffer1. Per-device
' values come from the table named by swvblestbl through Connection: each lookup selects the rows
' whose Config_Variable equals a key such as FastEthernet0/3_speed, then reads only the first
' row's column whose name matches deviceused, ignoring case. The per-port helpers return
' 12-element arrays, where index 0 to 11 stands for ports 0/1 to 0/12, and disp_switchintdet walks
' them in step with the fixed address list. Every display routine replaces buffer1, so its text
' must be read before another routine runs.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' Writes the interface listing to buffer1: a Vlan 1 block built from the FastEthernet1 line
    ''' and protocol values, followed by one block for each of FastEthernet0/1 to 0/12.
    ''' </summary>
    Private Sub disp_switchintdet()
        Dim ds1 As New DataTable

        Dim strline As String = ""
        Dim strproto As String = ""
        Dim ctr As Integer
        Dim commonintstatus As String

        Dim intportstatus As String = ""
        Dim verstr As String
        Dim ports As String
        Dim ctrports As Integer
        Dim strportdetails As String
        Dim strfasteth_speed() As String
        Dim strfasteth_dtype() As String
        Dim strfasteth_macaddress() As String
        Dim strfasteth_linestate() As String
        Dim strfasteth_protstate() As String

        ' Lookup pattern used throughout: the row holds one column per device, and the value is
        ' taken from the column whose name matches deviceused. If no row or no column matches,
        ' strline stays empty.
        Dim da11 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_line' ", Connection)
        da11.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strline = dtrow(dtcol)
                    Exit For
                End If
            Next
            ' Leaves the outer loop after the first row, so a key stored more than once only ever
            ' yields its first value.
            Exit For
        Next
        ' Empties the table so the next Fill does not add rows after the previous result, which
        ' would otherwise still be the first row read.
        ds1.Rows.Clear()
        Dim da22 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_prot' ", Connection)
        da22.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strproto = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' The same counters text is appended after the Vlan block and after every port block.
        commonintstatus = tmpintcont()
        strfasteth_linestate = fnd_fastethlinestate()
        strfasteth_protstate = fnd_fastethprotstate()
        strfasteth_dtype = fnd_fasteth_duplextype()
        strfasteth_speed = fnd_fasteth_speed()
        ' The addresses come back in port order, so index ctr gives both the address and the "bia"
        ' value for port ctr+1.
        strfasteth_macaddress = fetchportaddr()
        ctrports = 1
        verstr = "Vlan 1 is " & strline & " , line protocol is " & strproto & vbCrLf & " Hardware is CPU Interface, address is 0005.7428.6123 (bia  0005.7428.6123)" & vbCrLf _
        & " MTU 1500 bytes, BW 1000000 Kbit, DLY 10 usec," & vbCrLf _
        & "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf & " Auto-duplex, Auto-speed" & vbCrLf & commonintstatus & vbCrLf
        ports = verstr
        ' The bound comes from the line-state array (11, so 12 passes). The other four arrays are
        ' indexed with the same ctr and must be at least as long.
        For ctr = 0 To UBound(strfasteth_linestate)
            ' ctrports runs one ahead of ctr, so pass 0 prints FastEthernet0/1 using element 0 of
            ' every array. A port with no stored value prints an empty field, because & treats
            ' Nothing as "".
            strportdetails = "FastEthernet0/" & ctrports & " is " & strfasteth_linestate(ctr) & " , line protocol is " & strfasteth_protstate(ctr) & vbCrLf &
              " Hardware is Fast Ethernet, address is  " & strfasteth_macaddress(ctr) &
              " (bia " & strfasteth_macaddress(ctr) & ")" & vbCrLf &
              " MTU 1500 bytes, BW 10000 Kbit, DLY 1000 usec," & vbCrLf &
              "    reliability 255/255, txload 1/255, rxload 1/255" & vbCrLf & strfasteth_dtype(ctr) & " -duplex ," & strfasteth_speed(ctr) & " -speed" & vbCrLf & commonintstatus
            intportstatus = intportstatus & strportdetails
            ctrports = ctrports + 1
        Next
        ports = ports & intportstatus
        buffer1 = ports & vbCrLf

    End Sub

    ''' <summary>
    ''' Returns the stored speed for ports 0/1 to 0/12, read one query per port.
    ''' </summary>
    Private Function fnd_fasteth_speed() As String()
        ' Declared with upper bound 11, giving the 12 slots 0 to 11 that the loop below fills.
        Dim strfast_speed(11) As String
        Dim chkstr As String
        Dim ctr As Integer
        Dim ctr1 As Integer
        Dim dss As New DataTable
        ctr1 = 1
        ctr = 0
        Do
            ' ctr1 is always ctr+1, so slot 0 is read from the key FastEthernet0/1_speed and slot
            ' 11 from FastEthernet0/12_speed.
            chkstr = "FastEthernet0/" & ctr1 & "_speed"
            Dim da4 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & chkstr & "' ", Connection)
            da4.Fill(dss)
            For Each dr As Global.System.Data.DataRow In dss.Rows
                For Each dc As Global.System.Data.DataColumn In dss.Columns
                    If StrComp(dc.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                        strfast_speed(ctr) = dr(dc)
                        Exit For
                    End If
                Next
                Exit For
            Next
            ctr1 = ctr1 + 1
            ' Clears the rows before the next port so that port's Fill result becomes the first
            ' row.
            dss.Rows.Clear()
            ctr = ctr + 1
        Loop Until ctr > 11
        fnd_fasteth_speed = strfast_speed
    End Function

    ''' <summary>
    ''' Gives a fixed list of 12 addresses, ordered to line up with the port arrays. They are not
    ''' read from the table.
    ''' </summary>
    Private Function fetchportaddr() As String()
        Dim straddr() As String = New String() {"0005.6231.2512", "0005.3287.1045", "0005.6213.5612", "0005.8123.4578", "0005.7946.4876", "0005.8475.2548", "0005.2987.9871", "0005.4894.2187", "0005.8974.3014", "0005.6710.9127", "0005.7732.8847", "0005.6698.4475"}
        fetchportaddr = straddr
    End Function

    ''' <summary>
    ''' Same 12-port lookup as fnd_fasteth_speed, but using the _dtype keys. The values are printed
    ''' before " -duplex".
    ''' </summary>
    Private Function fnd_fasteth_duplextype() As String()
        Dim strfast_dty(11) As String
        Dim chkstr As String
        Dim ctr As Integer
        Dim ctr1 As Integer
        Dim dss As New DataTable
        ctr1 = 1
        ctr = 0
        Do
            chkstr = "FastEthernet0/" & ctr1 & "_dtype"
            Dim da4 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & chkstr & "' ", Connection)
            da4.Fill(dss)
            For Each dr As Global.System.Data.DataRow In dss.Rows
                For Each dc As Global.System.Data.DataColumn In dss.Columns
                    If StrComp(dc.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                        strfast_dty(ctr) = dr(dc)
                        Exit For
                    End If
                Next
                Exit For
            Next
            ctr1 = ctr1 + 1
            dss.Rows.Clear()
            ctr = ctr + 1
        Loop Until ctr > 11
        fnd_fasteth_duplextype = strfast_dty
    End Function

    ''' <summary>
    ''' Same 12-port lookup using the _prot keys, which supply each port's line protocol state.
    ''' </summary>
    Private Function fnd_fastethprotstate() As String()
        Dim strfastproto(11) As String
        Dim chkstr As String
        Dim ctr As Integer
        Dim ctr1 As Integer
        Dim dss As New DataTable
        ctr1 = 1
        ctr = 0
        Do
            chkstr = "FastEthernet0/" & ctr1 & "_prot"
            Dim da4 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & chkstr & "' ", Connection)
            da4.Fill(dss)
            For Each dr As Global.System.Data.DataRow In dss.Rows
                For Each dc As Global.System.Data.DataColumn In dss.Columns
                    If StrComp(dc.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                        strfastproto(ctr) = dr(dc)
                        Exit For
                    End If
                Next
                Exit For
            Next
            ctr1 = ctr1 + 1
            dss.Rows.Clear()
            ctr = ctr + 1
        Loop Until ctr > 11
        fnd_fastethprotstate = strfastproto
    End Function

    ''' <summary>
    ''' Same 12-port lookup using the _line keys. The length of its result sets how many port blocks
    ''' disp_switchintdet prints.
    ''' </summary>
    Private Function fnd_fastethlinestate() As String()
        Dim strfastline(11) As String
        Dim chkstr As String
        Dim ctr As Integer
        Dim ctr1 As Integer
        Dim dss As New DataTable
        ctr1 = 1
        ctr = 0
        Do
            chkstr = "FastEthernet0/" & ctr1 & "_line"
            Dim da4 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & chkstr & "' ", Connection)
            da4.Fill(dss)
            For Each dr As Global.System.Data.DataRow In dss.Rows
                For Each dc As Global.System.Data.DataColumn In dss.Columns
                    If StrComp(dc.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                        strfastline(ctr) = dr(dc)
                        Exit For
                    End If
                Next
                Exit For
            Next
            ctr1 = ctr1 + 1
            dss.Rows.Clear()
            ctr = ctr + 1
        Loop Until ctr > 11

        fnd_fastethlinestate = strfastline
    End Function

    ''' <summary>
    ''' Returns a fixed block of encapsulation, queue and counter lines. Each line ends in vbCrLf,
    ''' so callers can append it straight after their own last line.
    ''' </summary>
    Private Function tmpintcont() As String
        Dim tempbuf As String
        tempbuf = " Encapsulation ARPA, loopback not set" & vbCrLf _
      & " ARP type: ARPA, ARP Timeout 04:00:00" & vbCrLf _
      & " Last input 02:29:44, output never, output hang never" & vbCrLf _
      & " Last clearing of ""show interface""counters never" & vbCrLf _
      & " Input queue: 0/75/0/0 (size/max/drops/flushes); Total output drops: 0" & vbCrLf _
      & " Queueing strategy: fifo" & vbCrLf _
      & " Output queue :0/40 (size/max)" & vbCrLf _
      & " 5 minute input rate 0 bits/sec, 0 packets/sec" & vbCrLf _
      & " 5 minute output rate 0 bits/sec, 0 packets/sec" & vbCrLf _
      & "     269 packets input, 71059 bytes, 0 no buffer" & vbCrLf _
      & "     Received 6 broadcasts, 0 runts, 0 giants, 0 throttles" & vbCrLf _
      & "     0 input errors, 0 CRC, 0 frame, 0 overrun, 0 ignored" & vbCrLf _
      & "     7290 packets output, 429075 bytes, 0 underruns" & vbCrLf _
      & "     0 output errors, 3 interface resets" & vbCrLf _
      & "     0 output buffer failures, 0 output buffers swapped out" & vbCrLf
        tmpintcont = tempbuf
    End Function

    ''' <summary>
    ''' Writes the switchport details for one port to buffer1. pnum is pasted directly after
    ''' "FastEthernet", so it must carry the slot prefix: "0/3" reads FastEthernet0/3_trunk_opmode
    ''' and prints "Name: Fa0/3".
    ''' </summary>
    Private Sub disp_switch_portdet(ByVal pnum As Object)
        Dim ds1 As New DataTable
        Dim strporttype As String = ""
        Dim str As String = ""
        Dim strportstate As String

        strportstate = "FastEthernet" & pnum & "_trunk_opmode"
        ' OleDb binds "?" parameters by position, so the name given to AddWithValue plays no part
        ' in the match.
        Dim da134 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da134.SelectCommand.Parameters.AddWithValue("@Config_Variable", strportstate)
        da134.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strporttype = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Cleared so the administrative-mode query that follows reads its own row and not the
        ' operational-mode row.
        ds1.Rows.Clear()

        strportstate = "FastEthernet" & pnum & "_trunk_admode"
        Dim da12 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da12.SelectCommand.Parameters.AddWithValue("@Config_Variable", strportstate)
        da12.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    str = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Administrative mode comes from _trunk_admode and operational mode from _trunk_opmode.
        ' Every other line is fixed text, and a missing value prints as an empty field.
        buffer1 = "Name: Fa" & pnum & vbCrLf & "Switchport: Enabled" & vbCrLf & "Administrative mode: " & str & vbCrLf _
            & "Operational mode: " & strporttype & vbCrLf & "Administrative Trunking Encapsulation: dot1q" & vbCrLf _
            & "Negotiation of Trunking: On" & vbCrLf & "Access Mode VLAN: 1 (default)" & vbCrLf & "Trunking Native Mode VLAN: 1 (default)" & vbCrLf _
            & "Trunking VLANs Enabled: ALL" & vbCrLf & "Pruning VLANs Enabled: 2-1001" & vbCrLf & "Protected: false" & vbCrLf & "Voice vlan: none (Inactive)" & vbCrLf _
            & "Appliance trust: none" & vbCrLf

    End Sub

    ''' <summary>
    ''' Replaces buffer1 with fixed version text. Nothing here is read from the table.
    ''' </summary>
    Private Sub disp_switch_versdet()
        buffer1 = "Cisco Internetwork Operating System Software" & vbCrLf _
              & "IOS (tm) C2960S-24PS-L Software (C2960S-24PS-L-I6Q4L2-M) , Version 12.2, RELEASE SOFTWARE" & vbCrLf _
              & "Copyright (c) 2004-2007 by Cisco System Inc." & vbCrLf _
              & "ROM: Bootstrap program is C2960S-24PS-L boot loader" & vbCrLf _
              & "Switch uptime is 2 minutes" & vbCrLf _
              & "System image file is ""flash:C2960S-24PS-L.bin""" & vbCrLf _
              & "Cisco WS-C2960S-24 (RC32300) processor (revision L0) woth 20957K bytes of memory." & vbCrLf _
              & "Last reset from system-reset" & vbCrLf _
              & "12 FastEthernet/IEEE 802.3 interface(s)" & vbCrLf _
              & "32K bytes of non-volatile configuration memory." & vbCrLf _
              & "Base ethernet MAC Address: 00:0A:42:C1:8A:3D" & vbCrLf _
              & "Model number: WS-C2960S-24PS-L-12" & vbCrLf _
              & "Configuration register is 0xF" & vbCrLf
    End Sub

    ''' <summary>
    ''' Writes the trunk summary to buffer1. It builds four column sections side by side, adds a row
    ''' to each one for every port whose operational mode is "trunk", and joins the sections at the
    ''' end.
    ''' </summary>
    Private Sub disp_switcginterfacetrunkdet()
        Dim ctr As Integer
        Dim str, strven, spvalueveri, spvalue As String
        Dim ds1 As New DataTable
        str = ""
        spvalueveri = ""
        spvalue = ""
        ' The first section starts in buffer1 itself, while the other three are kept in local
        ' strings until the final join.
        buffer1 = "Port    Mode    Enacpsulation    Status    Native vlan"
        str = "Port    vlans allowed on trunk"
        spvalueveri = "Port    vlans allowed and active in management domain "
        spvalue = "Port    vlans in spanning tree forwarding state and not pruned"

        For ctr = 1 To 12
            ' int_port is not declared here, so this assignment also changes that shared variable.
            ' It holds the key of the last port checked, FastEthernet0/12_trunk_opmode, once the
            ' loop ends.
            int_port = "FastEthernet0/" & ctr & "_trunk_opmode"
            Dim da As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
            da.Fill(ds1)
            For Each dtrow As Global.System.Data.DataRow In ds1.Rows
                For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                    If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                        ' Only a value equal to "trunk" adds rows. Any other mode, or a port with
                        ' no stored value, is left out of all four sections.
                        If CStr(dtrow(dtcol)) = "trunk" Then
                            strven = "fa0/" & ctr
                            ' Pads the port name to 8 characters: "fa0/1" (5 characters) gets 3
                            ' spaces and "fa0/10" (6 characters) gets 2. "802.1q" (6 characters)
                            ' is followed by 11 spaces.
                            buffer1 &= vbCrLf & strven & Space(8 - Len(strven)) & "on      802.1q" & Space(17 - Len("802.1q")) & "trunking      1"
                            str &= vbCrLf & strven & Space(8 - Len(strven)) & "1-4094"
                            spvalueveri &= vbCrLf & strven & Space(8 - Len(strven)) & "1"
                            spvalue &= vbCrLf & strven & Space(8 - Len(strven)) & "1"
                        End If
                        ' Stops checking columns after the device's column, whether or not the
                        ' port was a trunk.
                        Exit For
                    End If
                Next
                Exit For
            Next
            ds1.Rows.Clear()
        Next
        ' Joins the sections with blank lines between them. With no trunk ports, only the four
        ' header lines are printed.
        buffer1 &= vbCrLf & vbCrLf & str & vbCrLf & vbCrLf & spvalueveri & vbCrLf & vbCrLf & spvalue & vbCrLf
    End Sub

    ''' <summary>
    ''' Writes a running configuration to buffer1 in this order: global header, then the 12
    ''' FastEthernet interface blocks, then the Vlan 1, gateway, banner and line sections.
    ''' </summary>
    Private Sub disp_switch_running_config()
        Dim strhostname As String = ""
        Dim strvlaninftmp As String = ""
        Dim strip_address As String = ""
        Dim strdec_mask As String = ""
        Dim strvlan_shutdown As String = ""
        Dim strintdet As String = ""
        Dim ctr As Integer
        Dim strport As String = ""
        Dim stroutval As String
        Dim ds1 As System.Data.DataTable = New DataTable
        Dim strswitchport_det As String = ""
        Dim strbannerdet As String
        Dim strdefgatewaydet As String
        Dim strconsolepass As String
        Dim strvtypass As String
        Dim strsecanden As String
        ' The banner, gateway, console, vty and enable/secret text come from helper functions, and
        ' the code uses that text unchanged apart from the banner and gateway wrapping below.
        strbannerdet = fetch_bannerdet()
        strdefgatewaydet = fetch_defgatewaydet()
        strconsolepass = fetchlineconsolpass1()
        strvtypass = fetch_linevtypass()
        strsecanden = fetchenandsecretpass()
        ' A banner that is empty or "Unassigned" is dropped, leaving just an empty line in the
        ' output. Otherwise "Hi" becomes "banner motd # Hi #".
        If strbannerdet <> "" And strbannerdet <> "Unassigned" Then
            strbannerdet = "banner motd # " & strbannerdet & " #"
        Else
            strbannerdet = ""
        End If
        If strdefgatewaydet <> "" And strdefgatewaydet <> "Unassigned" Then
            strdefgatewaydet = "ip default-gateway " & strdefgatewaydet
        Else
            strdefgatewaydet = ""
        End If

        Dim da As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        da.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strhostname = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        ds1.Rows.Clear()
        ' The Vlan 1 address, mask and shutdown text are read from the FastEthernet1_ keys, the
        ' same prefix disp_switchintdet uses for the Vlan line and protocol.
        Dim da1 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        da1.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strip_address = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        ds1.Rows.Clear()

        Dim da12 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        da12.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strdec_mask = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next
        ds1.Rows.Clear()

        Dim da2 As New System.Data.OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_shutdown' ", Connection)
        da2.Fill(ds1)
        For Each dtrow As Global.System.Data.DataRow In ds1.Rows
            For Each dtcol As Global.System.Data.DataColumn In ds1.Columns
                If StrComp(dtcol.ColumnName.ToString, deviceused, CompareMethod.Text) = 0 Then
                    strvlan_shutdown = dtrow(dtcol)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' The hostname and the enable/secret text each appear on their own line inside the fixed
        ' global header.
        strvlaninftmp = "Building configuration..." & vbCrLf & "Current configuration:" & vbCrLf _
        & "!" & vbCrLf & "Version 12.1" & vbCrLf & "no service pad" & vbCrLf _
        & "service timestamps debug uptime" & vbCrLf _
        & "service timestamps log uptime" & vbCrLf & "no service password-encryption!" & vbCrLf _
        & "HostName" & vbCrLf & strhostname & vbCrLf & "!" & vbCrLf _
        & strsecanden & vbCrLf & "!" & vbCrLf & "ip subnet - zero" & vbCrLf _
        & "!" & vbCrLf & "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf _
        & "!" & vbCrLf & "spanning-tree extend system-id" & vbCrLf & "!" & vbCrLf & "!" & vbCrLf

        ' Ports 1 to 12 are passed to fetch_switchportdet as plain numbers, and each returned text
        ' is placed between the interface line and the "!" separator.
        For ctr = 1 To 12
            strport = fetch_switchportdet(ctr)
            strswitchport_det = "interface FastEthernet0/" & ctr & vbCrLf & "no ip address" & vbCrLf & strport & vbCrLf & "!" & vbCrLf
            strintdet &= strswitchport_det
        Next
        ' The address and mask values are printed on their own lines, after the "ip address" and
        ' "mask address" lines, rather than on the same line.
        stroutval = "interface Vlan 1" & vbCrLf & "ip address" & vbCrLf & strip_address & vbCrLf & "mask address" & vbCrLf & strdec_mask & vbCrLf _
            & "no ip route-cache" & vbCrLf & strvlan_shutdown & vbCrLf & "!" & vbCrLf & strdefgatewaydet & vbCrLf _
            & "ip classless" & vbCrLf & "no ip http server" & vbCrLf & strbannerdet & vbCrLf & "!" & vbCrLf _
             & "!" & vbCrLf & strconsolepass & vbCrLf & "line aux 0" & vbCrLf & strvtypass & vbCrLf & "!" & vbCrLf _
           & "no scheduler allocate" & vbCrLf & "end"
        ' The Vlan block is appended after the port blocks, and the result is then appended after
        ' the header, which gives the final order header, ports, Vlan.
        strintdet &= stroutval
        strvlaninftmp &= strintdet
        buffer1 = strvlaninftmp & vbCrLf

    End Sub
End Module
