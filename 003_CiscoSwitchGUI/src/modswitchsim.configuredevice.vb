' Applies one typed switch or router configuration command to the simulator's Access database
' through OleDb, and keeps a per-interface frame-relay flag up to date. ConfigureDevice is the
' entry point. It prefixes the variable names with the current interface, remaps vlan1 names and
' checks ip address duplicates. It then picks one writer by comparing the whole command text. Most
' writers read the swvblestbl row whose Config_Variable equals a variable name and write into the
' column whose name matches deviceused, so that table holds one row per variable and one column
' per device. Module fields such as prompt, deviceused, interface_type, ifacetype, subint_num and
' routvalues must be set before any call, and error text goes back through response. L2frame_check
' combines three frame-relay lookups into the l2_frame column, and the random helpers build a
' four-character letter-and-digit string.
Imports System.Data.OleDb
Imports System.Math
Imports VB = Microsoft.VisualBasic

Partial Module modswitchsim

    'to save the interface type that will be used by user even if no command present or if the command 
    ' present has no argument 
    'to save the interface type for present cmd

    ' For defining the range of interface types 


    Private Function checkfor_encapframe() As Boolean
        ' Returns True only when the encap_short of the first matching row is "framerelay". No
        ' row, any other value, or a prompt other than the two interface prompts gives False.
        Dim returnbool As Boolean
        Dim rec_check_q As OleDbCommand
        Dim reader As OleDbDataReader
        returnbool = False
        If prompt = "(config-if)#" Then
            ' At the interface prompt, int_device is joined to int_det and filtered by device name
            ' and interface name. Nothing in either field is sent as an empty string, which
            ' matches no row.
            rec_check_q = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            rec_check_q.Parameters.AddWithValue("?", If(deviceused, ""))
            rec_check_q.Parameters.AddWithValue("?", If(interface_type, ""))
            reader = rec_check_q.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If reader(0) = "framerelay" Then
                    returnbool = True
                End If
            End If
            reader.Close()
        ElseIf prompt = "(config-subif)#" Then
            ' At the sub-interface prompt, the frame-relay device, interface and map tables named
            ' by frdevtble, friptble and frmaptble are joined, and subint_num narrows the result
            ' to one sub-interface of interface_type.
            rec_check_q = New OleDbCommand("SELECT [" & frmaptble & "].[encap_short] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", Connection)
            ' OleDb binds ? markers by position, not by name, so these parameters must stay in the
            ' order device, interface, sub-interface number to match the WHERE clause.
            rec_check_q.Parameters.AddWithValue("?", If(deviceused, ""))
            rec_check_q.Parameters.AddWithValue("?", If(interface_type, ""))
            rec_check_q.Parameters.AddWithValue("?", If(subint_num, ""))


            reader = rec_check_q.ExecuteReader()

            If reader.HasRows Then
                reader.Read()
                If reader(0) = "framerelay" Then
                    returnbool = True
                End If
            End If
            ' The reader is closed before returning because L2frame_check runs further commands on
            ' the same Connection straight after this call.
            reader.Close()
        End If
        Return returnbool
    End Function
    ''' <summary>
    ''' Recomputes the l2_frame flag of the current interface or sub-interface and always writes it,
    ''' 1 or 0. Any prompt other than the two interface prompts leaves all checks False, so 0 is
    ''' written.
    ''' </summary>
    Public Sub L2frame_check()
        Dim dev_num As Integer
        Dim l2frame As Integer
        Dim inter_face As String
        Dim ret_bool As Boolean
        Dim checkexistformap, checkexistfortype As Boolean
        ret_bool = False
        checkexistformap = False
        checkexistfortype = False
        l2frame = 0
        ' The device number found here becomes the ref filter of the update, so the flag lands
        ' only on this device's interface row.
        dev_num = functo_retdevidfrom_routdevtable()
        If prompt = "(config-if)#" Then
            inter_face = interface_type
            ret_bool = checkfor_encapframe()
            checkexistfortype = checkfor_frametypeexist()
            checkexistformap = checkfor_framemapexist()
        ElseIf prompt = "(config-subif)#" Then
            inter_face = interface_type & "." & subint_num
            ret_bool = checkfor_encapframe()
            checkexistfortype = checkfor_frametypeexist()
            ' At a sub-interface the map check is not run and counts as met, so encapsulation and
            ' frame type alone decide the flag.
            checkexistformap = True
        End If
        ' For example, at (config-if)# with encapsulation framerelay, frame type "Not Set" and one
        ' map row, the frame-type check fails and 0 is written.
        If ret_bool = True And checkexistfortype = True And checkexistformap = True Then
            l2frame = 1
            update_ripospfandeigrp_tableforl2frame(l2frame, dev_num)
        Else
            l2frame = 0
            update_ripospfandeigrp_tableforl2frame(l2frame, dev_num)
        End If
    End Sub
    ''' <summary>
    ''' Sets l2_frame in swiptbl for the row of this device and interface. When no row matches, the
    ''' UPDATE changes nothing and raises no error.
    ''' </summary>
    Private Sub update_ripospfandeigrp_tableforl2frame(ByVal l2frame As Integer, ByVal dev_num As Integer)
        Dim rec_add As OleDbCommand
        ' l2frame and dev_num are Integers, so concatenating them adds only digits to the SQL. The
        ' row is interface_type at the interface prompt, and the sub-interface row, interface and
        ' number joined by a dot, at the sub-interface prompt.
        rec_add = New OleDbCommand("UPDATE " & swiptbl & " SET " & " l2_frame " & " = " & CStr(l2frame) & " where int_name = ? and ref = " & dev_num, Connection)
        rec_add.Parameters.AddWithValue("?", If(prompt = "(config-subif)#", interface_type & "." & subint_num, If(interface_type, "")))

        rec_add.ExecuteNonQuery()


    End Sub
    ''' <summary>
    ''' Reports whether at least one map row exists for the device and interface. The sub-interface
    ''' number is not filtered, so a map on any sub-interface of the interface counts. Only HasRows
    ''' is used; dest_ipadd itself is never read.
    ''' </summary>
    Private Function checkfor_framemapexist() As Boolean
        Dim mapexistbool As Boolean
        Dim rec_check_q As OleDbCommand


        Dim reader As OleDbDataReader


        mapexistbool = False
        rec_check_q = New OleDbCommand("SELECT " & frmaptble & ".dest_ipadd FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        rec_check_q.Parameters.AddWithValue("?", If(deviceused, ""))
        rec_check_q.Parameters.AddWithValue("?", If(interface_type, ""))

        reader = rec_check_q.ExecuteReader
        If reader.HasRows Then
            mapexistbool = True
        End If
        reader.Close()
        Return mapexistbool
    End Function
    ''' <summary>
    ''' Same lookups as checkfor_encapframe, but reads frame_type. Any value other than "Not Set",
    ''' compared without regard to case, counts as a frame type being set, so "NOT SET" also counts
    ''' as unset.
    ''' </summary>
    Private Function checkfor_frametypeexist() As Boolean
        Dim frametypeexist As Boolean
        Dim rec_check_q As OleDbCommand
        Dim reader As OleDbDataReader
        frametypeexist = False
        If prompt = "(config-if)#" Then
            rec_check_q = New OleDbCommand("SELECT int_det.frame_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            rec_check_q.Parameters.AddWithValue("?", If(deviceused, ""))
            rec_check_q.Parameters.AddWithValue("?", If(interface_type, ""))
            reader = rec_check_q.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                    frametypeexist = True

                End If
            End If
            reader.Close()
        ElseIf prompt = "(config-subif)#" Then
            rec_check_q = New OleDbCommand("SELECT [" & frmaptble & "].[frame_type] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", Connection)
            rec_check_q.Parameters.AddWithValue("?", If(deviceused, ""))
            rec_check_q.Parameters.AddWithValue("?", If(interface_type, ""))
            rec_check_q.Parameters.AddWithValue("?", If(subint_num, ""))

            reader = rec_check_q.ExecuteReader

            If reader.HasRows Then
                reader.Read()
                If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                    frametypeexist = True
                End If
            End If
            reader.Close()
        End If
        Return frametypeexist
    End Function
    Public Function RandomLetter() As String
        ' Mod binds tighter than +, so the product is reduced Mod 6 into [0,6) before 97 is added.
        ' Int floors the sum to 97 through 102, which Chr turns into a lowercase letter from a to
        ' f.
        RandomLetter = Chr(CInt(Int(97 + Rnd() * 8.6215E+08F Mod 6)))
    End Function
    Public Function zerotoNine() As String
        ' Same scheme with base 48 and Mod 10, which yields a character code from 48 to 57, the
        ' digits 0 to 9.
        zerotoNine = Chr(CInt(Int(48 + Rnd() * 8.6215E+08F Mod 10)))
    End Function
    Public Function CreateMacAddr() As String
        Dim k As Integer

        CreateMacAddr = ""

        ' Randomize seeds Rnd from the system timer on each call. Two letter-digit pairs are then
        ' appended, giving four characters such as "a3f7".
        Randomize()
        For k = 0 To 1
            CreateMacAddr = CreateMacAddr & RandomLetter() & zerotoNine()
        Next

    End Function

    '  subroutine for configuring rou and sw device 
    Private Sub ConfigureDevice(ByVal routvbles() As String, ByVal strCmdTyped As String)


        ' strCmdTyped holds only the command keywords, compared whole (for example "hostname"),
        ' while query_rec holds the full entered line whose later words are the arguments.
        ' routvbles holds the variable names the command touches and is rewritten in place before
        ' the writers use it.
        Dim checkforrepeatbool As Boolean
        Dim rout_ip, rout_sn As String
        Dim routlen As Integer
        Dim routsstr() As String
        Dim cmdsplit() As String

        ' If user has entered an interface command ifacetype will have the protocol type variable and we 
        ' concatenate it to vbles defined earlier

        If (dev_used_ind = 3) And (CommandWords(0) = "ip" And CommandWords(1) = "address") Then
            ' When dev_used_ind is 3, an ip address command is always applied to ethernet0,
            ' whatever interface was current before.
            ifacetype = "ethernet0"
            interface_type = "ethernet0"
        End If

        ' routlen is the last index of routvbles, and every helper below uses it as an inclusive
        ' loop bound.
        routlen = UBound(routvbles)
        ' Argument words are read from routsstr by position. For "ip address A M", routsstr(2) is
        ' A and routsstr(3) is M; for "hostname SW1", routsstr(1) is SW1.
        routsstr = Split(query_rec, " ")
        strCmdTyped = RTrim(strCmdTyped)
        cmdsplit = Split(strCmdTyped, " ")

        Dim iter As Integer
        ' Interface-scoped variables are stored as <interface>_<variable>, so ifacetype "vlan1"
        ' turns "line" into "vlan1_line". The value "nill" means no interface is selected, and the
        ' names stay bare.
        If ifacetype <> "nill" Then

            For iter = 0 To routlen

                ' For dev_used_ind 2, the ip address, no ip address and description commands leave
                ' all names unprefixed. The test does not depend on iter, so Exit For fires on the
                ' first pass, before any name changes.
                If UBound(cmdsplit) = 1 Then
                    If (cmdsplit(0) = "ip" And cmdsplit(1) = "address") And dev_used_ind = 2 Then
                        Exit For
                    Else

                        routvbles(iter) = ifacetype & "_" & routvbles(iter)

                    End If
                ElseIf UBound(cmdsplit) > 1 Then
                    ' With three or more words, only a command starting "no ip address" is exempt;
                    ' every other longer command gets the prefix.
                    If (cmdsplit(0) = "no" And cmdsplit(1) = "ip" And cmdsplit(2) = "address") And dev_used_ind = 2 Then
                        Exit For
                    Else

                        routvbles(iter) = ifacetype & "_" & routvbles(iter)

                    End If
                ElseIf UBound(cmdsplit) = 0 Then
                    If cmdsplit(0) = "description" And dev_used_ind = 2 Then
                        Exit For
                    Else

                        routvbles(iter) = ifacetype & "_" & routvbles(iter)

                    End If
                Else
                    routvbles(iter) = ifacetype & "_" & routvbles(iter)
                End If
            Next
        End If
        ' Both trunk-mode helpers run for every command and before the duplicate-address exit
        ' below, so they take effect even when an ip address is refused.
        update_confvariable_trunkopmode(strCmdTyped)
        update_confvariable_trunkadmode(strCmdTyped)
        ' The lookups run after prefixing, so the vlan1 line, protocol and shutdown variables are
        ' stored under FastEthernet1 names; for example, "vlan1_shutdown" becomes
        ' "FastEthernet1_shutdown".
        For iter = 0 To routlen
            If routvbles(iter) = "vlan1_line" Then
                routvbles(iter) = "FastEthernet1_line"
            ElseIf routvbles(iter) = "vlan1_prot" Then
                routvbles(iter) = "FastEthernet1_prot"
            ElseIf routvbles(iter) = "vlan1_shutdown" Then
                routvbles(iter) = "FastEthernet1_shutdown"
            End If
        Next
        If UBound(cmdsplit) = 1 Then
            If (cmdsplit(0) = "ip" And cmdsplit(1) = "address") Then


                ' cmdsplit has exactly the two words "ip address" here, so the address and mask
                ' have to come from query_rec.
                rout_ip = routsstr(2)
                rout_sn = routsstr(3)

                checkforrepeatbool = check_iprepeat(rout_ip, deviceused, ifacetype)

                ' A duplicate address sets response and returns before this method writes any
                ' variable table.
                If checkforrepeatbool = True Then
                    response = "This address is already assigned.Please choose another Address"
                    Exit Sub
                End If
                ' Only dev_used_ind 3 records the address through rout_ipadd, while
                ' ip_swpc_populate runs for both device kinds.
                If dev_used_ind = 3 Then
                    rout_ipadd(rout_ip, rout_sn, deviceused, ifacetype)
                End If
                ip_swpc_populate(rout_ip, rout_sn)
            End If
        End If


        If StrComp(strCmdTyped, "disconnect", CompareMethod.Text) = 0 Then
            ' disconnect receives routsstr(1), the first word after the command in query_rec.
            update_confvariablefordisconnectcommand(strCmdTyped, routlen, routvbles, routsstr(1))
        End If

        ' This runs for every command; the helper itself works out from strCmdTyped whether
        ' anything applies.
        update_confvariablefor_noipaddressforloopbackinterface(strCmdTyped, routlen)

        ' From here the whole command text, compared without regard to case, selects exactly one
        ' writer. Commands that take arguments are matched by their keywords alone, as in
        ' "switchport access vlan".
        If StrComp(strCmdTyped, "shutdown", CompareMethod.Text) = 0 Then
            update_confvariablefor_shutdown(strCmdTyped, routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "no shutdown", CompareMethod.Text) = 0 Then
            update_confvariablefor_noshutdown(strCmdTyped, routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "login", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "ip routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "ipx routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "cdp run", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "cdp advertise-v2", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "vtp pruning", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "snmp-server enable traps vtp", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "switchport port-security", CompareMethod.Text) = 0 Then
            update_confvariable_loginandothercommand(strCmdTyped, routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "interface loopback", CompareMethod.Text) = 0 Then
            update_confvariablefor_loopbackinterface()
        ElseIf StrComp(strCmdTyped, "no switchport port-security", CompareMethod.Text) = 0 Then
            update_confvariablefor_noswitchportsecurity(routvbles)
        ElseIf StrComp(strCmdTyped, "no ip routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no ip domain-lookup", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no ipx routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no cdp run", CompareMethod.Text) = 0 Or (StrComp(strCmdTyped, "no cdp run", CompareMethod.Text) = 0 And ifacetype = "loopback0") Then
            update_confvariable_noiproutingandothercommand(routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "no ip route", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no banner motd", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no ip address", CompareMethod.Text) = 0 Then
            update_confvariable_noiprouteandnobanner(routlen, routvbles, strCmdTyped)
        ElseIf (StrComp(strCmdTyped, "switchport mode trunk", CompareMethod.Text) = 0) And ifacetype <> "nill" Then


            ' The three switchport mode writers run only when an interface is selected. Without
            ' one, these commands fall through to the generic writer.
            updateconfvariable_switchporttrunk(routvbles, routlen)
        ElseIf (StrComp(strCmdTyped, "no switchport mode", CompareMethod.Text) = 0) And ifacetype <> "nill" Then


            updateconfvariable_noswitchportmode(routvbles, routlen)
        ElseIf (StrComp(strCmdTyped, "switchport mode access", CompareMethod.Text) = 0) And ifacetype <> "nill" Then
            updateconfvariable_switchportmodeaccess(routvbles, routlen)
        Else
            ' A new hostname is refused, with nothing written, when any column of the hostname row
            ' already holds that name.
            If StrComp(strCmdTyped, "hostname", CompareMethod.Text) = 0 Then

                If update_hostname_configurevariable(routsstr(1)) = True Then
                    response = "this host name is already assigned"
                    Exit Sub
                End If

            End If
            ' Every command not matched above goes through the generic writer, including
            ' switchport access vlan and a hostname that passed the check.
            update_otherconfiguredevicetable(routvbles, routlen, strCmdTyped)
        End If
        ' Runs for switchport access vlan only, and writes nothing when routvalues(0) is empty.
        If StrComp(strCmdTyped, "switchport access vlan", CompareMethod.Text) = 0 Then
            updateconfvariablefor_switchportaccvlannum()
        End If
        ' This runs last, so after a hostname change the module field device is refreshed from the
        ' value just written.
        fetch_devicenamefor_assignedhostname(strCmdTyped)
    End Sub
    ''' <summary>
    ''' Only for hostname, copies this device's hostname into the module field device. It uses the
    ''' first row and the column whose name matches deviceused without regard to case. If no column
    ''' matches, device keeps its old value.
    ''' </summary>
    Private Sub fetch_devicenamefor_assignedhostname(ByVal strCmdTyped As String)
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable

        If StrComp(strCmdTyped, "hostname", CompareMethod.Text) = 0 Then
            oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
            oda_sm.Fill(dt_sm)

            For Each rowfc As DataRow In dt_sm.Rows


                For Each col As DataColumn In dt_sm.Columns

                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                        device = rowfc(col)

                        Exit For

                    End If


                Next
                Exit For

            Next
        End If
        dt_sm.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Writes the VLAN number in routvalues(0) into the &lt;interface&gt;_vlan row of each
    ''' interface in ifacetype_range, from RangeStart to RangeEnd inclusive, so a range of ports is
    ''' updated in one call. For example, entries "Fa0/1" and "Fa0/2" with value "10" set both rows
    ''' to 10 in this device's column.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportaccvlannum()
        Dim confvblename As String
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable
        Dim colname As String
        Dim updatecomm As OleDbCommand
        ' For updating device table
        Dim inx As Integer

        For inx = RangeStart To RangeEnd


            If ifacetype_range(inx) <> "" And routvalues(0) <> "" Then
                ' Empty slots in the range array are skipped, so gaps between RangeStart and
                ' RangeEnd are allowed.
                confvblename = ifacetype_range(inx) & "_" & "vlan"

                oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                oda_sm.SelectCommand.Parameters.AddWithValue("?", confvblename)
                oda_sm.Fill(dt_sm)

                For Each rowsm As DataRow In dt_sm.Rows


                    For Each col As DataColumn In dt_sm.Columns

                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then


                            colname = col.ColumnName

                            ' A column name cannot be bound as a parameter, so it is concatenated.
                            ' It always comes from the table's own column list after matching
                            ' deviceused.
                            updatecomm = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = ? where Config_Variable = ? ", Connection)
                            updatecomm.Parameters.AddWithValue("?", routvalues(0))
                            updatecomm.Parameters.AddWithValue("?", confvblename)
                            updatecomm.ExecuteNonQuery()
                            Exit For

                        End If

                    Next

                    ' Only the first row is visited: each row has the same columns, and the UPDATE
                    ' is keyed by confvblename rather than by the row read.
                    Exit For

                Next

            End If


        Next
        dt_sm.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Pairs each variable in routvbles with the next entry of routvalues, using yal as a separate
    ''' cursor that starts at 0. yal moves forward only when a value is actually written, so a
    ''' variable with no row or no column for deviceused uses up no value.
    ''' </summary>
    Private Sub update_otherconfiguredevicetable(ByVal routvbles() As String, ByVal routlen As Integer, ByVal strcmdtyped As String)

        Dim iter, yal, devnum As Integer
        Dim updatecomm As OleDbCommand
        ' For updating device table
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable

        Dim vbles_part As String
        Dim vlanqry_rec As OleDbDataReader


        For iter = 0 To routlen


            ' An empty value skips the variable without moving yal, so every later variable sees
            ' the same empty value and is skipped too.
            If routvalues(yal) <> "" Then


                If StrComp(strcmdtyped, "switchport access vlan", CompareMethod.Text) = 0 Then
                    devnum = 0
                    ' For switchport access vlan, the device number comes from SwitchDeviceTable
                    ' by name. If that table has no row, the first column of the device table is
                    ' used instead, and the number stays 0 if neither table has one.
                    updatecomm = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
                    updatecomm.Parameters.AddWithValue("?", If(deviceused, ""))
                    vlanqry_rec = updatecomm.ExecuteReader

                    If vlanqry_rec.HasRows Then
                        vlanqry_rec.Read()
                        devnum = vlanqry_rec.Item(0)
                    Else
                        vlanqry_rec.Close()

                        updatecomm = New OleDbCommand("select * from device where Device_Name = ?", Connection)
                        updatecomm.Parameters.AddWithValue("?", If(deviceused, ""))
                        vlanqry_rec = updatecomm.ExecuteReader
                        If vlanqry_rec.HasRows Then
                            vlanqry_rec.Read()
                            devnum = vlanqry_rec.Item(0)
                        End If
                    End If
                    vlanqry_rec.Close()
                    ' devnum is an Integer, so concatenating it adds only digits to the SQL. The
                    ' VLAN must already exist in vlan_info for this device.
                    updatecomm = New OleDbCommand("select * from vlan_info where vlan_num = ? and ref_dev = " & devnum, Connection)
                    updatecomm.Parameters.AddWithValue("?", routvalues(yal))
                    vlanqry_rec = updatecomm.ExecuteReader
                    If Not vlanqry_rec.HasRows Then
                        vlanqry_rec.Read()
                        ' A missing VLAN sets response and leaves the loop, so no variable is
                        ' written for this command.
                        response = "This Vlan number doesn't exist,so you cant assign this no. to a port"
                        vlanqry_rec.Close()
                        Exit For
                    End If
                    vlanqry_rec.Close()

                ElseIf StrComp(strcmdtyped, "ip default-gateway", CompareMethod.Text) = 0 Then
                    ' The default gateway is stored under the fixed name default_gateway, which
                    ' replaces the name passed in for this slot.
                    routvbles(iter) = "default_gateway"
                End If

                oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                oda_sm.SelectCommand.Parameters.AddWithValue("?", If(routvbles(iter), ""))
                ' Fill appends rows, so dt_sm is cleared on each pass so that the row examined
                ' below belongs to the current variable.
                dt_sm.Rows.Clear()
                oda_sm.Fill(dt_sm)
                For Each rowsm As DataRow In dt_sm.Rows


                    For Each col As DataColumn In dt_sm.Columns

                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then


                            vbles_part = col.ColumnName

                            updatecomm = New OleDbCommand("UPDATE " & swvblestbl & " SET " & vbles_part & " = ? where Config_Variable = ? ", Connection)
                            ' For example, routvbles {"hostname"} with routvalues {"SW1"} writes
                            ' SW1 into the hostname row under the column named like deviceused,
                            ' and yal becomes 1.
                            updatecomm.Parameters.AddWithValue("?", routvalues(yal))
                            updatecomm.Parameters.AddWithValue("?", If(routvbles(iter), ""))
                            updatecomm.ExecuteNonQuery()
                            yal = yal + 1
                            Exit For

                        End If

                    Next

                    Exit For

                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Returns True as soon as any column of the hostname row equals strmes. That includes the
    ''' current device's own column, so entering this device's present name again is also reported
    ''' as assigned.
    ''' </summary>
    Private Function update_hostname_configurevariable(ByVal strmes As String) As Boolean
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable
        Dim bool_hname As Boolean
        bool_hname = False
        oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        oda_sm.Fill(dt_sm)

        For Each rowsm As DataRow In dt_sm.Rows


            For Each col As DataColumn In dt_sm.Columns

                If rowsm(col) = strmes Then

                    bool_hname = True
                    Return bool_hname


                End If

            Next

        Next
        Return bool_hname
    End Function
    ''' <summary>
    ''' Writes the literal 'access' into this device's column of every variable row named in
    ''' routvbles, walking from the last name to the first. A name with no row is skipped.
    ''' </summary>
    Private Sub updateconfvariable_switchportmodeaccess(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim iter As Integer
        Dim updatecomm As New OleDbCommand
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable
        Dim vbles_part As String
        For iter = routlen To 0 Step -1

            oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oda_sm.SelectCommand.Parameters.AddWithValue("?", If(routvbles(iter), ""))
            oda_sm.Fill(dt_sm)
            For Each rowsm As DataRow In dt_sm.Rows


                For Each col As DataColumn In dt_sm.Columns

                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then


                        vbles_part = col.ColumnName

                        updatecomm = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & vbles_part & " = 'access' where Config_Variable = ? ", Connection)
                        updatecomm.Parameters.AddWithValue("?", If(routvbles(iter), ""))
                        updatecomm.ExecuteNonQuery()
                        Exit For

                    End If

                Next

                Exit For

            Next
        Next


    End Sub

    ''' <summary>
    ''' Only the rows named &lt;ifacetype&gt;_trunk_opmode and &lt;ifacetype&gt;_trunk_admode
    ''' change, to 'down' and 'dynamic desirable'. Other names in routvbles are looked up but left
    ''' untouched.
    ''' </summary>
    Private Sub updateconfvariable_noswitchportmode(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim iter As Integer
        Dim updatecomm As OleDbCommand
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable
        Dim vbles_part As String

        For iter = routlen To 0 Step -1

            oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oda_sm.SelectCommand.Parameters.AddWithValue("?", If(routvbles(iter), ""))
            oda_sm.Fill(dt_sm)
            For Each rowsm As DataRow In dt_sm.Rows


                For Each col As DataColumn In dt_sm.Columns

                    If (StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0) Then


                        vbles_part = col.ColumnName
                        If routvbles(iter) = ifacetype & "_trunk_opmode" Then
                            updatecomm = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & vbles_part & " = 'down' where Config_Variable = ? ", Connection)
                            updatecomm.Parameters.AddWithValue("?", If(routvbles(iter), ""))
                            updatecomm.ExecuteNonQuery()
                        ElseIf routvbles(iter) = ifacetype & "_trunk_admode" Then
                            updatecomm = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & vbles_part & " = 'dynamic desirable' where Config_Variable = ? ", Connection)
                            updatecomm.Parameters.AddWithValue("?", If(routvbles(iter), ""))
                            updatecomm.ExecuteNonQuery()

                        End If

                        Exit For

                    End If

                Next

                Exit For

            Next

        Next

    End Sub

    ''' <summary>
    ''' Writes the literal 'trunk' into this device's column for each variable row named in
    ''' routvbles. Only the variable name is bound as a parameter; the value sits in the SQL text.
    ''' </summary>
    Private Sub updateconfvariable_switchporttrunk(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim iter As Integer
        Dim updatecomm As OleDbCommand
        Dim oda_sm As OleDbDataAdapter
        Dim dt_sm As New DataTable
        Dim vbles_part As String

        For iter = routlen To 0 Step -1

            oda_sm = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oda_sm.SelectCommand.Parameters.AddWithValue("?", If(routvbles(iter), ""))
            oda_sm.Fill(dt_sm)
            For Each rowsm As DataRow In dt_sm.Rows


                For Each col As DataColumn In dt_sm.Columns

                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then


                        vbles_part = col.ColumnName

                        updatecomm = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & vbles_part & " = 'trunk' where Config_Variable = ? ", Connection)
                        updatecomm.Parameters.AddWithValue("?", If(routvbles(iter), ""))
                        updatecomm.ExecuteNonQuery()
                        Exit For

                    End If

                Next

            Next

        Next


    End Sub


End Module
