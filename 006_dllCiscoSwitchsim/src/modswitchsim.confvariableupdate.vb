Option Explicit On
Imports System.Data.OleDb 'importing VB.net data access namespace i.e (oledb)enable us ms access database to be access from VB.net
Partial Module modswitchsim
    '-------------------------------------------------------------------------
    'Declaration of variables common for all switchsim modules



    '-------------------------------------------------------------------------------
    '-------------declaration of variable for modSSfunction1-------------------------------------
    '-------------------------------------------------------------------------------
    Private Sub condtostore_usertypedcommands(ByVal strcmdtyped As String)
        ' Builds the line echoed to the simulated console: the prefix deviceused & prompt &
        ' ifacetype & "#" followed by the command, appended to strconsoleres1 after a newline. For
        ' commands that take arguments, the argument words are taken back out of the full typed
        ' line in query_rec, so only the commands listed below show their values.
        Dim strsplit_query() As String
        Dim temp_store As String
        Dim strcmplt_cmd As String
        ' Split works on single spaces, so query_rec must hold enough words for the index used
        ' below; doubled spaces produce empty entries and shift the positions.
        strsplit_query = Split(query_rec, " ")
        ' Trim lets a command with stray leading or trailing spaces still match one of the exact
        ' strings below.
        strcmdtyped = Trim(strcmdtyped)
        If strcmdtyped = "ip address" Then
            temp_store = strcmdtyped & " " & strsplit_query(2) & " " & strsplit_query(3)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        ElseIf strcmdtyped = "duplex" Then
            ' Two-word commands keep word 1 as their value, e.g. "duplex full" is echoed as
            ' "duplex full".
            temp_store = strcmdtyped & " " & strsplit_query(1)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        ElseIf strcmdtyped = "speed" Then
            temp_store = strcmdtyped & " " & strsplit_query(1)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        ElseIf strcmdtyped = "switchport access vlan" Then
            ' Commands of three words keep word 3, e.g. "switchport access vlan 10" appends
            ' "switchport access vlan 10".
            temp_store = strcmdtyped & " " & strsplit_query(3)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        ElseIf strcmdtyped = "switchport port-security maximum" Then
            temp_store = strcmdtyped & " " & strsplit_query(3)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd

        ElseIf strcmdtyped = "switchport trunk encapsulation" Then
            temp_store = strcmdtyped & " " & strsplit_query(3)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        ElseIf strcmdtyped = "switchport port-security violation" Then
            temp_store = strcmdtyped & " " & strsplit_query(3)
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & temp_store
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        Else
            ' Any other command is echoed as typed after trimming, with no arguments taken from
            ' query_rec.
            strcmplt_cmd = deviceused & prompt & ifacetype & "#" & strcmdtyped
            strconsoleres1 = strconsoleres1 & vbNewLine & strcmplt_cmd
        End If
    End Sub
    ''' <summary>
    ''' When the typed command is "hostname", compared ignoring case, copies the stored hostname for
    ''' the current device into device; other commands leave device unchanged.
    ''' </summary>
    Private Sub fetch_devicenamefor_assignedhostname(ByVal strCmdTyped As String)
        Dim cmdtyp2 As OleDbDataAdapter
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        If StrComp(strCmdTyped, "hostname", CompareMethod.Text) = 0 Then
            ' sets the device name according to the assigned hostname on user command
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
            ' Fill opens and closes Connection itself when it is closed. The variables table holds
            ' one row per Config_Variable and one column per device name, so the device's value
            ' sits in the column named after deviceused.
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    ' Column names are matched to deviceused ignoring case.
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                        device = dr.Item(dc)
                        GoTo stkhstnmecnfdvble
                    End If
                Next
                ' The jump after the column loop means only the first returned row is examined; if
                ' it has no column for deviceused, device keeps its old value.
                GoTo stkhstnmecnfdvble
            Next
