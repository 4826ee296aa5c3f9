' Turns each device's NAT data, held in temporary OleDb tables, into indented "destination" and
' "static" configuration text in config_stmt.txt, and updates staticnat_temp from the parsed "set
' security nat static" tokens in the shared commands array. The save routines select rows whose
' ref equals function_toretdevicenumber(system_device) and use the first row of each rule-set for
' its header. For each rule-set they call a rule helper that queries the same table again for rows
' with a real rule name. The string "UA" marks an unset column, and any field equal to it is left
' out of the output. The module also copies interface next hops into IPV6_Info_temp, handles quit
' and configure at the operational prompt, and writes all tables to a save file in a fixed order.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Partial Module modsim

#Region "save file"
    ''' <summary>
    ''' Builds the destination NAT block for the current device in two passes, pools from
    ''' destnatpool_temp and then rule-sets from destnat_temp, and writes it to config_stmt.txt.
    ''' </summary>
    Private Sub save_destnationnatdet_file()
        Dim destpool As String = ""
        Dim strconfig As String = ""
        Dim intrefdevnum As Integer
        Dim strrulesetname As String
        Dim cmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim strpooladdr As String
        Dim intpoolport As Integer
        Dim fn As Integer 'file number variable
        Dim strdestinterfacename As String
        Dim strdestzonename As String
        Dim strrulesetdest As String = ""
        Dim strdestinterface As String
        ' Holds the rule-sets already emitted, each followed by a tab; the leading tab lets every
        ' name be searched as tab+name+tab, so "rs1" is not found inside "rs10".
        Dim strdoneset As String = vbTab
        fn = FreeFile()
        ' Every query in this routine filters on ref, so only the device named by system_device is
        ' exported.
        intrefdevnum = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from destnatpool_temp where ref=" & intrefdevnum & "", Connection)
        odr = cmd.ExecuteReader()
        Do While odr.Read
            strpooladdr = odr.Item(1)
            intpoolport = odr.Item(2)
            If intpoolport <> 0 Then
                destpool = destpool & vbNewLine & Space(10) & "pool " & odr.Item(0) & " {" & vbNewLine & Space(15) & "address {" & vbNewLine & Space(20) _
                & strpooladdr & " port " & intpoolport & ";" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}"
            Else
                destpool = destpool & vbNewLine & Space(10) & "pool " & odr.Item(0) & " {" & vbNewLine & Space(15) & "address {" & vbNewLine & Space(20) _
                & strpooladdr & ";" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}"
            End If
        Loop
        odr.Close()

        cmd = New OleDbCommand("select * from destnat_temp where ref=" & intrefdevnum & "", Connection)  'To disply the rulesets of destination nat
        'and Set each of the rulesets details
        odr = cmd.ExecuteReader()
        Do While odr.Read
            strrulesetname = odr.Item(0)
            ' Each rule row repeats its rule-set's zone and interface, so only the first row of a
            ' rule-set builds the header and later rows are skipped;
            ' function_toretruledetails_fordestnat collects the rules themselves.
            If InStr(strdoneset, vbTab & strrulesetname & vbTab) <> 0 Then Continue Do
            strdoneset = strdoneset & strrulesetname & vbTab
            strdestzonename = odr.Item(1)
            strdestinterface = odr.Item(2)
            strdestinterfacename = ""
            ' Zone comes first and interface follows on a line indented 15 spaces; zone "untrust"
            ' with interface "ge-0/0/1" gives "from zone untrust;" then "from interface
            ' ge-0/0/1;". If both are "UA", the header line is blank.
            If strdestzonename <> "UA" Then
                strdestinterfacename = "from zone " & strdestzonename & ";"
            End If
            If strdestinterface <> "UA" Then
                If strdestinterfacename <> "" Then
                    strdestinterfacename = strdestinterfacename & vbNewLine & Space(15) & "from interface " & strdestinterface & ";"
                Else
                    strdestinterfacename = "from interface " & strdestinterface & ";"
                End If
            End If

            strrulesetdest = strrulesetdest & vbNewLine & Space(10) & "rule-set " & odr.Item(0) & "{" & vbNewLine & Space(15) _
            & strdestinterfacename & vbNewLine & function_toretruledetails_fordestnat(strrulesetname, intrefdevnum) & vbNewLine & Space(10) & "}"

        Loop

        odr.Close()
        ' With no pools the pool section is dropped, so the block holds only rule-sets; with no
        ' rows at all it is an empty "destination {" block.
        If destpool <> "" Then
            strconfig = Space(5) & "destination {" & vbNewLine & destpool & vbNewLine & strrulesetdest & vbNewLine & Space(5) & "}" 'destination {
        Else
            strconfig = Space(5) & "destination {" & vbNewLine & strrulesetdest & vbNewLine & Space(5) & "}" 'destination {
        End If

        'The file name is config_stmt.txt.the file gets saved in App_path.The file gets overwritten everytime it gets saved
        FileOpen(fn, App_path() & "\config_stmt.txt", OpenMode.Output)
        ' OpenMode.Output truncates the file, and save_staticnatdet_file writes the same path, so
        ' the file holds only the output of whichever routine ran last.
        PrintLine(fn, strconfig)
        FileClose(fn)
    End Sub


    ''' <summary>
    ''' Returns the rule blocks of one rule-set, one per row; columns 3 to 6 are rule name,
    ''' destination address, port and pool. The SQL drops rows whose rule_name is 'UA', and the
    ''' result is an empty string when no rows remain.
    ''' </summary>
    Private Function function_toretruledetails_fordestnat(ByVal strrulesetname As String, ByVal intdevnum As Integer) As String
        Dim strdestaddr As String = ""
        Dim intdestport As Integer
        Dim strdestpoolname As String
        Dim strmatchcon As String = ""
        Dim strsetcon As String = ""
        Dim strconfig As String = ""
        Dim cmd As OleDbCommand
        Dim odr As OleDbDataReader


        cmd = New OleDbCommand("select * from destnat_temp where ref=" & intdevnum & " and ruleset_name=? and rule_name<>'UA'", Connection)
        cmd.Parameters.AddWithValue("@ruleset_name", If(strrulesetname, ""))
        odr = cmd.ExecuteReader()
        Do While odr.Read
            ' Reset for every row so that a condition or action from the previous rule is not
            ' carried into this one.
            strmatchcon = ""
            strsetcon = ""
            strdestaddr = odr(4)
            intdestport = odr(5)
            strdestpoolname = odr(6)
            If strdestaddr <> "UA" Then  'MATCH_CONDITION:if destination address is set then only define the condition else not
                strmatchcon = "destination-address " & strdestaddr & ";"
            End If
            If intdestport <> 0 Then  'MATCH_CONDITION:if destination port is set then only define the condition else not
                If strmatchcon <> "" Then
                    strmatchcon = strmatchcon & vbNewLine & Space(25) & "destination-port " & intdestport & ";"
                Else
                    strmatchcon = "destination-port " & intdestport & ";"
                End If
            End If
            If strdestpoolname <> "UA" Then  'if destination-pool is set then only define the action else not
                strsetcon = "destination-nat {" & vbNewLine & Space(30) & "pool {" & vbNewLine & Space(35) & strdestpoolname & ";" & vbNewLine & Space(30) & "}" & vbNewLine & Space(25) & "}"
            End If
            ' The match and then braces are always written, so a rule with nothing set still
            ' yields empty "match {}" and "then {}" bodies.
            strconfig = strconfig & vbNewLine & Space(15) & "rule " & odr(3) & "{" & vbNewLine & Space(20) & "match {" & vbNewLine & Space(25) & strmatchcon & vbNewLine & Space(20) _
            & "}" & vbNewLine & Space(20) & "then {" & vbNewLine & Space(25) & strsetcon & vbNewLine & Space(20) & "}" & vbNewLine & Space(15) & "}"

        Loop
        odr.Close()
        Return strconfig
    End Function

    ''' <summary>
    ''' Applies one "set security nat static rule-set" command to staticnat_temp. commands(4) is the
    ''' rule-set name, commands(5) chooses between "from" and "rule", and commands(6) and
    ''' commands(7) give the kind and the value.
    ''' </summary>
    Private Sub update_staticnat_table()
        Dim cmd As OleDbCommand
        Dim intdevnum As Integer
        intdevnum = function_toretdevicenumber(system_device)
        If commands(3) <> "" Then
            If commands(3) = "rule-set" Then 'to change values in staticnat_temp table if the command is
                'set security nat static rule-set 'ruleset1'
                If check_rulesetexists("staticnat_temp", intdevnum) = True Then
                    If commands(5) = "from" Then 'If the command is set security nat static rule-set 'rule set_name from'
                        If commands(6) = "interface" Then 'If the command is set security nat static rule-set 'rule set_name from interface
                            ' The update is keyed on device and rule-set name only, so every row
                            ' of that rule-set gets the interface, not just one rule.
                            cmd = New OleDbCommand("update staticnat_temp set from_interfacename=? where ref=" & intdevnum & " and ruleset_name=?", Connection)
                            cmd.Parameters.AddWithValue("@from_interfacename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "zone" Then  'If the command is set security nat static rule-set 'rule set_name from zone
                            cmd = New OleDbCommand("update staticnat_temp set from_zonename=? where ref=" & intdevnum & " and ruleset_name=?", Connection)
                            cmd.Parameters.AddWithValue("@from_zonename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "rule" Then ' If the command is set security nat static rule-set 'rule set_name' rule
                        update_staticnatfor_rule(intdevnum)
                    End If
                Else
                    ' Device number is concatenated into the SQL, while the rule-set name goes in
                    ' as a parameter; If(x, "") turns a Nothing token into an empty string.
                    cmd = New OleDbCommand("insert into staticnat_temp (ruleset_name,ref) values(?," & intdevnum & ")", Connection)
                    cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                    cmd.ExecuteNonQuery()
                    If commands(5) = "from" Then 'If the command is set security nat static rule-set 'rule set_name from'
                        If commands(6) = "interface" Then 'If the command is set security nat static rule-set 'rule set_name from interface
                            cmd = New OleDbCommand("update staticnat_temp set from_interfacename=? where ref=" & intdevnum & " and ruleset_name=?", Connection)
                            cmd.Parameters.AddWithValue("@from_interfacename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "zone" Then  'If the command is set security nat static rule-set 'rule set_name from zone
                            cmd = New OleDbCommand("update staticnat_temp set from_zonename=? where ref=" & intdevnum & " and ruleset_name=?", Connection)
                            cmd.Parameters.AddWithValue("@from_zonename", If(commands(7), ""))
                            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "rule" Then ' If the command is set security nat static rule-set 'rule set_name' rule
                        update_staticnatfor_rule(intdevnum)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes sure the rule row exists, then sets a single field. commands(6) is the rule name and
    ''' commands(7) is "match" or "then"; other keywords change only the row created by the
    ''' existence check.
    ''' </summary>
    Private Sub update_staticnatfor_rule(ByVal intdevnum As Integer)
        Dim cmd As OleDbCommand
        'check_rulename_existsforstaticnat is called to check The rule name exists under the ruleset.If false then the record is inserted
        check_rulename_existsforstaticnat(intdevnum)
        If commands(7) = "match" Then
            If commands(8) = "destination-address" Then 'If the command is "set security nat static rule-set 'ruleset_name' rule 'rule_name' match destination-address "
                ' The filter is device, rule-set name and rule name, so only the row of this
                ' rule-set is updated.
                cmd = New OleDbCommand("update staticnat_temp set dest_addr=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", Connection)
                cmd.Parameters.AddWithValue("@dest_addr", If(commands(9), ""))
                cmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
                cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(7) = "then" Then
            ' Only commands(9) is tested; the token in commands(8) between "then" and "prefix" is
            ' not examined, and the prefix value is commands(10).
            If commands(9) = "prefix" Then 'If the command is "set security nat static rule-set 'ruleset_name' rule 'rule_name' then static-nat prefix prefix_name "
                cmd = New OleDbCommand("update staticnat_temp set staticnat_prefix=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", Connection)
                cmd.Parameters.AddWithValue("@staticnat_prefix", If(commands(10), ""))
                cmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
                cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds or creates the row for rule commands(6) in rule-set commands(4). The scan stops at the
    ''' first row of that rule-set whose rule name is "UA" or equal to commands(6); if it finds
    ''' neither, a new row is inserted.
    ''' </summary>
    Private Sub check_rulename_existsforstaticnat(ByVal intdevnum As Integer)
        Dim cmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim strrulename As String
        Dim strrulesetname As String
        Dim is_rulesetexists As Boolean
        cmd = New OleDbCommand("select * from staticnat_temp where ref=" & intdevnum & "", Connection)
        odr = cmd.ExecuteReader()
        Do While odr.Read
            ' IIf with IsDBNull turns NULL columns into "", so the string comparisons below work
            ' on rows created without a rule name.
            strrulesetname = IIf(IsDBNull(odr.Item(0)), "", odr.Item(0))
            strrulename = IIf(IsDBNull(odr.Item(2)), "", odr.Item(2))
            If strrulesetname = commands(4) Then
                If strrulename = "UA" Then
                    ' Keyed on device and rule-set name only, so every row of this rule-set
                    ' receives commands(6) as its rule name.
                    cmd = New OleDbCommand("update staticnat_temp set rule_name=? where ref=" & intdevnum & " and ruleset_name=?", Connection)
                    cmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
                    cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
                    cmd.ExecuteNonQuery()
                    is_rulesetexists = True
                    Exit Do
                ElseIf strrulename <> "UA" And strrulename = commands(6) Then
                    is_rulesetexists = True
                    Exit Do
                End If
            Else
                Continue Do
            End If
        Loop
        odr.Close()
        ' Example: if rs1 already stores rule r1, a command for r2 scans past the r1 row, finds no
        ' match, and inserts (rs1, r2).
        If is_rulesetexists = False Then
            cmd = New OleDbCommand("insert into staticnat_temp(ruleset_name,rule_name,ref)values(?,?," & intdevnum & ")", Connection)
            cmd.Parameters.AddWithValue("@ruleset_name", If(commands(4), ""))
            cmd.Parameters.AddWithValue("@rule_name", If(commands(6), ""))
            cmd.ExecuteNonQuery()
        End If
    End Sub


    ''' <summary>
    ''' Builds the static NAT block for the current device and writes it to config_stmt.txt,
    ''' replacing whatever that file held before.
    ''' </summary>
    Private Sub save_staticnatdet_file()
        Dim intrefdevnum As Integer
        Dim strconfig As String = ""
        Dim file_loc As String
        Dim strrulesetname As String
        Dim strrulename As String
        Dim strrulesource As String
        Dim strsourcename As String
        Dim strdoneset As String = vbTab
        Dim cmd As OleDbCommand
        Dim odr As OleDbDataReader
        Dim fn As Integer  'file number variable
        fn = FreeFile()
        intrefdevnum = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from staticnat_temp where ref=" & intrefdevnum & "", Connection)  'To disply the rulesets of static nat
        'and Set each of the rulesets details
        odr = cmd.ExecuteReader()
        Do While odr.Read
            strrulesetname = odr.Item(0)
            ' Same tab-bordered set as in the destination export, so each rule-set header is
            ' written once no matter how many rule rows it has.
            If InStr(strdoneset, vbTab & strrulesetname & vbTab) <> 0 Then Continue Do
            strdoneset = strdoneset & strrulesetname & vbTab
            strrulename = odr.Item(1)
            strrulesource = ""
            ' Column 1 is printed as "from interface" and column 6 as "from zone"; here interface
            ' comes before zone, the reverse of the destination export.
            strsourcename = odr.Item(6)

            If strrulename <> "UA" Then
                strrulesource = "from interface " & strrulename & ";"
            End If
            If strsourcename <> "UA" Then
                If strrulesource <> "" Then
                    strrulesource = strrulesource & vbNewLine & Space(15) & "from zone " & strsourcename & ";"
                Else
                    strrulesource = "from zone " & strsourcename & ";"
                End If
            End If

            strconfig = strconfig & vbNewLine & Space(10) & "rule-set " & strrulesetname & " {" & vbNewLine & Space(15) & strrulesource & vbNewLine & function_toretruledetails_forstaticnat(strrulesetname, intrefdevnum) & vbNewLine & Space(10) & "}"
        Loop
        odr.Close()
        ' With no rows, strconfig stays empty and the file gets a "static {" block with only blank
        ' lines inside.
        file_loc = Space(5) & "static {" & vbNewLine & strconfig & vbNewLine & Space(5) & "}"

        'The file name is config_stmt.txt.the file gets saved in App_path.The file gets overwritten everytime it gets saved


        FileOpen(fn, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fn, file_loc)
        FileClose(fn)
    End Sub

    ''' <summary>
    ''' Returns the rule blocks of one static rule-set; column 2 is the rule name, 3 the destination
    ''' address and 4 the static-nat prefix, and rows with rule_name 'UA' are excluded by the SQL.
    ''' </summary>
    Private Function function_toretruledetails_forstaticnat(ByVal strrulesetname As String, ByVal intdevnum As Integer) As String
        Dim strdestaddr, strstaticnatprefix As String
        Dim strmatchcon As String = ""
        Dim strsetcon As String = ""
        Dim strconfig As String = ""
        Dim cmd As OleDbCommand
        Dim odr As OleDbDataReader


        cmd = New OleDbCommand("select * from staticnat_temp where ref=" & intdevnum & " and ruleset_name=? and rule_name<>'UA'", Connection)
        cmd.Parameters.AddWithValue("@ruleset_name", If(strrulesetname, ""))
        odr = cmd.ExecuteReader()
        Do While odr.Read
            strmatchcon = ""
            strsetcon = ""
            strdestaddr = odr(3)
            strstaticnatprefix = odr(4)
            If strdestaddr <> "UA" Then  'MATCH_CONDITION:if destination address is set then only define the condition else not
                strmatchcon = "destination-address " & strdestaddr & ";"
            End If
            ' Prefix "pfx1" gives "static-nat prefix pfx1;" inside the then braces; when it is
            ' "UA" the then body is left blank.
            If strstaticnatprefix <> "UA" Then  'if static-nat prefix is set then only define the action else not
                strsetcon = "static-nat prefix " & strstaticnatprefix & ";"
            End If

            strconfig = strconfig & vbNewLine & Space(15) & "rule " & odr(2) & "{" & vbNewLine & Space(20) & "match {" & vbNewLine & Space(25) & strmatchcon & vbNewLine & Space(20) _
            & "}" & vbNewLine & Space(20) & "then {" & vbNewLine & Space(25) & strsetcon & vbNewLine & Space(20) & "}" & vbNewLine & Space(15) & "}"
        Loop

        odr.Close()
        Return strconfig
    End Function
    ''' <summary>
    ''' Copies, for each device in dev_names, each of its interfaces with next-hop device and
    ''' interface into IPV6_Info_temp, with ref set to the device number from column 0. It only
    ''' inserts, so rows already in that table are kept.
    ''' </summary>
    Public Sub add_interfaceinfo_ipv6table()
        Dim cmd As OleDbCommand
        Dim cmd_dev As OleDbCommand
        Dim odr_int, odr_dev As OleDbDataReader
        Dim cmd_int As OleDbCommand
        Dim intrefdevnum As Integer
        Dim int_name, next_devname, next_int As String
        cmd_dev = New OleDbCommand("select * from dev_names", Connection)  'retrives all the device table
        odr_dev = cmd_dev.ExecuteReader()
        'open the interface_details_temp table
        Do While odr_dev.Read
            intrefdevnum = odr_dev.Item(0)
            ' Runs once per device row while the device reader stays open, and is closed before
            ' the next device is read.
            cmd_int = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_temp where dev_num=" & intrefdevnum & "", Connection)
            odr_int = cmd_int.ExecuteReader()
            Do While odr_int.Read  'copies each interface of the device with its next hop into the IPV6 table
                int_name = odr_int.Item(0)
                next_devname = odr_int.Item(1)
                next_int = odr_int.Item(2)
                cmd = New OleDbCommand("insert into IPV6_Info_temp(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?," & intrefdevnum & ")", Connection)
                cmd.Parameters.AddWithValue("@int_name", int_name)
                cmd.Parameters.AddWithValue("@next_hop_dev", next_devname)
                cmd.Parameters.AddWithValue("@next_hop_intname", next_int)
                cmd.ExecuteNonQuery()
            Loop
            odr_int.Close()
        Loop
        odr_dev.Close()
    End Sub

#End Region

#Region "command_input"
    ''' <summary>
    ''' Handles a line typed at the operational prompt; at the "#" prompt the whole line goes to
    ''' condfor_promptis_hash instead.
    ''' </summary>
    Public Sub condfor_commandtyped(ByVal command_typed As String)
        Dim cmd As OleDbCommand
        If prompt = "#" Then
            condfor_promptis_hash(command_typed)
            Exit Sub
        Else
            ' Mode is set to "om" before any check, so it changes even when the command is
            ' rejected later.
            mode = "om"
        End If


        If command_typed <> "" Then
            ' A False result ends handling here with no prompt or status change.
            If statementpath_check(command_typed) = False Then
                Exit Sub
            End If
            ' The command is rebuilt from the commands tokens, joined by single spaces up to the
            ' first empty token; tokens "show", "version", "" give "show version".
            command_typed = commands(0)
            For int_cnt As Integer = 1 To UBound(commands)
                If commands(int_cnt) = "" Then Exit For
                command_typed = command_typed & " " & commands(int_cnt)
            Next
            command_typed = Trim(command_typed)
            ' Outside a telnet session quit is ignored and returns with nothing changed.
            If command_typed = "quit" Then 'If the command typed is quit and the session is telnet,then the connection gets closed
                If telnet_session = True Then
                    telnet_session = False
                    ' Restores the devices saved when the telnet session opened and drops back to
                    ' the ">" prompt of the originating device.
                    user_device = tel_from_use_dev
                    system_device = tel_from_sys_dev
                    user_host = "user" & "@" & user_device
                    prompt = ">"
                    cli_prompt = user_host & prompt
                    cmd_status = "Connection closed."
                    ' Deletes the login record whose user_name equals the saved system device.
                    cmd = New OleDbCommand("delete from userlogin_info where user_name=?", Connection)
                    cmd.Parameters.AddWithValue("@user_name", If(tel_from_sys_dev, ""))
                    cmd.ExecuteNonQuery()
                Else
                    Exit Sub
                End If
            ElseIf StrComp(command_typed, "configure", CompareMethod.Text) = 0 And prompt = ">" Then
                'Check if the command entered is "configure".If It is configure enters into configuration mode
                prompt = "#"
                ' StrComp with CompareMethod.Text also accepts "CONFIGURE", but only from the ">"
                ' prompt; the "[edit]" banner and mode "cm" mark configuration mode.
                cli_prompt = user_host & prompt
                mode = "cm"
                cmd_status = "Entering into Configuration Mode"
                cmd_banner = "[edit]"
            End If
        End If

    End Sub
#End Region
    ''' <summary>
    ''' Writes every stored table to strFileName through the save_*_tofile routines, which share one
    ''' file number, so each section lands in the order of these calls; the file is truncated first.
    ''' </summary>
    Public Sub save_tables(ByVal strFileName As String)
        Dim fn As Integer  'file number variable
        fn = FreeFile()
        'The file opens for writing
        FileOpen(fn, strFileName, OpenMode.Output)
        save_devnames_tofile(fn)
        save_dev_modelinfotofile(fn)
        save_interface_details_pmt_tofile(fn)
        save_vlan_details_tofile(fn)
        save_vlan_interfacedetails_tofile(fn)
        save_stpdetails_tofile(fn)
        save_stpinterfacedetails_tofile(fn)
        save_vstpdetails_tofile(fn)
        save_vstpinterfacedetails_tofile(fn)
        save_poe_intdetails_tofile(fn)
        save_poe_details_tofile(fn)
        save_holdtime_tofile(fn)
        ' Each marker line is followed by its value: the network description, then the path in
        ' ndgmpath.
        PrintLine(fn, "<description>")
        PrintLine(fn, net_des)
        PrintLine(fn, "<netpath>")
        PrintLine(fn, ndgmpath)
        FileClose(fn) 'to close the file
    End Sub
End Module
