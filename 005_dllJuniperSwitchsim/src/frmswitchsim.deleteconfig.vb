' Two jobs of the simulated device console live here: moving the session to another simulated
' device after a telnet, and running the configuration-mode delete command.
' resolve_telneted_device translates between user and system device names through
' user_System_devices_map, rebuilds the CLI prompt and records a login row. For delete,
' delete_check only checks the word count and sets the confirmation text, while delete_config
' rewrites the working configuration file by replacing a Begin/End block with the matching lines
' of the defaults file. It then calls a reset routine for the device's database tables. These
' routines share system_device, user_device, dev_used_ind, the connection con and the folder
' gstrpath, and every reset acts on whatever device system_device names when it runs.
Imports dllJuniperSwitchsim.modswitchsim
Imports System.Data.OleDb

Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

#Region " function and procedures"

#Region " Non gui functions"
    ''' <summary>
    ''' Switches the active device to the telnet target and saves the previous pair in
    ''' tel_from_use_dev and tel_from_sys_dev. When ping_host is False the target is found through
    ''' des_ip among the interface addresses; otherwise telnet_dev_name is taken as the user-facing
    ''' name. sysdev holds the name used for the prompt and for the later lookups.
    ''' </summary>
    Public Sub resolve_telneted_device(ByVal telnet_dev_name As String)

        Dim ct, map_ind As Integer
        Dim user_devs, sysdev As String
        Dim usr_int_name, sys_int_name, temp_int_name As String
        Dim dev_cou As Integer
        Dim detail_query As String


        ' The row count of dev_names bounds both map searches below; with an empty table dev_cou
        ' stays 0 and neither search runs.
        Dim qry_80 As New OleDbCommand("select count(dev_name) from dev_names", con)
        Dim detail_rdr As OleDbDataReader

        detail_rdr = qry_80.ExecuteReader

        If detail_rdr.HasRows = True Then

            detail_rdr.Read()
            dev_cou = detail_rdr.Item(0)

        End If

        detail_rdr.Close()


        If ping_host = False Then

            ' Finds the device that owns the interface whose address equals des_ip; only the first
            ' row read is used.
            Dim query_80 As New OleDbCommand("SELECT dev_names.dev_name," & _
            "interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt " & _
            "ON dev_names.dev_num = interface_details_pmt.dev_num where interface_details_pmt.interface_ip = ?", con)
            query_80.Parameters.AddWithValue("@interface_ip", If(des_ip, ""))

            detail_rdr = query_80.ExecuteReader

            detail_rdr.Read()

            ' The old pair must be saved before system_device is overwritten, because the
            ' interface lookup and the login row further down refer to the device the telnet came
            ' from.
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            system_device = detail_rdr.Item(0)
            sysdev = detail_rdr.Item(0)

            detail_rdr.Close()

            ' Maps a system name (column 0) to its user name (column 1). For example, a row
            ' ("dev2", "lab-sw") with system_device "dev2" sets user_device to "lab-sw". If no row
            ' matches, user_device keeps its old value.
            For ct = 0 To dev_cou - 1
                If user_System_devices_map(ct, 0) = system_device Then
                    user_device = user_System_devices_map(ct, 1)
                    Exit For
                End If
            Next ct


        Else
            tel_from_use_dev = user_device
            tel_from_sys_dev = system_device
            ' In this branch the typed name goes to both user_device and sysdev, so the prompt and
            ' the dev_names lookups use the typed name, not the mapped system name.
            user_device = telnet_dev_name
            sysdev = telnet_dev_name


            ' Reverse direction of the map: a match on the user name in column 1 gives the system
            ' name in column 0; with no match system_device keeps the previous device.
            For ct = 0 To dev_cou - 1
                If user_System_devices_map(ct, 1) = user_device Then
                    system_device = user_System_devices_map(ct, 0)
                    Exit For
                End If

            Next ct
        End If


        ' For sysdev "dev2" the prompt becomes "user@dev2>".
        user_host = "user" + "@" + sysdev
        prompt = ">"
        cli_prompt = user_host + prompt

        user_devs = tel_from_use_dev
        ' Only the 24-hour clock time is logged, for example "14:05:09", with no date.
        Dim s As String = Now.ToString("HH:mm:ss")
        Dim ftemp_IpIN As String
        ftemp_IpIN = ""


        ' Lists the interfaces of the device the telnet came from, with the device each one leads
        ' to, to find the source address of the session.
        Dim query_08 As New System.Data.OleDb.OleDbCommand("select interface_details_pmt.interface_ip,interface_details_pmt.next_dev from " & _
                                       "interface_details_pmt inner join dev_names on interface_details_pmt.dev_num=dev_names.dev_num where dev_names.dev_name=?", con)
        query_08.Parameters.AddWithValue("@dev_name", If(tel_from_sys_dev, ""))

        detail_rdr = query_08.ExecuteReader
        Do While detail_rdr.Read()

            ' An interface leading to the target wins and ends the loop. If none leads there,
            ' ftemp_IpIN ends as the address of the last row read, and it stays "" when the source
            ' device has no interfaces.
            If detail_rdr.Item(1) = sysdev Then

                ftemp_IpIN = detail_rdr.Item(0)
                Exit Do
            Else

                ftemp_IpIN = detail_rdr.Item(0)


            End If

        Loop

        detail_rdr.Close()

        Dim tel_from_detail_num As Integer
        Dim k_method As String
        Dim interface_num As String
        k_method = "TELNET"

        ' Gets dev_num of the target; if sysdev is not in dev_names, tel_from_detail_num stays 0
        ' and the login row is written with ref 0.
        Dim query_set1 As New System.Data.OleDb.OleDbCommand("select dev_num,dev_name from dev_names where dev_name=?", con)
        query_set1.Parameters.AddWithValue("@dev_name", If(sysdev, ""))

        detail_rdr = query_set1.ExecuteReader

        If detail_rdr.HasRows = True Then

            detail_rdr.Read()

            tel_from_detail_num = detail_rdr.Item(0)
            interface_num = detail_rdr.Item(1)

        End If

        detail_rdr.Close()

        ' One login row per telnet: the user is the device the session came from, tty_from is the
        ' source interface address chosen above, and ref is the target's dev_num.
        Dim query_14 As New System.Data.OleDb.OleDbCommand("insert into userlogin_info (user_name,time_info,tty_from,ref) values (?,?,?,?)", con)
        query_14.Parameters.AddWithValue("@user_name", If(user_devs, ""))
        query_14.Parameters.AddWithValue("@time_info", s)
        query_14.Parameters.AddWithValue("@tty_from", If(ftemp_IpIN, ""))
        query_14.Parameters.AddWithValue("@ref", tel_from_detail_num)
        query_14.ExecuteNonQuery()


    End Sub
