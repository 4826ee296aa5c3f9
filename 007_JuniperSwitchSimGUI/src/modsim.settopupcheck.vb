' Implements the configuration-mode side of the simulated switch command line.
' condfor_promptis_hash sends a typed line to a handler chosen by commands(0), which it reads
' after calling configmode_topcheck. Several handlers rewrite the bracketed edit path held in
' cmd_banner and report through cmd_status and cmd_response. They get that path by cutting the
' brackets off cmd_banner and splitting it on spaces. Other routines reset database tables and the
' jcf configuration files to defaults, write dev_names to an open file, format the static-route
' table and set flags in MPLS_det_temp, all through the shared Connection.
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Security
Imports System.Security.Cryptography


Partial Module modsim


    ''' <summary>
    ''' Writes every dev_names row to the already-open file number if1 as "column : value" lines,
    ''' ends each row with [EOR], and puts a &lt;dev_names&gt; line before the first row. The first
    ''' reader is used only to learn FieldCount. It is closed before the second query walks the
    ''' rows, so only one reader is open on Connection at a time.
    ''' </summary>
    Private Sub save_devnames_tofile(ByVal if1 As Integer)
        Dim cmd As OleDbCommand
        Dim Data_reader As OleDbDataReader
        cmd = New OleDbCommand("SELECT * FROM dev_names ", Connection)
        Data_reader = cmd.ExecuteReader()
        Data_reader.Read()
        PrintLine(if1, "<dev_names>")
        Dim max_fieldcount As Integer = Data_reader.FieldCount
        Dim m As Integer = 0
        Data_reader.Close()
        cmd = New OleDbCommand("SELECT * FROM dev_names ", Connection)
        Data_reader = cmd.ExecuteReader()
        Dim processstring As String
        While Data_reader.Read
            For m = 0 To max_fieldcount - 1
                processstring = Data_reader.GetName(m) & " : " & Data_reader(m)
                PrintLine(if1, processstring)
            Next
            PrintLine(if1, "[EOR]")
        End While

        Data_reader.Close()
    End Sub


    ''' <summary>
    ''' Rewrites a typed "set" line so it carries the current edit path, then checks it in command
    ''' mode with statementpath_check. For example, banner "[edit interfaces]" and typed "set ge-0
    ''' unit 0" give config_mode "interfaces" and then "set interfaces ge-0 unit 0". At the root
    ''' banner "[edit]" config_mode stays empty, so only the words after "set" are kept.
    ''' </summary>
    Sub set_check(ByVal cmd_typed As String) ' set command check for banner update and move to command mode 
        Dim i As Integer
        Dim strcmdarr() As String
        Dim strtmpsetfullname As String
        Dim strbannerreom() As String
        Dim config_mode As String = ""

        cmd_response = ""
        ' cmd_banner must be at least two characters long, because Left and Right reject the
        ' negative length that Len - 1 would give for an empty banner.
        strtmpsetfullname = Left(cmd_banner, Len(cmd_banner) - 1)
        strtmpsetfullname = Right(strtmpsetfullname, (Len(strtmpsetfullname) - 1))
        strbannerreom = Split(strtmpsetfullname, " ")

        ' Word 0 is always "edit", so the path starts at word 1.
        If UBound(strbannerreom) > 0 Then
            config_mode = strbannerreom(1)
            For i = 2 To UBound(strbannerreom)
                config_mode = config_mode & " " & strbannerreom(i)
            Next
        End If

        strcmdarr = Split(cmd_typed, " ")
        If UBound(strcmdarr) > 0 Then
            If config_mode <> "" Then
                cmd_typed = config_mode
                For i = 1 To UBound(strcmdarr)
                    cmd_typed = cmd_typed & " " & strcmdarr(i)
                Next
            Else
                cmd_typed = strcmdarr(1)
                For i = 2 To UBound(strcmdarr)
                    cmd_typed = cmd_typed & " " & strcmdarr(i)
                Next
            End If
        End If
        ' Every branch ends here, so the line passed on always starts with "set".
        cmd_typed = "set " & cmd_typed
        mode = "cm"
        statementpath_check(cmd_typed)

        ' If up_config is set by the time validation returns, the banner is restored from
        ' cmd_banner_backup. The flag is then cleared so the restore happens only once.
        If up_config = True Then
            cmd_banner = cmd_banner_backup
            up_config = False
        End If


    End Sub

    ''' <summary>
    ''' Handles "top". On its own it resets the banner to the root "[edit]". With more words the
    ''' whole line is checked in command mode, and the banner is rebuilt from commands only when the
    ''' check passes and the second word is "edit".
    ''' </summary>
    Sub top_check(ByVal cmd_typed As String)
        Dim i As Integer, tmpcmdarr() As String
        tmpcmdarr = Split(cmd_typed, " ")
        If UBound(tmpcmdarr) = 0 Then
            cmd_banner = "[edit]"
            not_bkspace = True
        Else
            cmd_response = ""
            mode = "cm"
            ' And does not short-circuit, so statementpath_check runs, with its side effects, even
            ' when the second word is not "edit".
            If statementpath_check(cmd_typed) = True And tmpcmdarr(1) = "edit" Then
                cmd_banner = "[edit"
                ' Only slots 0 to 9 of commands are read. Empty slots are skipped, so gaps in the
                ' array do not leave double spaces in the banner.
                For i = 0 To 9
                    If commands(i) <> "" Then
                        cmd_banner = cmd_banner & " " & commands(i)
                    End If
                Next
                cmd_banner = cmd_banner & "]"
            End If
        End If


    End Sub
    ''' <summary>
    ''' Collapses runs of tabs and spaces into single spaces. The text is split on tabs and the
    ''' non-empty pieces are joined with spaces; then it is split on spaces and joined again without
    ''' the empty pieces. For example, "a", two tabs, "b", two spaces, "c" becomes "a b c". A single
    ''' leading space survives (" a" stays " a"), which is why callers also Trim. Empty input leaves
    ''' the result as Nothing, which VB compares equal to "".
    ''' </summary>
    Public Function Trim_spaces(ByVal query As String) As String
        If query <> "" Then
            Dim searchcnt As Integer
            Dim str() As String
            str = Split(query, Chr(9))

            Trim_spaces = str(0)
            For searchcnt = 1 To UBound(str)
                If str(searchcnt) <> "" Then
                    If Asc(str(searchcnt)) <> 9 Then
                        Trim_spaces = Trim_spaces & " " & str(searchcnt)
                    End If
                End If
            Next searchcnt
            If Trim_spaces <> "" Then
                str = Split(Trim_spaces, " ")
                Trim_spaces = str(0)
                For searchcnt = 1 To UBound(str)
                    If str(searchcnt) <> "" Then
                        If Asc(str(searchcnt)) <> 9 Then
                            Trim_spaces = Trim_spaces & " " & str(searchcnt)
                        End If
                    End If
                Next searchcnt
            End If
        End If

    End Function
    ''' <summary>
    ''' Moves the banner one level up by dropping the last word of the bracketed path. For example,
    ''' "[edit interfaces ge-0 unit]" first tries "edit interfaces ge-0". The function always
    ''' returns True. cmd_status starts as the failure message and is cleared only when a level is
    ''' reached, so a typed "up" followed by more words changes nothing and keeps that message.
    ''' </summary>
    Function up_check(ByVal cmd_typed As String) As Boolean
        Dim tmpup_arr() As String
        Dim strcmdbanner As String
        cmd_status = "Cannot move to the required level"
        up_check = True
        tmpup_arr = Split(cmd_typed, " ")
        If UBound(tmpup_arr) = 0 Then
            strcmdbanner = Left(cmd_banner, Len(cmd_banner) - 1)
            strcmdbanner = Right(strcmdbanner, Len(strcmdbanner) - 1)

            Dim str() As String
            Dim strgotoedit As String
            Dim tmpvar As Integer

