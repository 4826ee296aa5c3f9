' Handles simulated switch CLI commands: traceroute and telnet, plus VLAN, interface-VLAN, PoE and
' STP configuration. Every routine reads its arguments from the shared commands array by word
' position and uses the shared open connection con. Traceroute and telnet either use commands(1)
' directly as an address or, when ping_host is set, turn it into a device name and try that
' device's host addresses in turn. The configuration routines first look up the current device's
' dev_num from dev_names by system_device, then insert or update rows in the *_temp tables. Most
' of them finish by calling a routine that writes the change out to a configuration file.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Partial Public Class frmswitchsim
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reports a traceroute result by setting cmd_status only on failure. When ping_host is set,
    ''' commands(1) is matched against column 1 of user_System_devices_map, and the device name from
    ''' column 0 is passed to find_host_ips. Those addresses are tried with route_trace until one
    ''' succeeds.
    ''' </summary>
    Private Sub condto_check_traceroutecommand()
        Dim res As Boolean = False, str_devicename As String, des_hosts() As String, devres As OleDbDataReader
        ' Clearing des_ip lets the failure message fall back to commands(1) when no address was
        ' ever tried.
        des_ip = ""
        If ping_host Then
            str_devicename = ""
            ' The dev_names row count sets how many rows of user_System_devices_map are scanned,
            ' so the map must have at least that many rows.
            Dim devcmd As New OleDbCommand("select count(dev_name) from dev_names", con)
            devres = devcmd.ExecuteReader()
            Dim num_row As Integer = 0
            If devres.HasRows Then
                devres.Read()
                ' A count query returns one row; if it somehow returns none, num_row stays 0 and
                ' the scan below is skipped.
                num_row = devres(0)
            End If
            devres.Close()
            ' The first matching row wins. For example, with num_row = 3 and a match at row 1, row
            ' 2 is never checked.
            For i As Integer = 0 To num_row - 1
                If user_System_devices_map(i, 1) = commands(1) Then
                    str_devicename = user_System_devices_map(i, 0)
                    Exit For
                End If
            Next
            If str_devicename <> "" Then
                des_hosts = find_host_ips(str_devicename)
                ' Index 0 of des_hosts is skipped. If find_host_ips returns an array whose upper
                ' bound is 0, no address is tried, res stays False and the message uses
                ' commands(1).
                For k As Integer = 1 To UBound(des_hosts)
                    des_ip = des_hosts(k)
                    res = route_trace(des_ip)
                    If res = True Then
                        Exit For
                    End If
                Next
            End If
        Else
            des_ip = commands(1)
            res = route_trace(des_ip)
        End If
        ' After a failed loop, des_ip holds the last address tried, so the message names that
        ' address rather than the typed name.
        If res = False Then
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the traceroute logic but calls route_telnet, always passing commands(1), while
    ''' des_ip is updated before each call. On success it sets cmd_status to a "Trying" line and
    ''' starts the telnet display state.
    ''' </summary>
    Private Sub condto_check_telnetcommand()
        telnet_res_display = False
        des_ip = ""
        ' res is not initialised here. A VB Boolean defaults to False, so when no device or host
        ' is found the failure branch runs.
        Dim res As Boolean, str_devicename As String, des_hosts() As String, devres As OleDbDataReader
        If ping_host Then
            str_devicename = ""
            Dim devcmd As New OleDbCommand("select count(dev_name) from dev_names", con)
            devres = devcmd.ExecuteReader()
            Dim num_row As Integer = 0
            If devres.HasRows Then
                devres.Read()
                num_row = devres(0)
            End If
            devres.Close()
            For i As Integer = 0 To num_row - 1
                If user_System_devices_map(i, 1) = commands(1) Then
                    str_devicename = user_System_devices_map(i, 0)
                    Exit For
                End If
            Next
            If str_devicename <> "" Then
                des_hosts = find_host_ips(str_devicename)
                For k As Integer = 1 To UBound(des_hosts)
                    des_ip = des_hosts(k)
                    res = route_telnet(commands(1))
                    If res = True Then
                        Exit For
                    End If
                Next
            End If
        Else
            des_ip = commands(1)
            res = route_telnet(commands(1))
        End If
        If res = False Then
            If des_ip <> "" Then
                cmd_status = "Trying " & des_ip & vbCrLf & "% Destination unreachable; gateway or host down"
            Else
                cmd_status = "Trying " & commands(1) & vbCrLf & "% Destination unreachable; gateway or host down"
            End If
        Else
            cmd_status = "Trying " & des_ip
            telnet_res_display = True
            tel_dot_num = 0
            ' Rnd returns a value in [0,1), so 5*Rnd()+1 lies in [1,6) and Int gives a whole
            ' number from 1 to 5. For example, Rnd = 0.73 gives Int(4.65) = 4.
            tel_dot_max = Int(5 * Rnd() + 1)
            ' The dot counters are reset before the timer is enabled, so its ticks start from a
            ' fresh count for this telnet.
            tmrPingDisplay.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Applies a "vlan &lt;name&gt; &lt;keyword&gt; &lt;value&gt;" command, with commands(1) as the
    ''' VLAN name, commands(2) as the keyword and commands(3) as the value. Each keyword maps to one
    ''' column of vlan_details_temp, which is inserted for a new name or updated for an existing
    ''' one. The vlan-id branch also refreshes the STP/VLAN interface table.
    ''' </summary>
    Private Sub procto_insert_vlandet()
        Dim devres As OleDbDataReader, dev_num As Integer
        ' Read's result is not checked, so system_device must exist in dev_names; otherwise
        ' reading column 0 raises an exception.
        Dim dev_cmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        dev_cmd.Parameters.AddWithValue("?", system_device)
        devres = dev_cmd.ExecuteReader
        devres.Read()
        dev_num = devres(0)
        devres.Close()
        If commands(1) <> "" And commands(2) = "vlan-id" Then
            ' check_vlanname_exists decides between inserting a new row and updating an existing
            ' one. Updates match only rows whose dev_ref is this device.
            If check_vlanname_exists(commands(1)) = False Then
                ' dev_num is concatenated into the SQL as an integer, and the other values are
                ' positional "?" parameters. OleDb binds parameters by the order of AddWithValue,
                ' not by name, so the insert adds the name first and then the value.
                Dim vlancmd As New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_id,dev_ref)values(?,?," & dev_num & ")", con)
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.ExecuteNonQuery()
            Else
                ' In the updates the value placeholder comes before the name placeholder, so the
                ' parameters are added in the reverse order from the insert.
                Dim vlancmd As New OleDbCommand("update vlan_details_temp set vlan_id=? where vlan_name=? and dev_ref=" & dev_num, con)
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.ExecuteNonQuery()
            End If
            'insert into vlan_stpinterfaceobject_temp vlan and respective interfaces associated with them
            insertvlandet_tovstptable()
        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            If check_vlanname_exists(commands(1)) = False Then
                Dim vlancmd As New OleDbCommand("insert into vlan_details_temp(vlan_name,primary_vlanname,dev_ref)values(?,?," & dev_num & ")", con)
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.ExecuteNonQuery()
            Else
                Dim vlancmd As New OleDbCommand("update vlan_details_temp set primary_vlanname=? where vlan_name=? and dev_ref=" & dev_num, con)
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "description" Then
            If check_vlanname_exists(commands(1)) = False Then
                Dim vlancmd As New OleDbCommand("insert into vlan_details_temp(vlan_name,description,dev_ref)values(?,?," & dev_num & ")", con)
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.ExecuteNonQuery()
            Else
                Dim vlancmd As New OleDbCommand("update vlan_details_temp set description=? where vlan_name=? and dev_ref=" & dev_num, con)
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            If check_vlanname_exists(commands(1)) = False Then
                Dim vlancmd As New OleDbCommand("insert into vlan_details_temp(vlan_name,mac_table_aging,dev_ref)values(?,?," & dev_num & ")", con)
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.ExecuteNonQuery()
            Else
                Dim vlancmd As New OleDbCommand("update vlan_details_temp set mac_table_aging=? where vlan_name=? and dev_ref=" & dev_num, con)
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            If check_vlanname_exists(commands(1)) = False Then
                Dim vlancmd As New OleDbCommand("insert into vlan_details_temp(vlan_name,l3interface,dev_ref)values(?,?," & dev_num & ")", con)
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.ExecuteNonQuery()
            Else
                Dim vlancmd As New OleDbCommand("update vlan_details_temp set l3interface=? where vlan_name=? and dev_ref=" & dev_num, con)
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.ExecuteNonQuery()
            End If
        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            If check_vlanname_exists(commands(1)) = False Then
                Dim vlancmd As New OleDbCommand("insert into vlan_details_temp(vlan_name,vlan_range,dev_ref)values(?,?," & dev_num & ")", con)
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.ExecuteNonQuery()
            Else
                Dim vlancmd As New OleDbCommand("update vlan_details_temp set vlan_range=? where vlan_name=? and dev_ref=" & dev_num, con)
                vlancmd.Parameters.AddWithValue("?", commands(3))
                vlancmd.Parameters.AddWithValue("?", commands(1))
                vlancmd.ExecuteNonQuery()
            End If
        End If
        ' Runs even when commands(2) matched none of the keywords, so the file is rewritten after
        ' every vlan command.
        proctosave_vlandet_tofile()
    End Sub
    ''' <summary>
    ''' Applies interface-level commands for the device. When commands(6) is "vlan" and commands(8)
    ''' is given, interface commands(1) is inserted or updated in vlan_interfacedet_temp with that
    ''' VLAN. A port-mode command sets commands(7) on the device's VLAN rows. Hold-time up/down
    ''' commands are handed to update_interface_details_table.
    ''' </summary>
    Private Sub update_vlan_detailstable()
        Dim devres As OleDbDataReader, dev_num As Integer
        Dim devcmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        devcmd.Parameters.AddWithValue("?", system_device)
        devres = devcmd.ExecuteReader()
        devres.Read()
        dev_num = devres.Item(0)
        devres.Close()
        If commands(6) = "vlan" And commands(8) <> "" Then
            Dim vlancmd As New OleDbCommand("select * from vlan_interfacedet_temp where int_name=? and dev_ref=?", con)
            vlancmd.Parameters.AddWithValue("?", commands(1))
            vlancmd.Parameters.AddWithValue("?", dev_num)
            devres = vlancmd.ExecuteReader
            ' The reader is still open while the insert or update runs on the same connection; it
            ' is closed only after the branch finishes.
            If Not devres.HasRows Then
                devres.Read()
                Dim intervmd As New OleDbCommand("insert into vlan_interfacedet_temp(int_name,vlan_name,dev_ref) values(?,?," & dev_num & ")", con)
                intervmd.Parameters.AddWithValue("?", commands(1))
                intervmd.Parameters.AddWithValue("?", commands(8))
                intervmd.ExecuteNonQuery()
            Else
                Dim intervmd As New OleDbCommand("update vlan_interfacedet_temp set vlan_name=? where int_name=? and dev_ref=" & dev_num, con)
                intervmd.Parameters.AddWithValue("?", commands(8))
                intervmd.Parameters.AddWithValue("?", commands(1))
                intervmd.ExecuteNonQuery()
            End If
            devres.Close()
        ElseIf commands(6) = "port-mode" Then
            ' No VLAN or interface is named in the filter, so every vlan_details_temp row of this
            ' device gets the same port_mode.
            Dim vlancmd As New OleDbCommand("update vlan_details_temp set port_mode=? where dev_ref=" & dev_num, con)
            vlancmd.Parameters.AddWithValue("?", commands(7))
            vlancmd.ExecuteNonQuery()
        ElseIf commands(2) = "hold-time" And commands(3) = "up" And commands(5) = "down" Then
            update_interface_details_table(commands(1))
        End If
        ' In the port-mode and hold-time branches, devres is the device-lookup reader already
        ' closed above. Closing a closed OleDbDataReader has no effect.
        devres.Close()
    End Sub
    ''' <summary>
    ''' Applies PoE commands in two independent blocks. The first updates poe_intdetails_temp for
    ''' one interface or for all of the device's interfaces. The second inserts or updates the
    ''' device's single poe_details_temp row for guard-band or management. The change is then
    ''' written to the configuration file.
    ''' </summary>
    Private Sub update_poetable()
        Dim devcmd As OleDbCommand, devres As OleDbDataReader, dev_num As Integer, poecmd As OleDbCommand, poeres As OleDbDataReader
        Dim poe_management As String = "class"
        devcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        devcmd.Parameters.AddWithValue("?", system_device)
        devres = devcmd.ExecuteReader()
        devres.Read()
        dev_num = devres(0)
        devres.Close()
        ' This block does not look at commands(1); it changes data only when commands(3) is
        ' maximum-power, priority or disable, with commands(4) as the value.
        If commands(2) = "all" Then
            If commands(3) = "maximum-power" Then
                ' Only existing poe_intdetails_temp rows are updated; nothing is inserted here.
                ' This table is keyed by dev_num, while poe_details_temp uses dev_ref.
                poecmd = New OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & dev_num, con)
                poecmd.Parameters.AddWithValue("?", commands(4))
                poecmd.ExecuteNonQuery()
            ElseIf commands(3) = "priority" Then
                poecmd = New OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & dev_num, con)
                poecmd.Parameters.AddWithValue("?", commands(4))
                poecmd.ExecuteNonQuery()
            ElseIf commands(3) = "disable" Then
                ' "disable" takes no value word; it writes the literal false to int_status.
                poecmd = New OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & dev_num, con)
                poecmd.ExecuteNonQuery()
            End If
        Else
            If commands(3) = "maximum-power" Then
                poecmd = New OleDbCommand("update poe_intdetails_temp set max_power=? where dev_num=" & dev_num & " and int_name=?", con)
                poecmd.Parameters.AddWithValue("?", commands(4))
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            ElseIf commands(3) = "priority" Then
                poecmd = New OleDbCommand("update poe_intdetails_temp set priority=? where dev_num=" & dev_num & " and int_name=?", con)
                poecmd.Parameters.AddWithValue("?", commands(4))
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            ElseIf commands(3) = "disable" Then
                poecmd = New OleDbCommand("update poe_intdetails_temp set int_status=false where dev_num=" & dev_num & " and int_name=?", con)
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            End If
        End If
        If commands(1) = "guard-band" Then
            ' guard_band and poemanage are shared fields, set here as well as in the save routine.
            guard_band = commands(2)
            poecmd = New OleDbCommand("select * from poe_details_temp where dev_ref=" & dev_num, con)
            poeres = poecmd.ExecuteReader()
            ' The select is only used to test whether the device already has a PoE row, deciding
            ' between update and insert.
            If poeres.HasRows Then
                poecmd = New OleDbCommand("update poe_details_temp set poe_guardband=? where dev_ref=" & dev_num, con)
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            Else
                ' A row first created by a guard-band command gets poe_management from the local
                ' default "class". A row first created by management gets no guard band.
                poecmd = New OleDbCommand("insert into poe_details_temp(poe_guardband,poe_management,dev_ref) values(?,'" & poe_management & "'," & dev_num & ")", con)
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            End If
            poeres.Close()
        ElseIf commands(1) = "management" Then
            poemanage = commands(2)
            poecmd = New OleDbCommand("select * from poe_details_temp where dev_ref=" & dev_num, con)
            poeres = poecmd.ExecuteReader()
            If poeres.HasRows Then
                poecmd = New OleDbCommand("update poe_details_temp set poe_management=? where dev_ref=" & dev_num, con)
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            Else
                poecmd = New OleDbCommand("insert into poe_details_temp(poe_management,dev_ref) values(?," & dev_num & ")", con)
                poecmd.Parameters.AddWithValue("?", commands(2))
                poecmd.ExecuteNonQuery()
            End If
            poeres.Close()
        End If
        ' Runs whether or not any branch above changed data.
        save_poedetailsto_conffile()
    End Sub
    ''' <summary>
    ''' Builds a nested "poe { ... }" text block for the current command and writes it to
    ''' config_stmt.txt. For commands(1..4) = interface, ge-0/0/1, priority, high it produces "poe
    ''' {" indented 5 spaces, "interface ge-0/0/1{" indented 10, "priority = high" indented 15, then
    ''' closing braces indented 10 and 5.
    ''' </summary>
    Private Sub save_poedetailsto_conffile()
        Dim file_num As Integer, poe_cmds As String
        file_num = FreeFile()
        ' The return value of function_toretdevicenumber is not used here.
        function_toretdevicenumber(system_device)
        poe_cmds = Space(5) & "poe {" & vbCrLf
        If commands(1) = "guard-band" Then
            guard_band = commands(2)
            poe_cmds = poe_cmds & Space(10) & "guard-band = " & commands(2) & vbCrLf & Space(5) & "}"
        ElseIf commands(1) = "management" Then
            poemanage = commands(2)
            poe_cmds = poe_cmds & Space(10) & "management = " & commands(2) & vbCrLf & Space(5) & "}"
        ElseIf commands(1) = "interface" And commands(2) = "all" Then
            If commands(3) = "maximum-power" Then
                poe_cmds = poe_cmds & Space(10) & "interface all{" & vbCrLf & Space(15) & "maximum-power = " & commands(4) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            ElseIf commands(3) = "priority" Then
                poe_cmds = poe_cmds & Space(10) & "interface all{" & vbCrLf & Space(15) & "priority = " & commands(4) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            ElseIf commands(3) = "disable" Then
                ' For disable, the keyword in commands(3) is itself written as the value, giving
                ' "int_status = disable".
                poe_cmds = poe_cmds & Space(10) & "interface all{" & vbCrLf & Space(15) & "int_status = " & commands(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            End If
        ElseIf commands(1) = "interface" And commands(2) <> "all" Then
            If commands(3) = "maximum-power" Then
                poe_cmds = poe_cmds & Space(10) & "interface " & commands(2) & "{" & vbCrLf & Space(15) & "maximum-power = " & commands(4) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            ElseIf commands(3) = "priority" Then
                poe_cmds = poe_cmds & Space(10) & "interface " & commands(2) & "{" & vbCrLf & Space(15) & "priority = " & commands(4) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            ElseIf commands(3) = "disable" Then
                poe_cmds = poe_cmds & Space(10) & "interface " & commands(2) & "{" & vbCrLf & Space(15) & "int_status = " & commands(3) & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            End If
        End If
        ' OpenMode.Output truncates the file, so config_stmt.txt holds only the most recent PoE
        ' statement.
        FileOpen(file_num, gstrpath & "\config_stmt.txt", OpenMode.Output)
        ' PrintLine adds a line break after the block.
        PrintLine(file_num, poe_cmds)
        FileClose(file_num)
    End Sub
    ''' <summary>
    ''' Applies spanning-tree commands. Device-wide settings in commands(2) update stp_details_temp,
    ''' matched by device name rather than number. Per-interface settings insert or update
    ''' stp_interfacedet_temp by interface name and dev_num. "interface all" is handed to
    ''' updateallstp_interfaces, and the result is saved through save_stptable_dettoconffile.
    ''' </summary>
    Private Sub update_stptable()
        Dim devcmd As OleDbCommand, devres As OleDbDataReader, dev_num As Integer, stpcmd As OleDbCommand
        devcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        devcmd.Parameters.AddWithValue("?", system_device)
        devres = devcmd.ExecuteReader()
        devres.Read()
        dev_num = devres(0)
        devres.Close()
        If commands(2) = "bridge-priority" Then
            ' These device-wide settings are update-only, so the device must already have a
            ' stp_details_temp row for them to take effect.
            stpcmd = New OleDbCommand("update stp_details_temp set bridge_priority=? where dev_name=?", con)
            stpcmd.Parameters.AddWithValue("?", commands(3))
            stpcmd.Parameters.AddWithValue("?", system_device)
            stpcmd.ExecuteNonQuery()
        ElseIf commands(2) = "forward-delay" Then
            stpcmd = New OleDbCommand("update stp_details_temp set forward_delay=? where dev_name=?", con)
            stpcmd.Parameters.AddWithValue("?", commands(3))
            stpcmd.Parameters.AddWithValue("?", system_device)
            stpcmd.ExecuteNonQuery()
        ElseIf commands(2) = "hello-time" Then
            stpcmd = New OleDbCommand("update stp_details_temp set hello_time=? where dev_name=?", con)
            stpcmd.Parameters.AddWithValue("?", commands(3))
            stpcmd.Parameters.AddWithValue("?", system_device)
            stpcmd.ExecuteNonQuery()
        ElseIf commands(2) = "max-age" Then
            stpcmd = New OleDbCommand("update stp_details_temp set max_age=? where dev_name=?", con)
            stpcmd.Parameters.AddWithValue("?", commands(3))
            stpcmd.Parameters.AddWithValue("?", system_device)
            stpcmd.ExecuteNonQuery()
        ElseIf commands(2) = "disable" Then
            ' disable stores 1 in stp_status and takes no value word.
            stpcmd = New OleDbCommand("update stp_details_temp set stp_status = 1  where dev_name=?", con)
            stpcmd.Parameters.AddWithValue("?", system_device)
            stpcmd.ExecuteNonQuery()
        ElseIf commands(2) = "interface" And commands(3) <> "all" Then
            If commands(4) = "edge" Then
                ' checkfor_intname decides between updating the interface's existing row and
                ' inserting a new one.
                If checkfor_intname(commands(3)) Then
                    stpcmd = New OleDbCommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=" & dev_num, con)
                    ' For edge there is no value word, so the keyword "edge" itself is stored in
                    ' the edge column.
                    stpcmd.Parameters.AddWithValue("?", commands(4))
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.ExecuteNonQuery()
                Else
                    ' dev_num is inlined, so only three placeholders remain: int_name, edge and
                    ' dev_name, added in that order.
                    stpcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & dev_num & ",?)", con)
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.Parameters.AddWithValue("?", commands(4))
                    stpcmd.Parameters.AddWithValue("?", system_device)
                    stpcmd.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "no-root-port" Then
                If checkfor_intname(commands(3)) Then
                    stpcmd = New OleDbCommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=" & dev_num, con)
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.ExecuteNonQuery()
                Else
                    ' The constant 1 is concatenated into the insert, matching the update branch,
                    ' which sets norootport to 1.
                    stpcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & "," & dev_num & ",?)", con)
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.Parameters.AddWithValue("?", system_device)
                    stpcmd.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "mode" Then
                If checkfor_intname(commands(3)) Then
                    stpcmd = New OleDbCommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=" & dev_num, con)
                    stpcmd.Parameters.AddWithValue("?", commands(5))
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.ExecuteNonQuery()
                Else
                    stpcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & dev_num & ",?)", con)
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.Parameters.AddWithValue("?", commands(5))
                    stpcmd.Parameters.AddWithValue("?", system_device)
                    stpcmd.ExecuteNonQuery()
                End If
            ElseIf commands(4) = "priority" Then
                If checkfor_intname(commands(3)) Then
                    stpcmd = New OleDbCommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=" & dev_num, con)
                    stpcmd.Parameters.AddWithValue("?", commands(5))
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.ExecuteNonQuery()
                Else
                    stpcmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & dev_num & ",?)", con)
                    stpcmd.Parameters.AddWithValue("?", commands(3))
                    stpcmd.Parameters.AddWithValue("?", commands(5))
                    stpcmd.Parameters.AddWithValue("?", system_device)
                    stpcmd.ExecuteNonQuery()
                End If
            End If
        ElseIf commands(2) = "interface" And commands(3) = "all" Then
            ' dev_num is passed on so the "all" update can use the same device number as the
            ' per-interface branches.
            updateallstp_interfaces(dev_num)
        End If
        ' Runs after every STP command, including ones whose commands(2) matched no branch.
        save_stptable_dettoconffile()
    End Sub
End Class
