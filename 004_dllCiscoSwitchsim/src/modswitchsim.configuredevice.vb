' Applies one parsed command from the simulated switch console to the OleDb variables table
' swvblestbl, where each row is keyed by Config_Variable and each device has its own column, found
' by a case-insensitive match against deviceused. ConfigureDevice is the entry point. It logs the
' command to the console transcript, prefixes the variable names with the current interface, and
' handles ip address assignment. It then sends the exact command text to one updater and finishes
' with the interface-range and hostname steps. Variable names arrive in routvbles, their values in
' the module-level routvalues, and the raw typed line in query_rec supplies arguments such as
' addresses and host names. A rejection sets response, and a rejection raised in ConfigureDevice
' itself returns before any later step runs.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Inclusive index bounds into ifacetype_range for the three range updaters below; they read
    ''' these fields but never set them.
    ''' </summary>
    Private _rangeStart As Integer
    Private _rangeEnd As Integer

    ''' <summary>
    ''' routvbles holds the variable names for this command and is changed in place, first by the
    ''' interface prefix and then by the vlan1 remap, before the updaters read it. strCmdTyped is
    ''' the keyword form of the command, while query_rec keeps the arguments.
    ''' </summary>
    Private Sub ConfigureDevice(ByVal routvbles() As String, ByVal strCmdTyped As String)

        Dim routlen As Integer
        Dim count, j, y As Integer
        Dim ipaddress, subnetmask As String
        Dim iprepeatflag As Boolean
        Dim cmdsdup() As String
        Dim scmdsdup() As String

        ' The ethernet0 override happens before logging and prefixing, so both of those use
        ' ethernet0 for an ip address command when dev_used_ind is 3.
        If (dev_used_ind = 3 And CommandWords(0) = "ip" And CommandWords(1) = "address") Then
            ifacetype = "ethernet0"
            interface_type = "ethernet0"
        End If

        ' Logging comes before any validation, so a command that is later rejected still appears
        ' in the transcript.
        Call condtostore_usertypedcommands(strCmdTyped)

        routlen = UBound(routvbles)
        ' scmdsdup splits the full typed line and cmdsdup splits only the keywords. For the input
        ' "ip address A M", scmdsdup(2) is A, scmdsdup(3) is M, and cmdsdup has two elements.
        scmdsdup = Split(query_rec, " ")
        strCmdTyped = RTrim(strCmdTyped)
        cmdsdup = Split(strCmdTyped, " ")

        ' "nill" means no interface is selected, and the names are then used unprefixed.
        If ifacetype <> "nill" Then

            y = routlen

            ' The exit tests never depend on count. So either every name gets the prefix, or none
            ' does: the loop leaves at count 0 for ip address, no ip address… or description when
            ' dev_used_ind is 2. For example, ifacetype "vlan1" turns the name "line" into
            ' "vlan1_line".
            For count = 0 To y
                If UBound(cmdsdup) = 1 Then
                    If cmdsdup(0) = "ip" And cmdsdup(1) = "address" And dev_used_ind = 2 Then
                        Exit For
                    Else
                        routvbles(count) = ifacetype & "_" & routvbles(count)
                    End If

                ElseIf UBound(cmdsdup) > 1 Then
                    If cmdsdup(0) = "no" And cmdsdup(1) = "ip" And cmdsdup(2) = "address" And dev_used_ind = 2 Then
                        Exit For
                    Else
                        routvbles(count) = ifacetype & "_" & routvbles(count)
                    End If

                ElseIf UBound(cmdsdup) = 0 Then
                    If cmdsdup(0) = "description" And dev_used_ind = 2 Then
                        Exit For
                    Else
                        routvbles(count) = ifacetype & "_" & routvbles(count)
                    End If
                Else
                    routvbles(count) = ifacetype & "_" & routvbles(count)
                End If
            Next
        End If

        ' Both trunk updaters receive only the command text and are called for every command.
        Call update_confvariable_trunkopmode(strCmdTyped)
        Call update_confvariable_trunkadmode(strCmdTyped)

        ' Only these three exact names are remapped. For example, "vlan1_line" from the prefix
        ' step becomes "FastEthernet1_line".
        For j = 0 To routlen
            If routvbles(j) = "vlan1_line" Then
                routvbles(j) = "FastEthernet1_line"
            ElseIf routvbles(j) = "vlan1_prot" Then
                routvbles(j) = "FastEthernet1_prot"
            ElseIf routvbles(j) = "vlan1_shutdown" Then
                routvbles(j) = "FastEthernet1_shutdown"
            End If
        Next

        ' AndAlso keeps cmdsdup(1) from being read when there is a single word. The address and
        ' mask come from query_rec, which must therefore hold at least four tokens.
        If (UBound(cmdsdup) = 1) AndAlso ((cmdsdup(0) = "ip") And (cmdsdup(1) = "address")) Then

            ipaddress = scmdsdup(2)
            subnetmask = scmdsdup(3)

            iprepeatflag = check_iprepeat(ipaddress, deviceused, ifacetype)

            ' A duplicate address stops the whole command before any table, range or hostname
            ' write.
            If iprepeatflag Then
                response = "This address is already assigned.Please choose another Address"
                Exit Sub
            End If

            ' rout_ipadd runs only for dev_used_ind 3, while ip_swpc_populate runs for every
            ' accepted address. The command then continues below and, because it matches no
            ' dispatch branch, is also written through update_otherconfiguredevicetable.
            If dev_used_ind = 3 Then
                Call rout_ipadd(ipaddress, subnetmask, deviceused, ifacetype)
            End If

            Call ip_swpc_populate(ipaddress, subnetmask)

        End If

        ' The disconnect handler receives the first argument word from the raw line.
        If StrComp(strCmdTyped, "disconnect", vbTextCompare) = 0 Then
            Call update_confvariablefordisconnectcommand(strCmdTyped, routlen, routvbles, scmdsdup(1))
        End If

        ' Called for every command; the handler gets the command text and the name count.
        Call update_confvariablefor_noipaddressforloopbackinterface(strCmdTyped, routlen)

        ' Each branch compares the whole command case-insensitively. The RTrim at the start keeps
        ' trailing spaces from blocking a match.
        If StrComp(strCmdTyped, "shutdown", vbTextCompare) = 0 Then
            Call update_confvariablefor_shutdown(strCmdTyped, routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "no shutdown", vbTextCompare) = 0 Then
            Call update_confvariablefor_noshutdown(strCmdTyped, routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "login", vbTextCompare) = 0 Or StrComp(strCmdTyped, "ip routing", vbTextCompare) = 0 Or StrComp(strCmdTyped, "ipx routing", vbTextCompare) = 0 _
                Or StrComp(strCmdTyped, "cdp run", vbTextCompare) = 0 Or StrComp(strCmdTyped, "cdp advertise-v2", vbTextCompare) = 0 Or StrComp(strCmdTyped, "vtp pruning", vbTextCompare) = 0 _
                Or StrComp(strCmdTyped, "snmp-server enable traps vtp", vbTextCompare) = 0 Or StrComp(strCmdTyped, "switchport port-security", vbTextCompare) = 0 Then
            Call update_confvariable_loginandothercommand(strCmdTyped, routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "interface loopback", vbTextCompare) = 0 Then
            Call update_confvariablefor_loopbackinterface()
        ElseIf StrComp(strCmdTyped, "no switchport port-security", vbTextCompare) = 0 Then
            Call update_confvariablefor_noswitchportsecurity(routvbles)
        ElseIf StrComp(strCmdTyped, "no ip routing", vbTextCompare) = 0 Or StrComp(strCmdTyped, "no ip domain-lookup", vbTextCompare) = 0 Or StrComp(strCmdTyped, "no ipx routing", vbTextCompare) = 0 Or StrComp(strCmdTyped, "no cdp run", vbTextCompare) = 0 Or StrComp(strCmdTyped, "no cdp run", vbTextCompare) = 0 And ifacetype = "loopback0" Then
            Call update_confvariable_noiproutingandothercommand(routlen, routvbles)
        ElseIf StrComp(strCmdTyped, "no ip route", vbTextCompare) = 0 Or StrComp(strCmdTyped, "no banner motd", vbTextCompare) = 0 Or StrComp(strCmdTyped, "no ip address", vbTextCompare) = 0 Then
            Call update_confvariable_noiprouteandnobanner(routlen, routvbles, strCmdTyped)
        ElseIf StrComp(strCmdTyped, "switchport mode trunk", vbTextCompare) = 0 And ifacetype <> "nill" Then
            Call updateconfvariable_switchporttrunk(routvbles, routlen)
        ElseIf StrComp(strCmdTyped, "no switchport mode", vbTextCompare) = 0 And ifacetype <> "nill" Then
            Call updateconfvariable_noswitchportmode(routvbles, routlen)
        ElseIf StrComp(strCmdTyped, "switchport mode access", vbTextCompare) = 0 And ifacetype <> "nill" Then
            Call updateconfvariable_switchportmodeaccess(routvbles, routlen)
        Else
            ' The new name is the first argument of the raw line. If it equals any value in the
            ' hostname row, the command is rejected before anything is written.
            If StrComp(strCmdTyped, "hostname", vbTextCompare) = 0 Then

                If update_hostname_configurevariable(scmdsdup(1)) Then
                    response = "this host name is already assigned"
                    Exit Sub
                End If
            End If
            ' Generic path: each name in routvbles is paired in turn with a value from routvalues.
            Call update_otherconfiguredevicetable(routvbles, routlen, strCmdTyped)

        End If

        ' These run after every command that was not rejected. Each one is filtered by command
        ' text or by a non-empty range entry.
        If StrComp(strCmdTyped, "switchport access vlan", vbTextCompare) = 0 Then
            ' Copies routvalues(0) into the _vlan row of each interface in the range.
            Call updateconfvariablefor_switchportaccvlannum()
        End If
        Call updateconfvariablefor_switchportmodeaccess_intrange(strCmdTyped)
        Call updateconfvariablefor_switchportshutdown_intrange(strCmdTyped)
        ' Runs after the hostname row has been written, so device picks up the newly stored name.
        Call fetch_devicenamefor_assignedhostname(strCmdTyped)

    End Sub

    ''' <summary>
    ''' On "no shutdown", marks the _line, _prot and _shutdown rows as 'up' in the device's column
    ''' for each named interface in the range. Any other command leaves the table unchanged.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportshutdown_intrange(ByVal strcmdtyped As String)

        Dim strqry, con_varshutdown_trunk_line, con_varshutdown_trunk_prot, varshutdown_trunk_shutdown As String
        Dim cmd As OleDbCommand
        Dim dt As New DataTable
        Dim count, lencount As Integer

        ' Empty ifacetype_range slots are skipped, and the loop includes both bounds.
        For count = _rangeStart To _rangeEnd
            If ifacetype_range(count) <> "" And StrComp(strcmdtyped, "no shutdown", vbTextCompare) = 0 Then
                con_varshutdown_trunk_line = ifacetype_range(count) & "_line"
                con_varshutdown_trunk_prot = ifacetype_range(count) & "_prot"
                varshutdown_trunk_shutdown = ifacetype_range(count) & "_shutdown"

                ' The SELECT on the _line row acts as the trigger: the three updates run only once
                ' a row has been loaded and it has a column matching deviceused.
                Dim da1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                da1.SelectCommand.Parameters.AddWithValue("?", con_varshutdown_trunk_line)
                da1.Fill(dt)
                For Each row1 As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim strColumn As String = column.ColumnName

                            ' The column name is concatenated into the SQL because an OleDb
                            ' parameter can only carry values. The name comes from the filled
                            ' table's own column list.
                            strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = 'up' where Config_Variable = ? "

                            cmd = New OleDbCommand(strqry, Connection)
                            cmd.Parameters.AddWithValue("?", con_varshutdown_trunk_line)

                            cmd.ExecuteNonQuery()

                            strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = 'up' where Config_Variable = ? "

                            cmd = New OleDbCommand(strqry, Connection)
                            cmd.Parameters.AddWithValue("?", con_varshutdown_trunk_prot)

                            cmd.ExecuteNonQuery()

                            strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = 'up' where Config_Variable = ? "

                            cmd = New OleDbCommand(strqry, Connection)
                            cmd.Parameters.AddWithValue("?", varshutdown_trunk_shutdown)

                            cmd.ExecuteNonQuery()

                            ' The GoTo leaves both the row loop and the column loop, so each
                            ' interface gets its three updates once, even if several rows were
                            ' loaded.
                            GoTo Continueloop
                        End If
                    Next
                Next
            End If
