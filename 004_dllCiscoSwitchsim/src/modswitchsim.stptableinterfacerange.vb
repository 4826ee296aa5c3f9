' Applies simulated switch configuration commands to OleDb tables over the shared Connection,
' keyed by the device in deviceused and the interface in interface_type. Spanning-tree commands
' are parsed by word count and written to stp_info, pvst_info or stp_portinfo. Interface and
' subinterface selection sets prompt, ifacetype and interface_type, and calls int_config_check
' before frame_subint_insert so a subinterface is only recorded when its parent has no IP and no
' -1 mapping row. Results and refusals come back through module state such as response, prompt and
' strconsoleres1 rather than return values.
Partial Module modswitchsim






    ''' <summary>
    ''' Resolves the current device number, splits the command on single spaces, and dispatches on
    ''' UBound of the words (word count minus one). VLAN 1 settings go to the per-device stp_info
    ''' row; other VLANs go to pvst_info keyed by devnum and vlan_num, but only after fnd_vlanexists
    ''' confirms the VLAN. Otherwise response carries the refusal.
    ''' </summary>
    Private Sub update_stptbl(ByVal stpquery As String)
        ''this sub is used to update stp table
        Dim sdatrdr As OleDb.OleDbDataReader

        Dim sdevno As Integer

        Dim spsplit() As String
        Dim split_size As Integer
        Dim vlan_num As Integer
        Dim mtem() As String

        Dim rtswitchname As String = ""

        sdevno = 0
        ' The device number is read first from DeviceTable by dev_name. If that finds nothing, the
        ' "device" table is tried by Device_Name, taking its first column. If both miss, sdevno
        ' stays 0 and every update below filters on devnum=0.
        Dim com3 As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & DeviceTable & "].[dev_no]  FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? ", Connection)
        com3.Parameters.AddWithValue("?", If(deviceused, ""))
        sdatrdr = com3.ExecuteReader()

        If sdatrdr.HasRows Then
            sdatrdr.Read()
            sdevno = sdatrdr.Item(0)
        Else
            ' The first reader is closed before the fallback command runs on the same Connection.
            sdatrdr.Close()
            Dim com4 As OleDb.OleDbCommand = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            com4.Parameters.AddWithValue("?", If(deviceused, ""))
            sdatrdr = com4.ExecuteReader()
            If sdatrdr.HasRows Then
                sdatrdr.Read()
                sdevno = sdatrdr.Item(0)
            End If
        End If

        sdatrdr.Close()

        ' Splitting on one space means doubled spaces produce empty words and shift the indices
        ' tested below. For example, "spanning-tree vlan 5" gives UBound 2, so split_size is 2.
        spsplit = Split(stpquery, " ")
        split_size = UBound(spsplit)

        ' A single-word command gives split_size 0, and nothing is updated.
        If split_size > 0 Then
            If split_size = 2 Then
                If spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" Then '' update stp_info set sp_endis=true where devnum=3
                    ' The VLAN word is converted implicitly to Integer when assigned to vlan_num.
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then

                        ' VLAN 1 is stored on the device's single stp_info row rather than in
                        ' pvst_info.
                        Dim comst3 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set sp_endis=true where devnum=" & sdevno, Connection)
                        comst3.ExecuteNonQuery()

                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst4 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set sp_endis=true where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst4.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If


                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "cost" Then

                    ' Port cost is stored per port. The row is picked by devnum and by the
                    ' interface currently selected in interface_type, and the value is passed as
                    ' the raw third word.
                    Dim comst5 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_portinfo set port_cost=? where devnum=" & sdevno & " and ports=?", Connection)
                    comst5.Parameters.AddWithValue("?", spsplit(2))
                    comst5.Parameters.AddWithValue("?", If(interface_type, ""))
                    comst5.ExecuteNonQuery()
                    ' Only the per-port cost and port-priority forms echo the command into
                    ' strconsoleres1, using the interface-mode prompt.
                    strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & stpquery

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "port-priority" Then
                    ''  update stp_portinfo set port_priority=3 where devnum=7 and ports='Ethernet0'
                    Dim comst6 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_portinfo set port_priority=? where devnum=" & sdevno & " and ports=?", Connection)
                    comst6.Parameters.AddWithValue("?", spsplit(2))
                    comst6.Parameters.AddWithValue("?", If(interface_type, ""))
                    comst6.ExecuteNonQuery()
                    strconsoleres1 = strconsoleres1 & vbCrLf & deviceused & prompt & interface_type & "#" & stpquery
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "priority" Then
                    '' update stp_info set switch_priority=3 where devnum=3

                    Dim comst7 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set switch_priority=? where devnum=" & sdevno, Connection)
                    ' The bridge priority goes to the same switch_priority column that
                    ' "spanning-tree vlan 1 priority N" writes.
                    comst7.Parameters.AddWithValue("?", spsplit(2))
                    comst7.ExecuteNonQuery()

                ElseIf spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "uplinkfast" Then

                    ' These "no spanning-tree <feature>" forms have three words, so they are
                    ' handled in the split_size 2 block.
                    Dim comst8 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set uplink_fast = false where devnum=" & sdevno, Connection)
                    comst8.ExecuteNonQuery()

                ElseIf spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "backbonefast" Then
                    ''update stp_info set backbone_fast = false where devnum =1

                    Dim comst11 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set backbone_fast = false where devnum=" & sdevno, Connection)
                    comst11.ExecuteNonQuery()

                ElseIf spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "portfast" Then
                    ''update stp_info set port_fast = false where devnum =1

                    Dim comst12 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set port_fast = false where devnum=" & sdevno, Connection)
                    comst12.ExecuteNonQuery()

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "mode" Then
                    ''update stp_info set sp_mode='rapid-pvst' where devnum =3

                    Dim comst13 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set sp_mode=? where devnum=" & sdevno, Connection)
                    ' The mode word is stored as typed, with no check against a list of modes.
                    comst13.Parameters.AddWithValue("?", spsplit(2))
                    comst13.ExecuteNonQuery()

                End If

            ElseIf split_size = 3 Then
                ' "no spanning-tree vlan N" has four words, so the VLAN number sits at index 3.
                ' The enable flag is cleared on the same table choice as the enabling form.
                If spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "vlan" Then 'no spanning-tree vlan 1
                    vlan_num = spsplit(3)
                    If vlan_num = 1 Then

                        Dim comst3 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set sp_endis=false where devnum=" & sdevno, Connection)
                        comst3.ExecuteNonQuery()

                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst4 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set sp_endis=false where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst4.ExecuteNonQuery()

                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "root" Then
                    '' update stp_info set root_switch =true where devnum=3
                    vlan_num = spsplit(2)
                    ' For "spanning-tree vlan N root", index 3 is the keyword. VLAN 1 marks
                    ' stp_info.root_switch; another existing VLAN marks its pvst_info row.
                    If vlan_num = 1 Then

                        Dim comst4 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set root_switch =true where devnum=" & sdevno, Connection)
                        comst4.ExecuteNonQuery()

                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst8 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set root_switch=true where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst8.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If


                    End If
                End If

            ElseIf split_size = 4 Then

                ' Five-word "spanning-tree vlan N <setting> <value>" forms put the value at index
                ' 4. Port-priority and cost are accepted for VLAN 1 only. Hello-time,
                ' forward-time, max-age and priority also reach pvst_info for other existing
                ' VLANs.
                If spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "port-priority" Then 'spanning-tree vlan 1 port-priority 5
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then
                        Dim comst6 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set vlan_portpriority=? where devnum =" & sdevno, Connection)
                        comst6.Parameters.AddWithValue("?", spsplit(4))
                        comst6.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "hello-time" Then 'spanning-tree vlan 1 hello-time 44
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then
                        Dim comst9 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set hello_time=? where devnum=" & sdevno, Connection)
                        comst9.Parameters.AddWithValue("?", spsplit(4))
                        comst9.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst9 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set hello_time=? where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst9.Parameters.AddWithValue("?", spsplit(4))
                            comst9.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If

                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "forward-time" Then 'spanning-tree vlan 1 forward-time 44
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then
                        Dim comst10 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set forward_time=? where devnum=" & sdevno, Connection)
                        comst10.Parameters.AddWithValue("?", spsplit(4))
                        comst10.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst10 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set forward_time=? where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst10.Parameters.AddWithValue("?", spsplit(4))
                            comst10.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If

                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "max-age" Then 'spanning-tree vlan 1 max-age 444
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then
                        Dim comst11 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set max_age=? where devnum=" & sdevno, Connection)
                        comst11.Parameters.AddWithValue("?", spsplit(4))
                        comst11.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst11 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set max_age=? where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst11.Parameters.AddWithValue("?", spsplit(4))
                            comst11.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If

                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "cost" Then 'spanning-tree vlan 1 cost 55
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then

                        Dim comst7 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set vlan_cost=? where devnum=" & sdevno, Connection)
                        comst7.Parameters.AddWithValue("?", spsplit(4))
                        comst7.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "priority" Then 'spanning-tree vlan 1 priority 5
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then
                        Dim comst8 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set switch_priority=? where devnum=" & sdevno, Connection)
                        comst8.Parameters.AddWithValue("?", spsplit(4))
                        comst8.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            Dim comst8 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update pvst_info set switch_priority=? where devnum=" & sdevno & " and vlan_num=" & vlan_num, Connection)
                            comst8.Parameters.AddWithValue("?", spsplit(4))
                            comst8.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If

                End If
            ElseIf split_size = 6 Then

                ' The seven-word "spanning-tree vlan 1 root primary diameter D" stores D (index 6)
                ' in stp_info.diameter. Any VLAN other than 1 is refused.
                If spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "root" And spsplit(4) = "primary" And spsplit(5) = "diameter" Then
                    vlan_num = spsplit(2)
                    If vlan_num = 1 Then
                        Dim comst3 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set diameter=? where devnum=" & sdevno, Connection)
                        comst3.Parameters.AddWithValue("?", spsplit(6))
                        comst3.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If

                End If

            ElseIf split_size = 1 Then
                ' Uplinkfast is refused on the root switch. functofind_rootswitch's text is split
                ' on "#" and its first part is compared with deviceused. If the text has no "#",
                ' rtswitchname stays "" and the update goes ahead for any named device.
                If spsplit(0) = "spanning-tree" And spsplit(1) = "uplinkfast" Then
                    mtem = Split(functofind_rootswitch, "#")
                    If UBound(mtem) > 0 Then
                        rtswitchname = mtem(0)
                    End If
                    If rtswitchname = deviceused Then
                        response = "Uplinkfast is not allowed on root switch"
                    Else
                        Dim comst3 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set uplink_fast=true where devnum=" & sdevno, Connection)
                        comst3.ExecuteNonQuery()
                    End If

                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "backbonefast" Then
                    ''update stp_info set backbone_fast = true where devnum =1
                    Dim comst8 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set backbone_fast = true where devnum=" & sdevno, Connection)
                    comst8.ExecuteNonQuery()


                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "portfast" Then
                    ''update stp_info set port_fast = true where devnum =1
                    Dim comst9 As OleDb.OleDbCommand = New OleDb.OleDbCommand("update stp_info set port_fast = true where devnum=" & sdevno, Connection)
                    comst9.ExecuteNonQuery()


                End If
            End If

        End If


    End Sub
    ''' <summary>
    ''' Sets the interface context for an "interface" command. With dev_used_ind 2 the name is built
    ''' from CommandWords(1) and cmdtypedsplit(2). Otherwise, serial point-to-point, or
    ''' ethernet/fastethernet with both int_num and subint_num present, try to enter subinterface
    ''' mode. Any other interface becomes the plain interface and clears the subinterface numbers.
    ''' </summary>
    Private Sub cond_for_interfacerangecommand()

        If dev_used_ind = 2 Then
            ifacetype = CommandWords(1) & cmdtypedsplit(2)
            int_port = cmdtypedsplit(2)
        Else
            ' The serial branch checks for "point-to-point" in CommandWords(3) and does not
            ' require subint_num to be set.
            If CommandWords(1) = "serial" And CommandWords(3) = "point-to-point" Then
                ifacetype = "serial" & int_num

                ' A subinterface is created only when int_config_check finds no IP on the parent
                ' and no -1 mapping row. Otherwise the prompt returns to config mode,
                ' interface_type is cleared, and ifacetype gets the "nill" marker.
                If int_config_check() = False Then
                    prompt = "(config-subif)#"
                    frame_subint_insert()
                Else
                    prompt = "(config)#"
                    interface_type = ""
                    ifacetype = "nill"
                    response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
                End If

            ElseIf CommandWords(1) = "ethernet" And int_num <> "" And subint_num <> "" Then
                ifacetype = "ethernet" & int_num

                If int_config_check() = False Then
                    prompt = "(config-subif)#"
                    frame_subint_insert()
                Else
                    prompt = "(config)#"
                    interface_type = ""
                    ifacetype = "nill"
                    response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
                End If

            ElseIf CommandWords(1) = "fastethernet" And int_num <> "" And subint_num <> "" Then
                ifacetype = "fastethernet" & int_num

                If int_config_check() = False Then
                    prompt = "(config-subif)#"
                    frame_subint_insert()
                Else
                    prompt = "(config)#"
                    interface_type = ""
                    ifacetype = "nill"
                    response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
                End If

            Else
                ' The interface is only renamed when a second word is present. int_num and
                ' subint_num are cleared in either case so later commands do not see a stale
                ' subinterface.
                If CommandWords(2) <> "" Then
                    ifacetype = CommandWords(1) & CommandWords(2)
                    interface_type = CommandWords(1) & CommandWords(2)
                End If
                int_num = ""
                subint_num = ""
            End If

        End If

    End Sub
    ''' <summary>
    ''' Records subint_num under the selected interface. It reads the device number, then the
    ''' parent's int_index, and returns early if that subinterface is already mapped, so repeating
    ''' the command adds no duplicate rows. Otherwise it inserts a mapping row and a swiptbl row
    ''' named like "fastethernet0/1.5" (interface_type "fastethernet0/1", subint_num "5").
    ''' </summary>
    Public Sub frame_subint_insert()
        Dim com As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDb.OleDbDataReader
        Dim int_index As Integer
        Dim dev_no As Integer
        dr = com.ExecuteReader()

        If dr.HasRows Then
            dr.Read()
            ' If the device is not found, dev_no stays 0 and the swiptbl rows below are referenced
            ' to 0.
            dev_no = dr.Item(0)
        End If
        dr.Close()

        Dim com1 As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        com1.Parameters.AddWithValue("?", If(deviceused, ""))
        com1.Parameters.AddWithValue("?", If(interface_type, ""))

        dr = com1.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ' The parent's int_index becomes the ref of the new mapping row. If the interface is
            ' not found, it stays 0.
            int_index = dr.Item(1)
        End If
        dr.Close()

        Dim com2 As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & frdevtble & "].[dev_name], [" & friptble & "].[int_index], [" & friptble & "].[int_name], [" & frmaptble & "].[subint_num] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        com2.Parameters.AddWithValue("?", If(deviceused, ""))
        com2.Parameters.AddWithValue("?", If(interface_type, ""))
        dr = com2.ExecuteReader()

        Do While dr.Read
            ' Each existing mapping row for this interface is compared with subint_num. On a match
            ' the reader is closed before leaving, so nothing is inserted.
            If dr.Item(3) = subint_num Then
                dr.Close()
                Exit Sub
            End If

        Loop

        dr.Close()

        Dim com3 As OleDb.OleDbCommand = New OleDb.OleDbCommand("INSERT INTO " & frmaptble & " (subint_num,ref) VALUES (?," & int_index & ")", Connection)
        com3.Parameters.AddWithValue("?", If(subint_num, ""))
        com3.ExecuteNonQuery()

        Dim next_hop_intname As String
        Dim next_hop_devname As String
        Dim subintvar As String
        subintvar = interface_type & "." & subint_num
        ' Ethernet-type subinterfaces copy next-hop device and interface from columns 5 and 6 of
        ' the parent's swiptbl row. If there is no parent row they fall back to "" through If.
        ' Other interface types store 'UA' for both.
        If InStr(UCase(interface_type), "ETHERNET") > 0 Or InStr(UCase(interface_type), "FASTETHERNET") > 0 Then
            Dim com4 As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & dev_no & "   ", Connection)
            com4.Parameters.AddWithValue("?", If(interface_type, ""))
            dr = com4.ExecuteReader()
            If dr.Read() Then
                next_hop_devname = dr.Item(5)
                next_hop_intname = dr.Item(6)
            End If
            dr.Close()
            ' The ethernet insert also sets int_status, which the non-ethernet insert leaves out.
            Dim com5 As OleDb.OleDbCommand = New OleDb.OleDbCommand("INSERT into " & swiptbl & " (nwnum,int_name,next_hop_devname,next_hop_intname,int_status,ref) values('UA',?,?,?,Yes, " & dev_no & ")  ", Connection)
            com5.Parameters.AddWithValue("?", subintvar)
            com5.Parameters.AddWithValue("?", If(next_hop_devname, ""))
            com5.Parameters.AddWithValue("?", If(next_hop_intname, ""))

            com5.ExecuteNonQuery()
        Else

            Dim com5 As OleDb.OleDbCommand = New OleDb.OleDbCommand("INSERT into " & swiptbl & " (nwnum,int_name,next_hop_devname,next_hop_intname,ref) values('UA',?,'UA','UA'," & dev_no & ")  ", Connection)
            com5.Parameters.AddWithValue("?", subintvar)

            com5.ExecuteNonQuery()
        End If


    End Sub
    ''' <summary>
    ''' Returns True when the interface either has a real IP or already has a mapping row with
    ''' subint_num -1. cond_for_interfacerangecommand uses True to refuse subinterface creation.
    ''' </summary>
    Public Function int_config_check() As Boolean
        ''Checks whether ip address is configured for the interface or subinterface is already created for the main interface

        Dim com As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[int_name] = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        Dim dr As OleDb.OleDbDataReader
        Dim flag As Boolean

        dr = com.ExecuteReader()

        ' Only the first matching swiptbl row is read. An ip of "UA" counts as unconfigured, and
        ' with no row at all flag keeps its default False.
        If dr.HasRows Then
            dr.Read()

            If dr.Item(2) <> "UA" Then
                'If interface has ip address configured
                flag = True
            Else
                flag = False

            End If
        End If
        dr.Close()

        Dim flag1 As Boolean = False
        Dim com1 As OleDb.OleDbCommand = New OleDb.OleDbCommand("SELECT [" & frmaptble & "].[subint_num] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        com1.Parameters.AddWithValue("?", If(deviceused, ""))
        com1.Parameters.AddWithValue("?", If(interface_type, ""))
        dr = com1.ExecuteReader()

        Do While dr.Read
            ' Any mapping row whose subint_num equals -1 is enough to make the result True; the
            ' loop stops at the first one.
            If dr.Item(0) = -1 Then
                flag1 = True
                Exit Do
            End If
        Loop
        dr.Close()

        If flag = True Or flag1 = True Then

            int_config_check = True
        Else

            int_config_check = False

        End If

    End Function
    ''' <summary>
    ''' Expands an "interface range" command into numbered entries of ifacetype_range and
    ''' int_prot_range. For "interface range fastethernet 0/1 - 4", ars(3) "0/1" gives start 1 and
    ''' ars(5) "4" gives end 4. Entries 1 through 4 then hold "fastethernet0/1" … "fastethernet0/4"
    ''' and "0/1" … "0/4".
    ''' </summary>
    Public Sub interface_range_gen()
        Dim sG As String
        Dim sH As String
        Dim sI As String

        Dim ars() As String


        ars = Split(query_rec, " ")

        ' Only the number after the "/" is kept. The slot before it is dropped, and every
        ' generated name uses slot "0".
        sG = Split(ars(3), "/")(1)

        _rangeStart = sG


        sH = ars(5)

        sI = sH

        _rangeEnd = sI

        Dim i As Integer
        ' The loop index is used directly as the array index, so both arrays must be sized at
        ' least to the range end. A start above the end fills nothing.
        For i = _rangeStart To _rangeEnd

            ifacetype_range(i) = CommandWords(2) & "0" & "/" & i
            int_prot_range(i) = "0" & "/" & i

        Next
    End Sub
    ''' <summary>
    ''' Maps the protocol keyword in CommandWords(2) to a one-letter code in prot_used: rip to "r",
    ''' ospf to "o", eigrp to "e". Any other word leaves prot_used unchanged.
    ''' </summary>
    Private Sub condfor_routingprotocol()

        Select Case CommandWords(2)
            Case "rip"
                prot_used = "r"
            Case "ospf"
                prot_used = "o"
            Case "eigrp"
                prot_used = "e"
        End Select
    End Sub

    ''' <summary>
    ''' VLAN creation via vlan_add is allowed only when vtpmode_check reports server or transparent
    ''' mode. Otherwise only response is set.
    ''' </summary>
    Private Sub condfor_switchvlancommand()
        If vtpmode_check() = True Then

            vlan_add(query_rec, CommandWords(0), CommandWords(1))
        Else

            response = "switch should be either in server or transparent mode to configure vlan"
        End If
    End Sub
    ''' <summary>
    ''' Same gate as condfor_switchvlancommand but calls vlan_add1. On refusal it also drops the
    ''' prompt back to config mode.
    ''' </summary>
    Private Sub condfor_switchvlancommand1()


        If vtpmode_check() = True Then

            vlan_add1(query_rec, CommandWords(0), CommandWords(1))

        Else
            response = "switch should be either in server or transparent mode to configure vlan"
            prompt = "(config)#"
        End If

    End Sub
End Module
