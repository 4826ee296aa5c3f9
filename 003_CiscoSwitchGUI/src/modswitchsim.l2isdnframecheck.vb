' Turns parsed interface-configuration commands, held in module state such as CommandWords,
' interface_type, deviceused, subint_num and routvalues, into OleDb statements on the shared
' Connection. Interface rows are keyed by an int_name plus a ref taken from a device row: the
' first column of SwitchDeviceTable for the swiptbl table, int_index of int_device for int_det.
' Assigning or removing an IP also keeps three things in step: the module's ipaddarr array, the
' neighbour device's next-hop fields, and the sw_riplist and eth_iplist tables. L2isdn_check
' combines six separate dialer and ISDN checks into the l2_isdn flag of the current interface's
' swiptbl row.
Imports System.Data.OleDb

Partial Module modswitchsim

    'sub to UPDATE interface table for shutdown
    Private Sub update_interface_tablefor_shtdown_command(ByVal dev_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        ' Handles both "shutdown" and "no shutdown". Each entry of routvbles from index 0 to
        ' routlen is used as an int_det column name and set to 'down' or 'up', and int_status in
        ' swiptbl is set to 0 or 1 to match.
        Dim int_sql_cmd As OleDbCommand
        Dim cfg_var As String
        Dim indx As Integer

        'Banging Down an interface_determining if Shutdown is In Command
        If CommandWords(0) = "shutdown" Then
            ' The loop walks from routlen down to 0, so routvbles must hold at least routlen+1
            ' entries. The order has no effect on the result because every column gets the same
            ' value.
            For indx = routlen To 0 Step -1
                cfg_var = routvbles(indx)

                ' A loopback0 interface is left untouched on shutdown, both in int_det and in
                ' swiptbl. The test sits inside the loop, so it runs on every pass.
                If (interface_type <> "loopback0") Then
                    ' The column name and dev_index are joined into the SQL text, since a column
                    ' name cannot be a parameter. Only int_name is bound through the ?
                    ' placeholder.
                    int_sql_cmd = New OleDbCommand("UPDATE int_det SET " & cfg_var & "  = 'down' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                    int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
                    int_sql_cmd.ExecuteNonQuery()
                End If
            Next
            If (interface_type <> "loopback0") Then

                int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = 0  where int_name = ? and ref = " & dev_index & " ", Connection)
                int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
                int_sql_cmd.ExecuteNonQuery()

            End If
        End If
        'UPDATE INT_DET FIELD____________________________________________


        'comming UP an interface determinign if there is NO Shutdown_is in COMMand
        If CommandWords(0) = "no" And CommandWords(1) = "shutdown" Then
            ' Unlike shutdown, "no shutdown" has no loopback0 exception, so every interface is
            ' brought back to 'up' and int_status 1.
            For indx = routlen To 0 Step -1
                cfg_var = routvbles(indx)
                int_sql_cmd = New OleDbCommand("UPDATE int_det SET " & cfg_var & "  = 'up' where (int_name= ? and ref = " & dev_index & ") ", Connection)
                int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
                int_sql_cmd.ExecuteNonQuery()
            Next

            int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = 1  where int_name = ? and ref = " & dev_index, Connection)
            int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
            int_sql_cmd.ExecuteNonQuery()

        End If
    End Sub

    ''' <summary>
    ''' Handles two commands. "encapsulation frame-relay [type]" writes the encapsulation and its
    ''' type into int_det for a serial interface. "no ip address" undoes an address through
    ''' rout_ipremove and clears the matching sw_riplist master address.
    ''' </summary>
    Private Sub update_interface_tablefor_encapframe_relay(ByVal dev_ind As Integer, ByVal routvbles() As String)
        Dim cfg_var As String
        Dim indx As Integer
        Dim int_sql_cmd As OleDbCommand

        If (CommandWords(0) = "encapsulation" And CommandWords(1) = "frame-relay" And InStr(interface_type, "serial") <> 0) Then
            ' indx is never assigned and so stays 0. routvbles(0) therefore names the
            ' encapsulation column, and routvbles(1) names the column for the frame-relay type.
            cfg_var = routvbles(indx)
            int_sql_cmd = New OleDbCommand("UPDATE int_det SET " & cfg_var & "  = 'framerelay' where (int_name= ? and ref = " & dev_ind & ") ", Connection)
            int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
            int_sql_cmd.ExecuteNonQuery()
            ' With no third word the type written is 'cisco'. Otherwise the third word is stored
            ' as typed, so "encapsulation frame-relay ietf" writes 'ietf'.
            If (CommandWords(2) = "") Then
                cfg_var = routvbles(indx + 1)
                int_sql_cmd = New OleDbCommand("UPDATE int_det SET " & cfg_var & "  = 'cisco' where (int_name= ? and ref = " & dev_ind & ") ", Connection)
                int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
                int_sql_cmd.ExecuteNonQuery()
            ElseIf (CommandWords(2) <> "") Then
                cfg_var = routvbles(indx + 1)
                ' OleDb placeholders are positional, so @value must be added before @int_name to
                ' line up with the order of the ? marks.
                int_sql_cmd = New OleDbCommand("UPDATE int_det SET " & cfg_var & "  = ? where (int_name= ? and ref = " & dev_ind & ") ", Connection)
                int_sql_cmd.Parameters.AddWithValue("@value", CommandWords(2))
                int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
                int_sql_cmd.ExecuteNonQuery()
            End If
        ElseIf (CommandWords(0) = "encapsulation" And CommandWords(1) = "frame-relay" And (InStr(interface_type, "serial") = 0)) Then
            CommandFound = False
        End If

        'No_IP_ADDRESS Command _____________________________

        If CommandWords(0) = "no" And CommandWords(1) = "ip" And CommandWords(2) = "address" Then

            ' When dev_used_ind is 2, address removal is skipped. adding_ipmaskto_routingtable
            ' skips rout_ipadd under the same test, so adding and removing stay symmetric.
            If dev_used_ind <> 2 Then
                'disassociation take place_MAking entries in Table
                rout_ipremove(deviceused, interface_type)

                ' This reverses the mast_ip that adding_ipmaskto_routingtable writes for this
                ' device and interface. 'UA' is the value these methods write for a cleared field,
                ' and they test it alongside the empty string.
                int_sql_cmd = New OleDbCommand("UPDATE sw_riplist SET mast_ip = 'UA' where mast_dev = ? and mast_int = ? ", Connection)
                int_sql_cmd.Parameters.AddWithValue("@mast_dev", deviceused)
                int_sql_cmd.Parameters.AddWithValue("@mast_int", interface_type)
                int_sql_cmd.ExecuteNonQuery()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Undoes rout_ipadd for one interface of rout_dev. The steps run in this order: find the
    ''' device number, read the current IP before it is overwritten, drop that IP from ipaddarr, set
    ''' ip and mask to 'UA' in swiptbl and int_det, clear the neighbour's next-hop fields, then
    ''' delete the eth_iplist rows for the address.
    ''' </summary>
    Private Sub rout_ipremove(ByVal rout_dev As String, ByVal int_type As String)
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader
        Dim cntr As Integer
        Dim cntr1 As Integer
        Dim remval As String = ""
        Dim next_hdr As String = ""
        Dim next_hip As String = ""

        ' The device must exist. Read's result is not checked, so with no matching row, reading
        ' column 0 throws.
        int_sql_cmd = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@dev_name", rout_dev)
        int_sql_reader = int_sql_cmd.ExecuteReader
        int_sql_reader.Read()
        cntr = int_sql_reader(0)
        int_sql_reader.Close()

        ' Column ordinal 3 of the interface row is taken as its current IP. It must be read here,
        ' before the UPDATE below replaces it with 'UA'. If no row matches, remval stays "".
        int_sql_cmd = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & cntr & "   ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_type)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            remval = int_sql_reader(3)
        End If

        int_sql_reader.Close()
        'REMOVING IP-Address from the array of IP-Address
        For cntr1 = 0 To UBound(ipaddarr)
            If ipaddarr(cntr1) = remval Then
                ipaddarr(cntr1) = ""
                Exit For
            End If
        Next
        'Making IP ADDRESS from International IP Table NULL
        int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET  ip  = 'UA' ,mask  = 'UA' where int_name = ? and ref = " & cntr, Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_type)
        int_sql_cmd.ExecuteNonQuery()

        'Updating the Interface Table IP-Details
        int_sql_cmd = New OleDbCommand("UPDATE int_det SET  ip_address  = 'UA' ,mask_address  = 'UA' where int_name = ? and ref = " & cntr, Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_type)
        int_sql_cmd.ExecuteNonQuery()

        'Updating the Appropriate NEXT-HOP-IP in the next_hop device.

        int_sql_cmd = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & cntr, Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_type)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            next_hdr = int_sql_reader(5)
            next_hip = int_sql_reader(6)

        End If
        int_sql_reader.Close()

        ' cntr is reused here and now holds the neighbour's device number, so the UPDATE below
        ' hits the neighbour's row rather than this device's row.
        If next_hdr <> "" And next_hdr <> "UA" Then 'Validating nexthop device his is not null


            int_sql_cmd = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
            int_sql_cmd.Parameters.AddWithValue("@dev_name", next_hdr)
            int_sql_reader = int_sql_cmd.ExecuteReader
            int_sql_reader.Read()
            cntr = int_sql_reader(0)
            If next_hip <> "" And next_hip <> "UA" Then

                ' Sets the neighbour's next_hopip and next_hopmask to 'UA'. These are the fields
                ' rout_ipadd filled with this interface's address.
                int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET  next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & cntr, Connection)
                int_sql_cmd.Parameters.AddWithValue("@int_name", next_hip)
                int_sql_cmd.ExecuteNonQuery()

            End If
            int_sql_reader.Close()
        End If

        ' Exactly one of the two deletes runs. A router (dev_used_ind 1) removes eth_iplist rows
        ' whose master_ip is the old address, and any other device removes rows whose sub_ip is
        ' the old address.
        If dev_used_ind = 1 Then 'that is Router is Beeing used
            int_sql_cmd = New OleDbCommand("DELETE * from eth_iplist where master_ip = ?", Connection)
            int_sql_cmd.Parameters.AddWithValue("@master_ip", remval)
            int_sql_cmd.ExecuteNonQuery()
        End If

        If dev_used_ind <> 1 Then
            'Removing the IP from eth_ip list table
            int_sql_cmd = New OleDbCommand("DELETE * from eth_iplist where sub_ip = ?", Connection)
            int_sql_cmd.Parameters.AddWithValue("@sub_ip", remval)
            int_sql_cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Writes routvalues into the frmaptble columns named by routvbles. The target row is the one
    ''' whose ref is frame_ip_index and whose subint_num is the module's subint_num.
    ''' </summary>
    Private Sub update_frame_map_table(ByVal frame_ip_index As Integer, ByVal routvbles() As String, ByVal routlen As Integer)
        Dim cntr As Integer = 0
        Dim cntr1 As Integer = 0
        Dim cfg_var As String
        Dim int_sql_cmd As OleDbCommand

        ' cntr walks the column names, while cntr1 walks routvalues and advances only after a
        ' write. routvalues must therefore hold its values packed at the front, because the first
        ' empty entry ends all further writes.
        For cntr = 0 To routlen
            If (routvalues(cntr1) <> "") Then
                cfg_var = routvbles(cntr)
                int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & cfg_var & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", Connection)
                int_sql_cmd.Parameters.AddWithValue("@value", routvalues(cntr1))
                int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
                int_sql_cmd.ExecuteNonQuery()
                cntr1 = cntr1 + 1
            End If
        Next
    End Sub

    'That is Adding IP-Address and MASK-ADDRESS to Routing Table
    Private Sub adding_ipmaskto_routingtable(ByVal ip_add As String, ByVal mask_add As String, ByVal routvbles() As String, ByVal routlen As Integer, ByVal dev_index As Integer)

        ' Sets the interface's IP and mask, and copies the packed routvalues into the int_det
        ' columns named by routvbles for the row with ref dev_index.
        Dim dev_ind As Integer = 0
        Dim cntr As Integer
        Dim cntr1 As Integer
        Dim cfg_var As String
        Dim int_sql_cmd As OleDbCommand

        'Setting the Varible for From Where to Where for fetching the values
        dev_ind = functo_retdevidfrom_routdevtable()

        'That is Router is way was not beeing used_"Router-->Switch" Taking tha IP as input

        If dev_used_ind <> 2 Then
            ' This is the same dev_used_ind 2 exclusion that the "no ip address" handling uses.
            Call rout_ipadd(ip_add, mask_add, deviceused, interface_type)
        End If

        'the below Subroutine is called when Router is used
        If dev_used_ind = 1 And (InStr(interface_type, "ethernet") <> 0 Or InStr(interface_type, "fastethernet") <> 0) Then
            ' Only for a router on an Ethernet-type interface: the address is also passed to
            ' ip_router_populate_new and recorded as mast_ip in sw_riplist. The "no ip address"
            ' handling later resets that mast_ip to 'UA'.
            Call ip_router_populate_new(ip_add, mask_add)

            int_sql_cmd = New OleDbCommand("UPDATE sw_riplist SET mast_ip = ? where mast_dev = ? and mast_int = ? ", Connection)
            int_sql_cmd.Parameters.AddWithValue("@mast_ip", ip_add)
            int_sql_cmd.Parameters.AddWithValue("@mast_dev", deviceused)
            int_sql_cmd.Parameters.AddWithValue("@mast_int", interface_type)
            int_sql_cmd.ExecuteNonQuery()
        End If

        'Porpulating the fields in interface Table
        For cntr = 0 To routlen
            ' This uses the same packing rule as update_frame_map_table: the first empty
            ' routvalues entry stops the remaining column writes.
            If (routvalues(cntr1) <> "") Then
                cfg_var = routvbles(cntr)

                int_sql_cmd = New OleDbCommand("UPDATE int_det SET " & cfg_var & " = ? where int_name = ? and ref = " & dev_index, Connection)
                int_sql_cmd.Parameters.AddWithValue("@value", routvalues(cntr1))
                int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
                int_sql_cmd.ExecuteNonQuery()
                cntr1 = cntr1 + 1
            End If
        Next
    End Sub

    'SUBROUTINE TO ADD THE IP and MASK address to the interface and to the Next_Hdr,Next_hip of Interface Table
    Private Sub rout_ipadd(ByVal rout_ip As String, ByVal rout_mask As String, ByVal rout_dev As String, ByVal int_type As String)
        ' Stores the IP, mask and a new MAC on the interface's swiptbl row. It copies the IP and
        ' mask into the neighbour's next-hop fields, then appends the IP to ipaddarr.
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader
        Dim cntr As Integer
        Dim cntr1 As Integer
        Dim next_hdr As String = ""
        Dim next_hip As String = ""

        Dim mac_address As String
        'Extracting the Device Number from int_device table
        cntr = functoret_devnumfrom_routdevtable(rout_dev)
        'Putting MAC ADDRESS
        mac_address = "00A0.c914."
        ' A new MAC is built on each call from the fixed prefix plus CreateMacAddr's return, and
        ' it overwrites any earlier mac_addr.
        mac_address = mac_address & CreateMacAddr()

        int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET  ip  = ? ,mask  = ?,mac_addr =? where int_name = ? and ref = " & cntr, Connection)
        int_sql_cmd.Parameters.AddWithValue("@ip", rout_ip)
        int_sql_cmd.Parameters.AddWithValue("@mask", rout_mask)
        int_sql_cmd.Parameters.AddWithValue("@mac_addr", mac_address)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_type)
        int_sql_cmd.ExecuteNonQuery()

        'Updating the Appropriate NEXT-HOP-IP in the next_hop device.
        int_sql_cmd = New OleDbCommand("SELECT * from " & swiptbl & " where int_name = ? and ref = " & cntr & "   ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_type)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            next_hdr = int_sql_reader(5)
            next_hip = int_sql_reader(6)

        End If
        int_sql_reader.Close()

        If next_hdr <> "" And next_hdr <> "UA" Then 'Validating nexthop device his is not null


            int_sql_cmd = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
            int_sql_cmd.Parameters.AddWithValue("@dev_name", next_hdr)
            int_sql_reader = int_sql_cmd.ExecuteReader
            int_sql_reader.Read()
            cntr = int_sql_reader(0)
            If next_hip <> "" And next_hip <> "UA" Then

                int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & cntr, Connection)
                int_sql_cmd.Parameters.AddWithValue("@next_hopip", rout_ip)
                int_sql_cmd.Parameters.AddWithValue("@next_hopmask", rout_mask)
                int_sql_cmd.Parameters.AddWithValue("@int_name", next_hip)
                int_sql_cmd.ExecuteNonQuery()

            End If
            int_sql_reader.Close()
        End If

        'Finally Putting the IP-Address in the ADDRESS_ARRAY
        cntr1 = UBound(ipaddarr)
        ipaddarr(cntr1) = rout_ip
        ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)

    End Sub

    ''' <summary>
    ''' Returns the first column of rout_dev's SwitchDeviceTable row, or 0 when there is no such
    ''' row, because cntr keeps its default.
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader
        Dim cntr As Integer

        int_sql_cmd = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@dev_name", rout_dev)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            cntr = int_sql_reader(0)
        End If
        int_sql_reader.Close()
        functoret_devnumfrom_routdevtable = cntr
    End Function
    ''' <summary>
    ''' indx stays 0. routvbles(0) is set to 'dot1q' on the subinterface's frame map row, and
    ''' routvbles(1) receives routvalues(0).
    ''' </summary>
    Private Sub update_tablefor_encapis_dotlq(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        Dim cfg_var As String
        Dim int_sql_cmd As OleDbCommand
        Dim indx As Integer
        cfg_var = routvbles(indx)
        int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & cfg_var & "  = 'dot1q' where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
        int_sql_cmd.ExecuteNonQuery()
        cfg_var = routvbles(indx + 1)
        int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & cfg_var & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        int_sql_cmd.Parameters.AddWithValue("@value", routvalues(indx))
        int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
        int_sql_cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' This is the subinterface version of the serial frame-relay handling. It writes 'framerelay',
    ''' then either 'cisco' or the third command word, to the frmaptble row for frame_ip_index and
    ''' subint_num.
    ''' </summary>
    Private Sub update_tablefor_encapis_framerelay(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        Dim cfg_var As String
        Dim int_sql_cmd As OleDbCommand
        Dim indx As Integer

        cfg_var = routvbles(indx)
        int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & cfg_var & "  =  'framerelay' where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
        int_sql_cmd.ExecuteNonQuery()
        If (CommandWords(2) = "") Then
            cfg_var = routvbles(indx + 1)
            int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & cfg_var & "  = 'cisco' where ref = " & frame_ip_index & " and subint_num = ?", Connection)
            int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
            int_sql_cmd.ExecuteNonQuery()
        ElseIf (CommandWords(2) <> "") Then
            cfg_var = routvbles(indx + 1)
            int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & cfg_var & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", Connection)
            int_sql_cmd.Parameters.AddWithValue("@value", CommandWords(2))
            int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
            int_sql_cmd.ExecuteNonQuery()
        End If
        int_sql_cmd.Dispose()
    End Sub

    'This function will check if the ip address is being used in the same device
    Public Function check_iprepeat(ByVal ip_address As String, ByVal dev As String, ByVal int_type As String) As Boolean
        ' Returns True when ip_address is already in use anywhere it would clash. There are three
        ' sources: another device or interface in swiptbl, another device's
        ' FastEthernet1_ip_address in swvblestbl, or any subint_ip in the frame map table.
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader
        Dim cnt_in_subnet As Integer
        Dim adp_rout As OleDbDataAdapter
        Dim dt_rout As New DataTable
        Dim get_ip As Boolean
        Dim valuestr As String
        Dim ifname As String = ""

        'Selecting the device name and IP address form the both tables
        int_sql_cmd = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[int_name] FROM " & SwitchDeviceTable _
                                       & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" _
                                        & swiptbl & "].[ref] where ip = ? ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@ip", ip_address)
        int_sql_reader = int_sql_cmd.ExecuteReader

        ' A matching row is skipped only when both of these hold: its device equals dev, and its
        ' interface name, after functocheck_waninterfaces, equals interface_type ignoring case.
        ' Re-entering an interface's own address therefore adds nothing to the count.
        cnt_in_subnet = 0
        'Check for the device name and interface name.if same Ip can be allowed after this guy we will count the number of caseses sw1 int_name, sw2 int_name etec
        While int_sql_reader.Read
            ifname = int_sql_reader(2)
            ifname = functocheck_waninterfaces(ifname)
            If int_sql_reader(0) <> dev Or StrComp(ifname, interface_type, CompareMethod.Text) <> 0 Then
                cnt_in_subnet = cnt_in_subnet + 1
            End If
        End While
        int_sql_reader.Close()

        ' swvblestbl holds one column per device name, and each row is one configuration variable.
        ' Only the first row returned is examined, because of the Exit For after the inner loop.
        adp_rout = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        adp_rout.Fill(dt_rout)
        get_ip = False

        For Each row As DataRow In dt_rout.Rows
            For Each col As DataColumn In dt_rout.Columns
                valuestr = row(col)

                ' A match in the deviceused column is ignored, so only other devices'
                ' FastEthernet1 addresses count as clashes.
                If valuestr = ip_address And StrComp(col.ColumnName, deviceused, CompareMethod.Text) <> 0 Then
                    get_ip = True
                    Exit For
                End If
            Next
            Exit For
        Next

        'SELECTING THE FRAME_RELAY IP ADDRESS FROM THE COMMAND TABLE
        int_sql_cmd = New OleDbCommand("SELECT subint_ip from " & frmaptble & " ", Connection)
        int_sql_reader = int_sql_cmd.ExecuteReader

        Dim chk_ifip As Boolean
        chk_ifip = False

        While int_sql_reader.Read()
            If int_sql_reader(0) = ip_address Then
                chk_ifip = True
                Exit While
            End If

        End While

        int_sql_reader.Close()

        ' Any one of the three sources is enough to report the address as already used.
        If cnt_in_subnet >= 1 Or get_ip = True Or chk_ifip = True Then  'device being caonfigured already has this ip
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Builds the subinterface name by joining interface_type and subint_num with a dot; "serial0"
    ''' and 1 give "serial0.1". Bare yes and no are Access boolean literals. The frame map's
    ''' shutdown column and that swiptbl row's int_status receive the same literal.
    ''' </summary>
    Private Sub update_tablefor_noshutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        Dim int_sql_cmd As OleDbCommand
        Dim int_name As String
        int_name = interface_type & "." & subint_num
        int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET  shutdown  = yes where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
        int_sql_cmd.ExecuteNonQuery()

        int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = yes  where int_name = ? and ref = " & dev_index, Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_name)
        int_sql_cmd.ExecuteNonQuery()
    End Sub
    Private Sub update_tablefor_shutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        Dim int_sql_cmd As OleDbCommand
        Dim int_name As String
        int_name = interface_type & "." & subint_num
        int_sql_cmd = New OleDbCommand("UPDATE " & frmaptble & " SET  shutdown  = no where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        int_sql_cmd.Parameters.AddWithValue("@subint_num", subint_num)
        int_sql_cmd.ExecuteNonQuery()

        int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = no  where int_name = ? and ref = " & dev_index, Connection)
        int_sql_cmd.Parameters.AddWithValue("@int_name", int_name)
        int_sql_cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Joins frdevtble to friptble on dev_no = ref. It returns int_index (ordinal 1) for deviceused
    ''' and interface_type, or 0 when no row matches.
    ''' </summary>
    Private Function fetch_indexfrom_frameiptable() As Integer
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader

        Dim frame_ip_cntr As Integer

        int_sql_cmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & _
                                     friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & _
                                     ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            frame_ip_cntr = int_sql_reader(1)
        End If
        int_sql_reader.Close()
        Return frame_ip_cntr
    End Function

    ''' <summary>
    ''' Returns int_index of deviceused in int_device, or 0 if absent. The dialer checks join
    ''' int_det.ref to this int_index.
    ''' </summary>
    Private Function find_devind_from_intdevicetable() As Integer
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader

        Dim cntr As Integer
        int_sql_cmd = New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            cntr = int_sql_reader(0)
        End If
        int_sql_reader.Close()


        Return (cntr)
    End Function

    ''' <summary>
    ''' Sets l2_isdn to 1 only when all six checks pass: ISDN switch type, ppp encapsulation, dialer
    ''' map, a permit dialer list, dialer group and dialer string. Otherwise it sets 0.
    ''' </summary>
    Public Sub L2isdn_check()
        Dim ret_inddev_num As Integer
        Dim eoverd As Boolean = False
        Dim encapval As Boolean = False
        Dim dialmap As Boolean = False
        Dim dialerlist As Boolean = False
        Dim dialgroup As Boolean = False
        Dim dialstring As Boolean = False
        Dim l2isdn As Integer = 0

        ' swiptbl rows are keyed by the SwitchDeviceTable device number, not by the int_device
        ' index that the checks below use.
        ret_inddev_num = functo_retdevidfrom_routdevtable()

        'use this function call
        eoverd = checkswitchtypeexists()
        ' All six checks run before the test, with no early exit. A single failure, such as
        ' encap_short holding 'hdlc', leaves l2isdn at 0.
        encapval = checkencapexists()
        dialmap = checkfordialermapexists()
        dialerlist = checkfordialerlistexists()
        dialgroup = checkfordialergroupexists()
        dialstring = checkfordialerstringexists()

        If eoverd And encapval And dialmap And dialerlist And dialgroup And dialstring Then
            l2isdn = 1
            update_ripospfandeigrp_tableforl2isdn(l2isdn, ret_inddev_num)
        Else
            l2isdn = 0

            update_ripospfandeigrp_tableforl2isdn(l2isdn, ret_inddev_num)
        End If
    End Sub
    ''' <summary>
    ''' The 0 or 1 is joined into the SQL as a number, and only the interface name is bound.
    ''' </summary>
    Private Sub update_ripospfandeigrp_tableforl2isdn(ByVal l2isdn As Integer, ByVal dev_num As Integer)
        Dim Int_sql_cmd As OleDbCommand

        Int_sql_cmd = New OleDbCommand("UPDATE " & swiptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num, Connection)
        Int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
        Int_sql_cmd.ExecuteNonQuery()
    End Sub

    'This function will check if the Dailer-String Exists or not
    Private Function checkfordialerstringexists() As Boolean
        ' Returns True when the int_det row exists and d_string is anything other than "Not Set",
        ' compared ignoring case. A missing row gives False.
        Dim Int_sql_cmd As OleDbCommand
        Dim Int_sql_reader As OleDbDataReader
        Dim dialer_string As Boolean = False

        Int_sql_cmd = New OleDbCommand("SELECT int_det.d_string FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        Int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        Int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
        Int_sql_reader = Int_sql_cmd.ExecuteReader

        If Int_sql_reader.HasRows Then
            Int_sql_reader.Read()
            If StrComp(Int_sql_reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                dialer_string = True
            End If
        End If
        Int_sql_reader.Close()

        Return dialer_string
    End Function

    'Here is te function to check if the Dialer-group num exist or not
    Private Function checkfordialergroupexists() As Boolean
        ' Returns True when the int_det row exists and d_group_num is not "Not Set", compared
        ' ignoring case. A missing row gives False.
        Dim Int_sql_cmd As OleDbCommand
        Dim Int_sql_reader As OleDbDataReader
        Dim dialer_group As Boolean = False

        Int_sql_cmd = New OleDbCommand("SELECT int_det.d_group_num FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        Int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        Int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
        Int_sql_reader = Int_sql_cmd.ExecuteReader

        If Int_sql_reader.HasRows Then
            Int_sql_reader.Read()
            If StrComp(Int_sql_reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                dialer_group = True
            End If
        End If
        Int_sql_reader.Close()

        Return dialer_group
    End Function

    ''' <summary>
    ''' Does the same lookup as functoret_devnumfrom_routdevtable, but for the module's deviceused,
    ''' and returns 0 when that device is missing.
    ''' </summary>
    Private Function functo_retdevidfrom_routdevtable() As Integer
        Dim int_sql_cmd As OleDbCommand
        Dim int_sql_reader As OleDbDataReader
        Dim cntr As Integer

        int_sql_cmd = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ?  ", Connection)
        int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        int_sql_reader = int_sql_cmd.ExecuteReader
        If int_sql_reader.HasRows Then
            int_sql_reader.Read()
            cntr = int_sql_reader(0)
        End If
        int_sql_reader.Close()
        functo_retdevidfrom_routdevtable = cntr
    End Function

    'Here is the function to check if Dial-List exists or not
    Private Function checkfordialerlistexists() As Boolean
        ' Only the first dlist_type row is read. The value under deviceused's column must equal
        ' "permit", ignoring case. Any other value, a missing column or no row gives False.
        Dim adp_rout As OleDbDataAdapter
        Dim dt_rout As New DataTable
        checkfordialerlistexists = False
        adp_rout = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'dlist_type' ", Connection)
        adp_rout.Fill(dt_rout)

        For Each row As DataRow In dt_rout.Rows
            For Each col As DataColumn In dt_rout.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    If StrComp(CStr(row(col)), "permit", CompareMethod.Text) = 0 Then
                        Return True
                    End If
                End If
            Next
            Exit For
        Next
    End Function

    'This function will Check for Encap-Type to be Ppp or not
    Private Function checkencapexists() As Boolean
        ' Compares with =, not StrComp with Text, so whether "PPP" also passes depends on the
        ' project's Option Compare setting, unlike the other checks.
        Dim Int_sql_cmd As OleDbCommand
        Dim Int_sql_reader As OleDbDataReader
        Dim encap As Boolean = False

        Int_sql_cmd = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        Int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        Int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
        Int_sql_reader = Int_sql_cmd.ExecuteReader
        If Int_sql_reader.HasRows Then
            Int_sql_reader.Read()
            If Int_sql_reader(0) = "ppp" Then
                encap = True
            End If
        End If
        Int_sql_reader.Close()

        Return encap
    End Function
    ''' <summary>
    ''' Only the first isdn_switch_type row is read. Any value other than "Not Set" under
    ''' deviceused's column counts as configured. No row or no such column gives False.
    ''' </summary>
    Private Function checkswitchtypeexists() As Boolean
        Dim adp_rout As OleDbDataAdapter
        Dim dt_rout As New DataTable
        checkswitchtypeexists = False
        adp_rout = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'isdn_switch_type'  ", Connection)
        adp_rout.Fill(dt_rout)

        For Each row As DataRow In dt_rout.Rows
            For Each col As DataColumn In dt_rout.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    If StrComp(CStr(row(col)), "Not Set", CompareMethod.Text) <> 0 Then
                        Return True
                    End If
                End If
            Next
            Exit For
        Next

    End Function

    'This function will check if Dailer Map exists or not
    Private Function checkfordialermapexists() As Boolean
        ' Returns True when the int_det row exists and dailer_dest_ip is not "Not Set", compared
        ' ignoring case. A missing row gives False.
        Dim Int_sql_cmd As OleDbCommand
        Dim Int_sql_reader As OleDbDataReader
        Dim dialer_map As Boolean = False

        Int_sql_cmd = New OleDbCommand("SELECT int_det.dailer_dest_ip FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        Int_sql_cmd.Parameters.AddWithValue("@dev_name", deviceused)
        Int_sql_cmd.Parameters.AddWithValue("@int_name", interface_type)
        Int_sql_reader = Int_sql_cmd.ExecuteReader

        If Int_sql_reader.HasRows Then
            Int_sql_reader.Read()
            If StrComp(Int_sql_reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                dialer_map = True
            End If
        End If
        Int_sql_reader.Close()

        Return dialer_map
    End Function

End Module