Continueloop:
        Next
        ' dt is cleared only after every interface has been processed.
        dt.Rows.Clear()

    End Sub

    ''' <summary>
    ''' On "switchport mode access", sets both the _trunk_admode and _trunk_opmode rows to 'access'
    ''' for each named interface in the range. It follows the same lookup-then-update pattern as the
    ''' shutdown range routine.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportmodeaccess_intrange(ByVal strcmdtyped As String)

        Dim strqry, con_varswitchtrunkadm, con_varswitchtrunkopmode As String
        Dim cmd As OleDbCommand
        Dim dt As New DataTable
        Dim count, lencount As Integer

        For count = _rangeStart To _rangeEnd
            If ifacetype_range(count) <> "" And StrComp(strcmdtyped, "switchport mode access", vbTextCompare) = 0 Then
                con_varswitchtrunkadm = ifacetype_range(count) & "_trunk_admode"
                con_varswitchtrunkopmode = ifacetype_range(count) & "_trunk_opmode"

                Dim da1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                da1.SelectCommand.Parameters.AddWithValue("?", con_varswitchtrunkadm)
                da1.Fill(dt)
                For Each row1 As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim strColumn As String = column.ColumnName

                            ' Both rows get the same value, and the lookup checks only for the
                            ' _trunk_admode row.
                            strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = 'access' where Config_Variable = ? "

                            cmd = New OleDbCommand(strqry, Connection)
                            cmd.Parameters.AddWithValue("?", con_varswitchtrunkadm)

                            cmd.ExecuteNonQuery()

                            strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = 'access' where Config_Variable = ? "

                            cmd = New OleDbCommand(strqry, Connection)
                            cmd.Parameters.AddWithValue("?", con_varswitchtrunkopmode)

                            cmd.ExecuteNonQuery()
                            GoTo Continueloop
                        End If
                    Next
                Next
            End If
