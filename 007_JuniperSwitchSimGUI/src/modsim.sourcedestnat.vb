' Records source-NAT and destination-NAT configuration commands for the current simulated device
' into database tables, and writes the destination pools out as a config text block. An entry
' routine for each NAT type reads the tokenised command in the shared commands array and resolves
' the device number that keys every row through the ref column. It then branches on commands(3)
' into rule-set or pool handling. Rule-set handling first makes sure a row for the rule set
' exists, and rule handling first makes sure a row for the rule exists, so the UPDATE statements
' that follow have a row to change. All statements run on the shared Connection, with user tokens
' bound as positional parameters through create_natcommand.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Partial Module modsim
    ''' <summary>
    ''' Builds a command on the shared Connection and binds each value, in order, to the next ?
    ''' placeholder. OleDb matches parameters by position, not by name, so the values must follow
    ''' the order of the placeholders in strsql. A Nothing value is bound as an empty string.
    ''' </summary>
    Private Function create_natcommand(strsql As String, ParamArray values() As Object) As OleDbCommand
        Dim cmd As OleDbCommand = New OleDbCommand(strsql, Connection)
        For Each value As Object In values
            cmd.Parameters.AddWithValue("?", If(value, CObj("")))
        Next
        Return cmd
    End Function
    ''' <summary>
    ''' Handles a source-NAT command for the current device. commands(3) selects rule-set or pool,
    ''' and commands(4) names the rule set or pool. For rule sets, commands(5) selects from, to or
    ''' rule, and commands(7) carries the value. Any other commands(3) value writes nothing.
    ''' </summary>
    Private Sub update_sourcenat_table()
        Dim intdevnum As Integer
        intdevnum = function_toretdevicenumber(system_device)
        ' When commands(3) is empty, nothing is written.
        If commands(3) <> "" Then
            If commands(3) = "rule-set" Then
                Dim cmd As OleDbCommand
                ' Both branches apply the same from, to and rule handling. The else branch first
                ' inserts a bare rule-set row so the updates that follow find a row to change.
                If check_rulesetexists("sourcenat_temp", intdevnum) = True Then
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            ' For example, commands(4)=rs1, commands(5)=from, commands(6)=zone and
                            ' commands(7)=trust set from_zonename to trust on every row of rs1 for
                            ' this device, because the WHERE clause matches only on ref and
                            ' ruleset_name.
                            cmd = create_natcommand("update sourcenat_temp set from_zonename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = create_natcommand("update sourcenat_temp set from_interfacename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "to" Then
                        ' commands(6) is not checked here; only commands(7) is stored as the
                        ' to-zone.
                        cmd = create_natcommand("update sourcenat_temp set to_zonename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                        cmd.ExecuteNonQuery()
                    ElseIf commands(5) = "rule" Then
                        update_sourcenatfor_rule(intdevnum)
                    End If
                Else
                    ' The device number is concatenated into the SQL text, while the rule-set name
                    ' is bound as a parameter.
                    cmd = create_natcommand("insert into sourcenat_temp (ruleset_name,ref) values(?," & intdevnum & ")", commands(4))
                    cmd.ExecuteNonQuery()
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            cmd = create_natcommand("update sourcenat_temp set from_zonename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = create_natcommand("update sourcenat_temp set from_interfacename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "to" Then
                        cmd = create_natcommand("update sourcenat_temp set to_zonename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                        cmd.ExecuteNonQuery()
                    ElseIf commands(5) = "rule" Then
                        update_sourcenatfor_rule(intdevnum)
                    End If
                End If
            ElseIf commands(3) = "pool" Then
                ' The save call runs after every pool command, whether or not commands(5) matched
                ' a branch in the pool update.
                update_sourcenatpool_table(intdevnum)
                save_sourcenatpool_tofile()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes sure a sourcenat_temp row exists for rule commands(6) in rule set commands(4). It
    ''' scans every row of the device, reading the rule-set name from column 0 and the rule name
    ''' from column 4, so it depends on that column order. Null values are read as empty strings.
    ''' </summary>
    Private Sub check_rulename_exists(intdevnum As Integer)
        Dim cmd As OleDbCommand
        Dim rulename As String
        Dim rulesetname As String
        Dim blnrulenamefound As Boolean
        cmd = New OleDbCommand("select * from sourcenat_temp where ref=" & intdevnum, Connection)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        blnrulenamefound = False
        Do While rdr.Read()
            rulesetname = IIf(IsDBNull(rdr.Item(0)), "", rdr.Item(0))
            rulename = IIf(IsDBNull(rdr.Item(4)), "", rdr.Item(4))
            If rulesetname = commands(4) Then
                ' A row of the rule set whose rule name is "UA" is taken over by naming it
                ' commands(6). The UPDATE matches on ref and ruleset_name only, so rule_name is
                ' set on every row of that rule set.
                If rulename = "UA" Then
                    cmd = create_natcommand("update sourcenat_temp set rule_name=? where ref=" & intdevnum & " and ruleset_name=?", commands(6), commands(4))
                    cmd.ExecuteNonQuery()
                    blnrulenamefound = True
                    Exit Do
                ElseIf rulename <> "UA" And rulename = commands(6) Then
                    blnrulenamefound = True
                    Exit Do
                End If
            Else
                ' Rows of other rule sets are skipped.
                Continue Do
            End If
        Loop
        ' The reader is closed before the insert runs on the same connection.
        rdr.Close()
        ' When no row of the rule set matched, a new row holding only the rule-set and rule names
        ' (for example rs1 and r1) is inserted, so the caller's updates have a target.
        If blnrulenamefound = False Then
            cmd = create_natcommand("insert into sourcenat_temp(ruleset_name,rule_name,ref)values(?,?," & intdevnum & ")", commands(4), commands(6))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Stores one rule clause. commands(6) is the rule name and commands(7) selects match or then.
    ''' For match, commands(8) names the field and commands(9) holds the value. For then,
    ''' commands(8) is not checked and commands(9) gives the action.
    ''' </summary>
    Private Sub update_sourcenatfor_rule(intdevnum As Integer)
        Dim cmd As OleDbCommand
        Dim [then] As String
        ' This runs first so the rule row exists before the updates below, which change nothing
        ' when no row matches.
        check_rulename_exists(intdevnum)
        If commands(7) = "match" Then
            If commands(8) = "source-address" Then
                ' Updates match on ref, rule_name and ruleset_name, so only this rule set's row
                ' is changed.
                cmd = create_natcommand("update sourcenat_temp set source_add=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", commands(9), commands(6), commands(4))
                cmd.ExecuteNonQuery()
            ElseIf commands(8) = "destination-address" Then
                cmd = create_natcommand("update sourcenat_temp set dest_add=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", commands(9), commands(6), commands(4))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(7) = "then" Then
            ' For interface and off, the action keyword itself is stored. For pool, then_action
            ' receives the pool name from commands(10) instead, so the column holds either a
            ' keyword or a pool name.
            If commands(9) = "interface" Then
                [then] = "interface"
                cmd = create_natcommand("update sourcenat_temp set then_action= ? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", [then], commands(6), commands(4))
                cmd.ExecuteNonQuery()
            ElseIf commands(9) = "off" Then
                [then] = "off"
                cmd = create_natcommand("update sourcenat_temp set then_action= ? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", [then], commands(6), commands(4))
                cmd.ExecuteNonQuery()
            ElseIf commands(9) = "pool" Then
                ' For example, commands(9)=pool and commands(10)=p1 store p1 in then_action.
                cmd = create_natcommand("update sourcenat_temp set then_action=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", commands(10), commands(6), commands(4))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates or updates the source pool named commands(4) for the device. With
    ''' commands(5)=address, commands(6) is stored as from_address and commands(8) as to_address,
    ''' and the token between them is skipped. With commands(5)=port, port_notrans is set to true.
    ''' </summary>
    Private Sub update_sourcenatpool_table(intdevnum As Integer)
        Dim cmd As OleDbCommand
        cmd = create_natcommand("select * from sourcenatpool_temp where ref=" & intdevnum & " and pool_name=?", commands(4))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        ' HasRows only decides between UPDATE and INSERT; the reader stays open until the end of
        ' the method.
        If rdr.HasRows = True Then
            If commands(5) = "address" Then
                cmd = create_natcommand("update sourcenatpool_temp set from_address=?, to_address=? where ref=" & intdevnum & " and pool_name=?", commands(6), commands(8), commands(4))
                cmd.ExecuteNonQuery()
            ElseIf commands(5) = "port" Then
                cmd = create_natcommand("update sourcenatpool_temp set port_notrans=true where ref=" & intdevnum & " and pool_name=?", commands(4))
                cmd.ExecuteNonQuery()
            End If
        Else
            If commands(5) = "address" Then
                cmd = create_natcommand("insert into sourcenatpool_temp(pool_name,from_address,to_address,ref)values(?,?,?," & intdevnum & ")", commands(4), commands(6), commands(8))
                cmd.ExecuteNonQuery()
            ElseIf commands(5) = "port" Then
                ' True is concatenated into the SQL text rather than bound, so the statement
                ' contains the literal True.
                cmd = create_natcommand("insert into sourcenatpool_temp(pool_name,port_notrans,ref)values(?," & True & "," & intdevnum & ")", commands(4))
                cmd.ExecuteNonQuery()
            End If
        End If
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Reports whether any row of table tblname has the device's ref and the rule-set name
    ''' commands(4). tblname is concatenated into the SQL; both callers here pass a literal table
    ''' name.
    ''' </summary>
    Private Function check_rulesetexists(tblname As String, intdevnum As Integer) As Boolean
        Dim cmd As OleDbCommand
        Dim blnrulesetfound As Boolean = False
        cmd = create_natcommand("select ruleset_name from " & tblname & " where ref=" & intdevnum & " and ruleset_name=?", commands(4))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            rdr.Read()
            ' Only rows of the rule set named in commands(4) are returned, so this is True when
            ' that rule set exists for the device.
            If commands(4) = rdr(0) Then
                blnrulesetfound = True
            End If
        End If
        rdr.Close()
        Return blnrulesetfound
    End Function
    ''' <summary>
    ''' Destination-NAT counterpart of update_sourcenat_table that writes destnat_temp. It has no to
    ''' branch, so for rule sets commands(5) only selects from or rule.
    ''' </summary>
    Private Sub update_destinationnat_table()
        Dim intdevnum As Integer
        intdevnum = function_toretdevicenumber(system_device)
        If commands(3) <> "" Then
            If commands(3) = "rule-set" Then
                Dim cmd As OleDbCommand
                If check_rulesetexists("destnat_temp", intdevnum) = True Then
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            cmd = create_natcommand("update destnat_temp set from_zonename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = create_natcommand("update destnat_temp set from_interfacename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "rule" Then
                        update_destnatfor_rule(intdevnum)
                    End If
                Else
                    ' As in the source-NAT path, a new rule set gets a bare row first so the
                    ' following update finds it.
                    cmd = create_natcommand("insert into destnat_temp (ruleset_name,ref) values(?," & intdevnum & ")", commands(4))
                    cmd.ExecuteNonQuery()
                    If commands(5) = "from" Then
                        If commands(6) = "zone" Then
                            cmd = create_natcommand("update destnat_temp set from_zonename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        ElseIf commands(6) = "interface" Then
                            cmd = create_natcommand("update destnat_temp set from_interfacename=? where ref=" & intdevnum & " and ruleset_name=?", commands(7), commands(4))
                            cmd.ExecuteNonQuery()
                        End If
                    ElseIf commands(5) = "rule" Then
                        update_destnatfor_rule(intdevnum)
                    End If
                End If
            ElseIf commands(3) = "pool" Then
                update_destnatpool_table(intdevnum)
                ' The pool file is rewritten after every pool command, from all of the device's
                ' destination pools.
                save_destnatpool_tofile()
            End If
        End If
    End Sub
    Private Sub update_destnatpool_table(intdevnum As Integer)
        Dim cmd As OleDbCommand
        cmd = create_natcommand("select * from destnatpool_temp where ref=" & intdevnum & " and pool_name=?", commands(4))
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        If rdr.HasRows = True Then
            If commands(7) <> "" Then
                cmd = create_natcommand("update destnatpool_temp set destadd_range=?, dest_port=? where ref=" & intdevnum & " and pool_name=?", commands(6), commands(8), commands(4))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_natcommand("update destnatpool_temp set destadd_range=? where ref=" & intdevnum & " and pool_name=?", commands(6), commands(4))
                cmd.ExecuteNonQuery()
            End If
        Else
            ' The insert mirrors the update branch: without commands(7), dest_port is left out of
            ' the new row.
            If commands(7) <> "" Then
                cmd = create_natcommand("insert into destnatpool_temp(pool_name,destadd_range,dest_port,ref)values(?,?,?," & intdevnum & ")", commands(4), commands(6), commands(8))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_natcommand("insert into destnatpool_temp(pool_name,destadd_range,ref)values(?,?," & intdevnum & ")", commands(4), commands(6))
                cmd.ExecuteNonQuery()
            End If
        End If
        rdr.Close()
    End Sub
    ''' <summary>
    ''' As in the source-NAT version, the rule row is ensured first and the updates match on ref,
    ''' rule_name and ruleset_name. Of the "then" actions, only "pool" is stored.
    ''' </summary>
    Private Sub update_destnatfor_rule(intdevnum As Integer)
        check_rulename_existsfordestinationnat(intdevnum)
        If commands(7) = "match" Then
            If commands(8) = "destination-port" Then
                Dim cmd As OleDbCommand = create_natcommand("update destnat_temp set dest_port=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", commands(9), commands(6), commands(4))
                cmd.ExecuteNonQuery()
            ElseIf commands(8) = "destination-address" Then
                Dim cmd As OleDbCommand = create_natcommand("update destnat_temp set dest_addr=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", commands(9), commands(6), commands(4))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(7) = "then" Then
            If commands(9) = "pool" Then
                Dim cmd As OleDbCommand = create_natcommand("update destnat_temp set dest_poolname=? where ref=" & intdevnum & " and rule_name=? and ruleset_name=?", commands(10), commands(6), commands(4))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Destination-NAT copy of check_rulename_exists that works on destnat_temp and reads the rule
    ''' name from column 3 instead of column 4. A "UA" row of the rule set is renamed, a matching
    ''' rule name stops the scan, and otherwise a new rule row is inserted.
    ''' </summary>
    Private Sub check_rulename_existsfordestinationnat(intdevnum As Integer)
        Dim cmd As OleDbCommand
        Dim rulename As String
        Dim rulesetname As String
        Dim blnrulenamefound As Boolean
        cmd = New OleDbCommand("select * from destnat_temp where ref=" & intdevnum, Connection)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        blnrulenamefound = False
        Do While rdr.Read()
            rulesetname = IIf(IsDBNull(rdr.Item(0)), "", rdr.Item(0))
            rulename = IIf(IsDBNull(rdr.Item(3)), "", rdr.Item(3))
            If rulesetname = commands(4) Then
                If rulename = "UA" Then
                    cmd = create_natcommand("update destnat_temp set rule_name=? where ref=" & intdevnum & " and ruleset_name=?", commands(6), commands(4))
                    cmd.ExecuteNonQuery()
                    blnrulenamefound = True
                    Exit Do
                ElseIf rulename <> "UA" And rulename = commands(6) Then
                    blnrulenamefound = True
                    Exit Do
                End If
            Else
                Continue Do
            End If
        Loop
        rdr.Close()
        If blnrulenamefound = False Then
            cmd = create_natcommand("insert into destnat_temp(ruleset_name,rule_name,ref)values(?,?," & intdevnum & ")", commands(4), commands(6))
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Regenerates config_stmt.txt in the application folder from every destnatpool_temp row of the
    ''' current device. The output is a destination block with one pool block per row. Column 0 is
    ''' read as the pool name, column 1 as the address and column 2 as the port.
    ''' </summary>
    Private Sub save_destnatpool_tofile()
        Dim strsourcetext As String
        Dim intfilenumber As Integer
        intfilenumber = FreeFile()
        Dim intdevicenumber As Integer
        Dim strpoolright As String
        strpoolright = ""
        intdevicenumber = function_toretdevicenumber(system_device)
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("select * from destnatpool_temp where ref=" & intdevicenumber, Connection)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader()
        Dim strpoolname As String
        Do While rdr.Read = True
            strpoolname = rdr(1)
            Dim intport As Integer
            intport = rdr(2)
            If intport <> 0 Then
                strpoolright = strpoolright & vbCrLf & Space(10) & "pool " & rdr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & strpoolname & " port " & intport & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
            Else
                strpoolright = strpoolright & vbCrLf & Space(10) & "pool " & rdr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & strpoolname & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
            End If
        Loop
        rdr.Close()
        ' The pool blocks are wrapped in a destination block indented 5 spaces. With no rows, the
        ' braces surround a single empty line.
        strsourcetext = Space(5) & "destination {" & vbCrLf & strpoolright & vbCrLf & Space(5) & "}"
        ' OpenMode.Output replaces any existing file, so the file holds only the text built here.
        FileOpen(intfilenumber, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intfilenumber, strsourcetext)
        FileClose(intfilenumber)
    End Sub
End Module