stkhstnmecnfdvble:
        End If
        dstcfgvbles.Rows.Clear()

    End Sub
    ''' <summary>
    ''' Writes the VLAN number in routvalues(0) to the "&lt;interface&gt;_vlan" variable of every
    ''' interface held in ifacetype_range between indexes TimeSlot2 and TimeSlot3, for the current
    ''' device.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportaccvlannum()
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        ' Both bounds are included; if TimeSlot2 is greater than TimeSlot3 the loop body does not
        ' run.
        For i = TimeSlot2 To TimeSlot3

            ' Empty slots in the range are skipped, and nothing is written when routvalues(0) is
            ' empty. E.g. ifacetype_range(i) = "FastEthernet1" gives the variable name
            ' "FastEthernet1_vlan".
            If ifacetype_range(i) <> "" And routvalues(0) <> "" Then
                ' updates the configuration variable of the device configuration table with user supplied Value

                cfgvblenm = ifacetype_range(i) & "_vlan"
                cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
                ' The DataTable is not cleared between iterations, so rows accumulate; the row is
                ' only used to confirm that a column for deviceused exists, while the UPDATE
                ' itself selects its row by cfgvblenm.
                cmdtyp2.Fill(dstcfgvbles)
                For Each dr In dstcfgvbles.Rows

                    For Each dc In dstcfgvbles.Columns

                        If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            col = dc.ColumnName
                            ' The matched column name is placed in the SQL text, while the value
                            ' goes in through a positional OleDb parameter; ExecuteNonQuery needs
                            ' Connection to be open already.
                            Dim cmdupdconfvble As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & col & " = ? where Config_Variable = '" & cfgvblenm & "' ", Connection)
                            cmdupdconfvble.Parameters.AddWithValue("?", routvalues(0))
                            cmdupdconfvble.ExecuteNonQuery()
                            GoTo upd_swprtvln_cnfvn
                        End If
                    Next
                    GoTo upd_swprtvln_cnfvn
                Next
upd_swprtvln_cnfvn:
            End If
        Next
        dstcfgvbles.Rows.Clear()

    End Sub
    ''' <summary>
    ''' Writes user values to the variables named in routvbles(0..routlen) for the current device,
    ''' after command-specific checks. Names advance with i, while values in the module-level
    ''' routvalues advance with intvbleopcnt, which starts at 0 and moves on only after an UPDATE
    ''' has run.
    ''' </summary>
    Private Sub update_otherconfiguredevicetable(ByVal routvbles() As String, ByVal routlen As Integer, ByVal strcmdtyped As String)
        Dim cmdtyp2 As OleDbDataAdapter
        Dim col, cfgvblenm, brky As String
        Dim intvbleopcnt, i, vlan_Num As Integer
        Dim rdr As OleDbDataReader
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        brky = ""
        ' The loop includes routlen, so routvbles must have at least routlen + 1 entries.
        For i = 0 To routlen

            ' A pass whose current value is empty is skipped entirely, and the same value is
            ' checked again for the next name.
            If routvalues(intvbleopcnt) <> "" Then
                If StrComp(strcmdtyped, "switchport access vlan", vbTextCompare) = 0 Then
                    ' vlan_Num receives the device's number here, read from dev_no of
                    ' SwitchDeviceTable, or from the first column of the device table when no
                    ' dev_no row exists; it stays 0 if neither query finds the device.
                    vlan_Num = 0
                    Dim cmdr As New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = '" & deviceused & "' ", Connection)
                    rdr = cmdr.ExecuteReader()
                    If rdr.HasRows Then
                        rdr.Read()
                        vlan_Num = rdr(0)
                    Else
                        rdr.Close()
                        Dim cmdr1 As New OleDbCommand("select * from device where Device_Name = '" & deviceused & "'", Connection)
                        rdr = cmdr1.ExecuteReader()
                        If rdr.HasRows Then
                            rdr.Read()
                            vlan_Num = rdr(0)
                        End If
                    End If
                    rdr.Close()
                    ' OleDb ignores parameter names and binds the "?" markers by position, so the
                    ' VLAN value must be added before the device number.
                    Dim cmdr2 As New OleDbCommand("select * from vlan_info where vlan_num = ? and ref_dev = ?", Connection)
                    cmdr2.Parameters.AddWithValue("?", routvalues(intvbleopcnt))
                    cmdr2.Parameters.AddWithValue("?", vlan_Num)
                    rdr = cmdr2.ExecuteReader()
                    ' If vlan_info has no row for that VLAN on that device, the message goes to
                    ' response and the method returns before this or any later name is written.
                    If Not rdr.HasRows Then
                        rdr.Read()
                        response = "This Vlan number doesn't exist,so you cant assign this no. to a port"
                        rdr.Close()
                        Exit Sub
                    End If
                    rdr.Close()
                ElseIf StrComp(strcmdtyped, "ip default-gateway", vbTextCompare) = 0 Then
                    ' The stored variable name is replaced by "default_gateway"; an array passed
                    ' ByVal still refers to the caller's array, so the caller's routvbles element
                    ' changes as well.
                    routvbles(i) = "default_gateway"
                ElseIf strcmdtyped = "switchport port-security maximum" Then
                    ' Port-security values are refused unless condfor_switchportmode returns True;
                    ' the reply names the mode returned by functtoret_switchportmode, and nothing
                    ' further is written.
                    If condfor_switchportmode() = False Then
                        brky = functtoret_switchportmode()
                        response = ifacetype & " is a " & brky & ", port security parameters cannot be set"
                        Exit Sub
                    End If
                ElseIf strcmdtyped = "switchport port-security violation" Then
                    If condfor_switchportmode() = False Then
                        brky = functtoret_switchportmode()
                        response = ifacetype & " is a " & brky & ", port security parameters cannot be set"
                        Exit Sub
                    End If
                End If

                cfgvblenm = routvbles(i)
                ' updates the configuration variable of the swvblestbl with user supplied Value ... denoted by routvalues(intvbleopcnt) 
                cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
                cmdtyp2.Fill(dstcfgvbles)
                For Each dr In dstcfgvbles.Rows

                    For Each dc In dstcfgvbles.Columns

                        If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            col = dc.ColumnName

                            Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & col & " = ? where Config_Variable = '" & cfgvblenm & "' ", Connection)
                            cmdupdconfvble.Parameters.AddWithValue("?", routvalues(intvbleopcnt))
                            cmdupdconfvble.ExecuteNonQuery()
                            ' Only a write consumes a value: with two names and values "a" and
                            ' "b", if the first name finds no device column, "a" is written to the
                            ' second name.
                            intvbleopcnt = intvbleopcnt + 1
                            GoTo otherconfdev
                        End If
                    Next
                    ' Leaving after the first row keeps a single UPDATE per name; the first row is
                    ' enough because every row has the same columns.
                    GoTo otherconfdev
                Next
