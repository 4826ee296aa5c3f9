' These routines record the effect of typed switch configuration commands in the database behind
' the module-level Connection. Most follow one pattern: for each variable name from
' routvbles(routlen) down to routvbles(0), load that variable's row from swvblestbl, find the
' column whose name matches deviceused case-insensitively, and overwrite that cell with a fixed
' state such as 'trunk', 'enable', 'disable', 'up', 'down' or 'unassigned'. They rely on
' module-level state (Connection, table names, deviceused, ifacetype and the interface range)
' being set before they are called. The <interface>_trunk_opmode variable is written by
' update_confvariable_trunkopmode and read by condfor_switchportmode, so setting trunk mode later
' causes port security to be rejected. Other routines keep side tables in step: static routes,
' loopback interfaces, port_security rows and eth_iplist, which pairs addresses that fall in the
' same subnet.
Imports System
Imports System.Data.OleDb
Imports System.Math
Imports System.Data

Partial Module modswitchsim
  
 
#Region "functions to update config_variable table for various commands based on each device"
    ''' <summary>
    ''' Sets the current device's cell to 'trunk' for each variable in routvbles(0..routlen).
    ''' </summary>
    Private Sub updateconfvariable_switchporttrunk(routvbles() As String, routlen As Integer)
        ' dt is never cleared, so rows from every pass accumulate; the UPDATE is keyed on
        ' routvbles(i), not on the row, so the row loop only decides whether any row is loaded and
        ' supplies the column list.
        Dim dt As New DataTable
        ' routlen is the highest index used, so routvbles needs at least routlen+1 entries; a
        ' routlen of -1 runs no pass.
        For i As Integer = routlen To 0 Step -1
            Dim Oleda As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            Oleda.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            Oleda.Fill(dt)
            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim colname As String = column.ColumnName
                        ' A column name cannot be passed as a parameter, so the table's own
                        ' spelling of the device column is spliced into the SQL while the variable
                        ' name stays a parameter.
                        Dim Olecmd As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = 'trunk' where Config_Variable = ? ", Connection)
                        Olecmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        Olecmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Resets each listed variable to 'unassigned' for the current device. For "no ip address" it
    ''' first drops the eth_iplist entries tied to the device's FastEthernet1 address.
    ''' </summary>
    Private Sub update_confvariable_noiprouteandnobanner(routlen As Integer, routvbles() As String, strcmdtyped As String)

        Dim dt As New DataTable
        Dim eipadd As String = ""
        For i As Integer = routlen To 0 Step -1
            If StrComp(strcmdtyped, "no ip address", vbTextCompare) = 0 Then
                ' The variable name is fixed here, so whichever interface the command was typed
                ' on, the address read is the one stored under FastEthernet1_ip_address.
                Dim oleda As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_ip_address" & "' ", Connection)
                oleda.Fill(dt)
                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            eipadd = row(column)
                            Exit For
                        End If
                    Next
                    ' Only the first row in dt is read. In the first pass this fill comes before
                    ' any other, so that first row is the FastEthernet1_ip_address row in every
                    ' later pass as well.
                    Exit For
                Next
                ' When dev_used_ind is not 1, the eth_iplist rows whose sub_ip equals that address
                ' are removed; ip_swpc_populate writes sub_ip from its ip_add argument.
                If dev_used_ind <> 1 Then
                    Dim olcmd_e_iplistdel As New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", Connection)
                    olcmd_e_iplistdel.Parameters.AddWithValue("@sub_ip", If(eipadd, ""))
                    olcmd_e_iplistdel.ExecuteNonQuery()
                End If
            End If
            ' This reset runs for every command that reaches this method, not only for "no ip
            ' address".
            Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            ole.Fill(dt)
            ' There is no Exit For over rows, so the same UPDATE can run once per row held in dt;
            ' each run writes the same value.
            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim colname As String = column.ColumnName
                        Dim oled As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = 'unassigned' where Config_Variable = ? ", Connection)
                        oled.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        oled.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next

        Next
        ' Static routes are removed only for a "no ip route" command.
        If StrComp(strcmdtyped, "no ip route", vbTextCompare) = 0 Or InStr(1, strcmdtyped, "no ip route ", vbTextCompare) = 1 Then
            static_route_remove(deviceused)
        End If

    End Sub
    ''' <summary>
    ''' Deletes every staticroutedet row whose refdev equals the dev_no that DeviceTable holds for
    ''' dev_use.
    ''' </summary>
    Public Sub static_route_remove(ByVal dev_use As String)


        Dim oleb1_remove As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & DeviceTable & "].[dev_no]  FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        oleb1_remove.Parameters.AddWithValue("@dev_name", If(dev_use, ""))
        Dim dr2 As OleDb.OleDbDataReader = oleb1_remove.ExecuteReader()
        ' If no device row matches, dev_no keeps its default of 0 and the delete targets refdev =
        ' 0.
        Dim dev_no As Integer
        If dr2.HasRows Then
            dr2.Read()
            dev_no = CInt(dr2(0))
        End If
        dr2.Close()
        ' dev_no is an Integer, so it is concatenated directly into the statement rather than
        ' passed as a parameter.
        Dim olcmd_static_del As New OleDbCommand("delete from staticroutedet where refdev = " & dev_no, Connection)
        olcmd_static_del.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Sets each listed variable to 'disable' for the current device.
    ''' </summary>
    Private Sub update_confvariable_noiproutingandothercommand(routlen As Integer, routvbles() As String)
        Dim dt As New DataTable
        For i As Integer = routlen To 0 Step -1
            Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            ole.Fill(dt)
            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim colname As String = column.ColumnName
                        Dim oleCmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'disable' where Config_Variable = ? ", Connection)
                        oleCmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        oleCmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
                ' Only dt's first row is visited. Every row shares the same columns and the UPDATE
                ' uses routvbles(i), so one row is enough.
                Exit For
            Next
        Next

    End Sub
    ''' <summary>
    ''' Loads the whole variables table only to find the device column, then hands that column to
    ''' setdef_port_security once. If the table has no rows, nothing is reset.
    ''' </summary>
    Private Sub update_confvariablefor_noswitchportsecurity(routvbles() As String)

        Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & "  ", Connection)
        Dim dt As New DataTable
        ole.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each column As DataColumn In dt.Columns
                If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                    Dim colname As String = column.ColumnName
                    setdef_port_security(routvbles, colname)
                    Exit For
                End If
            Next
            Exit For
        Next

    End Sub
    ''' <summary>
    ''' Restores the port-security variables of one device column to their default values, then
    ''' removes the interface's port_security entries.
    ''' </summary>
    Private Sub setdef_port_security(ByVal routvbles() As String, ByVal column1 As String)
        Dim oleCmd As OleDbCommand
        Dim var3(0), var4 As String
        For i As Integer = 0 To UBound(routvbles)
            ' Everything after the first underscore is joined without separators; for example
            ' "FastEthernet1_sec_max" gives "secmax" and "FastEthernet1_sec_violat_mode" gives
            ' "secviolatmode".
            var3 = Split(routvbles(i), "_")
            ' var3(1) is read unconditionally, so every entry must contain at least one
            ' underscore.
            var4 = var3(1)
            For j As Integer = 2 To UBound(var3)
                var4 = var4 + var3(j)
            Next
            If var4 = "security" Then
                oleCmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = 'disable' where Config_Variable = ? ", Connection)
                oleCmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                oleCmd.ExecuteNonQuery()
            ElseIf var4 = "secmax" Then
                ' The maximum is written as the unquoted number 1, while the other two defaults
                ' are quoted strings. Variables with any other suffix are left untouched.
                oleCmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = 1 where Config_Variable = ? ", Connection)
                oleCmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                oleCmd.ExecuteNonQuery()
            ElseIf var4 = "secviolatmode" Then
                oleCmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = 'shutdown' where Config_Variable = ? ", Connection)
                oleCmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                oleCmd.ExecuteNonQuery()
            End If
        Next
        ' This delete runs once after the loop, keyed on the module-level int_port, whether or not
        ' any variable above matched.
        Dim oleCmd2 As New OleDbCommand("DELETE * from port_security where port = ?", Connection)
        oleCmd2.Parameters.AddWithValue("@port", If(int_port, ""))
        oleCmd2.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Adds a loopback interface named from loopback_int_num to int_det and swiptbl for the current
    ''' device.
    ''' </summary>
    Private Sub update_confvariablefor_loopbackinterface()
        Dim dr1 As OleDbDataReader
        Dim intdevindex As Integer
        Dim strsplchr As String
        Dim oleCmd As OleDbCommand = New OleDbCommand("SELECT int_index from int_device where dev_name = ?", Connection)
        oleCmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr1 = oleCmd.ExecuteReader()
        ' If the device has no int_device row, intdevindex stays 0 and that value is used as ref
        ' below.
        If dr1.HasRows Then
            dr1.Read()
            intdevindex = dr1(0)
        End If
        dr1.Close()
        ' The % wildcard makes the LIKE match any int_name beginning with "loopback".
        strsplchr = "loopback%"
        Dim oleCmd2 As OleDbCommand = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name like '" & strsplchr & "' ", Connection)
        oleCmd2.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr1 = oleCmd2.ExecuteReader()
        ' Both inserts happen only when the device already has at least one loopback row in
        ' int_det; otherwise nothing is written.
        If dr1.HasRows Then
            dr1.Read()
            dr1.Close()
            Dim intnum As String
            intnum = "loopback" & loopback_int_num
            ' With loopback_int_num = 3 the name is "loopback3"; shutdown, line and protocol all
            ' start as 'up'.
            Dim oleCmd1 As New OleDbCommand("INSERT INTO int_det (int_name,shutdown,line,prot,ref) VALUES ('" & intnum & "','up','up','up', '" & intdevindex & "')", Connection)
            oleCmd1.ExecuteNonQuery()

            ' The same name and ref go into swiptbl with int_status true, so the interface also
            ' appears in the IP table that ip_swpc_populate scans.
            Dim olecmd3 As OleDbCommand = New OleDbCommand("INSERT INTO " & swiptbl & " (int_name,int_status,ref) VALUES ('" & intnum & "',true, '" & intdevindex & "')", Connection)
            olecmd3.ExecuteNonQuery()
        End If
        dr1.Close()

    End Sub
    ''' <summary>
    ''' Sets each listed variable to 'enable'. For "switchport port-security", the current interface
    ''' must first be in access mode.
    ''' </summary>
    Private Sub update_confvariable_loginandothercommand(strCmdTyped As String, routlen As Integer, routvbles() As String)

        Dim dt As New DataTable
        ' Only this exact command text triggers the guard; every other command goes straight to
        ' the updates.
        If strCmdTyped = "switchport port-security" Then
            If Not condfor_switchportmode() Then
                ' On rejection the message is left in response and no variable is changed.
                response = "Command rejected: " & ifacetype & " is not an accessport"
                Exit Sub
            End If
        End If
        For i As Integer = routlen To 0 Step -1

            Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            ole.Fill(dt)

            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim colname As String = column.ColumnName
                        Dim Olecmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'enable' where Config_Variable = ? ", Connection)
                        Olecmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        Olecmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
                Exit For
            Next

        Next
    End Sub
    ''' <summary>
    ''' Returns True only when the current device's &lt;ifacetype&gt;_trunk_opmode value is ACCESS,
    ''' ignoring case.
    ''' </summary>
    Private Function condfor_switchportmode() As Boolean
        Dim dt As New DataTable
        Dim var_opmode, vble_val As String
        vble_val = ""
        ' For example, ifacetype "FastEthernet1" looks up "FastEthernet1_trunk_opmode".
        var_opmode = ifacetype & "_trunk_opmode"
        Dim oled As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        oled.SelectCommand.Parameters.AddWithValue("@Config_Variable", var_opmode)
        oled.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    vble_val = row(col)
                    Exit For
                End If
            Next col
            Exit For
        Next row
        ' If no row is found, vble_val stays "" and the result is False, so the port-security
        ' command is then rejected.
        If UCase(vble_val) = "ACCESS" Then
            condfor_switchportmode = True
        Else
            condfor_switchportmode = False
        End If
    End Function
    ''' <summary>
    ''' Reads &lt;ifacetype&gt;_trunk_admode for the current device and turns two stored values into
    ''' display text. Any other value is returned as stored, and "" is returned when no row exists.
    ''' </summary>
    Private Function functtoret_switchportmode() As String
        Dim dt As New DataTable
        Dim var_opmode, vble_val As String
        vble_val = ""
        var_opmode = ifacetype & "_trunk_admode"
        Dim oled As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        oled.SelectCommand.Parameters.AddWithValue("@Config_Variable", var_opmode)
        oled.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    vble_val = row(col)
                    Exit For
                End If
            Next col
            Exit For
        Next row
        If vble_val = "dynamic desirable" Then
            vble_val = "dynamic port"
        ElseIf vble_val = "trunk" Then
            vble_val = "trunk port"
        End If
        functtoret_switchportmode = vble_val
    End Function
    ''' <summary>
    ''' Marks each listed variable 'up' for the current device.
    ''' </summary>
    Private Sub update_confvariablefor_noshutdown(strCmdTyped As String, routlen As Integer, routvbles() As String)
        Dim dt As New DataTable
        Dim colname As String
        For i As Integer = routlen To 0 Step -1


            Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            ole.Fill(dt)

            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        colname = column.ColumnName
                        Dim Olecmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'up' where Config_Variable = ? ", Connection)
                        Olecmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        Olecmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
                Exit For
            Next
        Next
    End Sub
    ''' <summary>
    ''' Marks each listed variable 'down' for the current device; it is the counterpart of
    ''' update_confvariablefor_noshutdown.
    ''' </summary>
    Private Sub update_confvariablefor_shutdown(strCmdTyped As String, routlen As Integer, routvbles() As String)
        Dim dt As New DataTable
        Dim colname As String
        For i As Integer = routlen To 0 Step -1
            Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
            ole.Fill(dt)

            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        colname = column.ColumnName
                        Dim Olecmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'down' where Config_Variable = ? ", Connection)
                        Olecmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                        Olecmd.ExecuteNonQuery()
                        Exit For
                    End If
                Next
                Exit For
            Next
        Next
    End Sub

    ''' <summary>
    ''' Disables the loopback_int variable for the current device, only for "no ip address" typed on
    ''' the loopback interface.
    ''' </summary>
    Private Sub update_confvariablefor_noipaddressforloopbackinterface(strCmdTyped As String, routlen As Integer)

        Dim dt As New DataTable
        Dim colname As String
        If StrComp(strCmdTyped, "no ip address", vbTextCompare) = 0 And ifacetype = "loopback" Then
            ' The loop body does not use i, so each of the routlen+1 passes issues the same
            ' update; with routlen below 0 none runs.
            For i As Integer = routlen To 0 Step -1
                Dim ole1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'loopback_int' ", Connection)
                ole1.Fill(dt)

                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            colname = column.ColumnName
                            Dim Olecmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & colname & " = 'disable' where Config_Variable = 'loopback_int' ", Connection)
                            Olecmd.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                    Exit For
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' For the "disconnect" command, clears the cell in each listed variable's row that holds
    ''' strmes1 by writing 'nill'.
    ''' </summary>
    Private Sub update_confvariablefordisconnectcommand(strCmdTyped As String, routlen As Integer, routvbles() As String, strmes1 As String)
        Dim dt As New DataTable
        Dim colnm As String
        If StrComp(strCmdTyped, "disconnect", vbTextCompare) = 0 Then
            For i As Integer = routlen To 0 Step -1

                Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                dt.Clear()
                ole.Fill(dt)

                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        ' Here the column is chosen by value, not by device name. dt is cleared
                        ' each pass, so the row checked is the current variable's own row.
                        If row(column) = strmes1 Then
                            ' Only the first column whose value equals strmes1 is changed; if no
                            ' column matches, the row stays as it is.
                            colnm = column.ColumnName
                            Dim Olecmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & colnm & " = 'nill' where Config_Variable = ? ", Connection)
                            Olecmd.Parameters.AddWithValue("@Config_Variable", If(routvbles(i), ""))
                            Olecmd.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                    Exit For
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Records ip_add in eth_iplist against every qualifying Ethernet interface address that lies
    ''' in the same subnet.
    ''' </summary>
    Public Sub ip_swpc_populate(ByVal ip_add As String, ByVal mask_add As String)
        Dim u_ip, u_mask, u_subip, ipadd1, ipadd2, ipadd3, mainaddress As String
        Dim cnt_int, int_dev_ind As Integer
        Dim olecmd As OleDbCommand, oleread As OleDbDataReader
        Dim temp_dev_name, temp_int_name As String
        Dim ipadd() As String = Split(ip_add, ".")
        Dim maskadd() As String = Split(mask_add, ".")
        ipadd1 = ipadd(0) And maskadd(0)
        For n As Integer = 1 To 3
            ipadd1 = ipadd1 & "." & (ipadd(n) And maskadd(n))
        Next
        ' Lists every interface of every device together with its stored ip and mask.
        olecmd = New OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[mask],[" & swiptbl & "].[int_name] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        oleread = olecmd.ExecuteReader()
        While oleread.Read()
            temp_dev_name = oleread(0)
            temp_int_name = oleread(3)
            ' A second reader is opened on the same Connection while the outer reader is still
            ' open. It is closed on each pass, before the next outer Read.
            Dim olecmd1 As New OleDbCommand("select * from device where Device_Name = ?", Connection)
            olecmd1.Parameters.AddWithValue("@Device_Name", If(temp_dev_name, ""))
            Dim oleread1 As OleDbDataReader = olecmd1.ExecuteReader()
            int_dev_ind = 0
            If oleread1.HasRows Then
                oleread1.Read()
                ' The first column of the matching device row must equal 1 for the interface to be
                ' considered; if no row matches, the value stays 0.
                int_dev_ind = oleread1(0)
            End If
            oleread1.Close()
            ' Every interface name containing "fastethernet" also contains "ethernet", so the
            ' first InStr test alone decides this branch.
            If int_dev_ind = 1 And (InStr(1, temp_int_name, "ethernet", vbTextCompare) <> 0 Or InStr(1, temp_int_name, "fastethernet", vbTextCompare) <> 0) Then
                u_ip = oleread(1)
                u_mask = oleread(2)
                ' The placeholder values UA, Unassigned and NA are skipped, because they cannot be
                ' split into four octets.
                If Not StrComp(u_ip, "UA", vbTextCompare) = 0 And Not StrComp(u_ip, "Unassigned", vbTextCompare) = 0 And Not StrComp(u_ip, "NA", vbTextCompare) = 0 Then
                    Dim ipadd_temp() As String = Split(u_ip, ".")
                    Dim maskadd_temp() As String = Split(u_mask, ".")
                    ' Each interface's subnet is worked out with its own mask, not with mask_add.
                    ipadd2 = ipadd_temp(0) And maskadd_temp(0)
                    For m As Integer = 1 To 3
                        ipadd2 = ipadd2 & "." & (ipadd_temp(m) And maskadd_temp(m))
                    Next
                    If StrComp(ipadd1, ipadd2, vbTextCompare) = 0 Then
                        olecmd = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                        olecmd.Parameters.AddWithValue("@master_ip", If(u_ip, ""))
                        olecmd.Parameters.AddWithValue("@sub_ip", If(ip_add, ""))
                        olecmd.ExecuteNonQuery()
                    End If
                End If
            End If
        End While
        oleread.Close()
    End Sub
    ''' <summary>
    ''' For "switchport mode trunk", sets &lt;interface&gt;_trunk_opmode to 'trunk' for the current
    ''' device on each interface from _rangeStart to _rangeEnd.
    ''' </summary>
    Private Sub update_confvariable_trunkopmode(strCmdtyped As String)
        Dim dt As New DataTable
        Dim colname As String
        For n As Integer = _rangeStart To _rangeEnd
            ' Empty slots in ifacetype_range are skipped. Because the command test sits inside the
            ' loop, any other command leaves every interface unchanged.
            If ifacetype_range(n) <> "" And StrComp(strCmdtyped, "switchport mode trunk", vbTextCompare) = 0 Then
                Dim var_str As String = ifacetype_range(n) & "_trunk_opmode"
                Dim ole As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                ole.SelectCommand.Parameters.AddWithValue("@Config_Variable", var_str)
                ole.Fill(dt)

                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            colname = column.ColumnName
                            ' Once this runs, condfor_switchportmode returns False for these
                            ' interfaces, so a later "switchport port-security" on them is
                            ' rejected.
                            Dim Olecmd As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & colname & " = 'trunk' where Config_Variable = ? ", Connection)
                            Olecmd.Parameters.AddWithValue("@Config_Variable", var_str)
                            Olecmd.ExecuteNonQuery()
                            Exit For
                        End If
                    Next
                    Exit For
                Next
            End If
        Next
    End Sub
#End Region
End Module
