' Handles commands typed into the simulated switch and writes their effects to the OleDb database.
' commandcheck1 matches a one-word entry in query_rec as a prefix against tblsublabcmds for the
' current prompt and device. A single match goes to ExecuteFoundCommand, which updates prompt and
' response and collects routine names for add_int_details or ConfigureDevice. Incomplete commands
' go through checkcondfor_incompcommand, and entries with spaces go to multicmdlevelcheck2. The
' update helpers write 'down', 'disable', 'nill' or 'trunk' into a device's column of the
' swvblestbl table, and ip_swpc_populate records Ethernet addresses that share a subnet.
Imports System.Data.OleDb

Partial Module modswitchsim

    Private Sub update_confvariablefor_shutdown(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String)
        Dim stbl As New DataTable()
        Dim r As DataRow
        Dim c As DataColumn
        Dim cols As String

        Dim sc As Integer
        ' Walks the routine names from index routlen down to 0, so routvbles must hold at least
        ' routlen + 1 entries; a Nothing entry is matched as an empty string. strCmdTyped plays no
        ' part in the update.
        For sc = routlen To 0 Step -1
            Dim sq1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            sq1.SelectCommand.Parameters.AddWithValue("@var", If(routvbles(sc), ""))
            sq1.Fill(stbl)
            ' Only the first returned row is inspected: a match jumps to Label0, and the GoTo
            ' after the column loop leaves even when no column matched.
            For Each r In stbl.Rows
                For Each c In stbl.Columns
                    ' Each device has its own column in the variables table, and the one whose
                    ' name equals deviceused is chosen, ignoring case, so a deviceused of 'sw1'
                    ' selects a column named 'SW1'.
                    If StrComp(c.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        cols = c.ColumnName
                        ' Column names cannot be passed as OleDb parameters, so the matched name
                        ' is built into the statement text while the variable name stays a ?
                        ' parameter.
                        Dim scmd1 As New OleDbCommand("UPDATE " & swvblestbl & " SET " & cols & " = 'down' where Config_Variable = ? ", Connection)
                        scmd1.Parameters.AddWithValue("@var", If(routvbles(sc), ""))
                        scmd1.ExecuteNonQuery()
                        GoTo Label0
                    End If
                Next
                GoTo Label0
            Next
Label0:
        Next

    End Sub

    Private Sub update_confvariablefor_noipaddressforloopbackinterface(ByVal strCmdTyped As String, ByVal routlen As Integer)
        Dim stbl As New DataTable()
        Dim r As DataRow
        Dim c As DataColumn
        Dim cols As String
        ' Both tests are case-insensitive for the command and exact for ifacetype; And evaluates
        ' both sides, and any other command leaves the table untouched.
        If StrComp(strCmdTyped, "no ip address", CompareMethod.Text) = 0 And ifacetype = "loopback" = True Then
            Dim sc As Integer
            For sc = routlen To 0 Step -1
                ' Neither the select nor the update uses sc, so each of the routlen + 1 passes
                ' repeats the same change to the loopback_int row.
                Dim sq1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'loopback_int' ", Connection)
                sq1.Fill(stbl)
                For Each r In stbl.Rows
                    For Each c In stbl.Columns
                        If StrComp(c.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            cols = c.ColumnName
                            Dim scmd1 As New OleDbCommand("UPDATE " & swvblestbl & " SET " & cols & " = 'disable' where Config_Variable = 'loopback_int' ", Connection)
                            scmd1.ExecuteNonQuery()
                            GoTo Label0
                        End If
                    Next
                    GoTo Label0
                Next
Label0:
            Next
        End If

    End Sub

    Private Sub update_confvariablefordisconnectcommand(ByVal strCmdTyped As String, ByVal routlen As Integer, ByVal routvbles() As String, ByVal strmes1 As String)
        Dim stbl As New DataTable()
        Dim r As DataRow
        Dim c As DataColumn
        Dim cols As String
        If StrComp(strCmdTyped, "disconnect", CompareMethod.Text) = 0 Then
            Dim sc As Integer
            For sc = routlen To 0 Step -1
                Dim sq1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                sq1.SelectCommand.Parameters.AddWithValue("@var", If(routvbles(sc), ""))
                ' Clearing the table before each Fill keeps rows from earlier routine names out of
                ' this pass.
                stbl.Clear()
                sq1.Fill(stbl)
                For Each r In stbl.Rows
                    For Each c In stbl.Columns
                        ' Unlike the other helpers, the column is found by its content, not its
                        ' name: the first column in the first row whose value equals strmes1 is
                        ' reset to 'nill'. Other columns holding the same value are left as they
                        ' are.
                        If r(c) = strmes1 Then
                            cols = c.ColumnName
                            Dim scmd1 As New OleDbCommand("UPDATE " & swvblestbl & " SET " & cols & " = 'nill' where Config_Variable = ? ", Connection)
                            scmd1.Parameters.AddWithValue("@var", If(routvbles(sc), ""))
                            scmd1.ExecuteNonQuery()
                            GoTo Label0
                        End If
                    Next
                    GoTo Label0
                Next
Label0:
            Next
        End If

    End Sub

    Public Sub ip_swpc_populate(ByVal ip_add As String, ByVal mask_add As String)

        Dim rl1 As OleDbDataReader
        Dim rs1 As OleDbDataReader
        Dim sip1 As String()
        Dim smask1 As String()
        Dim nwid1 As String
        Dim devname As String
        Dim intname As String
        Dim tblind As Integer
        Dim ipadd As String
        Dim mask As String
        Dim ndaddre() As String
        Dim nmask1() As String
        Dim nwaddress As String
        Dim i As Integer

        ' ip_add and mask_add must each have at least four dot-separated numeric parts; fewer
        ' parts raise an index error, and non-numeric parts fail the conversion done by And.
        sip1 = Split(ip_add, ".")
        smask1 = Split(mask_add, ".")
        nwid1 = sip1(0) And smask1(0)

        For i = 1 To 3
            nwid1 = nwid1 & "." & (sip1(i) And smask1(i))
        Next

        ' Joins every device row to its interface address rows through dev_no = ref, giving device
        ' name, ip, mask and interface name per interface.
        Dim scmd1 As New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[mask],[" & swiptbl & "].[int_name] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        rl1 = scmd1.ExecuteReader()
        Do While rl1.Read()
            devname = rl1(0)
            intname = rl1(3)
            Dim scmd7 As New OleDbCommand("select * from device where Device_Name = ?", Connection)
            scmd7.Parameters.AddWithValue("@name", devname)
            ' A second reader runs on the same connection while rl1 is still open, and is closed
            ' again before the next row is read.
            rs1 = scmd7.ExecuteReader()
            tblind = 0
            If (rs1.HasRows) Then
                rs1.Read()
                ' tblind is reset per row, so when no device row is found the row is skipped.
                tblind = rs1(0)
            End If
            rs1.Close()
            ' Only devices whose first device-table column is 1 take part, and the interface name
            ' must contain 'ethernet' in any case.
            If tblind = 1 And (InStr(1, intname, "ethernet", CompareMethod.Text) <> 0 Or InStr(1, intname, "fastethernet", CompareMethod.Text) <> 0) Then
                ipadd = rl1(1)
                mask = rl1(2)
                ' Placeholder addresses are skipped before splitting, because 'UA', 'Unassigned'
                ' or 'NA' have no octets to mask.
                If StrComp(ipadd, "UA", CompareMethod.Text) <> 0 And StrComp(ipadd, "Unassigned", CompareMethod.Text) <> 0 And StrComp(ipadd, "NA", CompareMethod.Text) <> 0 Then
                    ndaddre = Split(ipadd, ".")
                    nmask1 = Split(mask, ".")
                    nwaddress = ndaddre(0) And nmask1(0)
                    Dim j As Integer
                    For j = 1 To 3
                        nwaddress = nwaddress & "." & (ndaddre(j) And nmask1(j))
                    Next
                    ' One eth_iplist row is added for each Ethernet interface in the same subnet
                    ' as ip_add. No existing pair is checked, so calling again with the same
                    ' address adds the rows again.
                    If StrComp(nwid1, nwaddress, CompareMethod.Text) = 0 Then
                        Dim scmd2 As New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                        scmd2.Parameters.AddWithValue("@master", ipadd)
                        scmd2.Parameters.AddWithValue("@sub", ip_add)
                        scmd2.ExecuteNonQuery()
                    End If
                End If
            End If
        Loop
        rl1.Close()

    End Sub

    Private Sub update_confvariable_trunkopmode(ByVal strCmdtyped As String)
        Dim stbl As New DataTable()
        Dim r As DataRow
        Dim c As DataColumn
        Dim cols As String
        Dim count1 As Integer
        Dim str1 As String
        ' Every non-empty entry in TimeSlot2..TimeSlot3 is updated, as in the admode routine.
        For count1 = TimeSlot2 To TimeSlot3
            ' Entries in ifacetype_range select the interfaces; each one names its own variable,
            ' e.g. 'fa0_trunk_opmode' for an entry 'fa0'.
            If ifacetype_range(count1) <> "" And StrComp(strCmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then 'check the command for opmode and perform
                str1 = ifacetype_range(count1) & "_trunk_opmode"
                Dim sq1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                sq1.SelectCommand.Parameters.AddWithValue("@var", str1)
                ' stbl is never cleared, so each Fill adds rows to those from earlier passes.
                sq1.Fill(stbl)
                For Each r In stbl.Rows
                    For Each c In stbl.Columns
                        If StrComp(c.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            cols = c.ColumnName
                            Dim scmd1 As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & cols & " = 'trunk' where Config_Variable = ? ", Connection)
                            scmd1.Parameters.AddWithValue("@var", str1)
                            scmd1.ExecuteNonQuery()
                            GoTo Label0
                        End If
                    Next
' Label0 sits inside the row loop, so a match only ends the column scan and the next row is still
' visited; rows left from earlier passes therefore repeat the update for the current str1.
Label0:
                Next
            End If
        Next
    End Sub

    Private Sub update_confvariable_trunkadmode(ByVal strcmdtyped As String)
        Dim stbl As New DataTable()
        Dim r As DataRow
        Dim c As DataColumn
        Dim cols As String
        Dim count2 As Integer
        Dim str2 As String
        For count2 = TimeSlot2 To TimeSlot3
            If ifacetype_range(count2) <> "" And StrComp(strcmdtyped, "switchport mode trunk", CompareMethod.Text) = 0 Then 'check the command for admode and perform
                str2 = ifacetype_range(count2) & "_trunk_admode"
                Dim sq1 As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                sq1.SelectCommand.Parameters.AddWithValue("@var", str2)
                ' As in the opmode routine, rows accumulate in stbl, but here Label0 ends the row
                ' loop, so only the first row in the table is examined on each pass.
                sq1.Fill(stbl)
                For Each r In stbl.Rows
                    For Each c In stbl.Columns
                        If StrComp(c.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                            cols = c.ColumnName
                            Dim scmd1 As New OleDbCommand("UPDATE  " & swvblestbl & " SET " & cols & " = 'trunk' where Config_Variable = ? ", Connection)
                            scmd1.Parameters.AddWithValue("@var", str2)
                            scmd1.ExecuteNonQuery()
                            GoTo Label0
                        End If
                    Next
                    GoTo Label0
                Next
            End If
Label0:
        Next
    End Sub

    Public Sub commandcheck1()
        Dim q1 As OleDbDataReader

        Dim rc1 As Integer

        rc1 = 0

        ' An entry without a space is looked up directly; anything with a space goes to
        ' multicmdlevelcheck2.
        If InStr(query_rec, " ") = 0 Then 'handle single level command

            ' Any '[' is turned into a quote, and the trailing % makes the lookup a prefix match,
            ' so an abbreviation such as 'conf' matches every command starting with it at this
            ' prompt for this device.
            query_rec = Replace(query_rec, "[", "'")
            query_rec = query_rec & "%"
            rc1 = 0
            ' dev_used_ind is placed in the statement as text and limits the lookup to command
            ' rows of the current device type.
            Dim scmd1 As New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind, Connection)
            scmd1.Parameters.AddWithValue("@cmd", If(query_rec, ""))
            scmd1.Parameters.AddWithValue("@prompt", If(prompt, ""))
            q1 = scmd1.ExecuteReader()
            If q1.HasRows = True Then 'check if the command typed is ambiguous or not

                ' Rows are counted to judge ambiguity: if 'sh%' matches two commands,
                ' AmbiguousCommand is set and nothing runs.
                Do While q1.Read()
                    rc1 = rc1 + 1
                Loop
                If rc1 = 0 Then
                    CommandFound = False
                    Exit Sub
                ElseIf rc1 >= 2 Then
                    CommandFound = True
                    AmbiguousCommand = True
                Else
                    CommandFound = True
                End If
            Else
                CommandFound = False
                q1.Close()
                Exit Sub
            End If
            q1.Close()

            ' AmbiguousCommand is only set here, never cleared, so a True left by an earlier
            ' command also blocks ExecuteFoundCommand.
            If CommandFound = True And AmbiguousCommand = False Then
                'reply for the command typed is non-ambiguous
                ExecuteFoundCommand()
            End If

        Else
            multicmdlevelcheck2()
        End If

    End Sub

    Private Sub ExecuteFoundCommand()
        Dim w1 As OleDbDataReader
        Dim cmdindnum1 As Integer
        Dim actca2wo_lastcmd1 As String
        Dim lastcmd1 As String
        Dim set2cmds1() As String
        Dim ti1 As Integer
        Dim routind1 As Integer

        cmdindnum1 = 0
        actca2wo_lastcmd1 = ""
        lastcmd1 = "end_cmd"
        ti1 = 0
        routind1 = 0
        ' Repeats commandcheck1's query with the same pattern in query_rec and acts on the first
        ' matching row only; columns are read by position.
        Dim scmd4 As New OleDbCommand("SELECT * From tblsublabcmds WHERE command like ? and commandprompt = ? And ref = " & dev_used_ind, Connection)
        scmd4.Parameters.AddWithValue("@cmd", If(query_rec, ""))
        scmd4.Parameters.AddWithValue("@prompt", If(prompt, ""))
        w1 = scmd4.ExecuteReader()

        If (w1.HasRows) Then

            w1.Read()
            CommandWords(0) = w1(3)
            ' When column 13 is set, the row's index in column 0 and the text 'end_cmd' are passed
            ' on to the incomplete-command lookup. The reader is closed first, so it is not still
            ' open while that lookup runs its own query on this connection.
            If w1(13) = True Then
                incompcmd = True
                cmdindnum1 = w1(0)
                w1.Close()
                checkcondfor_incompcommand(lastcmd1, cmdindnum1)  'Function to check the condition for incomplete command
                Exit Sub
            End If

            If w1(5) = True Then
                cmdstatus = True
                prompt = w1(4)
                response = w1(14)
                rcommand = w1(3)
                ' ifacetype survives only when the new prompt is interface or line configuration
                ' mode.
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                    ifacetype = "nill"
                End If
                If w1(6) Then
                    actca2wo_lastcmd1 = w1(3)
                    Dim cdinc As Integer
                    cdinc = w1(9)
                    ' Column 9 gives the routine count; a count of 0 yields an empty array and no
                    ' names are read.
                    ReDim set2cmds1(cdinc - 1)
                    ti1 = 10
                    routind1 = 0
                    ' Names come from columns 10 to 12; if more are asked for, the next slot takes
                    ' column 7 and the loop stops. For a count of 5 the array is col10, col11,
                    ' col12, col7 and one Nothing.
                    For counti As Integer = 0 To cdinc - 1
                        If ti1 > 12 Then
                            set2cmds1(routind1) = w1(7)
                            Exit For
                        Else
                            set2cmds1(routind1) = w1(ti1)
                            routind1 = routind1 + 1
                            ti1 = ti1 + 1
                        End If
                    Next

                    ' Interface and subinterface prompts send the names to add_int_details, except
                    ' for device index 2, which always uses ConfigureDevice.
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And Not dev_used_ind = 2 Then
                        add_int_details(set2cmds1, actca2wo_lastcmd1)
                    Else
                        ConfigureDevice(set2cmds1, actca2wo_lastcmd1)
                    End If
                End If
            End If
        End If
        w1.Close()

    End Sub

    Private Sub checkcondfor_incompcommand(ByVal last_cmd As String, ByVal cmdind As Integer)
        Dim x1 As OleDbDataReader
        Dim ccind2 As Integer
        Dim aawo_lastcmd2 As String
        Dim ti2 As Integer
        Dim routind2 As Integer

        ' Looks in tblsublabcmds1 for a follow-up whose ref points at the parent row cmdind of the
        ' current device's commands; only the first match is used.
        Dim scmd1 As New OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in" & "(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ") ", Connection)
        scmd1.Parameters.AddWithValue("@cmd", If(last_cmd, ""))
        x1 = scmd1.ExecuteReader()
        If (x1.HasRows) Then
            x1.Read()
            ' incompcmd is cleared only when a follow-up row exists; with no row it stays True.
            incompcmd = False
            If x1(2) = True Then
                ccind2 = x1(3)
                Dim set3cmds(ccind2 - 1) As String
                ti2 = 4
                routind2 = 0
                ' Same gathering as in ExecuteFoundCommand, shifted: the count is in column 3,
                ' names in columns 4 to 6, and column 11 fills the fourth slot before the loop
                ' stops.
                For counti As Integer = 0 To ccind2 - 1
                    If ti2 > 6 Then
                        set3cmds(routind2) = x1(11)
                        Exit For
                    Else
                        set3cmds(routind2) = x1(ti2)
                        routind2 = routind2 + 1
                        ti2 = ti2 + 1
                    End If
                Next
                ' The routine receives the command word stored by ExecuteFoundCommand, not the
                ' follow-up's own text.
                aawo_lastcmd2 = CommandWords(0)
                aawo_lastcmd2 = CommandWords(0)
                If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And Not dev_used_ind = 2 Then
                    add_int_details(set3cmds, aawo_lastcmd2)
                Else
                    ConfigureDevice(set3cmds, aawo_lastcmd2)
                End If
            End If

            If prompt <> "(config-if)#" And prompt <> "(config-line)#" Then
                ifacetype = "nill"
            End If
        End If
        x1.Close()

    End Sub

    Private Sub multicmdlevelcheck2()
        Dim temprdev1 As String
        Dim lastcmd2 As String
        Dim lastcmdin As String
        Dim pr7 As String
        Dim lcmdargsplit() As String
        Dim tmpiface21 As String
        Dim i As Integer

        tmpiface21 = ""
        ' Clears the state left by the previous command: rval, every entry of CommandWords, the
        ' first ten tblind entries and the ambiguity flag.
        rval = 0
        For i = 0 To UBound(CommandWords)
            CommandWords(i) = ""
        Next
        For i = 0 To 9
            tblind(i) = 0
        Next
        AmbiguousCommand = False

        ' Single quotes are doubled and '[' becomes two quotes before splitting, so the words in
        ' cmdtypedsplit carry the escaped form.
        query_rec = Replace(query_rec, "'", "''")
        query_rec = Replace(query_rec, "[", "''")
        ' The prompt is saved so a 'do' command can put it back after the lookup has changed it.
        pr7 = prompt
        cmdtypedsplit = Split(query_rec, " ")
        temprdev1 = ""
        lastcmd2 = ""
        lastcmdin = ""
        ' 'do' is only unwrapped outside the '#' and '>' prompts; at those prompts the word stays
        ' part of the command.
        If cmdtypedsplit(0) = "do" And prompt <> "#" And prompt <> ">" Then
            temprdev1 = cmdtypedsplit(0)
            query_rec = condtocheck_docommand(query_rec)
            If query_rec = "configure terminal" Or InStr(query_rec, "configure t") > 0 Then
                response = "This particular command is disabled at this level"
                CommandFound = True
                cmdstatus = True
                Exit Sub
            End If
            If query_rec = "vlan database" Or InStr(query_rec, "vlan d") > 0 Then
                response = "This particular command is disabled at this level"
                CommandFound = True
                cmdstatus = True
                Exit Sub
            End If

            ' Setting lastcmd2 to '#' makes the first-level check treat the unwrapped command as
            ' typed at the privileged prompt.
            lastcmd2 = "#"
        End If
        ' The command is split again after functoret_interfacecombination has rewritten it, and
        ' this new split decides the path taken.
        query_rec = functoret_interfacecombination(query_rec)
        cmdtypedsplit = Split(query_rec, " ")  'validation1 and 2 routine

        If UBound(cmdtypedsplit) = 0 Then   'check if the command typed is a single level model command
            ' The single-word path exits here, so the prompt restore at the end does not run for
            ' it.
            condtocheck_docommandinfirstlevel()
            Exit Sub
        Else
            checkthecommand_infirstlevel(cmdtypedsplit(0), lastcmd2, temprdev1)
        End If

        If CommandFound = True And incompcmd = False And AmbiguousCommand = False Then
            lastcmdin = ""
            lastcmdin = CommandWords(0)
            ' CommandWords holds the matched word for each level, joined with single spaces into
            ' the full command text.
            For i = 1 To UBound(CommandWords)
                lastcmdin = lastcmdin & " " & CommandWords(i)
            Next
            ' Without a '/' the last character is dropped ('x12' gives 'x1'); with one, the part
            ' after the first '/' loses its last character ('x/12' gives '1'). An interface_type
            ' ending in '/' leaves an empty part, and Left with length -1 then raises an
            ' ArgumentException.
            If InStr(interface_type, "/") = 0 And interface_type <> "" Then
                tmpiface21 = Left(interface_type, Len(interface_type) - 1)

            ElseIf interface_type <> "" Then
                lcmdargsplit = Split(interface_type, "/")
                tmpiface21 = Left(lcmdargsplit(1), Len(lcmdargsplit(1)) - 1)

            End If
            'have to validate and perform config changes
            procto_checkthecomandtyped(tmpiface21, lastcmdin)
        End If

        ' A 'do' command leaves the prompt as it was before the command was typed.
        If temprdev1 = "do" Then
            prompt = pr7
        End If

    End Sub

End Module
