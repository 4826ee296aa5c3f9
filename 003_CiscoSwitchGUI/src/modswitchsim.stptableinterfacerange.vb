' Handles parsed switch and router CLI commands by writing their effects into an OLE DB database:
' spanning-tree settings, subinterface creation, interface ranges, routing protocol choice and
' VLAN commands. The routines share module-level state such as deviceused, interface_type,
' CommandWords, query_rec, int_num and subint_num. They write back prompt, response and interface
' name fields that later commands read. Each database change is keyed by the device number found
' from the current device name. cond_for_interfacerangecommand calls int_config_check before
' frame_subint_insert, so a subinterface is created only when the parent interface is not already
' configured.
Imports System.Data.OleDb
Imports System.Math

Partial Module modswitchsim
    ''' <summary>
    ''' Applies one spanning-tree command to the current device's rows. The device number comes from
    ''' SwitchDeviceTable, or from the device table when that has no match, and stays 0 if neither
    ''' matches. The command is dispatched on its word count (UBound 1, 2, 3, 4 or 6); any other
    ''' count changes nothing. VLAN 1 maps to the device-wide stp_info row. Other VLANs update the
    ''' pvst_info row for that vlan_num once fnd_vlanexists confirms the VLAN; otherwise only
    ''' response is set.
    ''' </summary>
    Private Sub update_stptbl(ByVal stpquery As String)
        Dim rootswitch_devname As String = ""
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim i As Integer = 0
        cmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows = True Then
            reader.Read()
            i = reader.Item(0)
        Else
            reader.Close()
            ' Fallback lookup in the device table; column 0 of its row is taken as the device
            ' number.
            cmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            reader = cmd.ExecuteReader
            If reader.HasRows = True Then
                reader.Read()
                i = reader.Item(0)
            End If
        End If
        reader.Close()
        ' Splitting on a single space means doubled spaces produce empty words, which changes
        ' UBound and so the branch chosen.
        Dim spsplit() As String = Split(stpquery, " ")
        'condition for sp vlan range or individual vlan command
        If UBound(spsplit) > 0 Then
            If UBound(spsplit) = 2 Then
                If spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" Then
                    ' Example: "spanning-tree vlan 1" enables STP in stp_info, while
                    ' "spanning-tree vlan 20" sets pvst_info.sp_endis for vlan_num 20 if that VLAN
                    ' exists. CInt raises an exception for a non-numeric VLAN token.
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set sp_endis=true where devnum=" & i, Connection)
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set sp_endis=true where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "cost" Then
                    ' Port cost is per port, so the row is matched by interface_type; with no
                    ' interface selected, the update matches ports equal to the empty string.
                    cmd = New OleDbCommand("update stp_portinfo set port_cost=? where devnum=" & i & " and ports=?", Connection)
                    cmd.Parameters.AddWithValue("?", spsplit(2))
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "port-priority" Then
                    cmd = New OleDbCommand("update stp_portinfo set port_priority=? where devnum=" & i & " and ports=?", Connection)
                    cmd.Parameters.AddWithValue("?", spsplit(2))
                    cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "priority" Then
                    ' Writes the same column as "spanning-tree vlan 1 priority N" below, so both
                    ' forms set the device-wide priority.
                    cmd = New OleDbCommand("update stp_info set switch_priority=? where devnum=" & i, Connection)
                    cmd.Parameters.AddWithValue("?", spsplit(2))
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "uplinkfast" Then
                    cmd = New OleDbCommand("update stp_info set uplink_fast = false where devnum=" & i, Connection)
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "backbonefast" Then
                    cmd = New OleDbCommand("update stp_info set backbone_fast = false where devnum=" & i, Connection)
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "portfast" Then
                    cmd = New OleDbCommand("update stp_info set port_fast = false where devnum=" & i, Connection)
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "mode" Then
                    cmd = New OleDbCommand("update stp_info set sp_mode=? where devnum=" & i, Connection)
                    cmd.Parameters.AddWithValue("?", spsplit(2))
                    cmd.ExecuteNonQuery()

                End If
                '-------------------------------------
            ElseIf UBound(spsplit) = 3 Then
                ' Four-word forms: "no spanning-tree vlan N" disables STP, and "spanning-tree vlan
                ' N root" marks this device as root. Both keep the VLAN 1 versus pvst_info split.
                If spsplit(0) = "no" And spsplit(1) = "spanning-tree" And spsplit(2) = "vlan" Then
                    Dim vlan_num As Integer = CInt(spsplit(3))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set sp_endis=false where devnum=" & i, Connection)
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set sp_endis=false where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "root" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set root_switch =true where devnum=" & i, Connection)
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set root_switch=true where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If


                Else
                End If
                '-------------------------------------------
            ElseIf UBound(spsplit) = 4 Then
                ' Five-word forms "spanning-tree vlan N setting V". port-priority and cost accept
                ' only VLAN 1, while hello-time, forward-time, max-age and priority also reach
                ' pvst_info. Example: "spanning-tree vlan 10 hello-time 3" writes hello_time 3 to
                ' the pvst_info row for VLAN 10.
                If spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "port-priority" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set vlan_portpriority=? where devnum =" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(4))
                        cmd.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "hello-time" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set hello_time=? where devnum=" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(4))
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set hello_time=? where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.Parameters.AddWithValue("?", spsplit(4))
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "forward-time" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set forward_time=? where devnum=" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(4))
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set forward_time=? where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.Parameters.AddWithValue("?", spsplit(4))
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "max-age" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set max_age=? where devnum=" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(4))
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set max_age=? where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.Parameters.AddWithValue("?", spsplit(4))
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "cost" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set vlan_cost=? where devnum=" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(4))
                        cmd.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "priority" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set switch_priority=? where devnum=" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(4))
                        cmd.ExecuteNonQuery()
                    Else
                        If fnd_vlanexists(vlan_num) Then
                            cmd = New OleDbCommand("update pvst_info set switch_priority=? where devnum=" & i & " and vlan_num=" & vlan_num, Connection)
                            cmd.Parameters.AddWithValue("?", spsplit(4))
                            cmd.ExecuteNonQuery()
                        Else
                            response = "This Vlan number doesn't exist in the vlan database"
                        End If
                    End If
                Else
                End If

            ElseIf UBound(spsplit) = 6 Then
                ' Seven-word form "spanning-tree vlan 1 root primary diameter D" stores D; only
                ' VLAN 1 is accepted.
                If spsplit(0) = "spanning-tree" And spsplit(1) = "vlan" And spsplit(3) = "root" And spsplit(4) = "primary" And spsplit(5) = "diameter" Then
                    Dim vlan_num As Integer = CInt(spsplit(2))
                    If vlan_num = 1 Then
                        cmd = New OleDbCommand("update stp_info set diameter=? where devnum=" & i, Connection)
                        cmd.Parameters.AddWithValue("?", spsplit(6))
                        cmd.ExecuteNonQuery()
                    Else
                        response = "Vlan number 1 only allowed"
                    End If
                Else
                End If

            ElseIf UBound(spsplit) = 1 Then
                ' Two-word enabling forms; uplinkfast is refused when this device is the root
                ' switch.
                If spsplit(0) = "spanning-tree" And spsplit(1) = "uplinkfast" Then
                    Dim ret As String
                    Dim rootswsplit() As String


                    ret = functofind_rootswitch()
                    ' The result of functofind_rootswitch is split on "#". The first field is used
                    ' as the root device name only when at least one "#" is present; otherwise
                    ' rootswitch_devname stays empty.
                    rootswsplit = Split(ret, "#")
                    If UBound(rootswsplit) > 0 Then
                        rootswitch_devname = rootswsplit(0)
                    End If
                    If rootswitch_devname = deviceused Then
                        response = "Uplinkfast is not allowed on root switch"
                        ' Returns before any update, so uplink_fast keeps its previous value.
                        Exit Sub
                    Else
                        cmd = New OleDbCommand("update stp_info set uplink_fast=true where devnum=" & i, Connection)
                        cmd.ExecuteNonQuery()
                    End If
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "backbonefast" Then
                    cmd = New OleDbCommand("update stp_info set backbone_fast = true where devnum=" & i, Connection)
                    cmd.ExecuteNonQuery()
                ElseIf spsplit(0) = "spanning-tree" And spsplit(1) = "portfast" Then
                    cmd = New OleDbCommand("update stp_info set port_fast = true where devnum=" & i, Connection)
                    cmd.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decides between a plain interface and a subinterface after an interface command. When
    ''' dev_used_ind is 2, the name is built from CommandWords(1) and the third typed word, with no
    ''' subinterface handling. Otherwise, serial point-to-point, or ethernet and fastethernet with
    ''' both int_num and subint_num set, enter subinterface mode only if int_config_check returns
    ''' False.
    ''' </summary>
    Private Sub cond_for_interfacerangecommand()
        If dev_used_ind = 2 Then
            ifacetype = CommandWords(1) & cmdtypedsplit(2)
            int_port = cmdtypedsplit(2)
        Else
            ' int_config_check and frame_subint_insert both read interface_type, which these
            ' branches do not set, so it must already name the parent interface.
            If CommandWords(1) = "serial" And CommandWords(3) = "point-to-point" Then
                ifacetype = "serial" & int_num
                If int_config_check() = False Then
                    prompt = "(config-subif)#"
                    frame_subint_insert()
                Else
                    prompt = "(config)#"
                    interface_type = ""
                    ' On refusal the prompt drops back to (config)#, interface_type is cleared and
                    ' ifacetype is set to the literal "nill".
                    ifacetype = "nill"
                    response = "Please remove the IP address and manual resolution for the interface to configure subinterface"
                End If
            ElseIf CommandWords(1) = "ethernet" And (int_num <> "" And subint_num <> "") Then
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
            ElseIf CommandWords(1) = "fastethernet" And (int_num <> "" And subint_num <> "") Then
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
                ' For a plain interface the two words are joined: "fastethernet" and "0/1" give
                ' "fastethernet0/1". If the second word is empty, the previous names are kept.
                If CommandWords(2) <> "" Then
                    ifacetype = CommandWords(1) & CommandWords(2)
                    interface_type = CommandWords(1) & CommandWords(2)
                End If
                ' Clearing these means the ethernet and fastethernet branches above, which need
                ' both values non-empty, do not match until the values are set again.
                int_num = ""
                subint_num = ""

            End If

        End If
    End Sub
    ''' <summary>
    ''' Creates a subinterface for the current device and interface_type. It resolves dev_no and the
    ''' parent's int_index, each left at 0 when no row matches. It exits without change when a map
    ''' row already holds subint_num. Otherwise it inserts the map row and a swiptbl row named
    ''' parent.subint; for example, "fastethernet0/1" and "10" give "fastethernet0/1.10".
    ''' </summary>
    Public Sub frame_subint_insert()
        Dim l_index As Integer
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        Dim dev_no As Integer
        If reader.HasRows = True Then
            reader.Read()
            ' Column 0 of SELECT * is taken as dev_no, which becomes the ref of the new swiptbl
            ' row.
            dev_no = reader.Item(0)
        End If
        reader.Close()
        'finding the int_index of the interface to perform the where condn mapping
        cmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = cmd.ExecuteReader()
        If reader.HasRows = True Then
            reader.Read()
            ' Item(1) is int_index in the select list; it links the new frmaptble row to its
            ' parent interface.
            l_index = reader.Item(1)
        End If
        reader.Close()
        'condition to check for uniqueness of the subinterface
        cmd = New OleDbCommand("SELECT [" & frdevtble & "].[dev_name], [" & friptble & "].[int_index], [" & friptble & "].[int_name], [" & frmaptble & "].[subint_num] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = cmd.ExecuteReader
        Dim str_tmp As Boolean = False
        While reader.Read
            ' A duplicate subinterface number leaves both tables untouched.
            If reader.Item(3) = subint_num Then
                reader.Close()
                Return
            End If
        End While
        reader.Close()
        'conditions to insert into frame map table
        cmd = New OleDbCommand("INSERT INTO " & frmaptble & " (subint_num,ref) VALUES (?," & l_index & ")", Connection)
        cmd.Parameters.AddWithValue("?", If(subint_num, ""))
        cmd.ExecuteNonQuery()
        Dim subintname As String = interface_type & "." & subint_num

        ' Any name containing ETHERNET, compared case-insensitively, takes this path. It copies
        ' the parent's next-hop device and interface (columns 5 and 6), so the subinterface
        ' inherits the parent's link.
        If InStr(UCase(interface_type), "ETHERNET") > 0 Or InStr(UCase(interface_type), "FASTETHERNET") > 0 Then
            cmd = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & dev_no & "   ", Connection)
            cmd.Parameters.AddWithValue("?", If(interface_type, ""))
            ' When the parent interface has no row in swiptbl for this device, the next-hop fields
            ' are stored empty.
            reader = cmd.ExecuteReader
            Dim next_hop_devname, next_hop_int As String
            If reader.Read() Then
                next_hop_devname = reader.Item(5)
                next_hop_int = reader.Item(6)
            End If
            reader.Close()
            cmd = New OleDbCommand("INSERT into " & swiptbl & " (nwnum,int_name,next_hop_devname,next_hop_intname,int_status,ref) values('UA',?,?,?,Yes, " & dev_no & ")  ", Connection)
            cmd.Parameters.AddWithValue("?", subintname)
            cmd.Parameters.AddWithValue("?", If(next_hop_devname, ""))
            cmd.Parameters.AddWithValue("?", If(next_hop_int, ""))
            cmd.ExecuteNonQuery()


        Else
            ' Other interfaces, such as serial, store "UA" in the next-hop fields and do not set
            ' int_status.
            cmd = New OleDbCommand("INSERT into " & swiptbl & " (nwnum,int_name,next_hop_devname,next_hop_intname,ref) values('UA',?,'UA','UA'," & dev_no & ")  ", Connection)
            cmd.Parameters.AddWithValue("?", subintname)
            cmd.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Returns True when the parent interface may not take subinterfaces: its swiptbl ip is
    ''' something other than "UA", or a frmaptble row for it has subint_num -1. With no swiptbl row,
    ''' main_config stays False and only the map check decides.
    ''' </summary>
    Public Function int_config_check() As Boolean
        Dim main_config As Boolean
        Dim cmd As OleDbCommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[int_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        If reader.HasRows = True Then
            reader.Read()
            If reader.Item(2) <> "UA" Then
                main_config = True
            Else
                main_config = False
            End If
        End If
        reader.Close()
        Dim prevflag As Boolean = False
        ' Uses the same join as the duplicate check in frame_subint_insert, but returns only
        ' subint_num.
        cmd = New OleDbCommand("SELECT [" & frmaptble & "].[subint_num] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = cmd.ExecuteReader
        While reader.Read
            ' One -1 row is enough, so the loop stops at the first one.
            If reader.Item(0) = -1 Then
                prevflag = True
                Exit While
            End If
        End While
        reader.Close()
        If main_config = True Or prevflag = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Expands an interface range into ifacetype_range and int_prot_range, indexed by port number.
    ''' Example: the query "interface range fastethernet 0/1 - 5" gives words(3) "0/1", RangeStart 1
    ''' and RangeEnd 5, filling entries 1 to 5 with "0/1" through "0/5". ifacetype_range entries
    ''' also carry the CommandWords(2) prefix. The slot number before "/" is ignored, since every
    ''' entry uses "0/". Both arrays must hold index RangeEnd, and a start above the end fills
    ''' nothing.
    ''' </summary>
    Public Sub interface_range_gen()
        Dim fch As String
        Dim ts2split() As String

        Dim g As Integer
        Dim words() As String = Split(query_rec, " ")

        fch = words(3)

        ts2split = Split(fch, "/")
        RangeStart = CInt(ts2split(1))
        RangeEnd = words(5)
        For g = RangeStart To RangeEnd
            ifacetype_range(g) = CommandWords(2) & "0/" & g
            int_prot_range(g) = "0/" & g
        Next
    End Sub
    ''' <summary>
    ''' Maps the protocol word to one letter in prot_used; any other word leaves prot_used as it
    ''' was.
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
    ''' VLAN configuration reaches vlan_add only when vtpmode_check passes; otherwise only response
    ''' is set.
    ''' </summary>
    Private Sub condfor_switchvlancommand()
        If vtpmode_check() = True Then
            vlan_add(query_rec, CommandWords(0), CommandWords(1))
        Else
            response = "switch should be either in server or transparent mode to configure vlan"
        End If
    End Sub
End Module
