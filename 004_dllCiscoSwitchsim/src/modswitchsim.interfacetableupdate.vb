' Applies configuration-mode commands for a simulated device's interfaces and subinterfaces to
' OleDb tables through the shared module-level Connection. Parsing state comes from module fields:
' CommandWords holds the matched keywords, routvalues holds the argument values, query_rec holds
' the raw command line, and interface_type, prompt, deviceused and dev_used_ind describe where the
' command was typed. add_int_details chooses which update routines run; each routine checks
' CommandWords itself and either writes rows or sets CommandFound to False. Address changes also
' update the peer interface row named in the interface's own row, and the eth_iplist and
' sw_riplist tables. check_commandin_tenthlevel handles matching of the tenth keyword level on its
' own.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Table name that is concatenated into SELECT statements, so it must be set before
    ''' rout_ipremove, rout_ipadd or functoret_devnumfrom_routdevtable run; those read the first
    ''' column of the row whose dev_name matches as the device index.
    ''' </summary>
    Public DeviceTable As String

    ''' <summary>
    ''' Resolves the tenth keyword of a command against tblsublabcmds9, using only rows whose chain
    ''' of ref links leads back through tblind(8) to tblind(0) to the root row for dev_used_ind. It
    ''' reports through the globals cmd_left, tblind(9), CommandWords(9) and rval instead of a
    ''' return value.
    ''' </summary>
    Private Sub check_commandin_tenthlevel(ByVal cmdtyped As String, ByVal cmdlvl As Integer)

        Dim windx As String
        Dim ecmdsfnd As Integer
        Dim syntax As String
        Dim cmdtyped1 As String
        Dim datrin, dat4 As OleDbDataReader
        Dim projectcommand2 As OleDbCommand
        cmdtyped1 = cmdtyped
        ' Pattern for placeholder rows whose command text starts with "<"; these are tried only
        ' when no literal keyword matches.
        windx = "<%"
        ' The trailing % turns the LIKE into a prefix match, so an abbreviation matches every
        ' keyword it begins; cmdtyped1 keeps the unmodified text for syntaxtblecheck and for
        ' restoring cmdtyped.
        cmdtyped = cmdtyped + "%"
        ecmdsfnd = 0
        ' The typed text is bound through the single ? marker, while the tblind values and
        ' dev_used_ind are embedded in the SQL text; each nested IN clause narrows the candidates
        ' to the one path chosen at the earlier levels.
        Dim projectcommand1 As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))))))) ", Connection)
        projectcommand1.Parameters.AddWithValue("@command", cmdtyped)
        datrin = projectcommand1.ExecuteReader
        ' Counts matches only; the rows are not kept, so the single-match branch has to run the
        ' same query again to read its fields.
        While datrin.Read
            ecmdsfnd = ecmdsfnd + 1
        End While

        datrin.Close()

        ' With no keyword match, each placeholder row is tried in turn and the loop stops at the
        ' first one syntaxtblecheck accepts; cmd_left stays empty whichever outcome occurs.
        If ecmdsfnd = 0 Then
            cmd_left = ""
            Dim projectcommand2out As OleDbCommand = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like '" & windx & "' and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))))))) ", Connection)
            dat4 = projectcommand2out.ExecuteReader
            While dat4.Read
                syntax = dat4(1)
                cmdtyped = cmdtyped1
                ' rval is cleared before every placeholder check so a result left by an earlier
                ' row cannot carry over into the next test.
                rval = 0
                If syntaxtblecheck(syntax, CStr(cmdtyped)) = True Then
                    Exit While
                End If
            End While
            dat4.Close()
        Else
            ' Two or more prefix matches, for example two sibling keywords that both begin with
            ' the typed letters, give an ambiguity message; this path returns before the final
            ' reset of rval.
            If ecmdsfnd >= 2 Then
                cmd_left = "Ambigiuos Command"
                Exit Sub
            Else
                If ecmdsfnd = 1 Then
                    ' Exactly one match is read again so that its index (first column) and command
                    ' text (second column) can be recorded for the next level.
                    projectcommand2 = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ? and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & CStr(tblind(8)) & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & CStr(tblind(7)) & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & CStr(tblind(6)) & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & CStr(tblind(5)) & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & CStr(tblind(4)) & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & CStr(tblind(3)) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & CStr(tblind(2)) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & CStr(tblind(1)) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & CStr(tblind(0)) & "' and tblsublabcmds.ref = " & CStr(dev_used_ind) & " ))))))))) ", Connection)
                    projectcommand2.Parameters.AddWithValue("@command", cmdtyped)
                    datrin = projectcommand2.ExecuteReader
                    datrin.Read()
                    syntax = datrin(1)
                    ' Storing the index in tblind(9) lets a later lookup restrict its own nested
                    ' query to this row.
                    tblind(9) = CInt(datrin(0))
                    CommandWords(9) = CStr(datrin(1))
                    cmdtyped = cmdtyped1
                    ' A matched keyword of "end_cmd" marks a command that may end here, so no
                    ' remaining text is reported; any other keyword is passed back through
                    ' cmd_left.
                    If syntax = "end_cmd" Then
                        cmd_left = ""
                    Else
                        cmd_left = CStr(syntax)
                    End If
                    datrin.Close()
                End If
            End If

        End If
        ' rval is reset on every path except the ambiguous one.
        rval = 0
    End Sub

    ''' <summary>
    ''' Entry point for applying a parsed interface command. routvbles lists the int_det or
    ''' frame-map column names the command fills, and routvalues supplies their values in the same
    ''' order. Subinterface commands take their own path and return early; every other command goes
    ''' through the ip address handling and then through each updater in turn.
    ''' </summary>
    Private Sub add_int_details(ByVal routvbles() As String, ByVal con_query As String)

        Dim devindx As Integer
        Dim vbleind As Integer
        Dim frameipind As Integer
        devindx = find_devind_from_intdevicetable()

        ' vbleind is the last valid index of routvbles, so the updaters loop from 0 to it
        ' inclusive.
        vbleind = UBound(routvbles)
        ' For "ip address A M" the split gives q(2) = A and q(3) = M; a command with fewer words
        ' would have no q(2) or q(3).
        Dim q() As String = Split(query_rec, " ")

        ' Loopback rows are stored with their number attached, for example loopback plus a
        ' loopback_int_num of 0 gives loopback0; later code compares against that name, as the
        ' shutdown updater does.
        If interface_type = "loopback" Then
            interface_type = "loopback" & CStr(loopback_int_num)
        End If
        ' In subinterface mode the row is found in the frame-map table through
        ' fetch_indexfrom_frameiptable, and any command other than the four listed is written
        ' column by column with update_frame_map_table.
        If prompt = "(config-subif)#" Then
            frameipind = fetch_indexfrom_frameiptable()
            If CommandWords(0) = "shutdown" Then
                update_tablefor_shutdowncommand_insubif(frameipind, devindx)
            ElseIf CommandWords(0) = "no" And CommandWords(1) = "shutdown" Then
                update_tablefor_noshutdowncommand_insubif(frameipind, devindx)
            ElseIf CommandWords(0) = "encapsulation" And CommandWords(1) = "frame-relay" Then
                update_tablefor_encapis_framerelay(frameipind, devindx, routvbles)
            ElseIf CommandWords(0) = "encapsulation" And CommandWords(1) = "dot1q" Then
                update_tablefor_encapis_dotlq(frameipind, devindx, routvbles)
            Else
                update_frame_map_table(frameipind, routvbles, vbleind)
            End If
            ' Leaving here skips clearing routvalues at the end, so those values remain until a
            ' caller or a later command overwrites them.
            Exit Sub
        Else
            ' An LMI type is accepted only when the interface name contains "serial"; otherwise
            ' the command is marked not found and nothing is written.
            If CommandWords(0) = "frame-relay" And CommandWords(1) = "lmi-type" Then
                If InStr(interface_type, "serial") = 0 Then
                    CommandFound = False
                    Exit Sub
                End If
            End If
                ' An address already used by another interface stops processing with a message; no
                ' updater runs and routvalues is not cleared on that path.
                If CommandWords(0) = "ip" And CommandWords(1) = "address" Then
                    Dim ipadd As String = q(2)
                    Dim masdevindx As String = q(3)
                    If check_iprepeat(ipadd, deviceused, interface_type) = True Then
                        response = "This address is already assigned.Please choose another Address"
                        Exit Sub
                    End If
                    adding_ipmaskto_routingtable(ipadd, masdevindx, routvbles, vbleind, devindx)
                End If
            ' Each updater tests CommandWords itself and does nothing when the command is not its
            ' own. The calls stay in this order, and the encapsulation updater is also the one
            ' that handles "no ip address".
            update_interface_tablefor_encapframe_relay(devindx, routvbles)
            update_interface_tablefor_shtdown_command(devindx, routvbles, vbleind)
            update_tablefor_cdpenablecommand(devindx, routvbles, vbleind)
            update_tablefor_clockrateandisdn(devindx, routvbles, vbleind)
            update_tablefor_otherconfcommands(devindx, routvbles, vbleind)

        End If
        ' Clearing routvalues here stops the next command from seeing values that this one left
        ' behind.
        For ipit = 0 To UBound(routvalues)
            routvalues(ipit) = ""
        Next

    End Sub


    ''' <summary>
    ''' Resets the listed columns to 'Not Set' for "no clock rate" and "no bandwidth", and refuses
    ''' ISDN commands on interfaces whose name lacks "IsdnBri".
    ''' </summary>
    Private Sub update_tablefor_clockrateandisdn(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim routvble As String
        Dim ind As Integer
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        If (CommandWords(0) = "no" And CommandWords(1) = "clock" And CommandWords(2) = "rate") Or (CommandWords(0) = "no" And CommandWords(1) = "bandwidth") Then
            ' Every listed column receives the same literal, so walking the array backwards gives
            ' the same result as walking it forwards.
            For ind = routlen To 0 Step -1
                routvble = routvbles(ind)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'Not Set' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            Next
        End If

        ' The interface name is searched for the substring "dail" exactly as written, and the
        ' rejection also clears routvalues so that no later updater can write those values.
        If CommandWords(0) = "isdn" Or (InStr(interface_type, "dail") <> 0) Then
            If (InStr(interface_type, "IsdnBri") = 0) Then
                CommandFound = False
                For ipt = 0 To UBound(routvalues)
                    routvalues(ipt) = ""
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes argument values for keepalive, bandwidth, clock rate, description, non-frame-relay
    ''' encapsulation and frame-relay interface-dlci or lmi-type. The three blocks test different
    ''' first keywords, so at most one of them runs for a given command.
    ''' </summary>
    Private Sub update_tablefor_otherconfcommands(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim routvble As String
        Dim ind As Integer
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        Dim vbleind As Integer
        ' vbleind starts at 0 and moves forward only after a write. With columns {x, y} and
        ' routvalues {"64", ""}, x is set to 64 and y is skipped because routvalues(1) is empty.
        If (CommandWords(0) = "keepalive" Or CommandWords(0) = "bandwidth" Or (CommandWords(0) = "clock" And CommandWords(1) = "rate") Or CommandWords(0) = "description") Then
            For ind = 0 To routlen
                If routvalues(vbleind) <> "" Then
                    routvble = routvbles(ind)
                    updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = ? where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    updcmd.Parameters.AddWithValue("@value", routvalues(vbleind))
                    updcmd.Parameters.AddWithValue("@int_name", interface_type)
                    projectcommand1 = updcmd
                    projectcommand1.ExecuteNonQuery()
                    vbleind = vbleind + 1
                End If
            Next
        End If
        ' Frame-relay encapsulation is excluded here because
        ' update_interface_tablefor_encapframe_relay writes it, including its default type.
        If CommandWords(0) = "encapsulation" And (CommandWords(1) <> "frame-relay") Then
            For ind = 0 To routlen
                If routvalues(vbleind) <> "" Then
                    routvble = routvbles(ind)
                    updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = ? where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    updcmd.Parameters.AddWithValue("@value", routvalues(vbleind))
                    updcmd.Parameters.AddWithValue("@int_name", interface_type)
                    projectcommand1 = updcmd
                    projectcommand1.ExecuteNonQuery()
                    vbleind = vbleind + 1
                End If
            Next
        End If

        ' The same pairing of columns with values applies to DLCI and LMI settings; the LMI
        ' command has already been refused on non-serial interfaces in add_int_details.
        If CommandWords(0) = "frame-relay" And (CommandWords(1) = "interface-dlci" Or CommandWords(1) = "lmi-type") Then
            For ind = 0 To routlen
                If routvalues(vbleind) <> "" Then
                    routvble = routvbles(ind)
                    updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = ? where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    updcmd.Parameters.AddWithValue("@value", routvalues(vbleind))
                    updcmd.Parameters.AddWithValue("@int_name", interface_type)
                    projectcommand1 = updcmd
                    projectcommand1.ExecuteNonQuery()
                    vbleind = vbleind + 1
                End If
            Next
        End If


    End Sub
    ''' <summary>
    ''' Sets every listed column to 'enabled' or 'disabled' for "cdp enable" and "no cdp enable" on
    ''' the current interface row of int_det.
    ''' </summary>
    Private Sub update_tablefor_cdpenablecommand(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim routvble As String
        Dim ind As Integer
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand

        If CommandWords(0) = "cdp" And CommandWords(1) = "enable" Then
            For ind = routlen To 0 Step -1
                routvble = routvbles(ind)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'enabled' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            Next
        End If
        If (CommandWords(0) = "no" And CommandWords(1) = "cdp" And CommandWords(2) = "enable") Then
            For ind = routlen To 0 Step -1
                routvble = routvbles(ind)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'disabled' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            Next
        End If

    End Sub


    ''' <summary>
    ''' Keeps the administrative state in int_det and the int_status flag in the swiptbl table in
    ''' step: 0 after shutdown and 1 after no shutdown.
    ''' </summary>
    Private Sub update_interface_tablefor_shtdown_command(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim routvble As String
        Dim ind As Integer
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand

        If CommandWords(0) = "shutdown" Then
            For ind = routlen To 0 Step -1
                routvble = routvbles(ind)

                ' The interface named loopback0 is never marked down by shutdown, either in
                ' int_det or in swiptbl.
                If interface_type <> "loopback0" Then
                    updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'down' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    updcmd.Parameters.AddWithValue("@int_name", interface_type)
                    projectcommand1 = updcmd
                    projectcommand1.ExecuteNonQuery()
                End If
            Next
            ' int_status is written once after the column loop because it lives in a different
            ' table and is not among the routvbles columns.
            If interface_type <> "loopback0" Then
                updcmd = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = 0  where int_name = ? and ref = " & dev_index & " ", Connection)
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            End If
        End If
        ' "no shutdown" has no loopback exception, and it also appends an echo of the command to
        ' the console transcript in strconsoleres1.
        If CommandWords(0) = "no" And CommandWords(1) = "shutdown" Then
            For ind = routlen To 0 Step -1
                routvble = routvbles(ind)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'up' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            Next
            strconsoleres1 = strconsoleres1 & vbNewLine & deviceused & prompt & interface_type & "#no shutdown"
            ' int_status 1 is the value the shutdown branch above reverses to 0.
            updcmd = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = 1  where int_name = ? and ref = " & dev_index, Connection)
            updcmd.Parameters.AddWithValue("@int_name", interface_type)
            projectcommand1 = updcmd
            projectcommand1.ExecuteNonQuery()

        End If


    End Sub

    ''' <summary>
    ''' Handles "encapsulation frame-relay [type]" on serial interfaces and, for devices whose
    ''' dev_used_ind is not 2, "no ip address". The local ind is never assigned, so it stays 0.
    ''' </summary>
    Private Sub update_interface_tablefor_encapframe_relay(ByVal dev_ind As Integer, ByVal routvbles() As String)
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        Dim routvble As String
        Dim ind As Integer
        If CommandWords(0) = "encapsulation" And CommandWords(1) = "frame-relay" And InStr(interface_type, "serial") <> 0 Then
            ' With ind at 0, routvbles(0) receives 'framerelay' and routvbles(1) receives the
            ' encapsulation type.
            routvble = routvbles(ind)
            updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'framerelay' where (int_name= ? and ref = " & dev_ind & ") ", Connection)
            updcmd.Parameters.AddWithValue("@int_name", interface_type)
            projectcommand1 = updcmd
            projectcommand1.ExecuteNonQuery()
            ' With no third word the type defaults to 'cisco'; "encapsulation frame-relay ietf"
            ' would store ietf instead.
            If CommandWords(2) = "" Then
                routvble = routvbles(ind + 1)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = 'cisco' where (int_name= ? and ref = " & dev_ind & ") ", Connection)
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            ElseIf CommandWords(2) <> "" Then
                routvble = routvbles(ind + 1)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & "  = ? where (int_name= ? and ref = " & dev_ind & ") ", Connection)
                updcmd.Parameters.AddWithValue("@value", CommandWords(2))
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            End If
        ElseIf CommandWords(0) = "encapsulation" And CommandWords(1) = "frame-relay" And InStr(interface_type, "serial") = 0 Then
            CommandFound = False
        End If

        ' Removing an address clears it from the interface and peer tables through rout_ipremove,
        ' and then sets the RIP master address recorded for this device and interface to 'UA'.
        If CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "address" Then
            If dev_used_ind <> 2 Then
                rout_ipremove(deviceused, interface_type)
                updcmd = New OleDbCommand("UPDATE sw_riplist SET mast_ip = 'UA' where mast_dev = ? and mast_int = ? ", Connection)
                updcmd.Parameters.AddWithValue("@mast_dev", deviceused)
                updcmd.Parameters.AddWithValue("@mast_int", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Clears the address of interface int_type on device rout_dev. It frees the address in
    ''' ipaddarr, sets ip and mask to 'UA' in the swiptbl table and in int_det, clears the next-hop
    ''' fields on the peer interface, and deletes eth_iplist rows that used the old address.
    ''' </summary>
    Private Sub rout_ipremove(ByVal rout_dev As String, ByVal int_type As String)
        Dim prj As OleDbDataReader
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        Dim dindx As Integer
        Dim dval1 As String = ""
        Dim dval2 As String = ""
        Dim dval4 As String = ""
        Dim tindx As Integer
        ' The device row must exist, because Read is not checked before the first column is
        ' converted to the device index.
        projectcommand1 = New OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ? ", Connection)
        projectcommand1.Parameters.AddWithValue("@dev_name", rout_dev)
        prj = projectcommand1.ExecuteReader
        prj.Read()
        dindx = CInt(prj(0))
        prj.Close()

        ' The fourth column (index 3) of the interface row holds the current address. It is read
        ' before the update below overwrites it, because it is needed to find the ipaddarr slot
        ' and the eth_iplist rows.
        projectcommand1 = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & CStr(dindx) & "   ", Connection)
        projectcommand1.Parameters.AddWithValue("@int_name", int_type)
        prj = projectcommand1.ExecuteReader
        If prj.HasRows Then
            prj.Read()
            dval1 = prj(3)
        End If
        prj.Close()
        ' Only the first slot holding the address is emptied, so a duplicate entry would remain in
        ' the array.
        For tindx = 0 To UBound(ipaddarr)
            If ipaddarr(tindx) = dval1 Then
                ipaddarr(tindx) = ""
                Exit For
            End If
        Next

        ' 'UA' is written to both tables; the checks further down treat 'UA' like an empty value.
        updcmd = New OleDbCommand("UPDATE " & swiptbl & " SET  ip  = 'UA' ,mask  = 'UA' where int_name = ? and ref = " & CStr(dindx), Connection)
        updcmd.Parameters.AddWithValue("@int_name", int_type)
        projectcommand1 = updcmd
        projectcommand1.ExecuteNonQuery()
        updcmd = New OleDbCommand("UPDATE int_det SET  ip_address  = 'UA' ,mask_address  = 'UA' where int_name = ? and ref = " & CStr(dindx), Connection)
        updcmd.Parameters.AddWithValue("@int_name", int_type)
        projectcommand1 = updcmd
        projectcommand1.ExecuteNonQuery()
        ' The sixth and seventh columns (indexes 5 and 6) name the peer device and the peer
        ' interface; the update above changed only ip and mask, so they are unaffected.
        projectcommand1 = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & CStr(dindx), Connection)
        projectcommand1.Parameters.AddWithValue("@int_name", int_type)
        prj = projectcommand1.ExecuteReader
        If prj.HasRows Then
            prj.Read()
            dval2 = prj(5)
            dval4 = prj(6)

        End If
        prj.Close()
        ' A peer is cleared only when both its device name and interface name are real values; the
        ' device reader stays open until after the update.
        If dval2 <> "" And dval2 <> "UA" Then

            projectcommand1 = New OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ? ", Connection)
            projectcommand1.Parameters.AddWithValue("@dev_name", dval2)

            prj = projectcommand1.ExecuteReader
            prj.Read()
            dindx = CInt(prj(0))
            If dval4 <> "" And dval4 <> "UA" Then

                updcmd = New OleDbCommand("UPDATE " & swiptbl & " SET  next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & CStr(dindx), Connection)
                updcmd.Parameters.AddWithValue("@int_name", dval4)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()

            End If
            prj.Close()
        End If
        ' For dev_used_ind 1 the old address is removed where it appears as master_ip; for any
        ' other device type it is removed where it appears as sub_ip.
        If dev_used_ind = 1 Then
            updcmd = New OleDbCommand("DELETE * from eth_iplist where master_ip = ?", Connection)
            updcmd.Parameters.AddWithValue("@master_ip", dval1)
            projectcommand1 = updcmd
            projectcommand1.ExecuteNonQuery()
        End If
        If dev_used_ind <> 1 Then
            updcmd = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", Connection)
            updcmd.Parameters.AddWithValue("@sub_ip", dval1)
            projectcommand1 = updcmd
            projectcommand1.ExecuteNonQuery()
        End If


    End Sub


    ''' <summary>
    ''' Writes subinterface argument values to the frame-map row selected by ref and by the
    ''' module-level subint_num. The value index k advances only after a write, so empty entries in
    ''' routvalues skip columns, as in update_tablefor_otherconfcommands.
    ''' </summary>
    Private Sub update_frame_map_table(ByVal frame_ip_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim k As Integer
        Dim routvble As String
        Dim ind As Integer
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        k = 0
        For ind = 0 To routlen
            If routvalues(k) <> "" Then
                routvble = routvbles(ind)
                updcmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", Connection)
                updcmd.Parameters.AddWithValue("@value", routvalues(k))
                updcmd.Parameters.AddWithValue("@subint_num", subint_num)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
                k = k + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records a new address. For devices whose dev_used_ind is not 2 it goes to the swiptbl table
    ''' and the peer; for dev_used_ind 1 on ethernet-named interfaces it also goes to the router
    ''' population routine and the RIP master list. In every case the address ends up in the int_det
    ''' columns named by routvbles.
    ''' </summary>
    Private Sub adding_ipmaskto_routingtable(ByVal ip_add As String, ByVal mask_add As String, ByVal routvbles() As String, ByVal routlen As Integer, ByVal dev_index As Integer)
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand

        functo_retdevidfrom_routdevtable()
        ' The mask passed through to rout_ipadd is q(3) from add_int_details.
        If dev_used_ind <> 2 Then
            rout_ipadd(ip_add, mask_add, deviceused, interface_type)
        End If
        ' Any interface name containing "ethernet" qualifies, which includes names containing
        ' "fastethernet".
        If dev_used_ind = 1 Then
            If InStr(interface_type, "ethernet") <> 0 Or InStr(interface_type, "fastethernet") <> 0 Then
                ip_router_populate_new(ip_add, mask_add)
                updcmd = New OleDbCommand("UPDATE sw_riplist SET mast_ip = ? where mast_dev = ? and mast_int = ? ", Connection)
                updcmd.Parameters.AddWithValue("@mast_ip", ip_add)
                updcmd.Parameters.AddWithValue("@mast_dev", deviceused)
                updcmd.Parameters.AddWithValue("@mast_int", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
            End If

        End If
        Dim routvble As String
        Dim ind As Integer
        ind = 0
        ' Values are taken in order and only non-empty ones are written, so routvbles(n) receives
        ' the nth non-empty entry of routvalues.
        For icnt = 0 To routlen
            If routvalues(ind) <> "" Then
                routvble = routvbles(icnt)
                updcmd = New OleDbCommand("UPDATE int_det SET " & routvble & " = ? where int_name = ? and ref = " & dev_index, Connection)
                updcmd.Parameters.AddWithValue("@value", routvalues(ind))
                updcmd.Parameters.AddWithValue("@int_name", interface_type)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()
                ind = ind + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores address, mask and a generated MAC address on the interface row, then copies the
    ''' address and mask into the next-hop fields of the peer interface named in that row, and
    ''' finally echoes the command to the console transcript.
    ''' </summary>
    Private Sub rout_ipadd(ByVal rout_ip As String, ByVal rout_mask As String, ByVal rout_dev As String, ByVal int_type As String)
        Dim prj As OleDbDataReader
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        Dim dindx As Integer
        Dim dval2 As String = ""
        Dim dval4 As String = ""
        Dim macaddress As String

        dindx = functoret_devnumfrom_routdevtable(rout_dev)
        ' The MAC is a fixed prefix followed by whatever CreateMacAddr returns, so each assignment
        ' of an address can give the interface a new MAC.
        macaddress = "00A0.c914."
        macaddress = macaddress & CreateMacAddr()

        '      swiptble, `int_name`, `ip`, `mask`, `next_hopip`, `next_hopmask`, 'macaddress
        updcmd = New OleDbCommand("UPDATE " & swiptbl & " SET  ip  = ? ,mask  = ?,mac_addr = ? where int_name = ? and ref = " & CStr(dindx), Connection)
        ' OleDb binds ? markers by position, not by name, so these parameters must stay in the
        ' same order as ip, mask, mac_addr and int_name in the statement.
        updcmd.Parameters.AddWithValue("@ip", rout_ip)
        updcmd.Parameters.AddWithValue("@mask", rout_mask)
        updcmd.Parameters.AddWithValue("@mac_addr", macaddress)
        updcmd.Parameters.AddWithValue("@int_name", int_type)


        projectcommand1 = updcmd
        projectcommand1.ExecuteNonQuery()
        ' The row is read again after the update to get the peer device name (index 5) and peer
        ' interface name (index 6).
        projectcommand1 = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & CStr(dindx) & "   ", Connection)
        projectcommand1.Parameters.AddWithValue("@int_name", int_type)
        prj = projectcommand1.ExecuteReader
        If prj.HasRows Then
            prj.Read()
            dval2 = prj(5)
            dval4 = prj(6)
        End If
        prj.Close()

        ' Only a peer with both a device name and an interface name that are not empty and not
        ' 'UA' is updated; the peer's device index comes from its DeviceTable row.
        If dval2 <> "" And dval2 <> "UA" Then


            projectcommand1 = New OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ? ", Connection)
            projectcommand1.Parameters.AddWithValue("@dev_name", dval2)
            prj = projectcommand1.ExecuteReader

            prj.Read()
            dindx = CInt(prj(0))
            If dval4 <> "" And dval4 <> "UA" Then

                updcmd = New OleDbCommand("UPDATE " & swiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & CStr(dindx), Connection)
                updcmd.Parameters.AddWithValue("@next_hopip", rout_ip)
                updcmd.Parameters.AddWithValue("@next_hopmask", rout_mask)
                updcmd.Parameters.AddWithValue("@int_name", dval4)
                projectcommand1 = updcmd
                projectcommand1.ExecuteNonQuery()

            End If
            prj.Close()
        End If
        ' The echo line is built from deviceused, prompt, the interface name, "#" and the raw
        ' query_rec text.
        strconsoleres1 = strconsoleres1 & vbNewLine & deviceused & prompt & int_type & "#" & query_rec
    End Sub


    ''' <summary>
    ''' Returns the first column of the first DeviceTable row whose dev_name equals rout_dev, or 0
    ''' when there is no such row, since dindx is then never assigned.
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer

        Dim prj As OleDbDataReader
        Dim projectcommand1 As OleDbCommand
        Dim dindx As Integer
        projectcommand1 = New OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ? ", Connection)
        projectcommand1.Parameters.AddWithValue("@dev_name", rout_dev)
        prj = projectcommand1.ExecuteReader
        If prj.HasRows Then
            prj.Read()


            dindx = CInt(prj(0))

        End If
        prj.Close()
        ' Assigning to the function name sets the return value; the reader is closed before this
        ' point.
        functoret_devnumfrom_routdevtable = dindx

    End Function

    ''' <summary>
    ''' Sets dot1q encapsulation on the current subinterface row of the frame-map table. With the
    ''' unassigned ind at 0, routvbles(0) receives 'dot1q' and routvbles(1) receives routvalues(0).
    ''' </summary>
    Private Sub update_tablefor_encapis_dotlq(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)

        Dim routvble As String
        Dim ind As Integer
        Dim projectcommand1 As OleDbCommand
        Dim updcmd As OleDbCommand
        ' Both statements filter on ref = frame_ip_index and the module-level subint_num, so they
        ' change the same subinterface row.
        routvble = routvbles(ind)
        updcmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = 'dot1q' where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        updcmd.Parameters.AddWithValue("@subint_num", subint_num)
        projectcommand1 = updcmd
        projectcommand1.ExecuteNonQuery()
        routvble = routvbles(ind + 1)
        updcmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & routvble & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        ' If() substitutes an empty string when routvalues(0) is Nothing, so the parameter is
        ' always a string.
        updcmd.Parameters.AddWithValue("@value", If(routvalues(ind), ""))
        updcmd.Parameters.AddWithValue("@subint_num", subint_num)
        projectcommand1 = updcmd
        projectcommand1.ExecuteNonQuery()
    End Sub


End Module
