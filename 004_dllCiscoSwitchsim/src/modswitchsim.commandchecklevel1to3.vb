' Builds the running-configuration text of a simulated switch and resolves typed commands word by
' word against command tables in an OLE DB database. Device variables come from the table named by
' swvblestbl, with one row per Config_Variable and one column per device; the column whose name
' matches deviceused, ignoring case, is read from the first row. checkthecommand_infirstlevel
' prefix-matches the first word in tblsublabcmds for the current prompt and device type. It passes
' the second word to checkthecommand_inseclevel, which searches tblsublabcmds1 under that parent,
' and that method may pass the third word to checkthecommand_inthirdlevel in tblsublabcmds2. Each
' level stores its matched word in CommandWords and its row index in tblind, and sets the shared
' flags CommandFound, AmbiguousCommand, incompcmd and cmdstatus. When the last word is a
' configurable leaf, the row's answers go into rvbles for ConfigureDevice or add_int_details.
Imports System.Data.OleDb
Imports System.Math

Partial Module modswitchsim

    ''' <summary>
    ''' Returns the whole configuration as one CRLF-joined string: a fixed header with hostname and
    ''' enable passwords, twelve FastEthernet port blocks, then the VLAN 1, gateway, banner and line
    ''' sections.
    ''' </summary>
    Private Function fetch_runningconfdet() As String
        Dim ver_int, banner, gateway, defgateway_inconf, Final, hn, enepass As String
        Dim linecons1, linevty As String
        Dim ip, mask, intshut, intconf As String
        Dim temp As String

        Dim c As Integer
        Dim strfastipaddr As String
        Dim dtpipaddr As New DataTable
        Dim adpfastipaddr As OleDbDataAdapter
        ver_int = ""
        hn = ""
        ip = ""
        intconf = ""
        mask = ""
        intshut = ""
        temp = ""
        strfastipaddr = ""
        ' The five helper lookups run first; their results are only reshaped below, never
        ' re-queried.
        banner = fetch_bannerdet()
        gateway = fetch_defgatewaydet()
        linecons1 = fetchlineconsolpass1()
        linevty = fetch_linevtypass()
        enepass = fetchenandsecretpass()
        ' The banner is wrapped in motd delimiters only when it holds a real value; an empty or
        ' "Unassigned" banner still leaves an empty line in the output.
        If banner <> "" And banner <> "Unassigned" Then
            banner = "banner motd # " & banner & " #"
        Else
            banner = ""
        End If
        If gateway <> "" And gateway <> "Unassigned" Then
            defgateway_inconf = "ip default-gateway " & gateway
        Else
            defgateway_inconf = ""
        End If
        ' select the device host name 
        adpfastipaddr = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        ' Only the first returned row is read (outer Exit For), and within it only the column
        ' named after deviceused; with no row or no matching column, hn stays "".
        adpfastipaddr.Fill(dtpipaddr)
        For Each sourcerow As DataRow In dtpipaddr.Rows()
            For Each sourcecolumn As DataColumn In dtpipaddr.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    hn = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Fill appends to the existing rows, so clearing them keeps the first-row loop of the next
        ' query from reading the hostname row again.
        dtpipaddr.Rows.Clear()


        ' The FastEthernet1 address and mask are printed under interface Vlan 1, not under a
        ' FastEthernet port.
        adpfastipaddr = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        adpfastipaddr.Fill(dtpipaddr)
        For Each sourcerow As DataRow In dtpipaddr.Rows()
            For Each sourcecolumn As DataColumn In dtpipaddr.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    ip = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        dtpipaddr.Rows.Clear()
        ' select the ipv4 mask address of device 
        adpfastipaddr = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        adpfastipaddr.Fill(dtpipaddr)
        For Each sourcerow As DataRow In dtpipaddr.Rows()
            For Each sourcecolumn As DataColumn In dtpipaddr.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    mask = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        dtpipaddr.Rows.Clear()
        ' select the interface shutdown or not  
        adpfastipaddr = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_shutdown' ", Connection)
        ' The rows are not cleared after this last query because dtpipaddr is not used again.
        adpfastipaddr.Fill(dtpipaddr)
        For Each sourcerow As DataRow In dtpipaddr.Rows()
            For Each sourcecolumn As DataColumn In dtpipaddr.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    intshut = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' The header text is fixed apart from hn, which sits on its own line after "HostName", and
        ' enepass.
        ver_int = "Building configuration..." & vbCrLf &
        "Current configuration:" & vbCrLf &
        "!" & vbCrLf &
        "Version 12.1" & vbCrLf &
        "no service pad" & vbCrLf &
        "service timestamps debug uptime" & vbCrLf &
        "service timestamps log uptime" & vbCrLf &
        "no service password-encryption!" & vbCrLf &
        "HostName" & vbCrLf &
        hn & vbCrLf &
        "!" & vbCrLf &
        enepass & vbCrLf &
        "!" & vbCrLf &
        "ip subnet - zero" & vbCrLf &
        "!" & vbCrLf &
        "spanning-tree extend system-id" & vbCrLf &
        "!" & vbCrLf &
        "!" & vbCrLf &
        "spanning-tree extend system-id" & vbCrLf &
        "!" & vbCrLf &
        "!" & vbCrLf
        ' Each of ports 1 to 12 gets its own block; for c = 3 the block is "interface
        ' FastEthernet0/3", "no ip address", the text from fetch_switchportdet(3), then "!".
        For c = 1 To 12
            strfastipaddr = fetch_switchportdet(c)
            intconf = "interface FastEthernet0/" & c & vbCrLf &
            "no ip address" & vbCrLf &
            strfastipaddr & vbCrLf &
            "!" & vbCrLf
            temp = temp & intconf
        Next
        ' ip, mask and intshut come from the lookups above; any that stayed "" still produce an
        ' empty line in this section.
        Final = "interface Vlan 1" & vbCrLf &
        "ip address" & vbCrLf &
        ip & vbCrLf &
        "mask address" & vbCrLf &
        mask & vbCrLf &
        "no ip route-cache" & vbCrLf &
        intshut & vbCrLf &
        "!" & vbCrLf &
        defgateway_inconf & vbCrLf &
        "ip classless" & vbCrLf &
        "no ip http server" & vbCrLf &
        banner & vbCrLf &
        "!" & vbCrLf &
        "!" & vbCrLf &
        linecons1 & vbCrLf &
        "line aux 0" & vbCrLf &
        linevty & vbCrLf &
        "!" & vbCrLf &
        "no scheduler allocate" & vbCrLf &
        "end"
        ' The port blocks come before the VLAN and line sections, and the fixed header is put in
        ' front of both at the next step.
        temp = temp & vbCrLf & Final

        ver_int = ver_int & vbCrLf & temp
        Return ver_int
    End Function

    ' This function fetches the line vty password of the device from the variables table.
    Private Function fetchvtypass() As String
        Dim str As String
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'linevty_pass' ", Connection)
        str = ""
        da.Fill(dt)
        ' Same lookup rule as in fetch_runningconfdet: first row only, column named after
        ' deviceused, "" when nothing matches.
        For Each sourcerow As DataRow In dt.Rows()
            For Each sourcecolumn As DataColumn In dt.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    str = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return str
    End Function
    ' This function fetches the line aux password of the device from the variables table.
    Private Function fetchauxpass() As String
        Dim str As String
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'lineaux_pass' ", Connection)
        str = ""
        da.Fill(dt)
        ' Uses the first-row, deviceused-column lookup; an empty result means no row or no column
        ' for the device.
        For Each sourcerow As DataRow In dt.Rows()
            For Each sourcecolumn As DataColumn In dt.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    str = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return str
    End Function

    ' This function fetches the line console password of the device from the variables table.
    Private Function fetchlineconsolpass() As String
        Dim str As String
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'lineconsole_pass' ", Connection)
        str = ""
        da.Fill(dt)
        ' Uses the first-row, deviceused-column lookup for the lineconsole_pass variable.
        For Each sourcerow As DataRow In dt.Rows()
            For Each sourcecolumn As DataColumn In dt.Columns
                If StrComp(sourcecolumn.ColumnName, deviceused, vbTextCompare) = 0 Then
                    str = sourcerow(sourcecolumn)
                    Exit For
                End If
            Next
            Exit For
        Next
        Return str
    End Function
    ''' <summary>
    ''' Returns Dev_cat from the first Device row whose Device_Name equals devname, or "" when there
    ''' is none; a Nothing name is sent as "".
    ''' </summary>
    Private Function fetchdevplatform(ByVal devname As String) As String
        Dim Dev_platform As String
        Dim dev_plat_com As OleDbCommand
        Dim dr_dev_plat As OleDbDataReader
        Dev_platform = ""
        dev_plat_com = New OleDbCommand("select Dev_cat from Device where Device_Name = ?", Connection)
        ' The name is passed as an OLE DB positional parameter rather than joined into the SQL
        ' text.
        dev_plat_com.Parameters.AddWithValue("?", If(devname, ""))
        dr_dev_plat = dev_plat_com.ExecuteReader
        If dr_dev_plat.HasRows Then
            dr_dev_plat.Read()
            Dev_platform = dr_dev_plat(0)
        End If
        dr_dev_plat.Close()
        Return Dev_platform
    End Function

    ''' <summary>
    ''' Rebuilds the typed show command into one normalized string for showcmddisplay, inserting the
    ''' device category after the first word except for the history and clock forms.
    ''' </summary>
    Private Sub condfor_showcommands()
        Dim positioncntfl, count_temp As Integer
        Dim finalstr As String

        ' For example {"show","running-config"} with dev_used_ind = 2 becomes "show Switch
        ' running-config", while {"show","clock"} becomes "show clock"; with dev_used_ind other
        ' than 1 or 2, device_cat keeps its earlier value.
        If Not CommandWords(1) = "history" And Not CommandWords(1) = "clock" Then
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            finalstr = CommandWords(0) & " " & device_cat
        Else
            finalstr = CommandWords(0)
        End If
        'get the sub commands index of the found command . 
        count_temp = UBound(CommandWords)

        'loop is used to get the entire command from the command array
        For positioncntfl = 1 To count_temp
            ' Empty slots in CommandWords are skipped, so blank words add no extra spaces.
            If CommandWords(positioncntfl) <> "" Then finalstr = finalstr & " " & CommandWords(positioncntfl)
        Next
        showcmddisplay(finalstr)
    End Sub
    ''' <summary>
    ''' Resolves the first typed word: counts matching rows, then flags not found, ambiguous, or
    ''' re-reads the single row and continues with the second word.
    ''' </summary>
    Private Sub checkthecommand_infirstlevel(ByVal cmdtyped As String, ByVal docmdpmt As String, ByVal strdocmd As String)
        Dim cmdtemp As String
        Dim dreader_Com As Integer
        Dim drcmd As OleDbDataReader
        Dim promotemp As String
        Dim sqlstrnew As String = ""
        cmdtemp = cmdtyped
        ' Quotes are doubled for the SQL literal and "%" is appended for a LIKE prefix match, so
        ' "sh" becomes "sh%" and o'x becomes o''x%.
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"

        'Verifying the entered command is do command conditions . depending upon the conditions , strings will be formed .
        If strdocmd = "do" And prompt <> "#" And prompt <> ">" Then
            sqlstrnew = "SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & docmdpmt & "' And ref = " & dev_used_ind
            Dim cmd_com As New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & docmdpmt & "' And ref = " & dev_used_ind, Connection)
            drcmd = cmd_com.ExecuteReader
        Else
            sqlstrnew = "SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind
            Dim cmd As New OleDbCommand("SELECT * From tblsublabcmds WHERE command like '" & cmdtyped & "' and commandprompt = '" & prompt & "' And ref = " & dev_used_ind, Connection)
            drcmd = cmd.ExecuteReader
        End If
        'Execution of the query by using a while statement.
        While drcmd.Read
            ' The reader gives no row count, so this pass only counts, and a single match is read
            ' again from a new query below.
            dreader_Com = dreader_Com + 1
        End While
        'Closing the data reader.
        drcmd.Close()
        If dreader_Com = 0 Then
            'No record found.
            CommandFound = False
            Exit Sub
        ElseIf dreader_Com >= 2 Then
            ' Typing exactly ip, dial or dialer can prefix-match several rows; an equality query
            ' then picks the row whose command is exactly that word.
            If cmdtemp = "ip" Or cmdtemp = "dial" Or cmdtemp = "dialer" Then
                Dim cmd_com As New OleDbCommand("SELECT * From tblsublabcmds WHERE command = '" & cmdtemp & "' and commandprompt = '" & If(strdocmd = "do" And prompt <> "#" And prompt <> ">", docmdpmt, Trim(prompt)) & "' And ref = " & dev_used_ind, Connection)
                drcmd = cmd_com.ExecuteReader

                If drcmd.HasRows Then
                    drcmd.Read()
                    ' Column 0 is the row index kept in tblind(0), column 3 the full command word
                    ' and column 4 the prompt that the command leads to.
                    tblind(0) = drcmd(0)
                    promotemp = drcmd(4)
                    CommandWords(0) = drcmd(3)
                    drcmd.Close()
                    ' The second word of the split input in cmdtypedsplit goes to the next level
                    ' together with this row's index and target prompt.
                    checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), promotemp, strdocmd, docmdpmt)
                    Exit Sub
                End If
                drcmd.Close()
                ' If no row equals the word exactly, the input is reported as ambiguous.
                incompcmd = False : CommandFound = True : AmbiguousCommand = True : cmdstatus = True
            Else
                incompcmd = False : CommandFound = True : AmbiguousCommand = True : cmdstatus = True
                Exit Sub
            End If

        ElseIf dreader_Com = 1 Then
            ' Re-runs the same prefix query saved in sqlstrnew to read the one matching row.
            Dim cmd_com As New OleDbCommand(sqlstrnew, Connection)
            drcmd = cmd_com.ExecuteReader
            drcmd.Read()
            promotemp = drcmd(4)
            CommandWords(0) = drcmd(3)
            tblind(0) = drcmd(0)
            drcmd.Close()
            checkthecommand_inseclevel(cmdtypedsplit(1), tblind(0), promotemp, strdocmd, docmdpmt)
        End If
    End Sub
    ' This function is used to check for sub commands after the command is entered .

    Private Sub checkthecommand_inseclevel(ByVal cmdtyped As String, ByVal cmdind As Integer, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)

        ' Looks up the second word among tblsublabcmds1 rows whose ref is the parent index cmdind
        ' for this device type, and picks the next step from the row's flags.
        Dim dreader_Com, tcnt58 As Integer
        Dim drcmd As OleDbDataReader
        dreader_Com = 0
        ' With no match, this pattern selects the child rows whose command starts with "<" for
        ' checkthecondwhen_iiszero_forseclevel.
        Dim dev_indstr As String = "<%"
        Dim cmdtemp As String = cmdtyped
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"
        tcnt58 = 0

        ' tbl_index like cmdind has no wildcard, so it matches the parent index exactly; ordering
        ' by command fixes which row is read first.
        Dim sqlstrnew As String = "select * from tblsublabcmds1 where command like '" & cmdtyped & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command "
        Dim cmd_com As New OleDbCommand(sqlstrnew, Connection)

        drcmd = cmd_com.ExecuteReader()

        'Execution of the query by using a while statement.
        While drcmd.Read
            dreader_Com = dreader_Com + 1
        End While
        drcmd.Close()

        If dreader_Com = 0 Then

            'No record found,hence displays the error message.
            CommandFound = False
            checkthecondwhen_iiszero_forseclevel("SELECT * From tblsublabcmds1 WHERE command like '" & dev_indstr & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & cmdind & "' and tblsublabcmds.ref = " & dev_used_ind & ")", prompttemp, strdocmd, docmdpmt)

        ElseIf dreader_Com >= 2 And Trim(cmdtemp) = "vlan" Then

            incompcmd = False
            CommandWords(1) = "vlan"
            CommandFound = True
            cmdstatus = True
        ElseIf dreader_Com >= 2 And Not Trim(cmdtemp) = "vlan" Then
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub
        ElseIf dreader_Com = 1 Then

            Dim comm_level3 As New OleDbCommand(sqlstrnew, Connection)
            drcmd = comm_level3.ExecuteReader
            drcmd.Read()
            ' Column 1 is the command word, 7 marks that the row has sub commands, 2 that it
            ' configures the device, and 8 holds the response text.
            CommandWords(1) = drcmd(1)
            tblind(1) = drcmd(0)

            ' If the row has sub commands and a third word exists, resolution descends; a leaf
            ' with exactly two words is executed; sub commands with no further word mean the input
            ' is incomplete. A leaf followed by extra words runs none of these branches.
            If (drcmd(7) = True And UBound(cmdtypedsplit) > 1) Then
                checkthecommand_inthirdlevel(cmdtypedsplit(2), prompttemp, strdocmd, docmdpmt)
                'If there no sub commands exist and having the configuration ability
            ElseIf (drcmd(7) = False And UBound(cmdtypedsplit) = 1) Then
                ' A null response column is stored as "".
                response = IIf(IsDBNull(drcmd(8)), "", drcmd(8))
                If drcmd(2) = True Then
                    ConfigureDevice_inseclevel(sqlstrnew, prompttemp)
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True
                ' The prompt changes to the one the first-level row named, for example moving into
                ' an interface mode.
                prompt = prompttemp
                'To reset the ifacetype.
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                'To reset the ifacetype.
                If prompt <> "(config-if-range)#" Then
                    ' The twelve range slots match the twelve FastEthernet ports and are cleared
                    ' whenever the prompt is not the range prompt.
                    For tcnt58 = 1 To 12
                        ifacetype_range(tcnt58) = "nill"
                    Next
                End If
            ElseIf drcmd(7) = True And UBound(cmdtypedsplit) <= 1 Then
                CommandFound = True : cmdstatus = True : incompcmd = True
                tblind(1) = drcmd(0)
                checkfor_endcmd_inthirdlevel(prompttemp)
            End If
        End If
        drcmd.Close()

    End Sub
    ' This function configures the device for first two levels of commands .
    Private Sub ConfigureDevice_inseclevel(ByVal strtmpsql As String, ByVal prompttemp As String)
        Dim tempcom As OleDbCommand
        Dim cmdlabel As String
        Dim i, count, sp, totalques As Integer
        Dim dreader As OleDbDataReader

        ' Re-runs the query that matched exactly one row and reads that row's answer count and
        ' answer columns.
        tempcom = New OleDbCommand(strtmpsql, Connection)

        dreader = tempcom.ExecuteReader()

        dreader.Read()
        ' Column 3 is the number of answers; 0 gives an empty rvbles and skips the loop.
        totalques = dreader(3)
        ReDim rvbles(totalques - 1)
        count = 4
        sp = 0
        ' Answers come from columns 4, 5 and 6, and a fourth answer from column 11; with 4 answers
        ' rvbles holds columns 4, 5, 6 and 11, and with 5 answers the last slot stays empty.
        For i = 0 To totalques - 1
            If count > 6 Then
                rvbles(sp) = dreader(11)
                Exit For
            End If
            rvbles(sp) = dreader(count)
            sp = sp + 1
            count = count + 1
        Next
        ' The label is the two resolved words, e.g. "hostname" as CommandWords(0) and its matched
        ' second word.
        cmdlabel = CommandWords(0) & " " & CommandWords(1)
        'This block is used to add the subsequent interface details 
        If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
            add_int_details(rvbles, cmdlabel)
        Else
            ConfigureDevice(rvbles, cmdlabel)
        End If
        dreader.Close()
    End Sub

    ' This function is used to check for sub commands after the command is entered at level 3.
    Private Sub checkthecommand_inthirdlevel(ByVal cmdtyped As String, ByVal prompttemp As String, ByVal strdocmd As String, ByVal docmdpmt As String)
        ' Resolves the third word in tblsublabcmds2, mirroring the second level one step deeper
        ' and using tblind(0) and tblind(1) set by the earlier levels.
        Dim cmd_comm_level4, countcnt58, count, sp As Integer
        Dim i As Double
        Dim totalques, cmdlabel As String
        Dim drcmd As OleDbDataReader
        Dim dev_indstr As String = "<%"
        Dim cmdtemp As String = cmdtyped
        CommandFound = False
        cmdtyped = Replace(cmdtyped, "'", "''") & "%"
        cmd_comm_level4 = 0
        CommandFound = False
        ' The nested subqueries restrict matches to children of the chosen second-level row, which
        ' in turn must belong to the chosen first-level row for this device type.
        Dim sqlstrnew As String = "SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & cmdtyped & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in (select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " ))"
        Dim cmd_com As New OleDbCommand(sqlstrnew, Connection)

        drcmd = cmd_com.ExecuteReader()

        'Execution of the query by using a while statement.
        While drcmd.Read()
            cmd_comm_level4 = cmd_comm_level4 + 1
        End While

        drcmd.Close()

        If cmd_comm_level4 = 0 Then
            'No record found.
            CommandFound = False
            ' With no match, child rows whose command starts with "<" under the same parents are
            ' passed to checkthecondwhen_iiszero_forthirdlevel.
            checkthecondwhen_iiszero_forthirdlevel("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like '" & dev_indstr & "' and ref in (SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", prompttemp)
            'End of the condition if records not found.
        ElseIf cmd_comm_level4 >= 2 And Trim(cmdtemp) = "vlan" Then
            incompcmd = False
            CommandWords(2) = "vlan"
            CommandFound = True
            cmdstatus = True
        ElseIf cmd_comm_level4 >= 2 And Not Trim(cmdtemp) = "vlan" Then
            incompcmd = False
            CommandFound = True
            cmdstatus = True
            AmbiguousCommand = True
            Exit Sub
        ElseIf cmd_comm_level4 = 1 Then
            Dim comm_level4 As New OleDbCommand(sqlstrnew, Connection)
            drcmd = comm_level4.ExecuteReader
            drcmd.Read()
            CommandWords(2) = drcmd(1)
            tblind(2) = drcmd(0)

            ' A fourth typed word continues to checkthecommand_infourthlevel, with CommandFound
            ' reset so that level decides the outcome.
            If (drcmd(7) = True And UBound(cmdtypedsplit) > 2) Then
                cmdstatus = True : incompcmd = False : CommandFound = False
                checkthecommand_infourthlevel(cmdtypedsplit(3), prompttemp)
                'If there no sub commands exist and having the configuration ability
            ElseIf (drcmd(7) = False And UBound(cmdtypedsplit) = 2) Then
                ' The leaf case repeats the answer collection of ConfigureDevice_inseclevel but
                ' reads the current reader directly and labels the call with all three words.
                response = IIf(IsDBNull(drcmd(8)), "", drcmd(8))
                If drcmd(2) = True Then
                    totalques = drcmd(3)
                    ReDim rvbles(totalques - 1)
                    count = 4
                    sp = 0
                    ' Same column order as at the second level: columns 4, 5 and 6, then column 11
                    ' for a fourth answer.
                    For i = 0 To totalques - 1
                        If count > 6 Then
                            rvbles(sp) = drcmd(11)
                            Exit For
                        End If
                        rvbles(sp) = drcmd(count)
                        sp = sp + 1
                        count = count + 1
                    Next
                    cmdlabel = CommandWords(0) & " " & CommandWords(1) & " " & CommandWords(2)
                    'This block is used to add the subsequent interface details 
                    If (prompt = "(config-if)#" Or prompt = "(config-subif)#") And dev_used_ind <> 2 Then
                        add_int_details(rvbles, cmdlabel)
                    Else
                        ConfigureDevice(rvbles, cmdlabel)
                    End If
                End If
                CommandFound = True
                incompcmd = False
                cmdstatus = True
                ' The prompt still comes from the first-level row, carried down as prompttemp.
                prompt = prompttemp
                'To reset the ifacetype.
                If prompt <> "(config-if)#" And prompt <> "(config-line)#" And prompt <> "(config-subif)#" Then
                    ifacetype = "nill"
                End If
                'To reset the ifacetype.
                If prompt <> "(config-if-range)#" Then
                    For countcnt58 = 1 To 12
                        ifacetype_range(countcnt58) = "nill"
                    Next
                End If
            ElseIf drcmd(7) = True And UBound(cmdtypedsplit) <= 2 Then
                ' The row has sub commands but no further word was typed, so the input is marked
                ' incomplete and checked by checkfor_endcmd_infourthlevel.
                CommandFound = True : cmdstatus = True : incompcmd = True
                tblind(2) = drcmd(0)
                checkfor_endcmd_infourthlevel(prompttemp)
            End If
        End If
        drcmd.Close()

    End Sub
End Module