#End Region
#Region " Configuration mode function"

    ''' <summary>
    ''' Split with no delimiter splits on spaces, so a bare "delete" gives UBound 0 and gets the
    ''' confirmation prompt, while "delete interfaces" gives UBound 1 and is rejected. The result is
    ''' returned only through cmd_status.
    ''' </summary>
    Private Sub delete_check(ByVal cmd_typed As String)
        Dim words() As String = Split(cmd_typed)

        If UBound(words) > 0 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        cmd_status = "Delete everything under this level? [yes/no] (no) "

    End Sub

    ''' <summary>
    ''' Reads the current configuration from jconfig_tmp1.jcf and the defaults from jconfig_def.jcf,
    ''' and writes the result to jconfig_tmp.jcf. Only the section that starts with the line "Begin
    ''' &lt;system_device&gt;" is changed. At the top level banner "[edit]" the whole device section
    ''' is replaced; at other levels only the block whose path equals search_string is replaced, and
    ''' search_string and banner then decide which tables are reset.
    ''' </summary>
    Private Sub delete_config(ByVal search_string As String, ByVal banner As String)

        Dim t, op_braces, cl_braces, u, word_ct As Integer
        Dim proper_spot, blank_file, temp_string, net_line As String
        Dim tbanner_name As String = ""
        Dim stemp, tbanner As String
        Dim tempfile As Integer
        Dim tbanner_temp() As String
        Dim words() As String = Split(search_string)

        Dim cont_flag As Integer

        ' For system_device "dev2" the section header searched for is exactly "Begin dev2"; any
        ' difference in spacing means no match, and the file is copied unchanged.
        proper_spot = system_device
        proper_spot = "Begin " & proper_spot
        Dim test_file As Integer
        ' FreeFile is called again after each open so that each file gets a distinct number.
        test_file = FreeFile()
        FileOpen(test_file, gstrpath & "\jconfig_def.jcf", OpenMode.Input)

        tempfile = FreeFile()
        FileOpen(tempfile, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Input)

        Dim con_config_tmp, con_config_def As Integer
        con_config_tmp = FreeFile()
        FileOpen(con_config_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)

        If banner = "[edit]" Then

            Do While Not EOF(tempfile)
                net_line = LineInput(tempfile)
                ' The defaults file is read one line for every line of the current file, even
                ' where that line goes unused, so both files stay on the same line number. The two
                ' files must therefore have the same layout line for line up to the end of the
                ' replaced block; the current file may run on past the end of the defaults file.
                If Not EOF(test_file) Then temp_string = LineInput(test_file)
                ' t counts the Begin lines and u the End lines of the block being replaced, and
                ' the copy stops once they balance. A line counts as a marker if it contains
                ' "Begin" or "End" anywhere in it.
                If net_line = proper_spot Then
                    config_modified = True
                    t = t + 1   'keepiing brace count
                    PrintLine(con_config_tmp, net_line)
                    Do
                        ' The copy also stops at the end of either file, which leaves the rest of
                        ' the current section to the outer loop, printed unchanged.
                        If EOF(tempfile) = True Or EOF(test_file) = True Then Exit Do
                        net_line = LineInput(tempfile)
                        temp_string = LineInput(test_file)
                        ' Trace: "Begin dev2" sets t=1. "Begin system" has t<>u, so t=2. "End
                        ' system" has t=2, u=0, so u=1. "End dev2" has t=2, u=1, so u=2. The next
                        ' "Begin" then meets t=u, is printed and ends the copy. Since u catches up
                        ' with t only at the closing End, the copy stops at the first marker line
                        ' after it.
                        If InStr(net_line, "Begin") <> 0 Then
                            If t = u Then
                                PrintLine(con_config_tmp, net_line)
                                Exit Do
                            Else
                                PrintLine(con_config_tmp, net_line)
                                t = t + 1
                            End If
                        ElseIf InStr(net_line, "End") <> 0 Then
                            If t = u Then
                                ' Begin lines come from the current file, while End lines and body
                                ' lines come from the defaults file at the same line position, so
                                ' the block takes its default content.
                                PrintLine(con_config_tmp, temp_string)
                                Exit Do
                            Else
                                PrintLine(con_config_tmp, temp_string)
                                u = u + 1
                            End If
                        ElseIf InStr(net_line, "Begin") = 0 And InStr(net_line, "End") = 0 Then
                            PrintLine(con_config_tmp, temp_string)
                        End If
                    Loop
                Else
                    PrintLine(con_config_tmp, net_line)
                End If

            Loop
            ' At the [edit] level the table reset goes through this separate routine instead of
            ' the search_string/banner dispatcher used at deeper levels.
            procto_removetablecontent_fordeletestatement1()
        Else

            ' Sub-level delete: inside the device section, every Begin line is turned into a path
            ' of block names and compared with search_string to find the one block to replace.
            Do While Not EOF(tempfile)
                net_line = LineInput(tempfile)
                If Not EOF(test_file) Then temp_string = LineInput(test_file)
                If net_line = proper_spot Then
                    PrintLine(con_config_tmp, net_line)

                    Do Until EOF(tempfile)
                        net_line = LineInput(tempfile)
                        If Not EOF(test_file) Then temp_string = LineInput(test_file)


                        If InStr(net_line, "Begin") <> 0 Then
                            ' The name is the Begin line with its first word dropped. While no
                            ' parent has matched yet, that name stands alone; after a match it is
                            ' appended to the matched path. For example, with search_string
                            ' "system services", "Begin system" gives "system", and a later "Begin
                            ' services" gives "system services".
                            tbanner_temp = Split(Trim(net_line), " ")
                            If tbanner_name = "" Then
                                tbanner = tbanner_temp(1)
                                For word_ct = 2 To UBound(tbanner_temp)
                                    tbanner = tbanner & " " & tbanner_temp(word_ct)
                                Next
                            Else
                                tbanner = tbanner_name
                                For word_ct = 1 To UBound(tbanner_temp)
                                    tbanner = tbanner & " " & tbanner_temp(word_ct)
                                Next
                            End If

                            ' A block matches if its path followed by a space occurs in
                            ' search_string followed by a space. cont_flag counts how deep the
                            ' scan is in blocks that did not match, and while it is above 0 no
                            ' Begin line can match, so like-named blocks under other parents are
                            ' skipped. Each End lowers it again.
                            If InStr(search_string & " ", tbanner & " ") <> 0 And cont_flag = 0 Then
                                tbanner_name = tbanner
                                ' Text comparison, so case is ignored. A partial match such as
                                ' "system" only records the path and prints the line; an exact
                                ' match starts the default copy.
                                If StrComp(search_string, tbanner, CompareMethod.Text) = 0 Then
                                    t = t + 1

                                    PrintLine(con_config_tmp, net_line)

                                    ' Same balanced Begin/End copy as in the [edit] branch, with
                                    ' End and body lines from the defaults file, except that it
                                    ' reads both files without checking for end of file first.
                                    Do
                                        net_line = LineInput(tempfile)
                                        temp_string = LineInput(test_file)

                                        If InStr(net_line, "Begin") <> 0 Then
                                            If t = u Then
                                                ' As in the [edit] branch, the Begin line that ends
                                                ' the copy keeps the current text.
                                                PrintLine(con_config_tmp, net_line)
                                                Exit Do
                                            Else
                                                PrintLine(con_config_tmp, net_line)
                                                t = t + 1
                                            End If
                                        ElseIf InStr(net_line, "End") <> 0 Then
                                            If t = u Then
                                                PrintLine(con_config_tmp, temp_string)
                                                Exit Do
                                            Else
                                                PrintLine(con_config_tmp, temp_string)
                                                u = u + 1
                                            End If
                                        ElseIf InStr(net_line, "Begin") = 0 And InStr(net_line, "End") = 0 Then
                                            PrintLine(con_config_tmp, temp_string)
                                        End If
                                    Loop

                                Else
                                    PrintLine(con_config_tmp, net_line)

                                End If
                            Else
                                PrintLine(con_config_tmp, net_line)
                                cont_flag = cont_flag + 1
                            End If

                        ElseIf InStr(net_line, "End") <> 0 Then
                            cont_flag = cont_flag - 1
                            PrintLine(con_config_tmp, net_line)
                        Else
                            PrintLine(con_config_tmp, net_line)
                        End If
                    Loop
                Else
                    PrintLine(con_config_tmp, net_line)
                End If
            Loop
            ' With the file rewritten, the database tables behind the deleted block are reset to
            ' match.
            procto_removetablecontent_fordeletestatement(search_string, banner)
        End If
        ' All three files are closed here so that the numbers in tempfile and con_config_tmp can
        ' be reused to reopen the files below.
        FileClose(tempfile)
        FileClose(con_config_tmp)
        FileClose(test_file)


        ' Copies the result back onto jconfig_tmp1.jcf, so the next command reads the
        ' configuration with the block already replaced.
        FileOpen(tempfile, gstrpath & "\jconfig_tmp.jcf", OpenMode.Input)

        FileOpen(con_config_tmp, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        Do While Not EOF(tempfile)
            temp_string = LineInput(tempfile)
            PrintLine(con_config_tmp, temp_string)
        Loop
        FileClose(tempfile)
        FileClose(con_config_tmp)
        ' Opening for Output and closing at once leaves config_stmt.txt empty.
        FileOpen(tempfile, gstrpath & "\config_stmt.txt", OpenMode.Output)
        FileClose(tempfile)


    End Sub

    ''' <summary>
    ''' Picks the table reset from the deleted path and the current level. "interfaces" and
    ''' "firewall" match anywhere in search_string at any level, while the other cases need an exact
    ''' search_string together with its own banner. For example, "interfaces x" at any level resets
    ''' interfaces, but "system" at a level other than "[edit system]" falls through to
    ''' procto_settableto_defconf. "protocols" resets router tables when dev_used_ind is 1 and
    ''' switch tables when it is 2, and does nothing for any other value.
    ''' </summary>
    Private Sub procto_removetablecontent_fordeletestatement(ByVal search_string As String, ByVal banner As String)

        If search_string = "system" And banner = "[edit system]" Then

            procto_setdefdeviceconf()
            Exit Sub
        ElseIf InStr(search_string, "interfaces") > 0 Then

            procto_setinterfaceconftodef(search_string, banner)
            Exit Sub
        ElseIf search_string = "policy-options" Then


            procto_setpolicyoptionstodef()
            Exit Sub
        ElseIf search_string = "protocols" And banner = "[edit protocols]" Then
            If dev_used_ind = 1 Then
                procto_setrouterprotocolstodef()
                Exit Sub
            ElseIf dev_used_ind = 2 Then
                procto_setswitchprotocolstodef()
                Exit Sub
            End If
        ElseIf InStr(search_string, "firewall") > 0 Then


            procto_setacltodefvalues()
            Exit Sub

        ElseIf search_string = "security" And banner = "[edit security]" Then

            procto_setnattablestodef()
            Exit Sub
        ElseIf search_string = "vlans" And banner = "[edit vlans]" Then
            procto_setvlantablestodef()
            Exit Sub
        ElseIf search_string = "poe" And banner = "[edit poe]" Then

            procto_setpoetablestodef()
            Exit Sub
        Else
            procto_settableto_defconf(search_string)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the name map from dev_names with the same name in both columns, so after a system
    ''' delete the user and system names of each device are equal. It refills from row 0 and so
    ''' needs at least as many map rows as dev_names has rows.
    ''' </summary>
    Private Sub procto_setdefdeviceconf()

        Dim detail_rdr As OleDbDataReader
        Dim dev_tot, tot_cou, ct1 As Integer

        dev_tot = UBound(user_System_devices_map)

        For tot_cou = 0 To dev_tot - 1
            user_System_devices_map(tot_cou, 0) = ""
            user_System_devices_map(tot_cou, 1) = ""
        Next tot_cou

        Dim query_set1 As New OleDbCommand("select * from dev_names", con)


        detail_rdr = query_set1.ExecuteReader

        tot_cou = 0
        Do While detail_rdr.Read()
            ' Column 1 of dev_names gives both map entries, the same column read as dev_name by
            ' the other queries here.
            user_System_devices_map(tot_cou, 0) = detail_rdr.Item(1)
            user_System_devices_map(tot_cou, 1) = detail_rdr.Item(1)
            tot_cou = tot_cou + 1
        Loop
        detail_rdr.Close()

        ' The first device read becomes the active device on both sides.
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)

    End Sub

    ''' <summary>
    ''' Removes every ACL and filter-direction row of the current device; these two tables key the
    ''' device by ref, not dev_num.
    ''' </summary>
    Private Sub procto_setacltodefvalues()

        Dim acl_entry_table, acl_filterin_out_temp As String
        Dim dev_num As Integer
        'fire_wall able details

        dev_num = function_toretdevicenumber(system_device)
        acl_entry_table = "ACL_temp"
        Dim q_set3 As New System.Data.OleDb.OleDbCommand("delete * from " & acl_entry_table & _
                                       " where ref=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        acl_filterin_out_temp = "ACLfilterinout_temp"
        Dim q_set4 As New System.Data.OleDb.OleDbCommand("delete * from " & acl_filterin_out_temp & _
                                       " where ref=" & dev_num, con)
        q_set4.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Clears all router protocol state of the current device, meaning the OSPF group, neighbor,
    ''' area and interface tables, BGP details and neighbors, and MPLS, all keyed by dev_num.
    ''' </summary>
    Private Sub procto_setrouterprotocolstodef()

        Dim r_sim_groups_temp, neigh_r_sim_temp As String
        Dim area_temp_table As String, dev_num As Integer
        Dim ospf_interface_temp, ospf_neigh_temp As String
        Dim bgp_details_temp, bgp_neigh_det_edit_temp As String
        Dim MPLS_Det_edit_Temp As String

        'OSPF Deletes
        dev_num = function_toretdevicenumber(system_device)

        r_sim_groups_temp = "gropus_temp"
        Dim q_set3 As New System.Data.OleDb.OleDbCommand("delete * from " & r_sim_groups_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        neigh_r_sim_temp = "neighbors_temp"
        Dim q_set4 As New System.Data.OleDb.OleDbCommand("delete * from " & neigh_r_sim_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set4.ExecuteNonQuery()

        area_temp_table = "area_temp"
        Dim q_set7 As New System.Data.OleDb.OleDbCommand("delete * from " & area_temp_table & _
                                                             " where dev_num=" & dev_num, con)
        q_set7.ExecuteNonQuery()

        ospf_interface_temp = "OSPF_interfaces_temp"
        Dim q_set8 As New System.Data.OleDb.OleDbCommand("delete * from " & ospf_interface_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set8.ExecuteNonQuery()

        ospf_neigh_temp = "OSPF_neighbors_temp"
        Dim q_set9 As New System.Data.OleDb.OleDbCommand("delete * from " & ospf_neigh_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set9.ExecuteNonQuery()
        'BGP Deletes

        bgp_details_temp = "BGP_details_temp"
        Dim q_set10 As New System.Data.OleDb.OleDbCommand("delete * from " & bgp_details_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set10.ExecuteNonQuery()

        bgp_neigh_det_edit_temp = "BGP_negdetails_temp"
        Dim q_set11 As New System.Data.OleDb.OleDbCommand("delete * from " & bgp_neigh_det_edit_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set11.ExecuteNonQuery()
        'MPLS deletes
        MPLS_Det_edit_Temp = "MPLS_det_temp"
        Dim q_set12 As New System.Data.OleDb.OleDbCommand("delete * from " & MPLS_Det_edit_Temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set12.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Switch protocol reset: the STP interface rows and all VSTP rows of the device are deleted.
    ''' </summary>
    Private Sub procto_setswitchprotocolstodef()

        Dim stp_sim_interdet_temp As String
        Dim dev_num As Integer
        Dim q_set3 As OleDb.OleDbCommand
        dev_num = function_toretdevicenumber(system_device)

        stp_sim_interdet_temp = "stp_interfacedet_temp"
        q_set3 = New OleDb.OleDbCommand("delete * from " & stp_sim_interdet_temp & _
                                                             " where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        ' The STP details row is updated rather than deleted, so the device keeps one record with
        ' zero timers, bridge priority 32768, not root and STP off.
        q_set3 = New OleDb.OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, " & _
                                        "max_age=0, bridge_priority=32768, root_switch=false, stp_status=false" & _
                                        " where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        q_set3 = New OleDb.OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        q_set3 = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Removes the from-conditions, to-conditions and then-actions rows of the current device's
    ''' policy options.
    ''' </summary>
    Private Sub procto_setpolicyoptionstodef()

        Dim from_matchcon_sim_temp, to_matchcon_temp, then_action_temp As String
        Dim dev_num As Integer
        dev_num = function_toretdevicenumber(system_device)

        from_matchcon_sim_temp = "from_matchconditions_temp"
        Dim q_set5 As New System.Data.OleDb.OleDbCommand("delete * from " & from_matchcon_sim_temp & _
                                                            " where dev_num=" & dev_num, con)
        q_set5.ExecuteNonQuery()

        to_matchcon_temp = "to_matchconditions_temp"
        Dim q_set6 As New System.Data.OleDb.OleDbCommand("delete * from " & to_matchcon_temp & _
                                                           " where dev_num=" & dev_num, con)
        q_set6.ExecuteNonQuery()

        then_action_temp = "then_actions_temp"
        Dim q_set7 As New System.Data.OleDb.OleDbCommand("delete  from " & then_action_temp & _
                                                           " where dev_num=" & dev_num, con)
        q_set7.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' With a second word in search_string, only that interface is reset; otherwise every interface
    ''' of the device is reset. Own addresses become 'UA' when dev_used_ind is 1 and 'NA' when it is
    ''' 2.
    ''' </summary>
    Private Sub procto_setinterfaceconftodef(ByVal search_string As String, ByVal banner As String)

        Dim words() As String = Split(search_string)
        Dim dev_num As Integer

        dev_num = function_toretdevicenumber(system_device)

        If UBound(words) > 0 Then

            If dev_used_ind = 1 Then
                Dim qset_upd As New System.Data.OleDb.OleDbCommand("update interface_details_temp set interface_ip='UA' ," & _
                " interface_mask='UA' where dev_num=" & dev_num & " and interface_name=?", con)
                qset_upd.Parameters.AddWithValue("@interface_name", words(1))
                qset_upd.ExecuteNonQuery()

                ' Also clears the far side: rows of other devices whose link points at this device
                ' and interface get 'UA', so neighbours do not keep the old address. The
                ' whole-device case below does not touch these far-side rows.
                qset_upd = New System.Data.OleDb.OleDbCommand("update interface_details_temp set next_interface_ip='UA' ," & _
                " next_interface_mask='UA' where next_dev=? and next_interface_name=?", con)
                qset_upd.Parameters.AddWithValue("@next_dev", If(system_device, ""))
                qset_upd.Parameters.AddWithValue("@next_interface_name", words(1))
                qset_upd.ExecuteNonQuery()

            ElseIf dev_used_ind = 2 Then
                Dim qset_upd As New System.Data.OleDb.OleDbCommand("update interface_details_temp set interface_ip='NA' ," & _
               " interface_mask='NA' where dev_num=" & dev_num & " and interface_name=?", con)
                qset_upd.Parameters.AddWithValue("@interface_name", words(1))
                qset_upd.ExecuteNonQuery()

                qset_upd = New System.Data.OleDb.OleDbCommand("update interface_details_temp set next_interface_ip='UA' ," & _
               " next_interface_mask='UA' where next_dev=? and next_interface_name=?", con)
                qset_upd.Parameters.AddWithValue("@next_dev", If(system_device, ""))
                qset_upd.Parameters.AddWithValue("@next_interface_name", words(1))
                qset_upd.ExecuteNonQuery()
            End If

        Else
            If dev_used_ind = 1 Then
                Dim qset_upd As New System.Data.OleDb.OleDbCommand("update interface_details_temp set interface_ip='UA' ," & _
               " interface_mask='UA' where dev_num=" & dev_num, con)
                qset_upd.ExecuteNonQuery()
            ElseIf dev_used_ind = 2 Then
                Dim qset_upd As New System.Data.OleDb.OleDbCommand("update interface_details_temp set interface_ip='NA' ," & _
               " interface_mask='NA' where dev_num=" & dev_num, con)
                qset_upd.ExecuteNonQuery()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the source and destination NAT pools and rules and the static NAT rows of the
    ''' device, all keyed by ref.
    ''' </summary>
    Private Sub procto_setnattablestodef()

        Dim source_nat_pool_temp, source_nat_temp, static_nat_temp As String
        Dim dest_nat_pool_temp, dest_nat_temp As String

        Dim dev_num As Integer
        dev_num = function_toretdevicenumber(system_device)

        source_nat_pool_temp = "sourcenatpool_temp"
        Dim src_nat As New System.Data.OleDb.OleDbCommand("delete * from " & source_nat_pool_temp & _
                                                          " where ref=" & dev_num, con)
        src_nat.ExecuteNonQuery()


        source_nat_temp = "sourcenat_temp"
        Dim q_set4 As New System.Data.OleDb.OleDbCommand("delete * from " & source_nat_temp & _
                                                          " where ref=" & dev_num, con)
        q_set4.ExecuteNonQuery()
        dest_nat_pool_temp = "destnatpool_temp"
        Dim q_set5 As New System.Data.OleDb.OleDbCommand("delete * from " & dest_nat_pool_temp & _
                                                          " where ref=" & dev_num, con)
        q_set5.ExecuteNonQuery()
        dest_nat_temp = "destnat_temp"
        Dim q_set6 As New System.Data.OleDb.OleDbCommand("delete * from " & dest_nat_temp & _
                                                          " where ref=" & dev_num, con)
        q_set6.ExecuteNonQuery()
        static_nat_temp = "staticnat_temp"
        Dim q_set7 As New System.Data.OleDb.OleDbCommand("delete * from " & static_nat_temp & _
                                                          " where ref=" & dev_num, con)
        q_set7.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' VLAN tables key the device by dev_ref, while the VSTP tables, deleted here as well as in the
    ''' switch protocol reset, use dev_num.
    ''' </summary>
    Private Sub procto_setvlantablestodef()

        Dim vlan_det_temp, vlan_int_temp As String
        Dim dev_num As Integer
        Dim q_set3 As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)

        vlan_det_temp = "vlan_details_temp"
        q_set3 = New OleDb.OleDbCommand("delete * from " & vlan_det_temp & _
                                                             " where dev_ref=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        vlan_int_temp = "vlan_interfacedet_temp"
        q_set3 = New OleDb.OleDbCommand("delete * from " & vlan_int_temp & _
                                                             " where dev_ref=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        q_set3 = New OleDb.OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        q_set3 = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()

    End Sub

    Private Sub procto_setpoetablestodef()

        Dim poe_det, poe_int_det As String
        Dim dev_num As Integer
        dev_num = function_toretdevicenumber(system_device)

        ' PoE details are keyed by dev_ref, but the interface rows updated next are keyed by
        ' dev_num.
        poe_det = "poe_details_temp"
        Dim q_set3 As New System.Data.OleDb.OleDbCommand("delete * from " & poe_det & _
                                                             " where dev_ref=" & dev_num, con)
        q_set3.ExecuteNonQuery()

        poe_int_det = "poe_intdetails_temp"
        ' Interface rows are kept, with int_status true, max_power 0 and priority 'UA', while the
        ' details rows are deleted.
        q_set3 = New System.Data.OleDb.OleDbCommand("update " & poe_int_det + _
                                                    " set int_status=true, max_power=0, priority='UA' where dev_num=" & dev_num, con)
        q_set3.ExecuteNonQuery()
    End Sub
#End Region
#End Region

End Class
