' Deletes a node from the simulated device's text configuration and resets the matching database
' tables. delete_config streams the working file jconfig_tmp1.jcf into jconfig_tmp.jcf while
' reading jconfig_def.jcf in step, so that lines inside the deleted block are replaced by the
' default file's lines. It then copies the result back over jconfig_tmp1.jcf and empties
' config_stmt.txt. After the rewrite pass it calls a table reset routine, and
' procto_removetablecontent_fordeletestatement chooses among the private procto_ routines by path
' and banner. Most of those routines look up the device number of system_device and run delete or
' update statements over the shared Connection.
Partial Module modsim

#Region "deleteconfignode"
    ''' <summary>
    ''' search_string is the space-separated path of the node to delete. With banner "[edit]" it is
    ''' not used in the file pass, and the whole block of the current system_device is rewritten
    ''' from the defaults.
    ''' </summary>
    Public Sub delete_config(ByVal search_string As String, ByVal banner As String)
        Dim search_string_strings() As String
        Dim tempstring1 As String
        Dim name_stack As String
        Dim key_string As String
        name_stack = ""
        search_string_strings = Split(search_string, " ")
        tempstring1 = system_device
        ' The device's block starts at a line exactly equal to "Begin <device>". Only a whole-line
        ' match starts the rewrite.
        tempstring1 = "Begin " & tempstring1

        Dim temp As String
        Dim temp_pair() As String
        Dim i, j, level As Integer
        Dim matching_string1 As String
        Dim outfile1, tempfile As Integer
        Dim outfile2 As Integer
        i = 0
        j = 0
        level = 0
        ' Each file gets a fresh number from FreeFile, and all three stay open until the rewrite
        ' pass ends. The same numbers are reused later for the copy-back.
        outfile1 = FreeFile()
        FileOpen(outfile1, App_path() & "\jconfig_def.jcf", OpenMode.Input)
        tempfile = FreeFile()
        FileOpen(tempfile, App_path() & "\jconfig_tmp1.jcf", OpenMode.Input)
        outfile2 = FreeFile()
        FileOpen(outfile2, App_path() & "\jconfig_tmp.jcf", OpenMode.Output)

        'outfile1 = file to have default handle output from
        'tempfile input file from which object is deleted
        'outfile2 = output file into which remaining is written to
        If banner = "[edit]" Then
            While Not EOF(tempfile)
                temp = LineInput(tempfile)
                ' The default file is read in lockstep with the working file, one line for each
                ' line. So inside a deleted block, line N of the output comes from line N of
                ' jconfig_def.jcf, and both files must keep the same layout up to the end of that
                ' block. The working file may run on past the end of the default file.
                If Not EOF(outfile1) Then matching_string1 = LineInput(outfile1)
                If temp = tempstring1 Then
                    config_modified = True
                    ' i counts Begin lines and j counts End lines. They start at 1 and 0, counting
                    ' the device's own Begin.
                    i = i + 1
                    PrintLine(outfile2, temp)
                    ' This inner loop stops at the end of either file.
                    While ((Not EOF(tempfile)) And (Not EOF(outfile1)))
                        temp = LineInput(tempfile)
                        matching_string1 = LineInput(outfile1)
                        ' InStr returns a position, so any nonzero value counts as True. A line
                        ' containing "Begin" anywhere is treated as an opener, and Begin is tested
                        ' before End.
                        If InStr(temp, "Begin") Then
                            ' The loop stops only when the End count has caught up with the Begin
                            ' count. For example: device Begin (i=1), child Begin (i=2), child End
                            ' (j=1), device End (j=2). The next Begin or End line then sees i=j=2,
                            ' is written, and ends the loop.
                            If i = j Then
                                PrintLine(outfile2, temp)
                                Exit While
                            End If
                            ' Begin lines inside the block are kept from the working file, so
                            ' nested block headers survive while everything else comes from the
                            ' defaults.
                            PrintLine(outfile2, temp)
                            i = i + 1
                        ElseIf InStr(temp, "End") Then
                            If i = j Then
                                ' End lines and plain lines are taken from the default file's line
                                ' at the same position, not from the working file.
                                PrintLine(outfile2, matching_string1)
                                Exit While
                            End If
                            PrintLine(outfile2, matching_string1)
                            j = j + 1
                        Else
                            If (InStr(temp, "Begin") = 0) And (InStr(temp, "End") = 0) Then
                                PrintLine(outfile2, matching_string1)
                            End If
                        End If
                    End While

                Else
                    ' Lines outside the device block are copied unchanged.
                    PrintLine(outfile2, temp)
                End If

            End While
            ' Called once after the whole file has been read, whether or not the device's block
            ' was found.
            procto_removetablecontent_fordeletestatement1()
        Else
            ' For any other banner, only the node named by search_string inside the device's block
            ' is reset, and every other line is copied.
            While Not EOF(tempfile)
                temp = LineInput(tempfile)
                If Not EOF(outfile1) Then matching_string1 = LineInput(outfile1)

                If temp = tempstring1 Then
                    PrintLine(outfile2, temp)
                    ' Unlike the [edit] branch, this loop runs to the end of the working file, so
                    ' the device block and every line after it pass through here.
                    While Not EOF(tempfile)
                        temp = LineInput(tempfile)
                        If Not EOF(outfile1) Then matching_string1 = LineInput(outfile1)
                        If InStr(temp, "Begin") Then
                            ' Split leaves "Begin" at index 0 and the block's name words after it.
                            ' The key is those words, prefixed by name_stack once an ancestor on
                            ' the search path has matched.
                            temp_pair = Split(Trim(temp), " ")
                            If name_stack = "" Then
                                key_string = temp_pair(1)
                                For k = 2 To UBound(temp_pair)
                                    key_string = key_string & " " & temp_pair(k)
                                Next
                            Else
                                key_string = name_stack
                                For k = 1 To UBound(temp_pair)
                                    key_string = key_string & " " & temp_pair(k)
                                Next
                            End If
                            'this subpart is found so resume writing skip only if subpart is a list and then found additional subparts
                            If ((InStr(search_string & " ", key_string & " ")) And (level = 0)) Then
                                name_stack = key_string
                                ' The comparison ignores case. An exact match starts the reset,
                                ' while a partial match is an ancestor to descend into.
                                If (StrComp(search_string, key_string, CompareMethod.Text) = 0) Then
                                    i = i + 1
                                    PrintLine(outfile2, temp)
                                    ' This loop reads both files with no end-of-file check. The
                                    ' default file must have at least as many lines as the working
                                    ' file up to the block's close, or LineInput fails past the
                                    ' end.
                                    While True
                                        temp = LineInput(tempfile)
                                        matching_string1 = LineInput(outfile1)
                                        If InStr(temp, "Begin") Then
                                            If i = j Then
                                                PrintLine(outfile2, temp)
                                                Exit While
                                            Else
                                                PrintLine(outfile2, temp)
                                                i = i + 1
                                            End If
                                        ElseIf InStr(temp, "End") Then
                                            If i = j Then
                                                PrintLine(outfile2, matching_string1)
                                                Exit While
                                            Else
                                                PrintLine(outfile2, matching_string1)
                                                j = j + 1
                                            End If
                                        Else
                                            If (InStr(temp, "Begin") = 0) And (InStr(temp, "End") = 0) Then
                                                PrintLine(outfile2, matching_string1)
                                            End If
                                        End If
                                    End While
                                Else
                                    ' An on-path ancestor is written unchanged, and the search
                                    ' continues inside it.
                                    PrintLine(outfile2, temp)
                                End If
                            Else
                                ' An off-path block is written unchanged. level tracks how deep
                                ' the scan is inside it, so no Begin within it can match.
                                PrintLine(outfile2, temp)
                                level = level + 1
                            End If

                        ElseIf InStr(temp, "End") Then
                            ' Each End line lowers level, bringing the scan back toward the
                            ' on-path blocks.
                            level = level - 1
                            PrintLine(outfile2, temp)
                        Else
                            PrintLine(outfile2, temp)
                        End If
                    End While
                    ' Runs once the working file has been read to its end, and only when the
                    ' device's Begin line was found.
                    procto_removetablecontent_fordeletestatement(search_string, banner)
                Else
                    PrintLine(outfile2, temp)
                End If
            End While
        End If
        ' The files are closed before their numbers are reused to reopen them for the copy-back.
        FileClose(tempfile)
        FileClose(outfile2)
        FileClose(outfile1)
        'moving result to default config i.e jconfig common file 
        FileOpen(tempfile, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        FileOpen(outfile2, App_path() & "\jconfig_tmp1.jcf", OpenMode.Output)
        While Not EOF(tempfile)
            temp = LineInput(tempfile)
            PrintLine(outfile2, temp)
        End While
        FileClose(tempfile)
        FileClose(outfile2)
        ' Opening for Output and closing at once leaves config_stmt.txt empty.
        FileOpen(tempfile, App_path() & "\config_stmt.txt", OpenMode.Output)
        FileClose(tempfile)
    End Sub
    ''' <summary>
    ''' The branches are tried in order, and the first that holds wins. Most top-level names need
    ''' their own banner, "policy-options" needs only the exact path, and "firewall" matches
    ''' anywhere in the path. Everything else, including deeper paths, goes to
    ''' procto_settableto_defconf.
    ''' </summary>
    Private Sub procto_removetablecontent_fordeletestatement(ByVal search_string As String, ByVal banner As String)
        If search_string = "system" And banner = "[edit system]" Then
            procto_setdefdeviceconf()
        ElseIf search_string = "interfaces" And banner = "[edit interfaces]" Then
            procto_setinterfaceconftodef(search_string, banner)
        ElseIf search_string = "policy-options" Then
            'All information of this configuration phrase is to be deleted if command given is delete policy-options
            procto_setpolicyoptionstodef()
        ElseIf (search_string = "protocols") And (banner = "[edit protocols]") Then
            'still help verbiage mpls & bgp not considered
            If dev_used_ind = 1 Then
                procto_setrouterprotocolstodef()
            ElseIf dev_used_ind = 2 Then
                procto_setswitchprotocolstodef()
            End If
            'just saying no admin group or services list
        ElseIf InStr(search_string, "firewall") > 0 Then
            procto_setacltodefvalues()
        ElseIf search_string = "security" And banner = "[edit security]" Then
            procto_setnattablestodef()
        ElseIf search_string = "vlans" And banner = "[edit vlans]" Then
            procto_setvlantablestodef()
        ElseIf search_string = "poe" And banner = "[edit poe]" Then
            procto_setpoetablestodef()
        Else
            procto_settableto_defconf(search_string)
        End If
    End Sub
    ''' <summary>
    ''' Removes the device's VLAN and VSTP rows. The VLAN tables key the device by dev_ref, and the
    ''' VSTP tables key it by dev_num.
    ''' </summary>
    Private Sub procto_setvlantablestodef()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)
        ' The device number is concatenated into the SQL text rather than passed as a parameter.
        tempcomm = New OleDb.OleDbCommand("delete * from vlan_details_temp where dev_ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from vlan_interfacedet_temp where dev_ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' PoE settings rows are deleted, but the per-interface rows are kept and reset to enabled,
    ''' zero maximum power and priority 'UA', so each interface still has a row.
    ''' </summary>
    Private Sub procto_setpoetablestodef()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)
        tempcomm = New OleDb.OleDbCommand("delete * from poe_details_temp where dev_ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("update poe_intdetails_temp set int_status=true, max_power=0, priority='UA' where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Clears all five NAT tables (source and destination pools and rules, plus static NAT) for the
    ''' device, each keyed by ref.
    ''' </summary>
    Private Sub procto_setnattablestodef()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)
        tempcomm = New OleDb.OleDbCommand("delete * from sourcenatpool_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from sourcenat_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from destnatpool_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from destnat_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from staticnat_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Both ACL tables are keyed by ref and are cleared for the device.
    ''' </summary>
    Private Sub procto_setacltodefvalues()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)
        tempcomm = New OleDb.OleDbCommand("delete * from ACL_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from ACLfilterinout_temp where ref=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Clears the tables that the rip, bgp and mpls branches of procto_settableto_defconf clear,
    ''' plus area_temp and both OSPF tables. Here every table is matched directly by dev_num.
    ''' </summary>
    Private Sub procto_setrouterprotocolstodef()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)
        tempcomm = New OleDb.OleDbCommand("delete * from gropus_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from area_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from OSPF_interfaces_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from OSPF_neighbors_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' STP interface rows are deleted, while the device's stp_details_temp row is reset in place:
    ''' timers 0, bridge priority 32768, not root, STP off. The VSTP rows are then removed.
    ''' </summary>
    Private Sub procto_setswitchprotocolstodef()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand
        dev_num = function_toretdevicenumber(system_device)
        tempcomm = New OleDb.OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Clears the device's from, to and then rows across the three policy tables.
    ''' </summary>
    Private Sub procto_setpolicyoptionstodef()
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand
        dev_num = function_toretdevicenumber(system_device)
        tempcomm = New OleDb.OleDbCommand("delete * from from_matchconditions_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete * from to_matchconditions_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
        tempcomm = New OleDb.OleDbCommand("delete  from then_actions_temp where dev_num=" & dev_num, Connection)
        tempcomm.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' With a second word in the path, as in "interfaces &lt;name&gt;", only that interface_name
    ''' row is reset; otherwise every interface row of the device is reset. The marker is 'UA' when
    ''' dev_used_ind is 1 and 'NA' when it is 2. Any other value leaves the rows unchanged.
    ''' </summary>
    Private Sub procto_setinterfaceconftodef(ByVal search_string As String, ByVal banner As String)
        Dim tempcomm As OleDb.OleDbCommand
        Dim dev_num As Integer
        Dim strings() As String
        strings = Split(search_string, " ")
        dev_num = function_toretdevicenumber(system_device)
        If UBound(strings) > 0 Then
            If dev_used_ind = 1 Then
                tempcomm = New OleDb.OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & dev_num & " and interface_name=?", Connection)
                ' OleDb binds parameters by position, so this single value fills the one "?" in
                ' the statement.
                tempcomm.Parameters.AddWithValue("@interface_name", strings(1))
                tempcomm.ExecuteNonQuery()
            ElseIf dev_used_ind = 2 Then
                tempcomm = New OleDb.OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & dev_num & " and interface_name=?", Connection)
                tempcomm.Parameters.AddWithValue("@interface_name", strings(1))
                tempcomm.ExecuteNonQuery()
            End If
        Else
            If dev_used_ind = 1 Then
                tempcomm = New OleDb.OleDbCommand("update interface_details_temp set interface_ip='UA' , interface_mask='UA' where dev_num=" & dev_num, Connection)
                tempcomm.ExecuteNonQuery()
            ElseIf dev_used_ind = 2 Then
                tempcomm = New OleDb.OleDbCommand("update interface_details_temp set interface_ip='NA' , interface_mask='NA' where dev_num=" & dev_num, Connection)
                tempcomm.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds user_System_devices_map from dev_names, putting column 1 of each row into both
    ''' columns. It then makes the first row the current system and user device.
    ''' </summary>
    Private Sub procto_setdefdeviceconf()
        Dim tempcomm As OleDb.OleDbCommand
        Dim comm_set As OleDb.OleDbDataReader
        Dim i As Integer
        ' Clears every row of the first dimension.
        For i = 0 To UBound(user_System_devices_map)
            user_System_devices_map(i, 0) = ""
            user_System_devices_map(i, 1) = ""
        Next
        ' dev_names must not have more rows than the map's first dimension, or the index goes out
        ' of range. With no rows, both current device names become empty strings.
        tempcomm = New OleDb.OleDbCommand("select * from dev_names", Connection)
        comm_set = tempcomm.ExecuteReader()
        i = 0
        While comm_set.Read()
            user_System_devices_map(i, 0) = CStr(comm_set.Item(1))
            user_System_devices_map(i, 1) = CStr(comm_set.Item(1))
            i = i + 1
        End While
        comm_set.Close()
        system_device = user_System_devices_map(0, 0)
        user_device = user_System_devices_map(0, 1)

    End Sub
    ''' <summary>
    ''' Resets only the tables for the sub-node named in the path. The tests run in order, the first
    ''' match wins, and a path matching none changes nothing.
    ''' </summary>
    Private Sub procto_settableto_defconf(ByVal search_string As String)
        Dim dev_num As Integer
        Dim tempcomm As OleDb.OleDbCommand

        dev_num = function_toretdevicenumber(system_device)
        ' Matches "rip" only as a whole word of the path, so "description" does not.
        If InStr(" " & search_string & " ", " rip ") > 0 Then
            tempcomm = New OleDb.OleDbCommand("delete * from gropus_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
            tempcomm = New OleDb.OleDbCommand("delete * from neighbors_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf InStr(search_string, "bgp") > 0 Then
            tempcomm = New OleDb.OleDbCommand("delete * from BGP_details_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
            tempcomm = New OleDb.OleDbCommand("delete * from BGP_negdetails_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf InStr(search_string, "ospf") > 0 Then
            ' An OSPF interface's ref is its area's area_index and a neighbor's ref is its
            ' interface's ospf_index, so the device's rows are found through area_temp.
            tempcomm = New OleDb.OleDbCommand("delete * from OSPF_neighbors_temp where ref in (select ospf_index from OSPF_interfaces_temp where ref in (select area_index from area_temp where dev_num=?))", Connection)
            tempcomm.Parameters.AddWithValue("?", dev_num)
            tempcomm.ExecuteNonQuery()
            ' Runs after the neighbor delete, because that delete finds its rows through these
            ' interface rows. area_temp rows are left in place.
            tempcomm = New OleDb.OleDbCommand("delete * from OSPF_interfaces_temp where ref in (select area_index from area_temp where dev_num=?)", Connection)
            tempcomm.Parameters.AddWithValue("?", dev_num)
            tempcomm.ExecuteNonQuery()
        ElseIf (InStr(search_string, "mpls") > 0) Or (InStr(search_string, "ldp") > 0) Then
            tempcomm = New OleDb.OleDbCommand("delete * from MPLS_det_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf InStr(search_string, "destination") > 0 Then
            tempcomm = New OleDb.OleDbCommand("delete * from destnatpool_temp where ref=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
            tempcomm = New OleDb.OleDbCommand("delete * from destnat_temp where ref=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf InStr(search_string, "source") > 0 Then
            tempcomm = New OleDb.OleDbCommand("delete * from sourcenat_temp where ref=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf InStr(search_string, "nat static") > 0 Then
            tempcomm = New OleDb.OleDbCommand("delete * from staticnat_temp where ref=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf (InStr(search_string, "stp") > 0) And (InStr(search_string, "vstp") = 0) Then
            ' The STP settings row is reset in place with the same values
            ' procto_setswitchprotocolstodef uses, and only the interface rows are deleted.
            tempcomm = New OleDb.OleDbCommand("update stp_details_temp set hello_time=0 ,forward_delay=0, max_age=0, bridge_priority=32768, root_switch=false, stp_status=false where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
            tempcomm = New OleDb.OleDbCommand("delete * from stp_interfacedet_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        ElseIf InStr(search_string, "vstp") > 0 Then
            tempcomm = New OleDb.OleDbCommand("delete * from vstp_details_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
            tempcomm = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp where dev_num=" & dev_num, Connection)
            tempcomm.ExecuteNonQuery()
        End If

    End Sub
#End Region
End Module