otherconfdev:
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns True when any cell of the hostname row equals strmes, including its Config_Variable
    ''' cell, so strmes "hostname" itself yields True; otherwise it returns False. It only reads and
    ''' changes no table.
    ''' </summary>
    Private Function update_hostname_configurevariable(ByVal strmes As String) As Boolean
        Dim cmdtyp2 As OleDbDataAdapter
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        update_hostname_configurevariable = False
        cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        cmdtyp2.Fill(dstcfgvbles)
        For Each dr In dstcfgvbles.Rows

            For Each dc In dstcfgvbles.Columns
                ' checks whether the hostname configuration variable of the swvblestbl holds the given value
                If dr(dc) = strmes Then
                    update_hostname_configurevariable = True
                    ' The jump ends the search at the first match.
                    GoTo updt_cnfvbl
                End If
            Next
        Next
updt_cnfvbl:
    End Function
    ''' <summary>
    ''' Sets each variable from routvbles(routlen) down to routvbles(0) to "access" in the current
    ''' device's column; routvbles must have at least routlen + 1 entries.
    ''' </summary>
    Private Sub updateconfvariable_switchportmodeaccess(ByVal routvbles() As String, ByVal routlen As Integer)
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim cmdrd As New OleDbCommand
        dstcfgvbles = New DataTable
        ' updates the configuration variable of the swvblestbl denoted by routvbles() with value access
        For i = routlen To 0 Step -1

            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    ' As in the other updaters, the filled row only proves that a column for
                    ' deviceused exists; if none does, that name is skipped.
                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName
                        Dim cmdupdconfvble As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & col & " = '" & "access" & "' where Config_Variable = '" & cfgvblenm & "' ", Connection)
                        cmdupdconfvble.ExecuteNonQuery()
                        GoTo swtchprtmod
                    End If
                Next
                GoTo swtchprtmod
            Next
swtchprtmod:
        Next
    End Sub
    ''' <summary>
    ''' For "no switchport", resets the current interface's trunk variables:
    ''' "&lt;ifacetype&gt;_trunk_opmode" becomes "down" and "&lt;ifacetype&gt;_trunk_admode" becomes
    ''' "dynamic desirable".
    ''' </summary>
    Private Sub updateconfvariable_noswitchportmode(ByVal routvbles() As String, ByVal routlen As Integer)
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        'updates the enteries in the swvblestbl with value down or dynamic desirable for no switchport command execution
        For i = routlen To 0 Step -1

            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName
                        ' Names are matched against ifacetype exactly, e.g. ifacetype
                        ' "FastEthernet1" matches "FastEthernet1_trunk_opmode"; any other name in
                        ' routvbles is left unchanged.
                        If routvbles(i) = ifacetype & "_trunk_opmode" Then
                            Dim cmdupdconfvble As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & col & " = '" & "down" & "' where Config_Variable = '" & cfgvblenm & "' ", Connection)
                            cmdupdconfvble.ExecuteNonQuery()
                        ElseIf routvbles(i) = ifacetype & "_trunk_admode" Then
                            Dim cmdupdconfvble As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & col & " = '" & "dynamic desirable" & "' where Config_Variable = '" & cfgvblenm & "' ", Connection)
                            cmdupdconfvble.ExecuteNonQuery()
                        End If
                        GoTo nswprtmde

                    End If
                Next
                GoTo nswprtmde
            Next
