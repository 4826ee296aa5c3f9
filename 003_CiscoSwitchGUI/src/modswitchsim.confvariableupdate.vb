' Records the effect of simulated switch configuration commands in the OleDb database reached
' through the shared Connection, which these routines use but never open or close. Several
' routines walk a list of configuration-variable names backward from routlen to 0, load each
' matching row of the swvblestbl table into a DataTable, find the column whose name equals
' deviceused ignoring case, and write a fixed value such as 'unassigned', 'disable', 'enable',
' 'up' or 'down' into it. Others keep side tables in step: eth_iplist, staticroutedet,
' port_security, int_det and swiptbl. commandcheck1 resolves a one-word typed command against
' tblsublabcmds and, when unambiguous, calls ApplyMatchedCommand.
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' Resets each listed variable to 'unassigned' for the current device, and may also remove an
    ''' eth_iplist entry for "no ip address" and the device's static routes for "no ip route".
    ''' routvbles needs at least routlen+1 entries; a negative routlen skips the loop.
    ''' </summary>
    Private Sub update_confvariable_noiprouteandnobanner(ByVal routlen As Integer, ByVal routvbles() As String, ByVal strcmdtyped As String)
        Dim oTable As New DataTable
        Dim rout_len As Integer
        Dim ind As Integer
        Dim cmd As OleDbCommand
        Dim ipfasteth As String = ""
        Dim oAD As OleDbDataAdapter
        rout_len = routlen
        Dim colname As String
        ' Walking from routlen down to 0 covers every name in routvbles(0..routlen); oTable is
        ' never cleared, so each Fill appends rows to those already loaded.
        For ind = rout_len To 0 Step -1
            If StrComp(strcmdtyped, "no ip address", CompareMethod.Text) = 0 Then
                ' For "no ip address", the device's current FastEthernet1 address is read so that
                ' the eth_iplist row holding it as sub_ip can be deleted; this lookup repeats on
                ' every pass of the loop.
                oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
                oAD.Fill(oTable)
                'fetching the value of concerned column 
                For Each row As DataRow In oTable.Rows
                    For Each col As DataColumn In oTable.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            ipfasteth = CStr(row(col))
                            Exit For
                        End If
                    Next
                    ' Only the first row in oTable is read; ipfasteth stays "" when no column is
                    ' named after deviceused.
                    Exit For
                Next
                ' dev_used_ind is shared module state; the sub_ip rows are those that
                ' ip_swpc_populate adds, and here they are deleted only when the current device's
                ' index is not 1.
                If dev_used_ind <> 1 Then

                    cmd = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", Connection)
                    cmd.Parameters.AddWithValue("@sub_ip", ipfasteth)
                    cmd.ExecuteNonQuery()

                End If

            End If
            ' The UPDATE below is keyed by routvbles(ind), so the loaded rows serve only to find a
            ' column named after deviceused.
            oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", routvbles(ind))

            oAD.Fill(oTable)
            'fetching the value of concerned column 
            For Each row As DataRow In oTable.Rows
                For Each col As DataColumn In oTable.Columns

                    ' The column match ignores case, so a deviceused of "switch1" matches a column
                    ' "Switch1"; the name goes into the SQL text because OleDb parameters carry
                    ' values, not column names.
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colname = col.ColumnName
                        cmd = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = 'unassigned' where Config_Variable = ? ", Connection)
                        cmd.Parameters.AddWithValue("@Config_Variable", routvbles(ind))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next

            Next

        Next
        ' Static routes are removed only for a "no ip route" command.
        If StrComp(strcmdtyped, "no ip route", CompareMethod.Text) = 0 Or InStr(1, strcmdtyped, "no ip route ", CompareMethod.Text) = 1 Then
            ' InStr returning 1 means the text starts with "no ip route ", so forms followed by
            ' arguments also match; static_route_remove is given the module's deviceused.
            static_route_remove(deviceused)
        End If
    End Sub

    ''' <summary>
    ''' Deletes every staticroutedet row whose refdev equals the dev_no that SwitchDeviceTable holds
    ''' for the given device name.
    ''' </summary>
    Sub static_route_remove(ByVal dev_use As String)

        'remove entried from Static route table 
        Dim dev_used_ind As Integer
        ' Table and column names are bracketed because SwitchDeviceTable is inserted as text; a
        ' null dev_use is sent as an empty string rather than null.
        Dim cmd As New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(dev_use, ""))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()

            ' This local dev_used_ind shadows the module-level field; only the first matching row
            ' is read, and when none matches it keeps 0.
            dev_used_ind = rd.Item(0)
        End If
        rd.Close()

        ' dev_used_ind is an Integer, so the concatenated text is only digits; with no matching
        ' device this deletes rows with refdev = 0.
        cmd = New OleDbCommand("delete from staticroutedet where refdev = " & dev_used_ind, Connection)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Sets each listed variable to 'disable' for the current device, walking routvbles from index
    ''' routlen down to 0.
    ''' </summary>
    Private Sub update_confvariable_noiproutingandothercommand(ByVal routlen As Integer, ByVal routvbles() As String)

        Dim oTable As New DataTable
        Dim rout_len As Integer
        Dim ind As Integer
        Dim cmd As OleDbCommand
        Dim oAD As OleDbDataAdapter
        rout_len = routlen
        Dim colname As String
        For ind = rout_len To 0 Step -1
            oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", routvbles(ind))

            oAD.Fill(oTable)
            'fetching the value of concerned column 
            For Each row As DataRow In oTable.Rows
                For Each col As DataColumn In oTable.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colname = col.ColumnName
                        cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'disable' where Config_Variable = ? ", Connection)
                        cmd.Parameters.AddWithValue("@Config_Variable", routvbles(ind))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If

                Next
                ' Only the first row in oTable is examined; because oTable keeps rows from earlier
                ' passes, that row stays the one loaded first, while the UPDATE still targets
                ' routvbles(ind).
                Exit For
            Next
        Next

    End Sub


    ''' <summary>
    ''' Resets port security to its defaults, provided swvblestbl has at least one row and a column
    ''' named after deviceused; otherwise nothing is changed, port_security included.
    ''' </summary>
    Private Sub update_confvariablefor_noswitchportsecurity(ByVal routvbles() As String)
        Dim strname As String
        Dim oTable As New DataTable
        Dim oAD As OleDbDataAdapter
        oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & "  ", Connection)

        oAD.Fill(oTable)
        'fetching the value of concerned column 
        For Each row As DataRow In oTable.Rows
            For Each col As DataColumn In oTable.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strname = col.ColumnName
                    ' setdef_port_security runs at most once, because both loops exit after the
                    ' first row.
                    setdef_port_security(routvbles, strname)
                    Exit For
                End If


            Next
            Exit For
        Next


    End Sub

    ''' <summary>
    ''' Sets each port-security variable in routvbles to its default in column column1 ('disable', 1
    ''' or 'shutdown'), then deletes the port_security rows for int_port.
    ''' </summary>
    Private Sub setdef_port_security(ByVal routvbles() As String, ByVal column1 As String)
        Dim i As Integer
        Dim cmd As OleDbCommand

        Dim j As Integer
        Dim vblename, temp() As String
        For j = 0 To UBound(routvbles)
            ' Parts after the first underscore are joined without separators: "fa5_sec_max" gives
            ' "secmax" and "fa5_security" gives "security", while "fa0_1_security" gives
            ' "1security" and matches nothing. A name without an underscore makes temp(1) raise
            ' IndexOutOfRangeException.
            temp = Split(routvbles(j), "_")
            vblename = temp(1)
            For i = 2 To UBound(temp)
                vblename = vblename & temp(i)
            Next
            ' Names that fit none of the three cases are left unchanged.
            If vblename = "security" Then
                cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = 'disable' where Config_Variable = ? ", Connection)
                cmd.Parameters.AddWithValue("@Config_Variable", routvbles(j))
                cmd.ExecuteNonQuery()
            ElseIf vblename = "secmax" Then
                ' The 1 is written as a numeric literal rather than quoted text.
                cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = 1 where Config_Variable = ? ", Connection)
                cmd.Parameters.AddWithValue("@Config_Variable", routvbles(j))
                cmd.ExecuteNonQuery()
            ElseIf vblename = "secviolatmode" Then
                cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = 'shutdown' where Config_Variable = ? ", Connection)
                cmd.Parameters.AddWithValue("@Config_Variable", routvbles(j))
                cmd.ExecuteNonQuery()
            End If
        Next
        ' int_port is module state naming the current port; Nothing is sent as an empty string.
        cmd = New OleDbCommand("DELETE * from port_security where port = ?    ", Connection)
        cmd.Parameters.AddWithValue("@port", If(int_port, ""))
        cmd.ExecuteNonQuery()
    End Sub


    ''' <summary>
    ''' Adds an interface named "loopback" plus loopback_int_num to int_det and to the swiptbl
    ''' table, both linked to the current device through its int_index.
    ''' </summary>
    Private Sub update_confvariablefor_loopbackinterface()

        Dim int_ind As Integer
        Dim cmd As OleDbCommand

        ' int_ind stays 0 when deviceused has no int_device row, and that 0 is then written as
        ' ref.
        cmd = New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            int_ind = rd.Item(0)
        End If
        rd.Close()


        Dim int_str As String = "loopback%"

        ' The pattern 'loopback%' matches any interface name starting with loopback; the inserts
        ' below run only when the device already has at least one such interface.
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name like '" & int_str & "' ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))

        rd = cmd.ExecuteReader
        If rd.HasRows Then
            rd.Read()
            ' The reader is closed here and again at the end; the second Close covers the case
            ' with no matching rows.
            rd.Close()

            Dim int_name As String = "loopback" & loopback_int_num

            ' int_det gets the new name with shutdown, line and prot all 'up'; int_ind is written
            ' as a quoted string.
            cmd = New OleDbCommand("INSERT INTO int_det (int_name,shutdown,line,prot,ref) VALUES ('" & int_name & "','up','up','up', '" & int_ind & "')", Connection)
            cmd.ExecuteNonQuery()
            ' The swiptbl row marks the interface status true and links it through the same ref.
            cmd = New OleDbCommand("INSERT INTO " & swiptbl & " (int_name,int_status,ref) VALUES ('" & int_name & "',true, '" & int_ind & "')", Connection)
            cmd.ExecuteNonQuery()

        End If
        rd.Close()
    End Sub

    ''' <summary>
    ''' Sets each listed variable to 'enable' for the current device, walking routvbles from routlen
    ''' down to 0; only the first loaded row is used to find the column.
    ''' </summary>
    Private Sub update_confvariable_loginandothercommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim oTable As New DataTable
        Dim rout_len As Integer
        Dim ind As Integer
        Dim cmd As OleDbCommand
        Dim oAD As OleDbDataAdapter
        rout_len = routlen
        Dim colname As String
        For ind = rout_len To 0 Step -1
            oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", routvbles(ind))

            oAD.Fill(oTable)
            'fetching the value of concerned column 
            For Each row As DataRow In oTable.Rows
                For Each col As DataColumn In oTable.Columns

                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colname = col.ColumnName
                        cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'enable' where Config_Variable = ? ", Connection)
                        cmd.Parameters.AddWithValue("@Config_Variable", routvbles(ind))
                        cmd.ExecuteNonQuery()
                        Exit For
                    End If

                Next
                Exit For
            Next

        Next


    End Sub

    ''' <summary>
    ''' Marks each listed variable 'up' for the current device, from index routlen down to 0;
    ''' update_confvariablefor_shutdown follows the same steps but writes 'down'.
    ''' </summary>
    Private Sub update_confvariablefor_noshutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim ind As Integer
        Dim rout_len As Integer
        Dim colname As String
        Dim oAD As OleDbDataAdapter
        Dim ocmd As OleDbCommand
        Dim oTable As New DataTable
        rout_len = routlen
        For ind = rout_len To 0 Step -1
            oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", routvbles(ind))

            oAD.Fill(oTable)
            'fetching the value of concerned column 
            For Each row As DataRow In oTable.Rows
                For Each col As DataColumn In oTable.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colname = col.ColumnName

                        ocmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'up' where Config_Variable = ? ", Connection)
                        ocmd.Parameters.AddWithValue("@Config_Variable", routvbles(ind))
                        ocmd.ExecuteNonQuery()
                        Exit For
                    End If

                Next
                Exit For
            Next
        Next
    End Sub

    ''' <summary>
    ''' Marks each listed variable 'down' for the current device, in the same way that
    ''' update_confvariablefor_noshutdown writes 'up'.
    ''' </summary>
    Private Sub update_confvariablefor_shutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim ind As Integer
        Dim rout_len As Integer
        Dim colname As String
        Dim oAD As OleDbDataAdapter
        Dim ocmd As OleDbCommand
        Dim oTable As New DataTable
        rout_len = routlen
        For ind = rout_len To 0 Step -1
            oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", routvbles(ind))

            oAD.Fill(oTable)
            'fetching the value of concerned column 
            For Each row As DataRow In oTable.Rows
                For Each col As DataColumn In oTable.Columns
                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        colname = col.ColumnName

                        ocmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'down' where Config_Variable = ? ", Connection)
                        ocmd.Parameters.AddWithValue("@Config_Variable", routvbles(ind))
                        ocmd.ExecuteNonQuery()

                        Exit For
                    End If

                Next
                Exit For
            Next
        Next

    End Sub

    ''' <summary>
    ''' Disables the loopback_int variable for the current device, but only for the exact command
    ''' "no ip address" (case ignored) while ifacetype is "loopback".
    ''' </summary>
    Private Sub update_confvariablefor_noipaddressforloopbackinterface(ByVal strCmdTyped As String, ByVal routlen As Integer)
        Dim ind As Integer
        Dim rout_len As Integer
        Dim oAD As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim colname As String
        Dim oTable As New DataTable
        If StrComp(strCmdTyped, "no ip address", CompareMethod.Text) = 0 And ifacetype = "loopback" Then
            rout_len = routlen
            For ind = rout_len To 0 Step -1
                ' The query names loopback_int directly and does not use ind, so every pass
                ' selects and updates that one row.
                oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'loopback_int' ", Connection)

                oAD.Fill(oTable)
                'fetching the value of concerned column 
                For Each row As DataRow In oTable.Rows
                    For Each col As DataColumn In oTable.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            colname = col.ColumnName
                            cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'disable' where Config_Variable = 'loopback_int' ", Connection)
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If

                    Next

                    Exit For
                Next

            Next
        End If

    End Sub


    ''' <summary>
    ''' For the "disconnect" command, sets to 'nill' the first cell in each listed variable's row
    ''' whose value equals strmes1.
    ''' </summary>
    Private Sub update_confvariablefordisconnectcommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String, ByVal strmes1 As String)
        Dim ind As Integer
        Dim rout_len As Integer
        Dim oAD As OleDbDataAdapter
        Dim cmd As OleDbCommand
        Dim colname As String
        Dim oTable As New DataTable
        If StrComp(strCmdTyped, "disconnect", CompareMethod.Text) = 0 Then

            rout_len = routlen
            For ind = rout_len To 0 Step -1
                oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", routvbles(ind))

                ' Unlike the other routines, this one clears oTable before each Fill, so each pass
                ' sees only the current variable's row.
                oTable.Clear()
                oAD.Fill(oTable)
                'fetching the value of concerned column 
                For Each row As DataRow In oTable.Rows
                    For Each col As DataColumn In oTable.Columns
                        ' The match is on cell value, not column name, so whichever column holds
                        ' strmes1 is the one updated; only the first such column in the row is
                        ' changed.
                        If row(col) = strmes1 Then
                            colname = col.ColumnName
                            cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'nill' where Config_Variable = ? ", Connection)
                            cmd.Parameters.AddWithValue("@Config_Variable", routvbles(ind))
                            cmd.ExecuteNonQuery()
                            Exit For
                        End If

                    Next

                    Exit For
                Next

            Next
        End If

    End Sub
    ''' <summary>
    ''' Adds an eth_iplist row (master_ip, ip_add) for each Ethernet interface, on any device whose
    ''' row in the device table has 1 in its first column, that has an assigned address on the same
    ''' network as ip_add.
    ''' </summary>
    Sub ip_swpc_populate(ByVal ip_add As String, ByVal mask_add As String)
        Dim address() As String = Split(ip_add, ".")
        Dim mask() As String = Split(mask_add, ".")
        Dim net_id As String = address(0) And mask(0)
        Dim i As Integer
        For i = 1 To 3
            net_id = net_id & "." & (address(i) And mask(i))
        Next
        ' Each interface row in swiptbl is joined to its device in SwitchDeviceTable through
        ' dev_no = ref, giving the device name, ip, mask and interface name.
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[mask],[" & swiptbl & "].[int_name] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        Dim rd As OleDbDataReader = cmd.ExecuteReader
        While rd.Read
            Dim dev_name As String = rd.Item(0)
            Dim int_name As String = rd.Item(3)

            ' The device table is looked up by name while rd is still open; its first column is
            ' taken as the device index.
            cmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd.Parameters.AddWithValue("@Device_Name", If(dev_name, ""))
            Dim rd1 As OleDbDataReader = cmd.ExecuteReader
            ' dev_ind is set to 0 on each pass, so an interface row whose device has no
            ' matching device row is not taken as index 1.
            Dim dev_ind As Integer = 0
            If rd1.HasRows Then
                rd1.Read()
                dev_ind = rd1.Item(0)
            End If
            rd1.Close()
            ' InStr with compare mode 1 (text) ignores case, so "FastEthernet0" matches
            ' "ethernet".
            If dev_ind = 1 And (InStr(1, int_name, "ethernet", 1) <> 0 Or InStr(1, int_name, "fastethernet", 1) <> 0) Then
                Dim master_ip As String = rd.Item(1)
                Dim master_mask As String = rd.Item(2)
                ' The addresses "UA", "Unassigned" and "NA", in any case, mean no address and are
                ' skipped.
                If StrComp(master_ip, "UA", CompareMethod.Text) <> 0 And StrComp(master_ip, "Unassigned", CompareMethod.Text) <> 0 And StrComp(master_ip, "NA", CompareMethod.Text) <> 0 Then
                    Dim add, msk As String
                    add = master_ip
                    msk = master_mask
                    Dim add_part() As String = Split(add, ".")
                    Dim msk_part() As String = Split(msk, ".")
                    Dim netaid As String = add_part(0) And msk_part(0)
                    Dim m As Integer
                    For m = 1 To 3
                        netaid = netaid & "." & (add_part(m) And msk_part(m))
                    Next
                    ' The ids are compared as dotted text; each matching master adds its own row,
                    ' so several matches add several rows.
                    If StrComp(net_id, netaid, CompareMethod.Text) = 0 Then
                        cmd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                        cmd.Parameters.AddWithValue("@master_ip", If(master_ip, ""))
                        cmd.Parameters.AddWithValue("@sub_ip", If(ip_add, ""))
                        cmd.ExecuteNonQuery()
                    End If
                End If
            End If
        End While
        rd.Close()
    End Sub
    ''' <summary>
    ''' For "switchport mode trunk", writes 'trunk' into the current device's opmode variable for
    ''' each non-empty ifacetype_range entry from RangeStart to RangeEnd; any other command changes
    ''' nothing.
    ''' </summary>
    Private Sub update_confvariable_trunkopmode(ByVal strCmdtyped As String)
        Dim oTable As New DataTable
        Dim ind As Integer
        Dim ts3_int As String
        Dim colname As String
        Dim oAD As OleDbDataAdapter
        Dim cmd As OleDbCommand
        For ind = RangeStart To RangeEnd
            If ifacetype_range(ind) <> "" And StrComp(strCmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then
                ' An entry "fa5" gives the variable "fa5_trunk_opmode"; RangeStart and RangeEnd
                ' must lie within the bounds of ifacetype_range.
                ts3_int = ifacetype_range(ind) & "_trunk_opmode"
                oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", ts3_int)
                oAD.Fill(oTable)
                'fetching the value of concerned column name 
                For Each row As DataRow In oTable.Rows
                    For Each col As DataColumn In oTable.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            colname = col.ColumnName

                            cmd = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = 'trunk' where Config_Variable = ? ", Connection)
                            cmd.Parameters.AddWithValue("@Config_Variable", ts3_int)
                            cmd.ExecuteNonQuery()

                            Exit For
                        End If
                    Next
                Next
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like update_confvariable_trunkopmode but sets the _trunk_admode variables, and only
    ''' the first row in oTable is used to find the device column.
    ''' </summary>
    Private Sub update_confvariable_trunkadmode(ByVal strcmdtyped As String)
        'update all range interfaces matching their interfaces
        Dim oTable As New DataTable
        Dim ind As Integer
        Dim ts3_int As String
        Dim colname As String
        Dim oAD As OleDbDataAdapter
        Dim cmd As OleDbCommand
        For ind = RangeStart To RangeEnd
            If ifacetype_range(ind) <> "" And StrComp(strcmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then
                ts3_int = ifacetype_range(ind) & "_trunk_admode"
                oAD = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                oAD.SelectCommand.Parameters.AddWithValue("@Config_Variable", ts3_int)
                oAD.Fill(oTable)
                'fetching the value of concerned column name 
                For Each row As DataRow In oTable.Rows
                    For Each col As DataColumn In oTable.Columns
                        If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            colname = col.ColumnName
                            cmd = New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = 'trunk' where Config_Variable = ? ", Connection)
                            cmd.Parameters.AddWithValue("@Config_Variable", ts3_int)
                            cmd.ExecuteNonQuery()

                            Exit For
                        End If
                    Next
                    Exit For
                Next
                Continue For
            End If
        Next
    End Sub
    ''' <summary>
    ''' For a single-word command, counts the tblsublabcmds rows whose command starts with it for
    ''' the current prompt and device, sets CommandFound and AmbiguousCommand, and applies the
    ''' command only when exactly one row matched; input containing a space goes to
    ''' multicmdlevelcheck2.
    ''' </summary>
    Sub commandcheck1()
        Dim count, index As Integer
        'For checking ambiguity of commands beyond almost 
        Dim str As String = ""
        index = InStr(query_rec, " ")
        If index = 0 Then
            ' query_rec is rewritten in place: ' and [ both become '', then % is added, so "sh"
            ' becomes "sh%". The parameter turns '' back into ', so "[x" is searched as "'x%".
            query_rec = Replace(query_rec, "'", "''")
            query_rec = Replace(query_rec, "[", "''")
            query_rec = query_rec & "%"

            count = 0

            ' dev_used_ind is an Integer, so the concatenated ref is a plain number; prompt is
            ' sent as "" when Nothing.
            Dim cmd As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind, Connection)
            cmd.Parameters.AddWithValue("@command", Replace(query_rec, "''", "'"))
            cmd.Parameters.AddWithValue("@commandprompt", If(prompt, ""))
            Dim rd As OleDbDataReader = cmd.ExecuteReader
            If rd.HasRows Then
                While rd.Read
                    count += 1
                End While
                If count = 0 Then
                    CommandFound = False
                    Exit Sub
                ElseIf count >= 2 Then
                    ' Two or more prefix matches, as when one letter starts several commands at
                    ' this prompt, mark the command ambiguous.
                    CommandFound = True
                    AmbiguousCommand = True
                Else
                    CommandFound = True
                End If
            Else
                CommandFound = False
                rd.Close()
                Exit Sub
            End If
            rd.Close()
            ' AmbiguousCommand is set True here but never cleared, so a True left by an earlier
            ' check keeps ApplyMatchedCommand from running.
            If CommandFound = True And AmbiguousCommand = False Then
                ApplyMatchedCommand()
            End If
        Else
            ' Multi-word input is passed on with query_rec left unchanged.
            multicmdlevelcheck2()

        End If
    End Sub


End Module