Continueloop:
        Next
        dt.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Appends the typed line to the strconsoleres1 transcript in the form newline, device, prompt,
    ''' interface, "#", command. Commands that take arguments are rebuilt from the tokens of
    ''' query_rec.
    ''' </summary>
    Private Sub condtostore_usertypedcommands(ByVal strcmdtyped As String)

        Dim cmdsdup() As String
        Dim str, query As String

        cmdsdup = Split(query_rec, " ")
        ' Trimming lets the exact comparisons below match input that has surrounding spaces.
        strcmdtyped = Trim(strcmdtyped)

        ' Argument positions follow word counts: ip address takes tokens 2 and 3, duplex and speed
        ' take token 1, and three-word switchport commands take token 3. For example, the input
        ' "speed 100" is logged as "speed 100".
        If strcmdtyped = "ip address" Then
            str = strcmdtyped & " " & cmdsdup(2) & " " & cmdsdup(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str
        ElseIf strcmdtyped = "duplex" Then

            str = strcmdtyped & " " & cmdsdup(1)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str

        ElseIf strcmdtyped = "speed" Then

            str = strcmdtyped & " " & cmdsdup(1)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str

        ElseIf strcmdtyped = "switchport access vlan" Then

            str = strcmdtyped & " " & cmdsdup(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str
        ElseIf strcmdtyped = "switchport port-security maximum" Then

            str = strcmdtyped & " " & cmdsdup(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str

        ElseIf strcmdtyped = "switchport trunk encapsulation" Then

            str = strcmdtyped & " " & cmdsdup(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str
        ElseIf strcmdtyped = "switchport port-security violation" Then

            str = strcmdtyped & " " & cmdsdup(3)
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & str
        Else
            ' Any other command is logged as its keyword text only, without arguments.
            strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & ifacetype & "#" & strcmdtyped

        End If

    End Sub

    ''' <summary>
    ''' After a hostname command, reloads the hostname row and stores the current device's value in
    ''' the module variable device.
    ''' </summary>
    Private Sub fetch_devicenamefor_assignedhostname(ByVal strCmdTyped As String)

        Dim cmd As OleDbCommand
        Dim dt As New DataTable
        Dim strqry As String

        If StrComp(strCmdTyped, "hostname", vbTextCompare) = 0 Then
            Dim da3 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
            da3.Fill(dt)
            For Each row3 As DataRow In dt.Rows
                For Each column3 As DataColumn In dt.Columns
                    If StrComp(column3.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim strColumn As String = column3.ColumnName
                        ' If the row or the matching column is missing, device keeps its previous
                        ' value.
                        device = row3(column3)
                        GoTo Continueloop
                    End If
                Next
            Next
        End If
Continueloop:

        dt.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Writes the first command value into the _vlan row of each named interface in the range. The
    ''' same number goes to every interface.
    ''' </summary>
    Private Sub updateconfvariablefor_switchportaccvlannum()

        Dim strqry, con_varswitchaccvlan As String
        Dim cmd As OleDbCommand
        Dim dt As New DataTable
        Dim count, lencount As Integer

        For count = _rangeStart To _rangeEnd
            ' The caller filters by command. Any non-empty first value is written to the _vlan
            ' row of every range interface.
            If ifacetype_range(count) <> "" And routvalues(0) <> "" Then
                con_varswitchaccvlan = ifacetype_range(count) & "_vlan"

                Dim da1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                da1.SelectCommand.Parameters.AddWithValue("?", con_varswitchaccvlan)
                da1.Fill(dt)
                For Each row1 As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim strColumn As String = column.ColumnName

                            strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = ? where Config_Variable = ? "

                            cmd = New OleDbCommand(strqry, Connection)
                            ' OleDb binds ? placeholders by position, so the value must be added
                            ' before the key to match the SET then WHERE order.
                            cmd.Parameters.AddWithValue("?", routvalues(0))
                            cmd.Parameters.AddWithValue("?", con_varswitchaccvlan)

                            cmd.ExecuteNonQuery()

                            GoTo Continueloop
                        End If
                    Next
                Next
            End If
Continueloop:
        Next
        dt.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Writes routvalues into the device's column of the rows named in routvbles. Some commands get
    ''' extra checks first, and a failed check sets response and returns without writing anything
    ''' further.
    ''' </summary>
    Private Sub update_otherconfiguredevicetable(ByVal routvbles() As String, ByVal routlen As Integer, ByVal strcmdtyped As String)

        Dim strqry, dcolumn, con_var As String
        Dim j, k As Integer
        Dim dt As New DataTable
        ' i indexes routvalues separately from j, which indexes the names, and i moves forward
        ' only after a successful write.
        Dim i As Integer = 0
        Dim devicecode As String
        Dim strport As String = ""
        Dim flag As Boolean

        For j = 0 To routlen

            ' An empty value skips the current name and does not use up a value.
            If routvalues(i) <> "" Then
                If StrComp(strcmdtyped, "switchport access vlan", vbTextCompare) = 0 Then
                    Dim devicecodeexists As Integer = 0
                    Dim devtblreadercmd As OleDbCommand
                    ' Looks up the device number in DeviceTable by name and, failing that, in the
                    ' device table. In either case the first column of the first row is read.
                    devtblreadercmd = New OleDbCommand("SELECT [" & DeviceTable & "].[dev_no]  FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? ", Connection)
                    devtblreadercmd.Parameters.AddWithValue("?", deviceused)
                    Dim dataReader1 As OleDbDataReader
                    dataReader1 = devtblreadercmd.ExecuteReader()
                    If dataReader1.HasRows Then
                        dataReader1.Read()
                        ' devicecodeexists stays 0 if neither table lists the device.
                        devicecodeexists = dataReader1(0)
                    Else
                        dataReader1.Close()
                        devtblreadercmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
                        devtblreadercmd.Parameters.AddWithValue("?", deviceused)
                        dataReader1 = devtblreadercmd.ExecuteReader()
                        If dataReader1.HasRows Then
                            dataReader1.Read()
                            devicecodeexists = dataReader1(0)
                        End If

                    End If
                    dataReader1.Close()
                    devtblreadercmd = New OleDbCommand("select * from vlan_info where vlan_num = ? and ref_dev = ?", Connection)
                    ' Val turns the typed VLAN text into a number; text that is not numeric gives
                    ' 0.
                    devtblreadercmd.Parameters.AddWithValue("?", Val(routvalues(i)))
                    devtblreadercmd.Parameters.AddWithValue("?", devicecodeexists)
                    dataReader1 = devtblreadercmd.ExecuteReader()

                    ' With no vlan_info row for this number and device, the assignment is
                    ' rejected. Exit Sub leaves only this routine, so nothing is written here.
                    If Not dataReader1.HasRows Then
                        dataReader1.Read()
                        response = "This Vlan number doesn't exist,so you cant assign this no. to a port"
                        dataReader1.Close()
                        Exit Sub
                    End If
                    dataReader1.Close()

                ElseIf StrComp(strcmdtyped, "ip default-gateway", vbTextCompare) = 0 Then
                    ' The interface-prefixed name is replaced, so the gateway is stored in the
                    ' device-wide default_gateway row.
                    routvbles(j) = "default_gateway"
                ElseIf strcmdtyped = "switchport port-security maximum" Then

                    If condfor_switchportmode() = False Then

                        strport = functtoret_switchportmode()
                        response = ifacetype & " is a " & strport & ", port security parameters cannot be set"
                        Exit Sub
                    End If


                ElseIf strcmdtyped = "switchport port-security violation" Then

                    If condfor_switchportmode() = False Then

                        strport = functtoret_switchportmode()
                        response = ifacetype & " is a " & strport & ", port security parameters cannot be set"
                        Exit Sub
                    End If

                End If

                Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                da.SelectCommand.Parameters.AddWithValue("?", routvbles(j))
                ' Clearing before each fill keeps rows loaded for the previous name from being
                ' matched again.
                dt.Rows.Clear()
                da.Fill(dt)
                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            Dim strColumn As String = column.ColumnName
                            Dim strqry1 As String
                            Dim cmd1 As OleDbCommand
                            ' The value parameter comes before the key, matching the order of the
                            ' ? placeholders.
                            strqry1 = "UPDATE " & swvblestbl & " SET " & strColumn & " = ? where Config_Variable = ? "
                            cmd1 = New OleDbCommand(strqry1, Connection)
                            cmd1.Parameters.AddWithValue("?", routvalues(i))
                            cmd1.Parameters.AddWithValue("?", routvbles(j))
                            cmd1.ExecuteNonQuery()
                            ' Values are used up only by successful writes. For names ("a","b")
                            ' and values ("x","y"), if row "a" does not exist, then "x" is written
                            ' to "b".
                            i = i + 1
                            GoTo Continueloop

                        End If
                    Next

                Next

            End If
