' Keeps the simulator's OleDb tables and its configuration-mode prompt in step with the commands
' typed. It deletes or resets one device's rows in the _temp tables, empties the VLAN, PoE, STP
' and VSTP tables outright, and rebuilds the Device table from Device_def or devmodel_info.
' edit_check joins the current bracketed cmd_banner path with the typed words and rebuilds the
' banner from commands() when statementpath_check accepts the path. exit_quit_check either returns
' to operational mode or asks exit_findbanner for the nearest enclosing banner already printed in
' txtconsole. export_check walks from a next-hop IP through interface group, export policy, terms
' and actions in the _pmt tables. All SQL runs on the shared connection con, which must already be
' open, and the delete-statement cleanup branches on dev_used_ind, which fetch_devicedet sets.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets one feature's _temp rows for the current device, choosing the feature by keywords in
    ''' search_string. Most branches delete rows. The plain STP branch instead rewrites the device's
    ''' stp_details_temp row to defaults (priority 32768, timers 0, not root, disabled), so that row
    ''' survives while its interface rows are removed.
    ''' </summary>
    Private Sub procto_settableto_defconf(ByVal search_string As String)
        Dim dev_num As Integer
        ' Every statement below is limited to this number, either as dev_num or, for the ref-keyed
        ' tables, as ref.
        dev_num = function_toretdevicenumber(system_device) 'devnum variable created
        ' "rip" is matched as a whole word, so "description" does not; the other keywords are
        ' matched as substrings. Only the first matching branch runs, so branch order decides
        ' which tables are cleared.
        If InStr(" " & search_string & " ", " rip ") > 0 Then
            Dim del_brp6 As New OleDbCommand("delete * from gropus_temp where dev_num=" & dev_num, con)
            del_brp6.ExecuteNonQuery()
            Dim del_crp6 As New OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_num, con)
            del_crp6.ExecuteNonQuery()
        ElseIf InStr(search_string, "bgp") > 0 Then
            Dim del_nbrp6 As New OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_num, con)
            del_nbrp6.ExecuteNonQuery()
            Dim del_ncrp6 As New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_num, con)
            del_ncrp6.ExecuteNonQuery()
        ElseIf InStr(search_string, "ospf") > 0 Then
            ' NAT tables are keyed by ref, the others by dev_num. An OSPF interface's ref is its
            ' area's area_index and a neighbor's ref is its interface's ospf_index, so the device's
            ' rows are found through area_temp.
            Dim del_onrp6 As New OleDbCommand("delete * from OSPF_neighbors_temp where ref in (select ospf_index from OSPF_interfaces_temp where ref in (select area_index from area_temp where dev_num=?))", con)
            ' OleDb parameters are positional, so the name is only a label and the single ? in the
            ' query receives this value.
            del_onrp6.Parameters.AddWithValue("@dev_num", dev_num)
            del_onrp6.ExecuteNonQuery()
            ' Neighbors are deleted first because their query finds its rows through
            ' OSPF_interfaces_temp; deleting the interfaces first would leave those neighbor rows
            ' unmatched.
            Dim del_ocpr6 As New OleDbCommand("delete * from OSPF_interfaces_temp where ref in (select area_index from area_temp where dev_num=?)", con)
            del_ocpr6.Parameters.AddWithValue("@dev_num", dev_num)
            del_ocpr6.ExecuteNonQuery()
        ElseIf InStr(search_string, "mpls") > 0 Or InStr(search_string, "ldp") > 0 Then
            Dim del_mpcp6 As New OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_num, con)
            del_mpcp6.ExecuteNonQuery()
        ElseIf InStr(search_string, "destination") > 0 Then
            Dim del_dstp As New OleDbCommand("delete * from destnatpool_temp where ref=" & dev_num, con)
            del_dstp.ExecuteNonQuery()
            Dim del_dst As New OleDbCommand("delete * from destnat_temp where ref=" & dev_num, con)
            del_dst.ExecuteNonQuery()
        ElseIf InStr(search_string, "source") > 0 Then
            Dim del_sc As New OleDbCommand("delete * from sourcenat_temp where ref=" & dev_num, con)
            del_sc.ExecuteNonQuery()
        ElseIf InStr(search_string, "nat static") > 0 Then
            Dim del_static As New OleDbCommand("delete * from staticnat_temp where ref=" & dev_num, con)
            del_static.ExecuteNonQuery()
        ElseIf InStr(search_string, "stp") > 0 And InStr(search_string, "vstp") = 0 Then
            Dim update_intetdet As New OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_num, con)
            update_intetdet.ExecuteNonQuery()
            Dim del_vstp As New OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_num, con)
            del_vstp.ExecuteNonQuery()
        ElseIf InStr(search_string, "vstp") > 0 Then
            Dim del_vstdet As New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
            del_vstdet.ExecuteNonQuery()
            Dim del_vstp As New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
            del_vstp.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Clears or blanks the per-device _temp tables of one family, chosen by dev_used_ind. A value
    ''' of 1 covers routing, policy, IPv6, ACL and NAT tables and marks interface addresses 'UA'. A
    ''' value of 2 covers VLAN, PoE, STP and VSTP tables and marks interface addresses 'NA'. Any
    ''' other value changes nothing.
    ''' </summary>
    Private Sub procto_removetablecontent_fordeletestatement1()
        Dim dev_num As Integer
        dev_num = function_toretdevicenumber(system_device)
        If dev_used_ind = 1 Then
            Dim strdel As New OleDbCommand("delete * from static_routes_temp where dev_num=" & dev_num, con)
            strdel.ExecuteNonQuery()
            Dim strup_int As New OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & dev_num, con)
            strup_int.ExecuteNonQuery()
            Dim del_frmmt As New OleDbCommand("delete * from from_matchconditions_temp where dev_num=" & dev_num, con)
            del_frmmt.ExecuteNonQuery()
            Dim del_last As New OleDbCommand("delete * from to_matchconditions_temp where dev_num=" & dev_num, con)
            del_last.ExecuteNonQuery()
            Dim del_act As New OleDbCommand("delete  from then_actions_temp where dev_num=" & dev_num, con)
            del_act.ExecuteNonQuery()
            Dim del_brp6 As New OleDbCommand("delete * from gropus_temp where dev_num=" & dev_num, con)
            del_brp6.ExecuteNonQuery()
            Dim del_rp6 As New OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_num, con)
            del_rp6.ExecuteNonQuery()
            Dim del_area As New OleDbCommand("delete * from area_temp where dev_num=" & dev_num, con)
            del_area.ExecuteNonQuery()
            ' Unlike procto_settableto_defconf, these two OSPF deletes match ref to the device
            ' number directly rather than through area_temp, so removing area_temp rows first does
            ' not change what they delete.
            Dim del_ocpr6 As New OleDbCommand("delete * from OSPF_interfaces_temp where ref=" & dev_num, con)
            del_ocpr6.ExecuteNonQuery()
            Dim del_onrp6 As New OleDbCommand("delete * from OSPF_neighbors_temp where ref=" & dev_num, con)
            del_onrp6.ExecuteNonQuery()
            Dim del_dbrp6 As New OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_num, con)
            del_dbrp6.ExecuteNonQuery()
            Dim del_drp6 As New OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_num, con)
            del_drp6.ExecuteNonQuery()
            Dim del_mpcp6 As New OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_num, con)
            del_mpcp6.ExecuteNonQuery()
            Dim del_ints As New OleDbCommand("delete * from interface_holdtime_temp where dev_num=" & dev_num, con)
            del_ints.ExecuteNonQuery()
            Dim del_protr As New OleDbCommand("delete * from IPV6_Info_temp where ref=" & dev_num, con)
            del_protr.ExecuteNonQuery()
            Dim del_acl As New OleDbCommand("delete * from ACL_temp where ref=" & dev_num, con)
            del_acl.ExecuteNonQuery()
            Dim del_aclfil As New OleDbCommand("delete * from ACLfilterinout_temp where ref=" & dev_num, con)
            del_aclfil.ExecuteNonQuery()
            Dim del_snp As New OleDbCommand("delete * from sourcenatpool_temp where ref=" & dev_num, con)
            del_snp.ExecuteNonQuery()
            Dim del_sn As New OleDbCommand("delete * from sourcenat_temp where ref=" & dev_num, con)
            del_sn.ExecuteNonQuery()
            Dim del_dstp As New OleDbCommand("delete * from destnatpool_temp where ref=" & dev_num, con)
            del_dstp.ExecuteNonQuery()
            Dim del_dst As New OleDbCommand("delete * from destnat_temp where ref=" & dev_num, con)
            del_dst.ExecuteNonQuery()
            Dim del_static As New OleDbCommand("delete * from staticnat_temp where ref=" & dev_num, con)
            del_static.ExecuteNonQuery()
        ElseIf dev_used_ind = 2 Then
            Dim update_intetdet As New OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & dev_num, con)
            update_intetdet.ExecuteNonQuery()
            Dim del_vlan_temp1 As New OleDbCommand("delete * from vlan_details_temp where dev_ref=" & dev_num, con)
            del_vlan_temp1.ExecuteNonQuery()
            Dim del_vlanint_temp1 As New OleDbCommand("delete * from vlan_interfacedet_temp where dev_ref=" & dev_num, con)
            del_vlanint_temp1.ExecuteNonQuery()
            Dim del_poedet As New OleDbCommand("delete * from poe_details_temp where dev_ref=" & dev_num, con)
            del_poedet.ExecuteNonQuery()
            ' PoE interface rows are kept and reset (status on, power 0, priority 'UA') rather
            ' than deleted, as is the STP details row below.
            Dim update_poedet As New OleDbCommand("update poe_intdetails_temp set int_status=true, max_power=0, priority='UA' where dev_num=" & dev_num, con)
            update_poedet.ExecuteNonQuery()
            Dim del_stp As New OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_num, con)
            del_stp.ExecuteNonQuery()
            Dim update_intetdet1 As New OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_num, con)
            update_intetdet1.ExecuteNonQuery()
            Dim del_vstdet As New OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, con)
            del_vstdet.ExecuteNonQuery()
            Dim del_vstp As New OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, con)
            del_vstp.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Empties the VLAN, PoE, STP and VSTP tables in both their _temp and _pmt forms for every
    ''' device, with no dev_num filter. Unlike the per-device reset, stp_details rows are removed
    ''' here rather than reset to defaults, and poe_intdetails_temp is not touched.
    ''' </summary>
    Private Sub delete_table_entry()
        Dim del_vlan_temp1 As New OleDbCommand("delete * from vlan_details_temp", con)
        del_vlan_temp1.ExecuteNonQuery()
        Dim del_vlan_pmt1 As New OleDbCommand("delete * from vlan_details_pmt", con)
        del_vlan_pmt1.ExecuteNonQuery()
        Dim del_vlanint_temp1 As New OleDbCommand("delete * from vlan_interfacedet_temp", con)
        del_vlanint_temp1.ExecuteNonQuery()
        Dim del_vlanint_pmt1 As New OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        del_vlanint_pmt1.ExecuteNonQuery()
        Dim del_poedet_pmt1 As New OleDbCommand("delete * from poe_details_pmt", con)
        del_poedet_pmt1.ExecuteNonQuery()
        Dim del_poedet_temp1 As New OleDbCommand("delete * from poe_details_temp", con)
        del_poedet_temp1.ExecuteNonQuery()
        Dim del_stp_temp1 As New OleDbCommand("delete * from stp_details_temp", con)
        del_stp_temp1.ExecuteNonQuery()
        Dim del_stp_pmt1 As New OleDbCommand("delete * from stp_details_pmt", con)
        del_stp_pmt1.ExecuteNonQuery()
        Dim del_stpint_temp1 As New OleDbCommand("delete * from stp_interfacedet_temp", con)
        del_stpint_temp1.ExecuteNonQuery()
        Dim del_stpint_pmt1 As New OleDbCommand("delete * from stp_interfacedet_pmt", con)
        del_stpint_pmt1.ExecuteNonQuery()
        Dim del_vstdet As New OleDbCommand("delete * from vstp_details_temp", con)
        del_vstdet.ExecuteNonQuery()
        Dim del_vstdet_pmt1 As New OleDbCommand("delete * from vstp_details_pmt", con)
        del_vstdet_pmt1.ExecuteNonQuery()
        Dim del_vstpint_temp1 As New OleDbCommand("delete * from vstp_interfacedet_temp", con)
        del_vstpint_temp1.ExecuteNonQuery()
        Dim del_vstpint_pmt1 As New OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        del_vstpint_pmt1.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Turns an "edit ..." command into a full path from the top level, sets configuration mode and
    ''' updates cmd_banner to show the new level. cmd_response is cleared on every call.
    ''' </summary>
    Sub edit_check(ByVal cmd_typed As String)
        Dim i As Integer
        Dim cmds() As String
        Dim newcmds() As String
        Dim additional_cmd As String = ""
        cmd_response = ""
        Dim ban_temp As String = ""
        ' Strips the brackets, so "[edit protocols]" becomes "edit protocols". The banner must be
        ' at least two characters long, since a shorter one gives Left or Right a negative length
        ' and throws.
        ban_temp = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)

        newcmds = Split(Microsoft.VisualBasic.Right(ban_temp, Len(ban_temp) - 1), " ")
        ' The words after the leading "edit" form the current path. For "[edit]" there are none,
        ' and additional_cmd stays empty.
        If UBound(newcmds) > 0 Then
            additional_cmd = newcmds(1)
            For i = 2 To UBound(newcmds)
                additional_cmd = additional_cmd & " " & newcmds(i)
            Next
        End If
        cmds = Split(cmd_typed, " ")
        ' The typed "edit" (cmds(0)) is dropped and the remaining words are appended to the
        ' current path. With banner "[edit protocols]" and input "edit ospf area 0", the result is
        ' "protocols ospf area 0", which then becomes "edit protocols ospf area 0".
        If UBound(cmds) > 0 Then
            If additional_cmd = "" Then
                cmd_typed = cmds(1)
                For i = 2 To UBound(cmds)
                    cmd_typed = cmd_typed & " " & cmds(i)
                Next
            Else
                cmd_typed = additional_cmd
                For i = 1 To UBound(cmds)
                    cmd_typed = cmd_typed & " " & cmds(i)
                Next
            End If

        End If


        cmd_typed = "edit " & cmd_typed
        ' Mode is set to "cm" before the path check, whatever its outcome.
        mode = "cm"

        ' On success, the banner is rebuilt from the non-empty entries of commands(0) to
        ' commands(9), giving for example "[edit protocols ospf]".
        If statementpath_check(cmd_typed) Then
            cmd_banner = "[edit"
            For i = 0 To 9
                If commands(i) <> "" Then
                    cmd_banner = cmd_banner & " " & commands(i)
                End If
            Next
            cmd_banner = cmd_banner & "]"
        Else
            ' On failure, cmd_banner_backup is restored only when up_config is set. The flag is
            ' then cleared, so the backup is applied once.
            If up_config = True Then
                cmd_banner = cmd_banner_backup
                up_config = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Finds the banner above cmd_banner that already appears in the console. Each pass drops one
    ''' more trailing word: for "[edit protocols ospf area 0]", the first candidate is "[edit
    ''' protocols ospf area]", then "[edit protocols ospf]", and so on. Console paragraphs are
    ''' scanned from newest to oldest, and the first hit is returned.
    ''' </summary>
    Private Function exit_findbanner(ByVal cmd_banner As String) As String 'changes banner on exit 
        Dim str_new As String
        Dim edit_array() As String
        Dim temp_str As String = ""
        Dim k As Integer
        Dim l As Integer = 1
        Dim cut_str As String = ""
        str_new = Microsoft.VisualBasic.Left(cmd_banner, Len(cmd_banner) - 1)
        str_new = Microsoft.VisualBasic.Right(str_new, Len(str_new) - 1)
        edit_array = Split(str_new, " ")
        Dim z As Integer = 1
start:
        l = z
        str_new = "edit"
        For k = 1 To UBound(edit_array) - l
            str_new = str_new & " " & edit_array(k)
        Next
        str_new = "[" & str_new & "]"
        ' Splitting the RTF on "\par" gives roughly one printed line per piece, still carrying any
        ' RTF control words. Pieces are trimmed before the exact comparison.
        Dim arr_ban() As String = Split(txtconsole.Rtf, "\par")

        For var As Integer = UBound(arr_ban) To 0 Step -1
            cut_str = arr_ban(var)
            cut_str = cut_str.Trim()
            If str_new = cut_str Then
                exit_findbanner = str_new
                Exit Function
            ElseIf InStr(arr_ban(var), "[") = 1 And InStrRev(arr_ban(var), "]") = Len(arr_ban(var)) Then
                Dim str_lft As String = Microsoft.VisualBasic.Left(str_new, Len(str_new) - 1)
                Dim str_rgt As String = Microsoft.VisualBasic.Right(str_lft, Len(str_lft) - 1)
                temp_str = Microsoft.VisualBasic.Left(arr_ban(var), Len(arr_ban(var)) - 1)
                temp_str = Microsoft.VisualBasic.Right(temp_str, Len(temp_str) - 1)
                If InStr(str_rgt, temp_str) Then
                    exit_findbanner = arr_ban(var)
                    Exit Function
                End If
            End If
        Next
        ' A candidate that has shrunk to "[edit]" without a hit is returned as the top level,
        ' which ends the loop. Otherwise one more word is dropped and the scan repeats.
        z = z + 1
        If str_new = "[edit]" Then Return str_new
        GoTo start
    End Function

    ''' <summary>
    ''' Handles "exit" and "exit configuration-mode". A bare exit at "[edit]" returns to operational
    ''' mode (prompt "&gt;", mode "om", banner cleared) and warns if config_modified is set. Below
    ''' the top level, a bare exit only moves the banner up through exit_findbanner. Input of three
    ''' or more words is rejected.
    ''' </summary>
    Sub exit_quit_check(ByVal cmd_typed As String)
        Dim exit_cmds() As String
        exit_cmds = Split(cmd_typed, " ")
        If UBound(exit_cmds) = 0 Then
            If cmd_banner = "[edit]" Then
                prompt = ">"
                mode = "om"
                If config_modified Then
                    cmd_status = "The configuration has been changed but not committed" & vbNewLine & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_banner = exit_findbanner(cmd_banner)
            End If
        ElseIf UBound(exit_cmds) = 1 Then
            ' The argument may be any prefix of "configuration-mode", such as "exit conf". A
            ' trailing space yields an empty second word, which InStr also reports at position 1,
            ' so it is treated the same. This branch leaves configuration mode from any level.
            If InStr("configuration-mode", exit_cmds(1)) = 1 Then
                cmd_typed = exit_cmds(0) & "configuration-mode"
                prompt = ">"
                mode = "om"
                If config_modified Then
                    cmd_status = "The configuration has been changed but not committed" & vbNewLine & "Exiting Configuration Mode"
                End If
                cmd_banner = ""
                cli_prompt = user_host & prompt
            Else
                cmd_status = "Command Not Found"
            End If
        Else
            cmd_status = "Command Not Found"
        End If
    End Sub
    ''' <summary>
    ''' Decides from the _pmt tables whether export toward a next hop is allowed for RIP. It finds
    ''' the group of the interface holding strNxtHopIP, then that group's export policies on
    ''' strNxtHopDev's device in groups_index order. It returns the action of the first term whose
    ''' protocol conditions are all "rip". A missing interface, policy or term list gives False. So
    ''' does finishing with no matching term, because the result is never set on that path.
    ''' </summary>
    Public Function export_check(ByVal strNxtHopIP As String, ByVal strNxtHopDev As String) As Boolean
        Dim objReader As OleDbDataReader
        Dim dev_num As Integer
        Dim group_name As String
        Dim bln_found As Boolean
        'Getting device number
        Dim comdev As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        ' LIKE treats % and _ in the device name as wildcards. The device must exist: with no row,
        ' Read returns False and reading Item throws.
        comdev.Parameters.AddWithValue("?", If(strNxtHopDev, ""))
        objReader = comdev.ExecuteReader()
        objReader.Read()
        dev_num = objReader.Item("dev_num")
        objReader.Close()

        ' The interface is looked up by IP alone across all devices, and only the first row's
        ' group is used.
        Dim comgroupname As New OleDbCommand("SELECT interface_details_pmt.interface_group FROM interface_details_pmt where interface_details_pmt.interface_ip = ? ", con)
        comgroupname.Parameters.AddWithValue("?", If(strNxtHopIP, ""))
        objReader = comgroupname.ExecuteReader()
        If Not objReader.HasRows Then
            export_check = False
            objReader.Close()
            Exit Function
        End If
        objReader.Read()
        group_name = objReader.Item(0)
        objReader.Close()
        Dim compolicyname As New OleDbCommand("SELECT export_policy from gropus_pmt where group_name = ? and dev_num =  " & dev_num & " order by groups_index ", con)
        compolicyname.Parameters.AddWithValue("?", group_name)
        objReader = compolicyname.ExecuteReader()
        If Not objReader.HasRows Then
            export_check = False
            objReader.Close()
            Exit Function
        End If
        Do While objReader.Read
            Dim comtermname As New OleDbCommand("SELECT  term_name from from_matchconditions_pmt where policy_name = ? and dev_num = " & dev_num & " order by match_index ", con)
            comtermname.Parameters.AddWithValue("?", objReader.Item(0).ToString())
            Dim objReader1 As OleDbDataReader
            objReader1 = comtermname.ExecuteReader
            ' A policy with no terms ends the whole check with False, without trying later
            ' policies.
            If Not objReader1.HasRows Then
                export_check = False
                objReader1.Close()
                objReader.Close()
                Exit Function
            End If
            Do While objReader1.Read
                Dim comproname As New OleDbCommand("SELECT protocol from from_matchconditions_pmt where policy_name = ? and term_name = ? and dev_num = " & dev_num & " order by match_index ", con)
                comproname.Parameters.AddWithValue("?", objReader.Item(0).ToString())
                comproname.Parameters.AddWithValue("?", objReader1.Item(0).ToString())
                Dim objReader_proto As OleDbDataReader
                objReader_proto = comproname.ExecuteReader
                ' bln_found starts True, so a term with no protocol rows also counts as matching.
                ' Any protocol other than "rip" clears it.
                bln_found = True
                Do While objReader_proto.Read
                    If objReader_proto.Item(0) <> "rip" Then
                        bln_found = False
                        Exit Do
                    End If
                Loop
                objReader_proto.Close()

                If bln_found Then
                    Dim comactionname As New OleDbCommand("SELECT flowcontrol_action from then_actions_pmt where policy_name = ? and term_name = ? and dev_num = " & dev_num & " order by actions_index ", con)
                    comactionname.Parameters.AddWithValue("?", objReader.Item(0).ToString())
                    comactionname.Parameters.AddWithValue("?", objReader1.Item(0).ToString())
                    objReader_proto = comactionname.ExecuteReader
                    ' A term with no action rows counts as accept. Only the first action is read.
                    ' A value other than accept or reject leaves the result at its default of
                    ' False.
                    If objReader_proto.HasRows Then
                        objReader_proto.Read()
                        If objReader_proto.Item(0) = "accept" Then
                            export_check = True
                        ElseIf objReader_proto.Item(0) = "reject" Then
                            export_check = False
                        End If
                    Else
                        export_check = True
                    End If

                    objReader_proto.Close()
                    Exit Do
                End If

            Loop
            objReader1.Close()
            ' If bln_found is still True here, a term was matched and decided, so the policy loop
            ' stops as well. The readers are nested, so each inner reader is closed before the
            ' outer one.
            If bln_found Then Exit Do
        Loop
        objReader.Close()
    End Function
    ''' <summary>
    ''' Rebuilds Device as a copy of Device_def, taking columns 0, 1 and 2 as Dev_Index, Dev_Cat and
    ''' Device_Name. It then finds the row named user_device and stores its Dev_Index in
    ''' dev_used_ind and its Dev_Cat in device_cat. If no row matches, both keep their previous
    ''' values.
    ''' </summary>
    Private Sub fetch_devicedet()
        Dim del_devices As New OleDbCommand("delete * from Device", con) 'cleans up the device table
        del_devices.ExecuteNonQuery()
        Dim fetch_devicedet As New OleDbCommand("select * from Device_def", con)
        Dim objReader As OleDbDataReader
        Dim dev_num As Integer
        Dim device_name As String
        Dim cate As String 'switch or router
        objReader = fetch_devicedet.ExecuteReader
        Do While objReader.Read()
            dev_num = objReader.Item(0)
            device_name = objReader.Item(2)
            cate = objReader.Item(1)
            Dim insert_devicedet As New OleDbCommand("INSERT INTO device (Dev_Index,Dev_Cat,Device_Name) VALUES (" & dev_num & ",?, ?)", con)
            insert_devicedet.Parameters.AddWithValue("?", cate)
            insert_devicedet.Parameters.AddWithValue("?", device_name)
            insert_devicedet.ExecuteNonQuery()
        Loop
        objReader.Close()
        ' select * relies on Device's column order putting Dev_Index first and Dev_Cat second.
        Dim fetch_devnumber As New OleDbCommand("select * from Device where Device_Name = ?", con)
        fetch_devnumber.Parameters.AddWithValue("?", If(user_device, ""))
        objReader = fetch_devnumber.ExecuteReader
        If objReader.HasRows Then
            objReader.Read()
            dev_used_ind = objReader.Item(0)
            device_cat = objReader.Item(1)
        End If
        objReader.Close()
    End Sub
    ''' <summary>
    ''' Adds one Device row per devmodel_info row without clearing the table first. The numeric
    ''' category goes into Dev_Index: 1 for the listed J-series and M-series models, 2 for the
    ''' listed EX models, 3 for "PC". Dev_Cat gets the model string and Device_Name gets column 1,
    ''' so Dev_Index can repeat across rows.
    ''' </summary>
    Private Sub fetchdevmodel_det()
        Dim devmo_det As String
        Dim comm_str As OleDbCommand
        Dim objreader_dev As OleDbDataReader
        Dim devcat As Integer
        ' This local device_cat hides the class-level field of the same name, so this method never
        ' changes the value fetch_devicedet sets.
        Dim device_cat As String
        comm_str = New OleDbCommand("select * from devmodel_info", con)
        objreader_dev = comm_str.ExecuteReader()
        While objreader_dev.Read()
            device_cat = objreader_dev.Item(1)
            devmo_det = objreader_dev.Item(2)
            ' Because devcat is declared outside the loop, a model matching none of the lists
            ' keeps the category of the previous row, or 0 on the first row.
            If devmo_det = "J2320" Or devmo_det = "J2350" Or devmo_det = "J4350" Or devmo_det = "J6350" Or devmo_det = "M7i" Or devmo_det = "M10i" Then
                devcat = 1
            ElseIf devmo_det = "PC" Then
                devcat = 3
            ElseIf devmo_det = "EX2200-24T-4G" Or devmo_det = "EX2200-24P-4G" Or devmo_det = "EX3200-24T" Or devmo_det = "EX3200-24P" Or devmo_det = "EX8200-48T" Or devmo_det = "EX8200-48T-ES" Or devmo_det = "EX8200-48F" Or devmo_det = "EX8200-48F-ES" Or devmo_det = "EX8200-48PL" Or devmo_det = "EX8200-48TL" Then
                devcat = 2
            End If
            comm_str = New OleDbCommand("insert into Device(Dev_Index,Dev_Cat,Device_Name) values(" & devcat & ",?,?)", con)
            comm_str.Parameters.AddWithValue("?", devmo_det)
            comm_str.Parameters.AddWithValue("?", device_cat)
            comm_str.ExecuteNonQuery()
        End While
        objreader_dev.Close()
    End Sub

End Class