nswprtmde:
        Next
    End Sub
    ''' <summary>
    ''' Sets each listed variable to "trunk" for the current device, walking routvbles from routlen
    ''' down to 0.
    ''' </summary>
    Private Sub updateconfvariable_switchporttrunk(ByVal routvbles() As String, ByVal routlen As Integer)
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        'updates the enteries in the swvblestbl with value trunk 
        For i = routlen To 0 Step -1

            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName

                        Dim cmdupdconfvble As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & col & " = '" & "trunk" & "' where Config_Variable = '" & cfgvblenm & "' ", Connection)
                        cmdupdconfvble.ExecuteNonQuery()
                        ' This label sits inside the row loop, so after an update the next
                        ' accumulated row is still scanned and the same UPDATE can run again;
                        ' writing the same value again leaves the result unchanged.
                        GoTo swtch_prt_trnk
                    End If
                Next
swtch_prt_trnk:
            Next
        Next
    End Sub
    ''' <summary>
    ''' Resets each listed variable to "unassigned". For "no ip address" it first removes the
    ''' device's address from eth_iplist, and after the loop it deletes all static routes of the
    ''' device through static_route_remove, whatever the command.
    ''' </summary>
    Private Sub update_confvariable_noiprouteandnobanner(ByVal routlen As Integer, ByVal routvbles() As String, ByVal strcmdtyped As String)
        Dim col, cfgvblenm, store_ipaddr As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        store_ipaddr = ""
        For i = routlen To 0 Step -1
            'removes the static ip address from eth_iplist table for no ip address command
            If StrComp(strcmdtyped, "no ip address", vbTextCompare) = 0 Then

                ' The address removed is the value stored in FastEthernet1_ip_address for
                ' deviceused, read before the variables are reset; this lookup and delete repeat
                ' on every pass of the loop.
                cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
                cmdtyp2.Fill(dstcfgvbles)
                For Each dr In dstcfgvbles.Rows

                    For Each dc In dstcfgvbles.Columns

                        If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            store_ipaddr = dr(dc)
                            GoTo nip_supdt_cnfv
                        End If
                    Next
                    GoTo nip_supdt_cnfv
                Next
nip_supdt_cnfv:
                ' The eth_iplist row is kept when dev_used_ind is 1.
                If dev_used_ind <> 1 Then
                    Dim cmdupdconfvble As New OleDbCommand("DELETE * from eth_iplist where sub_ip = '" & store_ipaddr & "'", Connection)
                    cmdupdconfvble.ExecuteNonQuery()
                End If
            End If
            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName
                        ' A reset variable reads "unassigned" rather than being emptied; here too
                        ' the label inside the row loop lets the same UPDATE repeat once per
                        ' accumulated row.
                        Dim cmdupdconfvble As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & col & " = '" & "unassigned" & "' where Config_Variable = '" & cfgvblenm & "' ", Connection)
                        cmdupdconfvble.ExecuteNonQuery()
                        GoTo no_iprt
                    End If
                Next
no_iprt:
            Next
        Next
        ' Runs once, after every variable has been reset.
        static_route_remove(deviceused)

    End Sub
    ''' <summary>
    ''' Deletes every staticroutedet row whose refdev is the device's dev_no. If dev_use is not in
    ''' SwitchDeviceTable, dev_num stays 0 and the delete targets refdev = 0.
    ''' </summary>
    Public Sub static_route_remove(ByVal dev_use As String)
        Dim rds As OleDbDataReader
        Dim cmdrd As OleDbCommand
        Dim dev_num As Integer
        cmdrd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = '" & dev_use & "' ", Connection)
        rds = cmdrd.ExecuteReader()
        If rds.HasRows Then
            rds.Read()
            dev_num = rds(0)
        End If
        ' The reader is closed before the delete runs on the same connection.
        rds.Close()
        Dim cqurstroute As New OleDbCommand("delete from staticroutedet where refdev = " & dev_num, Connection)
        cqurstroute.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Sets each listed variable to "disable" for the current device, walking from routlen down to
    ''' 0.
    ''' </summary>
    Private Sub update_confvariable_noiproutingandothercommand(ByVal routlen As Integer, ByVal routvbles() As String)
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        'updates the configuration variable with default value disable
        For i = routlen To 0 Step -1

            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName
                        Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & col & " = '" & "disable" & "' where Config_Variable = '" & cfgvblenm & "' ", Connection)
                        cmdupdconfvble.ExecuteNonQuery()
                        GoTo nip_rt_othcomnle
                    End If
                Next
                GoTo nip_rt_othcomnle
            Next
nip_rt_othcomnle:
        Next
    End Sub
    ''' <summary>
    ''' Loads the whole variables table only to find the actual name of the column for deviceused,
    ''' then lets setdef_port_security reset the port-security variables in that column.
    ''' </summary>
    Private Sub update_confvariablefor_noswitchportsecurity(ByVal routvbles() As String)
        Dim col As String
        Dim dstcfgvbles As New DataTable
        Dim cmdtyp2 As New OleDbDataAdapter("SELECT * from " & swvblestbl & "  ", Connection)
        Dim dr As DataRow
        Dim dc As DataColumn

        cmdtyp2.Fill(dstcfgvbles)
        For Each dr In dstcfgvbles.Rows

            For Each dc In dstcfgvbles.Columns

                If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    col = dc.ColumnName
                    setdef_port_security(routvbles, col)
                    ' Only the first row's columns are checked; if none matches, or the table is
                    ' empty, nothing is reset and port_security is left as it is.
                    Exit Sub
                End If
            Next
            Exit Sub
        Next
    End Sub
    ''' <summary>
    ''' For each name, the parts after the first underscore are joined without separators to pick a
    ''' default, e.g. "X_sec_max" gives "secmax" and "X_security" gives "security". Each name needs
    ''' at least one underscore, otherwise sppstr(1) is out of range.
    ''' </summary>
    Private Sub setdef_port_security(ByVal routvbles() As String, ByVal column1 As String)
        Dim sppstr() As String
        Dim fnlcnfg As String
        For it As Integer = 0 To UBound(routvbles)

            sppstr = Split(routvbles(it), "_")
            fnlcnfg = sppstr(1)
            For i As Integer = 2 To UBound(sppstr)

                fnlcnfg = fnlcnfg & sppstr(i)
            Next

            If fnlcnfg = "security" Then
                ' A "security" variable is reset to "disable".
                Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = '" & "disable" & "' where Config_Variable = '" & routvbles(it) & "' ", Connection)

                cmdupdconfvble.ExecuteNonQuery()
            ElseIf fnlcnfg = "secmax" Then
                ' A "secmax" variable is reset to the number 1, written without quotes;
                ' "secviolatmode" below resets to "shutdown", and any other name is left
                ' unchanged.
                Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = " & 1 & " where Config_Variable = '" & routvbles(it) & "' ", Connection)

                cmdupdconfvble.ExecuteNonQuery()
            ElseIf fnlcnfg = "secviolatmode" Then
                Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & column1 & " = '" & "shutdown" & "' where Config_Variable = '" & routvbles(it) & "' ", Connection)

                cmdupdconfvble.ExecuteNonQuery()
            End If

        Next
        ' Afterwards every port_security row for the module-level int_port is removed, whether or
        ' not any name matched.
        Dim cmdr As New OleDbCommand("DELETE * from port_security where port = '" & int_port & "'    ", Connection)
        cmdr.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Reads the current device's interface index, then adds a loopback interface named "loopback"
    ''' &amp; loopback_int_num to int_det and swiptbl only when the device already has an int_det
    ''' row whose name begins with "loopback".
    ''' </summary>
    Private Sub update_confvariablefor_loopbackinterface()
        Dim rd As OleDbDataReader
        Dim cmdrd As OleDbCommand
        Dim int_ind As Integer
        Dim vblent_assignedname As String
        cmdrd = New OleDbCommand("SELECT int_index from int_device where dev_name = '" & deviceused & "'  ", Connection)
        rd = cmdrd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            ' int_ind stays 0 when the device has no int_device row.
            int_ind = rd(0)
        End If
        rd.Close()
        vblent_assignedname = "loopback%"
        ' The % wildcard matches any ending, so "loopback0" and "loopback12" both count.
        cmdrd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = '" & deviceused & "' and int_det.int_name like '" & vblent_assignedname & "' ", Connection)
        rd = cmdrd.ExecuteReader()
        If rd.HasRows Then
            rd.Read()
            ' The reader is closed before the inserts run on the same connection.
            rd.Close()
            Dim loopback_intname As String = "loopback" & loopback_int_num
            ' The new row starts with shutdown, line and protocol all "up", and ref links it to
            ' the device through int_ind.
            Dim cmdadd = New OleDbCommand("INSERT INTO int_det (int_name,shutdown,line,prot,ref) VALUES ('" & loopback_intname & "','up','up','up', '" & int_ind & "')", Connection)
            cmdadd.ExecuteNonQuery()
            ' The same name is also recorded in swiptbl with int_status true and the same ref.
            Dim cmdupdt = New OleDbCommand("INSERT INTO " & swiptbl & " (int_name,int_status,ref) VALUES ('" & loopback_intname & "',true, '" & int_ind & "')", Connection)
            cmdupdt.ExecuteNonQuery()
        End If
        rd.Close()

    End Sub
    'updates reltvbles configuration with user supplied or default configuration values
    Private Sub update_confvariable_loginandothercommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        ' Sets each listed variable to "enable" for the current device, walking routvbles from
        ' routlen down to 0.
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        ' checks for condition of switchport port-security command
        If strCmdTyped = "switchport port-security" Then
            ' "switchport port-security" is matched with = rather than the text-mode StrComp used
            ' elsewhere. It is refused when condfor_switchportmode returns False, with the reason
            ' in response and no variable changed.
            If condfor_switchportmode() = False Then
                response = "Command rejected: " & ifacetype & " is not an accessport"
                Exit Sub
            End If
        End If
        For i = routlen To 0 Step -1

            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName
                        Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & col & " = '" & "enable" & "' where Config_Variable = '" & routvbles(i) & "' ", Connection)

                        cmdupdconfvble.ExecuteNonQuery()
                        GoTo srvcfrlpcmnd
                    End If
                Next
                GoTo srvcfrlpcmnd
            Next
srvcfrlpcmnd:

        Next
    End Sub
    ''' <summary>
    ''' Sets each listed variable to "up" for the current device, walking routvbles from routlen
    ''' down to 0.
    ''' </summary>
    Private Sub update_confvariablefor_noshutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim col, cfgvblenm As String
        Dim cmdtyp2 As OleDbDataAdapter
        Dim i As Integer
        Dim dstcfgvbles As DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        dstcfgvbles = New DataTable
        'sets the default configuration variable corresponding to shutdown command=up
        For i = routlen To 0 Step -1

            cfgvblenm = routvbles(i)
            cmdtyp2 = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" & cfgvblenm & "' ", Connection)
            cmdtyp2.Fill(dstcfgvbles)
            For Each dr In dstcfgvbles.Rows

                For Each dc In dstcfgvbles.Columns

                    If StrComp(dc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        col = dc.ColumnName
                        ' The WHERE clause uses routvbles(i), the same name that was just read
                        ' into cfgvblenm.
                        Dim cmdupdconfvble As New OleDbCommand("UPDATE " & swvblestbl & " SET " & col & " = '" & "up" & "' where Config_Variable = '" & routvbles(i) & "' ", Connection)

                        cmdupdconfvble.ExecuteNonQuery()
                        GoTo nshtdwnip_addr
                    End If
                Next
                GoTo nshtdwnip_addr
            Next
nshtdwnip_addr:
        Next
    End Sub
End Module