Continueloop:
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the given name equals any value in the hostname row, across every device
    ''' column.
    ''' </summary>
    Private Function update_hostname_configurevariable(ByVal strmes As String) As Boolean

        Dim dt As New DataTable
        Dim flag As Boolean = False

        Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        da.Fill(dt)
        For Each row1 As DataRow In dt.Rows
            For Each column As DataColumn In dt.Columns
                ' Every column is compared, including the current device's own column, so
                ' re-entering the device's present name also returns True.
                If row1(column) = strmes Then
                    flag = True
                    ' Exit For leaves only the column loop; once flag is True it stays True.
                    Exit For
                End If
            Next
        Next
        Return flag

    End Function

    ''' <summary>
    ''' Sets every existing row named in routvbles to 'access' in the device's column, walking the
    ''' names from last to first. Names with no row are skipped.
    ''' </summary>
    Private Sub updateconfvariable_switchportmodeaccess(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim cmd As New OleDbCommand
        Dim dt As New DataTable
        Dim strqry As String
        Dim i As Integer

        For i = routlen To 0 Step -1
            Dim flag As Boolean

            Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            da.SelectCommand.Parameters.AddWithValue("?", routvbles(i))
            da.Fill(dt)
            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim strColumn As String = column.ColumnName
                        strqry = "UPDATE  " & swvblestbl & " SET " & strColumn & " = 'access' where Config_Variable = ? "
                        cmd = New OleDbCommand(strqry, Connection)
                        cmd.Parameters.AddWithValue("?", routvbles(i))
                        cmd.ExecuteNonQuery()
                        GoTo Continueloop
                    End If
                Next
            Next
Continueloop:
        Next

    End Sub

    ''' <summary>
    ''' Resets the interface's trunk rows: _trunk_opmode becomes 'down' and _trunk_admode becomes
    ''' 'dynamic desirable'.
    ''' </summary>
    Private Sub updateconfvariable_noswitchportmode(ByVal routvbles() As String, ByVal routlen As Integer)

        Dim dt As New DataTable
        Dim i As Integer

        For i = routlen To 0 Step -1
            Dim flag As Boolean

            Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            da.SelectCommand.Parameters.AddWithValue("?", routvbles(i))
            da.Fill(dt)
            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        Dim strqry1 As String
                        Dim cmd1 As OleDbCommand
                        Dim strcolname As String = column.ColumnName
                        ' The names are compared case-insensitively against the current interface,
                        ' so prefixed names from a different interface do not match.
                        If StrComp(routvbles(i), ifacetype & "_trunk_opmode", vbTextCompare) = 0 Then

                            strqry1 = "UPDATE  " & swvblestbl & " SET " & strcolname & " = 'down' where Config_Variable = ? "

                            cmd1 = New OleDbCommand(strqry1, Connection)
                            cmd1.Parameters.AddWithValue("?", routvbles(i))
                            cmd1.ExecuteNonQuery()

                        ElseIf StrComp(routvbles(i), ifacetype & "_trunk_admode", vbTextCompare) = 0 Then

                            strqry1 = "UPDATE  " & swvblestbl & " SET " & strcolname & " = 'dynamic desirable' where Config_Variable = ? "

                            cmd1 = New OleDbCommand(strqry1, Connection)
                            cmd1.Parameters.AddWithValue("?", routvbles(i))
                            cmd1.ExecuteNonQuery()

                        Else
                            ' Any other name leaves its row unchanged; Exit For moves on to the
                            ' next loaded row.
                            Exit For
                        End If
                        GoTo Continueloop
                    End If
                Next
            Next
Continueloop:
        Next

    End Sub

End Module
