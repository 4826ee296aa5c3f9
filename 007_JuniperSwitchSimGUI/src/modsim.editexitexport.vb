' Maintains the configuration-mode side of the simulated device CLI. It clears one device's
' working rows or whole tables, builds and unwinds the "[edit ...]" banner for edit, exit and
' quit, loads device catalogues into the Device table, and evaluates RIP export and import
' policies. Every method works through the shared module-level OleDb Connection and module state
' such as dev_used_ind, cmd_banner, commands, mode and prompt. fetch_devicedet or
' fetchdevmodel_det fills Device, and the Dev_Index value read from it into dev_used_ind later
' picks which table set procto_removetablecontent_fordeletestatement1 clears. export_check and
' import_check walk the same chain of committed ("_pmt") tables: policy, then terms, then protocol
' match, then first action.
Imports System.Data.OleDb
Imports System.Math

Partial Module modsim

    ''' <summary>
    ''' Clears the working ("_temp") configuration of the current system_device only. dev_used_ind
    ''' selects the table family: 1 clears routing, policy, BGP/OSPF/MPLS, IPv6, ACL and NAT rows,
    ''' and 2 clears VLAN, PoE, STP and VSTP rows. Any other value changes nothing. The device
    ''' column differs per table (dev_num, ref or dev_ref), so each statement must keep its own key
    ''' name.
    ''' </summary>
    Private Sub procto_removetablecontent_fordeletestatement1()
        Dim dev_number As Integer
        Dim cmd_remove As OleDbCommand

        ' The device number is an Integer, so concatenating it into the SQL text needs no quoting.
        dev_number = function_toretdevicenumber(system_device)
        If dev_used_ind = 1 Then
            cmd_remove = New OleDbCommand("delete * from static_routes_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            ' Interface rows are kept and only their address and mask are set to 'UA', so the
            ' interface list itself survives the reset.
            cmd_remove = New OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from from_matchconditions_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from to_matchconditions_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete  from then_actions_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from gropus_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from area_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            ' The OSPF, IPv6, ACL and NAT tables key the device by the column "ref" rather than
            ' dev_num.
            cmd_remove = New OleDbCommand("delete * from OSPF_interfaces_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from OSPF_neighbors_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from interface_holdtime_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from IPV6_Info_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from ACL_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from ACLfilterinout_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from sourcenatpool_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from sourcenat_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from destnatpool_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from destnat_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from staticnat_temp where ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
        ElseIf dev_used_ind = 2 Then
            ' The switch branch marks cleared interface addresses 'NA' instead of 'UA'.
            cmd_remove = New OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from vlan_details_temp where dev_ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from vlan_interfacedet_temp where dev_ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from poe_details_temp where dev_ref=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            ' PoE interface rows are reset in place (enabled, zero max power, 'UA' priority)
            ' instead of being deleted, so each interface keeps a row.
            cmd_remove = New OleDbCommand("update poe_intdetails_temp set int_status=true, max_power=0, priority='UA' where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            ' The STP row is reset to fixed defaults (zero timers, bridge priority 32768, not
            ' root, disabled) rather than removed, so later updates still find a row for the
            ' device.
            cmd_remove = New OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
            cmd_remove = New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_number, Connection)
            cmd_remove.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Empties devmodel_info and both the working and committed copies of the VLAN, PoE, STP, VSTP
    ''' and hold-time tables for every device, since no statement has a WHERE clause.
    ''' </summary>
    Private Sub delete_table_entry()
        Dim cmd_fordelete As OleDbCommand
        cmd_fordelete = New OleDbCommand("delete * from devmodel_info", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vlan_details_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vlan_details_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vlan_interfacedet_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vlan_interfacedet_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from poe_intdetails_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from poe_intdetails_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from poe_details_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from poe_details_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from stp_details_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from stp_details_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from stp_interfacedet_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from stp_interfacedet_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vstp_details_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vstp_details_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vstp_interfacedet_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from vstp_interfacedet_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from interface_holdtime_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from interface_holdtime_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Removes every row from both the working and committed ACL and ACL filter-direction tables,
    ''' for all devices.
    ''' </summary>
    Private Sub delete_acltableentries()
        Dim cmd_fordelete As OleDbCommand
        cmd_fordelete = New OleDbCommand("delete * from ACL_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from ACL_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from ACLfilterinout_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from ACLfilterinout_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Removes every row from the working and committed source, destination and static NAT tables
    ''' and their pools, for all devices.
    ''' </summary>
    Private Sub delete_nattables()

        Dim cmd_fordelete As OleDbCommand
        cmd_fordelete = New OleDbCommand("delete * from sourcenat_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from sourcenat_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from sourcenatpool_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from sourcenatpool_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from destnatpool_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from destnatpool_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from destnat_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from destnat_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from staticnat_temp", Connection)
        cmd_fordelete.ExecuteNonQuery()
        cmd_fordelete = New OleDbCommand("delete * from staticnat_pmt", Connection)
        cmd_fordelete.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Enters configuration mode ("cm") and, when statementpath_check accepts the typed path,
    ''' rebuilds the banner from the command words that check left in commands(). If the check
    ''' fails, the banner is restored from cmd_banner_backup only while up_config is set, and the
    ''' flag is cleared so the restore happens once.
    ''' </summary>
    Sub edit_check(ByVal cmd_typed As String)
        Dim pass As Boolean
        cmd_response = ""
        mode = "cm"
        pass = statementpath_check(cmd_typed)
        If pass = True Then
            cmd_banner = "[edit"
            ' Only slots 0 to 9 are read and empty slots are skipped, so commands = {"protocols",
            ' "ospf", "", ...} gives "[edit protocols ospf]" with no doubled spaces.
            For i = 0 To 9
                If commands(i) <> "" Then
                    cmd_banner = cmd_banner & " " & commands(i)
                End If
            Next
            cmd_banner = cmd_banner & "]"
        Else
            If up_config = True Then
                cmd_banner = cmd_banner_backup
                up_config = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the banner one or more levels above cmd_banner by shortening it word by word and
    ''' matching each candidate against bracketed lines already printed in the console. It expects a
    ''' banner of the form "[edit ...]". A string shorter than two characters makes Left or Right
    ''' receive a negative length.
    ''' </summary>
    Private Function exit_findbanner(ByVal cmd_banner As String) As String
        Dim test As String = ""
        Dim cmd_chk, x() As String
        Dim pass_cmdchk, cmdwithoutfirstword, suffix, prefix, buffer_cmdbanner As String
        Dim verify_cmdchk() As String
        Dim i, j, l As Integer
        Dim pass As Boolean
        ' Strips the two bracket characters, so "[edit protocols ospf]" becomes "edit protocols
        ' ospf" before splitting on spaces.
        buffer_cmdbanner = Left(cmd_banner, Len(cmd_banner) - 1)
        buffer_cmdbanner = Right(buffer_cmdbanner, Len(buffer_cmdbanner) - 1)
        x = Split(buffer_cmdbanner, " ")

        ' l counts how many trailing words are dropped. For "[edit protocols ospf area]", x is
        ' {"edit","protocols","ospf","area"}, so l=1 tries "[edit protocols ospf]" and l=2 tries
        ' "[edit protocols]". Once l reaches UBound(x), the candidate is "[edit]", which is returned
        ' even when the console no longer shows it.
        l = 1
        Do
            'extract cmd word
            cmd_chk = "edit"
            ' Starts at index 1 because x(0) is "edit", which is always re-added as the first word
            ' of the candidate.
            For j = 1 To UBound(x) - l
                cmd_chk = cmd_chk & " " & x(j)
            Next

            cmd_chk = "[" & cmd_chk & "]"

            ' The console text is re-read on each pass and split at RTF "\par" paragraph marks, so
            ' each element roughly holds one printed console line.
            pass_cmdchk = consolertftext
            verify_cmdchk = Split(pass_cmdchk, "\par")

            'check in configuration file for corresponding string
            For i = UBound(verify_cmdchk) To 0 Step -1
                ' Only the exact-match test uses the trimmed line. The bracket test below works on
                ' the raw element.
                test = verify_cmdchk(i)
                test = test.Trim
                If (cmd_chk = test) Then
                    exit_findbanner = cmd_chk
                    Exit Function
                ElseIf InStr(verify_cmdchk(i), "[") = 1 And InStrRev(verify_cmdchk(i), "]") = Len(verify_cmdchk(i)) Then
                    'extract cmd word
                    cmdwithoutfirstword = Left(cmd_chk, Len(cmd_chk) - 1)
                    ' Both strings lose only their brackets, so despite the variable name the word
                    ' "edit" stays in cmdwithoutfirstword.
                    cmdwithoutfirstword = Right(cmdwithoutfirstword, Len(cmdwithoutfirstword) - 1)

                    prefix = Left(verify_cmdchk(i), Len(verify_cmdchk(i)) - 1)
                    prefix = Right(prefix, Len(prefix) - 1)

                    ' Plain substring containment: candidate "edit protocols ospf" contains the
                    ' console line's "edit protocols", so that line is accepted as the parent
                    ' level.
                    If (InStr(cmdwithoutfirstword, prefix) <> 0) Then
                        pass = True
                        Exit For
                    End If
                End If

            Next

            ' A bracket match returns the console line as printed (untrimmed). An exact match
            ' instead returns the built candidate.
            If pass = True Then
                exit_findbanner = verify_cmdchk(i)
                Exit Function
            End If
            ' Candidates shrink by one word per pass until "[edit]", which ends the loop so it
            ' cannot run past the top level.
            If cmd_chk = "[edit]" Then Return cmd_chk
            l = l + 1
        Loop

    End Function

    ''' <summary>
    ''' Handles exit or quit typed alone or with one extra word. At "[edit]", or with a second word
    ''' that abbreviates "configuration-mode", it leaves configuration mode. At a deeper level a
    ''' bare word only moves the banner up through exit_findbanner.
    ''' </summary>
    Sub exit_quit_check(ByVal cmd_typed As String)
        Dim exit_quit_test() As String
        ' Split without a delimiter breaks on spaces, so UBound is word count minus one: 0 for
        ' "exit" and 1 for "exit configuration-mode".
        exit_quit_test = Split(cmd_typed)
        If UBound(exit_quit_test) = 0 Then
            If cmd_banner = "[edit]" Then
                prompt = ">"
                mode = "om"
                ' Leaving is not blocked by uncommitted changes. config_modified only adds the
                ' warning text to cmd_status.
                If config_modified = True Then
                    cmd_status = "The configuration has been changed but not committed" & vbNewLine & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_banner = exit_findbanner(cmd_banner)
            End If
        ElseIf UBound(exit_quit_test) = 1 Then
            ' InStr returning 1 means the typed word is a prefix of "configuration-mode", so "quit
            ' conf" is accepted from any depth while "quit mode" is not.
            If InStr("configuration-mode", exit_quit_test(1)) = 1 Then
                cmd_typed = exit_quit_test(0) & "configuration-mode"
                prompt = ">"
                mode = "om"
                If config_modified = True Then
                    cmd_status = "The configuration has been changed but not committed" & vbNewLine & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_status = "Command Not Found"
            End If
        Else
            ' Three or more words are rejected outright.
            cmd_status = "Command Not Found"
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a route through a next-hop address may be exported under the next-hop
    ''' device's RIP export policies. The first term, in match order, whose every "from" protocol is
    ''' "rip" decides: its first action "accept" gives True and "reject" gives False. If that term
    ''' has no action, the result is True. With no interface match, no group policy, a term-less
    ''' policy or no qualifying term, the result stays False.
    ''' </summary>
    Function export_check(ByVal strNxtHopIP As String, ByVal strNxtHopDev As String) As Boolean
        Dim cmd_test As OleDbCommand
        Dim rdr_test, rdr_testsub, rdr_testsubsub As OleDbDataReader
        Dim int_dev As Integer
        Dim str_intgrp, str_pol As String
        Dim check As Boolean

        ' The name is matched with LIKE, so wildcard characters in strNxtHopDev act as patterns.
        ' The first matching dev_num is used without checking Read's result, so an unknown device
        ' makes Item throw.
        cmd_test = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd_test.Parameters.AddWithValue("@dev_name", If(strNxtHopDev, ""))
        rdr_test = cmd_test.ExecuteReader()
        rdr_test.Read()
        int_dev = rdr_test.Item("dev_num")
        rdr_test.Close()
        ' This looks up the interface group from committed interfaces of any device whose address
        ' equals the next-hop IP. Only the first matching row's group is used.
        cmd_test = New OleDbCommand("SELECT interface_details_pmt.interface_group FROM interface_details_pmt where interface_details_pmt.interface_ip = ? ", Connection)
        cmd_test.Parameters.AddWithValue("@interface_ip", If(strNxtHopIP, ""))
        rdr_test = cmd_test.ExecuteReader()
        If rdr_test.HasRows = False Then
            export_check = False
            rdr_test.Close()
            Exit Function
        Else
            rdr_test.Read()
            str_intgrp = rdr_test(0)
            rdr_test.Close()
            ' The group name is passed as a parameter and the integer device number is
            ' concatenated. Policies are visited in groups_index order.
            cmd_test = New OleDbCommand("SELECT export_policy from gropus_pmt where group_name = ? and dev_num =  " & int_dev & " order by groups_index ", Connection)
            cmd_test.Parameters.AddWithValue("@group_name", If(str_intgrp, ""))
            rdr_test = cmd_test.ExecuteReader()
            If rdr_test.HasRows = False Then
                export_check = False
                rdr_test.Close()
                Exit Function
            Else
                While rdr_test.Read()
                    cmd_test = New OleDbCommand("SELECT  term_name from from_matchconditions_pmt where policy_name = ? and dev_num = " & int_dev & " order by match_index ", Connection)
                    cmd_test.Parameters.AddWithValue("@policy_name", rdr_test(0))
                    rdr_testsub = cmd_test.ExecuteReader()
                    ' A policy with no terms ends the whole check as False, even if later policies
                    ' could qualify.
                    If rdr_testsub.HasRows = False Then
                        export_check = False
                        rdr_testsub.Close()
                        rdr_test.Close()
                        Exit Function
                    Else
                        ' Term names come from the match-condition rows themselves, so a term with
                        ' several match rows is read and evaluated once per row.
                        While rdr_testsub.Read()
                            cmd_test = New OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & int_dev & " order by match_index ", Connection)
                            cmd_test.Parameters.AddWithValue("@policy_name", rdr_test(0))
                            cmd_test.Parameters.AddWithValue("@term_name", rdr_testsub(0))
                            rdr_testsubsub = cmd_test.ExecuteReader()
                            ' check starts True and any single non-"rip" protocol row disqualifies
                            ' the term. For example, a term with rows rip and static is skipped,
                            ' while a term with only rip rows decides.
                            check = True
                            While rdr_testsubsub.Read()
                                If (rdr_testsubsub(0)) <> "rip" Then
                                    check = False
                                    Exit While
                                End If
                            End While
                            rdr_testsubsub.Close()
                            If check = True Then
                                cmd_test = New OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & int_dev & " order by actions_index ", Connection)
                                cmd_test.Parameters.AddWithValue("@policy_name", rdr_test(0))
                                cmd_test.Parameters.AddWithValue("@term_name", rdr_testsub(0))
                                rdr_testsubsub = cmd_test.ExecuteReader()
                                If rdr_testsubsub.HasRows = True Then
                                    rdr_testsubsub.Read()
                                    ' Only the first action row by actions_index is examined. An
                                    ' action other than accept or reject leaves the result at its
                                    ' default False.
                                    If rdr_testsubsub(0) = "accept" Then
                                        export_check = True
                                    ElseIf rdr_testsubsub(0) = "reject" Then
                                        export_check = False
                                    End If
                                Else
                                    export_check = True
                                End If
                                rdr_testsubsub.Close()
                                Exit While
                            End If
                        End While
                        rdr_testsub.Close()
                        ' A deciding term stops the policy loop too, so later policies are not
                        ' consulted. When no term qualifies, the next policy is tried.
                        If check = True Then
                            Exit While
                        End If
                    End If
                End While
                rdr_test.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Rebuilds Device from Device_def, then looks up user_device there to set dev_used_ind and
    ''' device_cat. If no row matches, both keep whatever values they already had.
    ''' </summary>
    Private Sub fetch_devicedet()
        Dim int_index As Integer
        Dim str_devname, str_devcat As String
        Dim cmd_dev As OleDbCommand
        Dim rdr_dev As OleDbDataReader

        ' Device is emptied first so that repeated calls do not accumulate duplicate rows.
        cmd_dev = New OleDbCommand("delete * from Device", Connection)
        cmd_dev.ExecuteNonQuery()
        cmd_dev = New OleDbCommand("select * from Device_def", Connection)
        rdr_dev = cmd_dev.ExecuteReader
        Do While rdr_dev.Read
            int_index = rdr_dev(0)
            str_devcat = rdr_dev(2)
            str_devname = rdr_dev(1)

            ' OleDb binds "?" placeholders by position, not by name. Dev_Cat therefore receives
            ' Device_def column 1 and Device_Name receives column 2.
            cmd_dev = New OleDbCommand("INSERT INTO device (Dev_Index,Dev_Cat,Device_Name) VALUES (" & int_index & ",?, ?)", Connection)
            cmd_dev.Parameters.AddWithValue("@Dev_Cat", If(str_devname, ""))
            cmd_dev.Parameters.AddWithValue("@Device_Name", If(str_devcat, ""))
            cmd_dev.ExecuteNonQuery()
        Loop
        rdr_dev.Close()
        ' The lookup matches on Device_Name, which here holds Device_def's third column. Column 0
        ' (Dev_Index) then becomes dev_used_ind.
        cmd_dev = New OleDbCommand("select * from Device where Device_Name = ?", Connection)
        cmd_dev.Parameters.AddWithValue("@Device_Name", If(user_device, ""))
        rdr_dev = cmd_dev.ExecuteReader
        If rdr_dev.HasRows = True Then
            rdr_dev.Read()
            dev_used_ind = rdr_dev(0)
            device_cat = rdr_dev(1)
        End If
        rdr_dev.Close()
    End Sub

    ''' <summary>
    ''' Appends one Device row per devmodel_info row and stores a category number in Dev_Index: 1
    ''' for the listed J and M models, 2 for the listed EX models and 3 for "PC". This is the value
    ''' fetch_devicedet later reads into dev_used_ind. Device is not cleared here.
    ''' </summary>
    Private Sub fetchdevmodel_det()
        Dim int_index, int_devcat As Integer
        Dim str_devname, str_devmodel As String
        Dim cmd_model As OleDbCommand
        Dim rdr_model As OleDbDataReader

        cmd_model = New OleDbCommand("select * from devmodel_info", Connection)
        rdr_model = cmd_model.ExecuteReader
        Do While rdr_model.Read
            str_devname = rdr_model(1)
            str_devmodel = rdr_model(2)
            ' An unlisted model matches no branch, so int_devcat keeps the previous row's
            ' category, or 0 on the first row.
            If str_devmodel = "J2320" Or str_devmodel = "J2350" Or str_devmodel = "J4350" Or str_devmodel = "J6350" Or str_devmodel = "M7i" Or str_devmodel = "M10i" Then
                int_devcat = 1
            ElseIf str_devmodel = "PC" Then
                int_devcat = 3
            ElseIf str_devmodel = "EX2200-24T-4G" Or str_devmodel = "EX2200-24P-4G" Or str_devmodel = "EX3200-24T" Or str_devmodel = "EX3200-24P" Or str_devmodel = "EX8200-48T" Or str_devmodel = "EX8200-48T-ES" Or str_devmodel = "EX8200-48F" Or str_devmodel = "EX8200-48F-ES" Or str_devmodel = "EX8200-48PL" Or str_devmodel = "EX8200-48TL" Then
                int_devcat = 2
            End If

            ' With positional binding, a row ("R1", "M7i") inserts Dev_Index 1, Dev_Cat "M7i" and
            ' Device_Name "R1".
            cmd_model = New OleDbCommand("insert into Device(Dev_Index,Dev_Cat,Device_Name) values(" & int_devcat & ",?,?)", Connection)
            cmd_model.Parameters.AddWithValue("@Dev_Cat", If(str_devmodel, ""))
            cmd_model.Parameters.AddWithValue("@Device_Name", If(str_devname, ""))
            cmd_model.ExecuteNonQuery()

        Loop

        rdr_model.Close()

    End Sub

    ''' <summary>
    ''' Same policy walk as export_check, but for system_device's import policies on the named
    ''' neighbor. A neighbor with no import policy, or a policy with no terms, yields True. When
    ''' policies exist but no term matches only "rip", the result stays False.
    ''' </summary>
    Function import_check(ByVal strNeighName As String) As Boolean
        Dim cmd_test As OleDbCommand
        Dim rdr_test, rdr_testsub, rdr_testsubsub As OleDbDataReader
        Dim int_dev As Integer
        Dim check As Boolean

        ' As in export_check, system_device must match a dev_names row, because Read's result is
        ' not checked before Item is read.
        cmd_test = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd_test.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        rdr_test = cmd_test.ExecuteReader()
        rdr_test.Read()
        int_dev = rdr_test.Item("dev_num")
        rdr_test.Close()
        ' Each neighbors_pmt row for the neighbor supplies one policy, tried in neigh_index order.
        cmd_test = New OleDbCommand("SELECT import_policy from neighbors_pmt where neighbor_name = ? AND dev_num =  " & int_dev & " order by neigh_index ", Connection)
        cmd_test.Parameters.AddWithValue("@neighbor_name", If(strNeighName, ""))
        rdr_test = cmd_test.ExecuteReader()
        If rdr_test.HasRows = False Then
            import_check = True
            rdr_test.Close()
            Exit Function
        Else
            While rdr_test.Read()
                cmd_test = New OleDbCommand("SELECT term_name from from_matchconditions_pmt where policy_name = ? AND dev_num = " & int_dev & " order by match_index ", Connection)
                cmd_test.Parameters.AddWithValue("@policy_name", rdr_test(0))
                rdr_testsub = cmd_test.ExecuteReader()
                If rdr_testsub.HasRows = False Then
                    import_check = True
                    rdr_testsub.Close()
                    rdr_test.Close()
                    Exit Function
                Else
                    While rdr_testsub.Read()
                        cmd_test = New OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & int_dev & " order by match_index ", Connection)
                        cmd_test.Parameters.AddWithValue("@policy_name", rdr_test(0))
                        cmd_test.Parameters.AddWithValue("@term_name", rdr_testsub(0))
                        rdr_testsubsub = cmd_test.ExecuteReader()
                        check = True
                        While rdr_testsubsub.Read()
                            ' Every protocol row of the term must be "rip", or the term is passed
                            ' over and the next one is tried.
                            If (rdr_testsubsub(0)) <> "rip" Then
                                check = False
                                Exit While
                            End If
                        End While
                        rdr_testsubsub.Close()
                        If check = True Then
                            cmd_test = New OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & int_dev & " order by actions_index ", Connection)
                            cmd_test.Parameters.AddWithValue("@policy_name", rdr_test(0))
                            cmd_test.Parameters.AddWithValue("@term_name", rdr_testsub(0))
                            rdr_testsubsub = cmd_test.ExecuteReader()
                            If rdr_testsubsub.HasRows = True Then
                                rdr_testsubsub.Read()
                                ' The action is compared through ToString. Only the lowest
                                ' actions_index row counts, and an unrecognized action leaves the
                                ' default False.
                                If rdr_testsubsub(0).ToString() = "accept" Then
                                    import_check = True
                                ElseIf rdr_testsubsub(0).ToString() = "reject" Then
                                    import_check = False
                                End If
                            Else
                                import_check = True
                            End If
                            rdr_testsubsub.Close()
                            Exit While
                        End If
                    End While
                    rdr_testsub.Close()
                    ' A deciding term also ends the outer loop, so later import policies for the
                    ' neighbor are ignored.
                    If check = True Then
                        Exit While
                    End If
                End If
            End While
            rdr_test.Close()
        End If
    End Function

End Module
