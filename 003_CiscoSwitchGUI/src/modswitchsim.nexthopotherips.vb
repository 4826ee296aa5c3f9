' Decides whether a route search can continue through a next-hop device, using neighbour and
' interface data read from the simulator's OLE DB tables. The table pair queried depends on the
' module-level src_prot flag: "r" picks the switch tables, "e" the EIGRP tables, and any other
' value the OSPF tables, which also carry area columns. condtocheck_defaultgateway checks whether
' the next hop's default gateway is a usable exit. function_toreturn_levels counts the eligible
' other interfaces on a next-hop device. fetch_otherips looks for a row that reaches the
' destination and, on a match, runs calculatepath and returns True. The methods share module-level
' state such as src_prot, next_hop_devid, nexthop_ip, defgateip_add and def_dev, so call order
' matters.
Partial Module modswitchsim

    'for OSPF
    ''' <summary>
    ''' True when the next-hop device's default gateway is assigned, not in used_ip, not on the
    ''' current or source device, belongs to a device other than current_dev1, is up, and is
    ''' routable.
    ''' </summary>
    Private Function condtocheck_defaultgateway(ByVal used_ip() As String, ByVal nexthop_dev As String, ByVal current_dev1 As String) As Boolean

        Dim i As Integer
        ' Each flag records one test on the gateway address; all of them are combined in the final
        ' If.
        Dim chknexthopip, chkcurrentuseip, chksourceuseip, dectointsts, chkrouteip As Boolean
        Dim tmpdt As New DataTable
        ' Reads the rows whose Config_Variable is 'default_gateway'; each device's gateway address
        ' sits in the column named after that device.
        Dim adp As New OleDb.OleDbDataAdapter(" SELECT * from " + swvblestbl + " where Config_Variable = 'default_gateway' ", Connection)
        Dim dr As OleDb.OleDbDataReader
        Dim cmdtopass As OleDb.OleDbCommand

        adp.Fill(tmpdt)
        Dim dc As DataColumn
        Dim dcr As DataRow

        ' Only the first row is examined, because the outer loop exits after its first pass.
        For Each dcr In tmpdt.Rows
            For Each dc In tmpdt.Columns
                ' The gateway address is kept in the column named after the next-hop device. Other
                ' columns are skipped.
                If dc.ColumnName <> nexthop_dev Then Continue For
                If dc.ColumnName = nexthop_dev Then

                    ' The gateway address goes into module-level defgateip_add, so it is still
                    ' available to other code after this function returns.
                    defgateip_add = dcr(dc)

                    ' The result starts at False and becomes True only when every check on this
                    ' column passes.
                    condtocheck_defaultgateway = False
                    chknexthopip = False
                End If

                ' Rejects a gateway address that the caller lists in used_ip as already taken.
                For i = 0 To UBound(used_ip)
                    If defgateip_add = used_ip(i) Then
                        chknexthopip = True
                        Exit For
                    End If
                Next

                chkcurrentuseip = False

                ' Rejects a gateway that is one of the current device's own interface addresses in
                ' current_dev_int.
                For i = 0 To UBound(current_dev_int)
                    If defgateip_add = current_dev_int(i) Then
                        chkcurrentuseip = True
                        Exit For
                    End If
                Next

                chksourceuseip = False

                ' Rejects a gateway that is one of the source device's interface addresses in
                ' source_dev_int.
                For i = 0 To UBound(source_dev_int)
                    If defgateip_add = source_dev_int(i) Then
                        chksourceuseip = True
                        Exit For
                    End If
                Next

                ' An "Unassigned" gateway (case-insensitive) skips the interface check, so
                ' dectointsts stays False and the final test fails.
                If StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0 Then
                    dectointsts = interfaceup_check(defgateip_add)
                End If

                ' Finds the device that owns the gateway address by joining devices to their IP
                ' rows; def_dev gets the first match's device name and is later compared with
                ' current_dev1.
                cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                                   + SwitchDeviceTable + "].[dev_name], [" _
                                                   + swiptbl + "].[ip] FROM " _
                                                   + SwitchDeviceTable + " INNER JOIN " _
                                                   + swiptbl + " ON [" _
                                                   + SwitchDeviceTable + "].[dev_no]=[" _
                                                   + swiptbl + "].[ref] where [" _
                                                   + swiptbl + "].[ip] = ? ", Connection)
                cmdtopass.Parameters.AddWithValue("?", If(defgateip_add, ""))
                dr = cmdtopass.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    def_dev = dr.Item(0)
                End If
                dr.Close()

                chkrouteip = False
                ' Lists the next-hop device's interfaces. route_subnetcal runs only for an
                ' interface whose next_hopip equals the gateway, is not "UA", and whose gateway is
                ' not "Unassigned". With no such row, chkrouteip stays False.
                cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                              + SwitchDeviceTable + "].[dev_name], [" _
                                              + swiptbl + "].[ip],[" _
                                              + swiptbl + "].[next_hopip] FROM " _
                                              + SwitchDeviceTable + " INNER JOIN " _
                                              + swiptbl + " ON [" _
                                              + SwitchDeviceTable + "].[dev_no]=[" _
                                              + swiptbl + "].[ref] where [" _
                                              + SwitchDeviceTable + "].[dev_name] = ? ", Connection)
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                dr = cmdtopass.ExecuteReader
                While dr.Read
                    If dr.Item(2) = defgateip_add And dr.Item(2) <> "UA" And StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0 Then
                        chkrouteip = route_subnetcal(defgateip_add)
                        Exit While
                    End If
                End While
                dr.Close()

                ' The gateway is usable only when it is assigned, unused, not on the current or
                ' source device, owned by a device other than current_dev1, up, and routable.
                If StrComp(defgateip_add, "Unassigned", vbTextCompare) <> 0 And chknexthopip = False And def_dev <> current_dev1 And chkcurrentuseip = False And chksourceuseip = False And dectointsts = True And chkrouteip = True Then
                    condtocheck_defaultgateway = True
                    Exit For
                End If
            Next
            ' Leaves after the first row whatever the columns held, so later default_gateway rows
            ' are never read.
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Counts the next-hop device's other interfaces that could carry the route further, excluding
    ''' nexthop_ip. The count starts at 0 and goes up by one for each row that passes every test, so
    ''' 0 means no way onward. The area flags, in_check flags and ip_current/ip_prev come from
    ''' module-level state, not from parameters.
    ''' </summary>
    Private Function function_toreturn_levels(ByVal protocol As String, ByVal nxtdevasnum As Integer, ByVal nexthop_dev As String) As Integer

        Dim cmdtopass As OleDb.OleDbCommand
        Dim qrystr As String
        Dim dr As OleDb.OleDbDataReader
        Dim dectosearchotherip As Boolean
        Dim current_ipmask As String
        Dim nxtdevasnum1 As Integer
        Dim int As Integer
        Dim chkipstatus, chkvirtual_link, virstsexist As Boolean

        ' Each branch builds the same SELECT twice: once as qrystr for the counting pass below,
        ' and once as a probe command that is run at once.
        If src_prot = "r" Then
            qrystr = "SELECT [" _
                      + SwitchDeviceTable + "].[dev_name], [" _
                      + swiptbl + "].[ip], [" _
                      + swiptbl + "].[next_hopip],[" _
                      + swiptbl + "].[next_hop_devname],[" _
                      + swiptbl + "].[next_hop_intname],[" _
                      + swiptbl + "].[int_status],[" _
                      + swiptbl + "].[mask] FROM " _
                      + SwitchDeviceTable + " INNER JOIN " _
                      + swiptbl + " ON [" _
                      + SwitchDeviceTable + "].[dev_no]=[" _
                      + swiptbl + "].[ref] where [" _
                      + SwitchDeviceTable + "].[dev_name] = ? and [" _
                      + swiptbl + "].[ip] <> ? "

            ' The probe reader for the "r" branch is opened and then closed at the end of the If
            ' without being read.
            cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                               + SwitchDeviceTable + "].[dev_name], [" _
                                               + swiptbl + "].[ip], [" _
                                               + swiptbl + "].[next_hopip],[" _
                                               + swiptbl + "].[next_hop_devname],[" _
                                               + swiptbl + "].[next_hop_intname],[" _
                                               + swiptbl + "].[int_status],[" _
                                               + swiptbl + "].[mask] FROM " _
                                               + SwitchDeviceTable + " INNER JOIN " _
                                               + swiptbl + " ON [" _
                                               + SwitchDeviceTable + "].[dev_no]=[" _
                                               + swiptbl + "].[ref] where [" _
                                               + SwitchDeviceTable + "].[dev_name] = ? and [" _
                                               + swiptbl + "].[ip] <> ? ", Connection)
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            dr = cmdtopass.ExecuteReader

        ElseIf src_prot = "e" Then
            qrystr = "SELECT [" _
                      + eidevtble + "].[dev_name], [" _
                      + EigrpIpTable + "].[ip], [" _
                      + EigrpIpTable + "].[next_hopip],[" _
                      + EigrpIpTable + "].[next_hop_devname],[" _
                      + EigrpIpTable + "].[next_hop_intname],[" _
                      + EigrpIpTable + "].[int_status],[" _
                      + EigrpIpTable + "].[mask] FROM " _
                      + eidevtble + " INNER JOIN " _
                      + EigrpIpTable + " ON [" _
                      + eidevtble + "].[dev_no]=[" _
                      + EigrpIpTable + "].[ref] where [" _
                      + eidevtble + "].[dev_name] = ? and [" _
                      + EigrpIpTable + "].[ip] <> ? "
            cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                               + eidevtble + "].[dev_name], [" _
                                               + EigrpIpTable + "].[ip], [" _
                                               + EigrpIpTable + "].[next_hopip],[" _
                                               + EigrpIpTable + "].[next_hop_devname],[" _
                                               + EigrpIpTable + "].[next_hop_intname],[" _
                                               + EigrpIpTable + "].[int_status],[" _
                                               + EigrpIpTable + "].[mask] FROM " _
                                               + eidevtble + " INNER JOIN " _
                                               + EigrpIpTable + " ON [" _
                                               + eidevtble + "].[dev_no]=[" _
                                               + EigrpIpTable + "].[ref] where [" _
                                               + eidevtble + "].[dev_name] = ? and [" _
                                               + EigrpIpTable + "].[ip] <> ? ", Connection)
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            dr = cmdtopass.ExecuteReader

            ' Only the EIGRP branch reads the first row to get the device's AS number. For "r" and
            ' OSPF sources nxtdevasnum1 stays 0, so rows count only when the caller passes
            ' nxtdevasnum = 0.
            If dr.HasRows Then
                dr.Read()
                nxtdevasnum1 = fetchasnum(dr.Item(0))
            End If

        Else
            qrystr = "SELECT [" _
          + osdevtble + "].[dev_name], [" _
          + osiptbl + "].[ip], [" _
          + osiptbl + "].[next_hopip],[" _
          + osiptbl + "].[next_hop_devname],[" _
          + osiptbl + "].[next_hop_intname],[" _
          + osiptbl + "].[int_status],[" _
          + osiptbl + "].[int_area_num],[" _
          + osiptbl + "].[int_area_type],[" _
          + osiptbl + "].[con_to_backbone],[" _
          + osiptbl + "].[mask],[" _
          + osdevtble + "].[virtual_link] FROM " _
          + osdevtble + " INNER JOIN " _
          + osiptbl + " ON [" _
          + osdevtble + "].[dev_no]=[" _
          + osiptbl + "].[ref] where [" _
          + osdevtble + "].[dev_name] = ? and [" _
          + osiptbl + "].[ip] <> ? "
            cmdtopass = New OleDb.OleDbCommand("SELECT [" _
            + osdevtble + "].[dev_name], [" _
            + osiptbl + "].[ip], [" _
            + osiptbl + "].[next_hopip],[" _
            + osiptbl + "].[next_hop_devname],[" _
            + osiptbl + "].[next_hop_intname],[" _
            + osiptbl + "].[int_status],[" _
            + osiptbl + "].[int_area_num],[" _
            + osiptbl + "].[int_area_type],[" _
            + osiptbl + "].[con_to_backbone],[" _
            + osiptbl + "].[mask],[" _
            + osdevtble + "].[virtual_link] FROM " _
            + osdevtble + " INNER JOIN " _
            + osiptbl + " ON [" _
            + osdevtble + "].[dev_no]=[" _
            + osiptbl + "].[ref] where [" _
            + osdevtble + "].[dev_name] = ? and [" _
            + osiptbl + "].[ip] <> ? ", Connection)
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
            dr = cmdtopass.ExecuteReader

        End If
        ' The probe reader must be closed before qrystr is run again on the same Connection below.
        dr.Close()

        ' The second run uses the saved query text, with the same two parameters in the same order
        ' as the probe.
        cmdtopass = New OleDb.OleDbCommand(qrystr, Connection)
        cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
        cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
        dr = cmdtopass.ExecuteReader
        While dr.Read
            chkipstatus = False
            chkvirtual_link = False
            ' Blank and "UA" addresses skip both checks, so their flags stay False and such rows
            ' are never counted.
            If dr.Item(1) <> "" And dr.Item(1) <> "UA" Then
                current_ipmask = dr.Item(1)
                ' Routing is checked only when the requested protocol equals src_prot. For
                ' example, protocol "o" with src_prot "e" leaves chkipstatus False and the result
                ' 0.
                If protocol = src_prot And src_prot <> "" Then
                    chkipstatus = check_routing(protocol, current_ipmask)
                End If
                chkvirtual_link = interfaceup_check(current_ipmask)
            End If

            ' Only OSPF rows carry columns 6 to 8 and 10. For other protocols the module-level
            ' nxt_int_area_* values are not refreshed here, so the area test uses whatever they
            ' already hold.
            If src_prot = "o" Then
                nxt_int_area_num = dr.Item(6)
                nxt_int_area_type = dr.Item(7)
                nxt_con_to_backbone = dr.Item(8)
                virstsexist = dr.Item(10)
            End If

            dectosearchotherip = True
            ' Rows in the same area pass. Across areas a row passes when both sides are type "N"
            ' or "S" and both reach the backbone, when the current side is "N"/"S" and the next is
            ' "T" with both on the backbone, or when either side lacks the backbone but a virtual
            ' link exists. Example: area 1 "N" and area 2 "S", both on the backbone, passes.
            If int_area_num <> nxt_int_area_num Then
                dectosearchotherip = False
                If (nxt_int_area_type = "N" Or nxt_int_area_type = "S") And (int_area_type = "N" Or int_area_type = "S") And nxt_con_to_backbone = True And con_to_backbone = True Then
                    dectosearchotherip = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") And nxt_int_area_type = "T" And nxt_con_to_backbone = True And con_to_backbone = True Then
                    dectosearchotherip = True
                ElseIf (con_to_backbone = False Or nxt_con_to_backbone = False) And virstsexist = True Then
                    dectosearchotherip = True
                End If
            End If

            ' The interface must be a real address other than the next hop, the current and the
            ' previous IP, must pass routing, be up and clear the area test, must satisfy the
            ' module-level in_check flags, and must share the AS number.
            If dr.Item(1) <> nexthop_ip _
                And dr.Item(1) <> "UA" And dr.Item(1) <> "" _
                And StrComp(dr.Item(1), "Unassigned", vbTextCompare) <> 0 _
                And dr.Item(1) <> ip_current _
                And dr.Item(1) <> ip_prev _
                And chkipstatus = True _
                And chkvirtual_link = True _
                And dectosearchotherip = True _
                And in_check = True _
                And in_check1 = True _
                And incheckforname = True _
                And nxtdevasnum1 = nxtdevasnum Then
                ' int holds the running count and is returned as the function's result.
                int = int + 1
            End If
        End While
        dr.Close()
        function_toreturn_levels = int
    End Function
    ''' <summary>
    ''' Searches the next-hop device's interfaces, or in the switch case its neighbours, for a row
    ''' that reaches DestinationIp under the NAT and routing rules. On a hit it runs calculatepath
    ''' and returns True; otherwise it returns False. The area and check arguments shadow
    ''' module-level fields with the same names.
    ''' </summary>
    Private Function fetch_otherips(ByVal nexthop_dev As String, ByVal int_area_num As Integer, ByVal int_area_type As String, ByVal con_to_backbone As Boolean, ByVal nxtdevasnum As Integer, ByVal in_check As Boolean, ByVal in_check1 As Boolean, ByVal incheckforname As Boolean, ByVal protocol As String) As Boolean

        Dim cmdtopass As OleDb.OleDbCommand
        Dim qrystr As String = ""
        Dim qryparams As New List(Of String)
        Dim dr As OleDb.OleDbDataReader
        Dim nxtdevasnum1 As Integer
        Dim dectointsts, dectosearchotherip, virstsexist As Boolean
        Dim current_ipmask, nxtcon_int_area_type As String
        Dim nxtcon_int_area_num, cur_departip As Integer
        Dim nxtconi_to_backbone As Boolean

        ' next_hop_devid 2 selects the neighbour walk below; any other value runs the
        ' protocol-specific interface query.
        If next_hop_devid <> 2 Then
            If src_prot = "r" Then
                qrystr = "SELECT [" _
                      + SwitchDeviceTable + "].[dev_name], [" _
                      + swiptbl + "].[ip], [" _
                      + swiptbl + "].[next_hopip],[" _
                      + swiptbl + "].[next_hop_devname],[" _
                      + swiptbl + "].[next_hop_intname],[" _
                      + swiptbl + "].[int_status],[" _
                      + swiptbl + "].[mask] FROM " _
                      + SwitchDeviceTable + " INNER JOIN " _
                      + swiptbl + " ON [" _
                      + SwitchDeviceTable + "].[dev_no]=[" _
                      + swiptbl + "].[ref] where [" _
                      + SwitchDeviceTable + "].[dev_name] = ? and [" _
                      + swiptbl + "].[ip] <> ? "

                cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                                   + SwitchDeviceTable + "].[dev_name], [" _
                                                   + swiptbl + "].[ip], [" _
                                                   + swiptbl + "].[next_hopip],[" _
                                                   + swiptbl + "].[next_hop_devname],[" _
                                                   + swiptbl + "].[next_hop_intname],[" _
                                                   + swiptbl + "].[int_status],[" _
                                                   + swiptbl + "].[mask] FROM " _
                                                   + SwitchDeviceTable + " INNER JOIN " _
                                                   + swiptbl + " ON [" _
                                                   + SwitchDeviceTable + "].[dev_no]=[" _
                                                   + swiptbl + "].[ref] where [" _
                                                   + SwitchDeviceTable + "].[dev_name] = ? and [" _
                                                   + swiptbl + "].[ip] <> ? ", Connection)
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
                dr = cmdtopass.ExecuteReader

            ElseIf src_prot = "e" Then
                qrystr = "SELECT [" _
                      + eidevtble + "].[dev_name], [" _
                      + EigrpIpTable + "].[ip], [" _
                      + EigrpIpTable + "].[next_hopip],[" _
                      + EigrpIpTable + "].[next_hop_devname],[" _
                      + EigrpIpTable + "].[next_hop_intname],[" _
                      + EigrpIpTable + "].[int_status],[" _
                      + EigrpIpTable + "].[mask] FROM " _
                      + eidevtble + " INNER JOIN " _
                      + EigrpIpTable + " ON [" _
                      + eidevtble + "].[dev_no]=[" _
                      + EigrpIpTable + "].[ref] where [" _
                      + eidevtble + "].[dev_name] = ? and [" _
                      + EigrpIpTable + "].[ip] <> ? "

                cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                                   + eidevtble + "].[dev_name], [" _
                                                   + EigrpIpTable + "].[ip], [" _
                                                   + EigrpIpTable + "].[next_hopip],[" _
                                                   + EigrpIpTable + "].[next_hop_devname],[" _
                                                   + EigrpIpTable + "].[next_hop_intname],[" _
                                                   + EigrpIpTable + "].[int_status],[" _
                                                   + EigrpIpTable + "].[mask] FROM " _
                                                   + eidevtble + " INNER JOIN " _
                                                   + EigrpIpTable + " ON [" _
                                                   + eidevtble + "].[dev_no]=[" _
                                                   + EigrpIpTable + "].[ref] where [" _
                                                   + eidevtble + "].[dev_name] = ? and [" _
                                                   + EigrpIpTable + "].[ip] <> ? ", Connection)
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
                dr = cmdtopass.ExecuteReader
                ' As in function_toreturn_levels, only the EIGRP branch reads the AS number;
                ' elsewhere nxtdevasnum1 stays 0.
                If dr.HasRows Then
                    dr.Read()
                    nxtdevasnum1 = fetchasnum(dr.Item(0))
                End If

            Else
                qrystr = "SELECT [" _
        + osdevtble + "].[dev_name], [" _
        + osiptbl + "].[ip], [" _
        + osiptbl + "].[next_hopip],[" _
        + osiptbl + "].[next_hop_devname],[" _
        + osiptbl + "].[next_hop_intname],[" _
        + osiptbl + "].[int_status],[" _
        + osiptbl + "].[int_area_num],[" _
        + osiptbl + "].[int_area_type],[" _
        + osiptbl + "].[con_to_backbone],[" _
        + osiptbl + "].[mask],[" _
        + osdevtble + "].[virtual_link] FROM " _
        + osdevtble + " INNER JOIN " _
        + osiptbl + " ON [" _
        + osdevtble + "].[dev_no]=[" _
        + osiptbl + "].[ref] where [" _
        + osdevtble + "].[dev_name] = ? and [" _
        + osiptbl + "].[ip] <> ? "

                cmdtopass = New OleDb.OleDbCommand("SELECT [" _
                                                   + osdevtble + "].[dev_name], [" _
                                                   + osiptbl + "].[ip], [" _
                                                   + osiptbl + "].[next_hopip],[" _
                                                   + osiptbl + "].[next_hop_devname],[" _
                                                   + osiptbl + "].[next_hop_intname],[" _
                                                   + osiptbl + "].[int_status],[" _
                                                   + osiptbl + "].[int_area_num],[" _
                                                   + osiptbl + "].[int_area_type],[" _
                                                   + osiptbl + "].[con_to_backbone],[" _
                                                   + osiptbl + "].[mask],[" _
                                                   + osdevtble + "].[virtual_link] FROM " _
                                                   + osdevtble + " INNER JOIN " _
                                                   + osiptbl + " ON [" _
                                                   + osdevtble + "].[dev_no]=[" _
                                                   + osiptbl + "].[ref] where [" _
                                                   + osdevtble + "].[dev_name] = ? and [" _
                                                   + osiptbl + "].[ip] <> ? ", Connection)
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
                cmdtopass.Parameters.AddWithValue("?", If(nexthop_ip, ""))
                dr = cmdtopass.ExecuteReader
                dr.Read()
            End If
            ' The probe reader is closed before qrystr is rerun. qryparams holds the parameter
            ' values in placeholder order.
            dr.Close()
            qryparams.Add(nexthop_dev)
            qryparams.Add(nexthop_ip)
        ElseIf next_hop_devid = 2 Then
            ' Gets the device's first column and uses it as the ref key for its IP rows.
            cmdtopass = New OleDb.OleDbCommand("SELECT * from " + SwitchDeviceTable + " where dev_name = ? ", Connection)
            cmdtopass.Parameters.AddWithValue("?", If(nexthop_dev, ""))
            dr = cmdtopass.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                cur_departip = dr.Item(0)
            End If
            dr.Close()

            ' The ref value is placed straight into the text. The next_hop_devname placeholder
            ' excludes the neighbour in deviceused, so the path does not turn back through it.
            qrystr = "select next_hop_devname,next_hopip,next_hopmask from " _
            + swiptbl + " where ref=" + CStr(cur_departip) + " and next_hop_devname<>?"
            qryparams.Add(deviceused)
            ' With int_area_num 0 and the OSPF area columns never read, the area test passes for
            ' every row in this mode.
            int_area_num = 0
            ' src_prot is set to "sr" and keeps that value after the function returns, which
            ' affects later callers that branch on it.
            src_prot = "sr"
        End If

        ' One query path serves both modes. In the "sr" query, column 0 is the neighbour name and
        ' column 1 its next-hop address.
        cmdtopass = New OleDb.OleDbCommand(qrystr, Connection)
        For Each qryparam As String In qryparams
            cmdtopass.Parameters.AddWithValue("?", If(qryparam, ""))
        Next
        dr = cmdtopass.ExecuteReader

        While dr.Read
            Dim chkipstatus1 As Boolean = False
            dectointsts = False
            ' Blank, "UA" and "NA" addresses skip the checks, leaving chkipstatus1 and dectointsts
            ' False for that row.
            If dr.Item(1) <> "" And dr.Item(1) <> "UA" And dr.Item(1) <> "NA" Then
                current_ipmask = dr.Item(1)
                ' next_hop_devid is updated for each row, so the next call may switch between the
                ' interface and neighbour branches.
                next_hop_devid = fetch_deviceid(dr.Item(0))
                chkipstatus1 = False
                dectointsts = interfaceup_check(current_ipmask)
                ' "dr" and "sr" sources count as routed without calling check_routing; other
                ' sources are checked only when protocol equals src_prot.
                If protocol = src_prot And src_prot <> "" And src_prot <> "dr" And src_prot <> "sr" Then
                    chkipstatus1 = check_routing(protocol, current_ipmask)
                ElseIf src_prot <> "" And src_prot = "dr" Then
                    chkipstatus1 = True
                ElseIf src_prot <> "" And src_prot = "sr" Then
                    chkipstatus1 = True
                End If
            End If

            ' OSPF rows supply the neighbour's area values; in other modes these locals keep their
            ' previous or default values.
            If src_prot = "o" Then
                nxtcon_int_area_num = dr.Item(6)
                nxtcon_int_area_type = dr.Item(7)
                nxtconi_to_backbone = dr.Item(8)
                virstsexist = dr.Item(10)
            End If

            dectosearchotherip = True
            ' Uses the same cross-area rule as function_toreturn_levels, applied to the area
            ' arguments passed in.
            If int_area_num <> nxtcon_int_area_num Then
                dectosearchotherip = False
                If (nxtcon_int_area_type = "N" Or nxtcon_int_area_type = "S") And _
                    (int_area_type = "N" Or int_area_type = "S") And nxtconi_to_backbone = True _
                    And con_to_backbone = True Then
                    dectosearchotherip = True
                ElseIf (int_area_type = "N" Or int_area_type = "S") _
                    And nxtcon_int_area_type = "T" And nxtconi_to_backbone = True And con_to_backbone = True Then
                    dectosearchotherip = True
                ElseIf (con_to_backbone = False Or nxtconi_to_backbone = False) _
                            And virstsexist = True Then
                    dectosearchotherip = True
                End If
            End If

            ' chkdestnat starts True, so the dest_nat arm of the match test depends only on
            ' dest_nat, whatever check_dest_nat returns.
            Dim chkdestnat As Boolean = True
            If check_dest_nat(dr.Item(0)) = True Then
                chkdestnat = True
            End If

            ' A destination address bound to an interface whose name contains "LOOPBACK" (any
            ' case) counts as reached at once, skipping the routing, area and AS checks.
            If dr.Item(1) = DestinationIp Then
                Dim tmp1 As String
                tmp1 = functoret_destipintname(DestinationIp)
                If InStr(UCase(tmp1), "LOOPBACK") > 0 Then
                    ' The reader is closed before calculatepath runs, and the function returns
                    ' without touching it again.
                    dr.Close()
                    calculatepath()
                    fetch_otherips = True
                    Exit Function
                End If

            End If

            ' The row matches when it is the destination and neither side uses NAT, when
            ' destination NAT applies, or when it is the destination with out_glob_des set. All
            ' the status, area, check and AS tests must pass as well.
            If ((dr.Item(1) = DestinationIp And dest_nat = False _
                        And src_nat = False) Or (dest_nat = True And chkdestnat = True) _
                        Or (dr.Item(1) = DestinationIp And out_glob_des = True)) _
                        And chkipstatus1 = True And dectointsts = True _
                        And dectosearchotherip = True And in_check = True _
                        And in_check1 = True And incheckforname = True _
                        And nxtdevasnum1 = nxtdevasnum Then
                dr.Close()
                calculatepath()
                fetch_otherips = True
                Exit Function
            End If

        End While
        ' Reached only when no row matched, so the result stays at its default False.
        dr.Close()

    End Function
    ''' <summary>
    ''' Returns the int_name of the first swiptbl row whose ip equals tmpdesip, or an empty string
    ''' when there is none. Only the switch IP table is searched, whatever src_prot holds.
    ''' </summary>
    Private Function functoret_destipintname(ByVal tmpdesip As String) As String
        Dim qrystr As String = ""
        Dim cmdtopass As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader

        qrystr = "select int_name from " + swiptbl + " where ip=?"
        cmdtopass = New OleDb.OleDbCommand(qrystr, Connection)
        cmdtopass.Parameters.AddWithValue("?", If(tmpdesip, ""))
        dr = cmdtopass.ExecuteReader
        functoret_destipintname = ""
        If dr.HasRows Then
            dr.Read()
            functoret_destipintname = dr.Item(0)
        End If
        dr.Close()

    End Function
End Module