' Each pass drops one more word. If statementpath_check rejects the shorter path, the jump back
' retries from it. The loop must end, because the path shrinks until it is the bare "edit", which
' is accepted without a check. At the root banner "[edit]" the result is "[edit]" again.
nextupto_edit:
            str = Split(strcmdbanner, " ")

            strgotoedit = "edit"
            ' The loop stops one short of UBound, so the last word of the path is left out.
            For tmpvar = 1 To (UBound(str) - 1)
                strgotoedit = strgotoedit & " " & str(tmpvar)
            Next

            mode = "cm"
            If strgotoedit = "edit" Then
                cmd_banner = strgotoedit
                cmd_banner = "[" & cmd_banner & "]"
                cmd_status = ""
            ElseIf statementpath_check(strgotoedit) = True Then
                cmd_banner = strgotoedit
                cmd_banner = "[" & cmd_banner & "]"
                cmd_status = ""
            Else
                strcmdbanner = strgotoedit
                GoTo nextupto_edit
            End If


            ' Set on every single-word "up", whichever branch rebuilt the banner.
            not_bkspace = True

        Else
        End If

    End Function

    ''' <summary>
    ''' Looks in HKLM\Software for the vendor key and its "Acrobat Reader" subkey. Reaching any
    ''' version subkey under it counts as installed. If the key is missing or has no version
    ''' subkeys, search_result stays False: the user is told, and on Yes the download page is passed
    ''' to explorer.exe.
    ''' </summary>
    Private Sub checkforadobereader_toopenthemanual()
        Dim res As Integer
        Dim ver As String
        ver = ""
        Dim search_result As Boolean = False
        Dim browser_subk, browser_subk1 As Microsoft.Win32.RegistryKey
        Dim browser_gcpth As Microsoft.Win32.RegistryKey
        browser_subk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Adobe")
        If Not browser_subk Is Nothing Then


            browser_subk1 = browser_subk.OpenSubKey("Acrobat Reader")

            If Not browser_subk1 Is Nothing Then
                Dim names As String() = browser_subk1.GetSubKeyNames
                For Each Str As String In names
                    ver = Str
                    browser_gcpth = browser_subk1.OpenSubKey(Str & "\InstallPath", False)
                    ' Reads the default value of the InstallPath key. Reaching this line for any
                    ' version marks the reader as found.
                    Dim tmpstr As String = browser_gcpth.GetValue("")
                    search_result = True
                    browser_gcpth.Close()
                Next
                browser_subk1.Close()
                browser_subk.Close()

            Else
                search_result = False
            End If


        Else
            search_result = False
        End If

        If search_result = False Then

            MsgBox("Acrobat Reader is not installed")

            Dim tmpstr As MsgBoxResult = MsgBox("Do you want to install?", MsgBoxStyle.YesNo)

            If (tmpstr = MsgBoxResult.Yes) Then
                res = Shell("explorer.exe http://get.adobe.com/reader/", AppWinStyle.NormalFocus)
            Else

            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Shows an open-file dialog for *.jcf files, starting in the exp_conf folder under the
    ''' application path. It returns the chosen path, or an empty string if the dialog is cancelled.
    ''' </summary>
    Private Function fetch_exported_filename() As String
        Dim openfd As OpenFileDialog = New OpenFileDialog
        Dim strfname As String = ""

        openfd.Title = "Load Exported (jcf) File"
        openfd.Filter = "jconfig(*.jcf)|*.jcf"

        openfd.InitialDirectory = App_path() & "\exp_conf\"


        If openfd.ShowDialog = DialogResult.OK Then
            strfname = openfd.FileName
        End If

        fetch_exported_filename = strfname
    End Function

    ''' <summary>
    ''' Dispatches a line typed at the configuration prompt. configmode_topcheck gets the first
    ''' word; when it returns True, the handler is chosen by commands(0) as read after that call. A
    ''' value not listed in the Select leaves cmd_status as it was.
    ''' </summary>
    Private Sub condfor_promptis_hash(ByVal command_typed As String)
        Dim cmd_typed_array() As String
        cmd_typed_array = Split(command_typed, " ")
        If UBound(cmd_typed_array) >= 0 Then
            If configmode_topcheck(cmd_typed_array(0)) Then
                Dim arr_first_itm As String = commands(0)
                Select Case arr_first_itm
                    Case "edit"
                        edit_check(command_typed)
                    Case "set"
                        set_check(command_typed)
                    Case "top"
                        top_check(command_typed)
                    Case "run"
                        run_check(command_typed)
                    Case "commit"
                        commit_check(command_typed)
                    Case "delete"
                        delete_check(command_typed)
                    Case "rollback"
                        roolback_check(command_typed)
                    Case "save"
                        save_check(command_typed)
                    Case "load"
                        load_check(command_typed)
                    Case "rename"
                        rename_check(command_typed)
                    Case "annotate"
                        annotate_check(command_typed)
                    Case "show"
                        show_check(command_typed)
                    Case "exit", "quit"
                        exit_quit_check(command_typed)
                    Case "up"
                        up_check(command_typed)
                End Select

            Else
                ' A failure message is set only if nothing earlier has set cmd_status, so an
                ' earlier, more specific message is kept. "configure" gets its own wording because
                ' it is rejected in this mode.
                If command_typed = "configure" And cmd_status = "" Then
                    cmd_status = "Command not supported in this mode"
                ElseIf cmd_status = "" Then
                    cmd_status = "Command not Supported"
                End If
            End If
        Else

        End If
    End Sub
    ''' <summary>
    ''' Takes the command typed after the prompt on the terminal's last line. Everything from the
    ''' first occurrence of cli_prompt onward is kept, the prompt is removed, and the spacing is
    ''' normalised. With prompt "sw# " and line "sw#  show   route", the result is "show route". A
    ''' line without the prompt gives "".
    ''' </summary>
    Public Function condfor_delresponsefalse(ByVal lastline As String) As String
        Dim proc_strlastline As String
        Dim int_move As Integer
        If InStr(lastline, cli_prompt) <> 0 Then
            int_move = InStr(lastline, cli_prompt)
            lastline = Mid(lastline, int_move)
            proc_strlastline = Right(lastline, Len(lastline) - Len(cli_prompt))
        Else
            proc_strlastline = ""
        End If

        ' Trim is applied before Trim_spaces because that function keeps a single leading space.
        ' The final Trim removes any space left at either end.
        condfor_delresponsefalse = Trim(proc_strlastline)
        condfor_delresponsefalse = Trim_spaces(condfor_delresponsefalse)
        condfor_delresponsefalse = Trim(condfor_delresponsefalse)
    End Function

    ''' <summary>
    ''' Reads the answer to the delete confirmation from the last line. On a case-insensitive "yes",
    ''' the edit path below "edit" is passed to delete_config together with the banner; "host" is
    ''' passed instead at the root "[edit]". For example, banner "[edit interfaces ge-0]" gives
    ''' "interfaces ge-0". The returned value is the trimmed answer.
    ''' </summary>
    Public Function condfor_delresponsetrue(ByVal lastline As String) As String
        Dim proc_strlastline As String = ""
        Dim strbanarr() As String
        Dim strtmpcom As String
        Dim another_str As String = "Delete everything under this level [yes/no]? "
        If Len(lastline) >= Len(another_str) Then
            proc_strlastline = Right(lastline, Len(lastline) - (Len("Delete everything under this level [yes/no]? ")))
            proc_strlastline = Right(lastline, Len(lastline) - (Len("Delete everything under this level [yes/no]? (no) ")))
            ' Only the last three characters are kept, so "yes" is matched by the tail of the
            ' line; a tail of " no" trims to "no".
            proc_strlastline = Right(proc_strlastline, 3)
        Else
            proc_strlastline = ""
        End If

        ' Cleared before the answer is checked, so the confirmation is used up whether or not the
        ' answer was yes.
        del_response = False

        condfor_delresponsetrue = Trim(proc_strlastline)

        If (StrComp(condfor_delresponsetrue, "yes", vbTextCompare) = 0) Then
            If (cmd_banner = ("[edit]")) Then
                strtmpcom = "host"
            Else
                strtmpcom = Left(cmd_banner, Len(cmd_banner) - 1)
                strtmpcom = Right(strtmpcom, Len(strtmpcom) - 1)
                strbanarr = Split(strtmpcom, " ")
                strtmpcom = strbanarr(1)
                For i As Integer = 2 To UBound(strbanarr)
                    strtmpcom = strtmpcom & " " & strbanarr(i)
                Next i
            End If
            Call delete_config(strtmpcom, cmd_banner)
        End If
    End Function

    ''' <summary>
    ''' Resets the device-name and interface tables to their default copies and empties hostnames.
    ''' Each table is emptied before its INSERT ... SELECT, so the defaults replace the old rows
    ''' instead of being added to them.
    ''' </summary>
    Private Sub procto_loaddevnametableswith_defvalue()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("DELETE * from dev_names", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("INSERT INTO dev_names SELECT * FROM dev_names_def ", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from hostnames", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from interface_details_temp", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from interface_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("INSERT INTO interface_details_temp SELECT * FROM interface_details_def", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_def", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("select * from dev_names", Connection)
        Dim Data_reader As OleDbDataReader = cmd.ExecuteReader()
        Dim count_result As Integer = 0
        ' Column 1 of each dev_names row fills both columns of user_System_devices_map, starting
        ' at row 0. The array must therefore have room for every default row.
        While (Data_reader.Read())
            user_System_devices_map(count_result, 0) = Data_reader(1)
            user_System_devices_map(count_result, 1) = Data_reader(1)
            count_result = count_result + 1
        End While
        Data_reader.Close()

    End Sub
    ''' <summary>
    ''' Copies jconfig_def.jcf line by line into jconfig_pmt, jconfig_tmp and jconfig_tmp1 in the
    ''' application folder. OpenMode.Output empties each target first. FreeFile is called after the
    ''' previous FileOpen, so each of the four files gets its own number.
    ''' </summary>
    Private Sub procto_copydeftotempandpermanent()
        Dim if1, if2, if3, if4 As Integer

        Dim line As String

        if1 = FreeFile()
        FileOpen(if1, App_path() & "\jconfig_def.jcf", OpenMode.Input)
        if2 = FreeFile()
        FileOpen(if2, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)
        if3 = FreeFile()
        FileOpen(if3, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)
        if4 = FreeFile()
        FileOpen(if4, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        Do Until EOF(if1)
            line = LineInput(if1)
            PrintLine(if2, line)
            PrintLine(if3, line)
            PrintLine(if4, line)
        Loop
        FileClose(if1)
        FileClose(if2)
        FileClose(if3)
        FileClose(if4)

    End Sub

    ''' <summary>
    ''' Builds the static-route table text from static_routes_pmt, using column 0 as destination,
    ''' column 1 as prefix length and column 2 as next hop. The prefix becomes a dotted mask, and
    ''' the next hop is matched to an interface name, with "NA" when none matches. A header with the
    ''' row count goes first; with no rows the result is "".
    ''' </summary>
    Private Function functo_retstaticroute_det() As String
        Dim tmstaticrtcmd As OleDbCommand
        Dim tmstaticrtdatareader As OleDbDataReader
        Dim strtmproutingdata As String = ""
        tmstaticrtcmd = New OleDbCommand("select * from static_routes_pmt", Connection)

        tmstaticrtdatareader = tmstaticrtcmd.ExecuteReader()

        Dim strtmpdesip, strtmpdesmask, strtmpnexthop, strinterfacename As String
        Dim inttmpcounter As Integer

        While tmstaticrtdatareader.Read()
            strtmpdesip = tmstaticrtdatareader(0)
            strtmpdesmask = tmstaticrtdatareader(1)
            strtmpdesmask = destntion_prefix_calculation(strtmpdesmask)
            strtmpnexthop = tmstaticrtdatareader(2)

            strinterfacename = fetch_interfacenameof_nexthop(strtmpnexthop)

            If strinterfacename = "" Then
                strinterfacename = "NA"
            End If

            strtmproutingdata = strtmproutingdata & strtmpdesip & Space(18 - Len(strtmpdesip)) & strtmpdesmask & Space(18 - Len(strtmpdesmask)) & strtmpnexthop & Space(18 - Len(strtmpnexthop)) & "static  " & strinterfacename & vbCrLf

            inttmpcounter = inttmpcounter + 1
        End While
        tmstaticrtdatareader.Close()


        If inttmpcounter <> 0 Then
            functo_retstaticroute_det = "Number of Routing entries listed on this " & system_device & " device: " & inttmpcounter & vbCrLf
            functo_retstaticroute_det = functo_retstaticroute_det & "Destination       Subnet Mask       Next Hop          Type    Interface" & vbCrLf
            functo_retstaticroute_det = functo_retstaticroute_det & strtmproutingdata
        Else
            functo_retstaticroute_det = ""
        End If

    End Function


    ''' <summary>
    ''' Returns the name of the first interface in interface_details_pmt whose interface_ip equals
    ''' the next hop. When no row matches, the return value is never assigned and stays Nothing,
    ''' which the caller's = "" test treats as empty.
    ''' </summary>
    Private Function fetch_interfacenameof_nexthop(ByVal strtmpnexthop As String) As String

        Dim tmnxhopcmd As OleDbCommand
        Dim tmnxdatareader As OleDbDataReader
        tmnxhopcmd = New OleDbCommand("select interface_name from interface_details_pmt where interface_ip=?", Connection)
        tmnxhopcmd.Parameters.AddWithValue("@interface_ip", If(strtmpnexthop, ""))

        tmnxdatareader = tmnxhopcmd.ExecuteReader()

        If tmnxdatareader.HasRows Then
            tmnxdatareader.Read()
            fetch_interfacenameof_nexthop = tmnxdatareader(0)
        End If
        tmnxdatareader.Close()

    End Function

    ''' <summary>
    ''' Turns a prefix length from 24 to 32 into its dotted IPv4 mask. For example, "27" leaves 5
    ''' host bits, and 256 - 32 = 224, so it gives 255.255.255.224. Any other text, including
    ''' shorter prefixes such as "16", is returned unchanged.
    ''' </summary>
    Private Function destntion_prefix_calculation(ByVal strtmpdesmask As String) As String
        If strtmpdesmask = "24" Then
            strtmpdesmask = "255.255.255.0"
        ElseIf strtmpdesmask = "25" Then
            strtmpdesmask = "255.255.255.128"
        ElseIf strtmpdesmask = "26" Then
            strtmpdesmask = "255.255.255.192"
        ElseIf strtmpdesmask = "27" Then
            strtmpdesmask = "255.255.255.224"
        ElseIf strtmpdesmask = "28" Then
            strtmpdesmask = "255.255.255.240"
        ElseIf strtmpdesmask = "29" Then
            strtmpdesmask = "255.255.255.248"
        ElseIf strtmpdesmask = "30" Then
            strtmpdesmask = "255.255.255.252"
        ElseIf strtmpdesmask = "31" Then
            strtmpdesmask = "255.255.255.254"
        ElseIf strtmpdesmask = "32" Then
            strtmpdesmask = "255.255.255.255"
        Else
            strtmpdesmask = strtmpdesmask

        End If

        destntion_prefix_calculation = strtmpdesmask

    End Function
    ''' <summary>
    ''' Sets MPLS flags for interfaces of the current device. The device number comes from dev_names
    ''' by matching system_device, and stays 0 if no row matches. With "all", every interface of
    ''' that device gets protocolmpls or protocolldp, depending on commands(1). Otherwise the one
    ''' named interface gets family (tmpcmd "family") or that protocol flag (tmpcmd "protocols").
    ''' </summary>
    Private Sub procto_update_mplstbl(ByVal tmpintname As String, ByVal tmpcmd As String)

        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim tmtempdev_num As Integer

        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rd = cmd.ExecuteReader()

        If rd.HasRows Then
            rd.Read()
            tmtempdev_num = rd(0)
        End If
        rd.Close()

        If tmpintname = "all" Then
            cmd = New OleDbCommand("select interface_name from interface_details_temp where dev_num=?", Connection)
            cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
            rd = cmd.ExecuteReader()
            Dim tmpstr As String
            If (commands(1) = "mpls") Then
                While rd.Read()
                    tmpstr = rd(0)
                    ' Each interface gets a new row only when checkintnamefordevexists reports it
                    ' absent; otherwise its existing row is updated, so there is at most one row
                    ' per interface and device.
                    If Not checkintnamefordevexists(tmpstr, tmtempdev_num) Then
                        ' True joined into the SQL text becomes the word True, which Access SQL
                        ' takes as a boolean constant. Only the name and device number are passed
                        ' as parameters.
                        cmd = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolmpls) values(?,?," & True & ")", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", tmpstr)
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("update MPLS_det_temp set protocolmpls=1 where interface_name=? and dev_num=?", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", tmpstr)
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    End If
                End While
                rd.Close()
            ElseIf commands(1) = "ldp" Then
                While rd.Read()
                    tmpstr = rd(0)
                    If Not checkintnamefordevexists(tmpstr, tmtempdev_num) Then
                        cmd = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolldp) values(?,?," & True & ")", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", tmpstr)
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("update MPLS_det_temp set protocolldp=1 where interface_name=? and dev_num=?", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", tmpstr)
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    End If
                End While
                rd.Close()
            End If


        Else
            If tmpcmd = "family" Then
                If Not checkintnamefordevexists(tmpintname, tmtempdev_num) Then
                    cmd = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,family) values(?,?," & True & ")", Connection)
                    cmd.Parameters.AddWithValue("@interface_name", If(tmpintname, ""))
                    cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New OleDbCommand("update MPLS_det_temp set family=1 where interface_name=? and dev_num=?", Connection)
                    cmd.Parameters.AddWithValue("@interface_name", If(tmpintname, ""))
                    cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                    cmd.ExecuteNonQuery()
                End If
            ElseIf tmpcmd = "protocols" Then
                If commands(1) = "mpls" Then
                    If Not checkintnamefordevexists(tmpintname, tmtempdev_num) Then
                        cmd = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolmpls) values(?,?," & True & ")", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", If(tmpintname, ""))
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("update MPLS_det_temp set protocolmpls=1 where interface_name=? and dev_num=?", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", If(tmpintname, ""))
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    End If
                ElseIf commands(1) = "ldp" Then
                    If Not checkintnamefordevexists(tmpintname, tmtempdev_num) Then
                        cmd = New OleDbCommand("insert into MPLS_det_temp(interface_name,dev_num,protocolldp) values(?,?," & True & ")", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", If(tmpintname, ""))
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("update MPLS_det_temp set protocolldp=1 where interface_name=? and dev_num=?", Connection)
                        cmd.Parameters.AddWithValue("@interface_name", If(tmpintname, ""))
                        cmd.Parameters.AddWithValue("@dev_num", tmtempdev_num)
                        cmd.ExecuteNonQuery()
                    End If
                End If

            End If
        End If
        ' Runs on every path, including "all", with tmpintname as given and the device number
        ' found above.
        proctostorethecurrentconf_incmds_show_formpls(tmpintname, tmtempdev_num, tmpcmd)
    End Sub

End Module
