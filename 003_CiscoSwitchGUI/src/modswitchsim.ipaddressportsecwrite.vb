' Handles configuration commands for a simulated router or switch by reading and writing rows in
' an OLE DB database through the shared Connection. The IPv6 EIGRP, subinterface address and
' port-security handlers first find the current device's reference number. They then insert or
' update rows keyed by that number and by the current interface or port. The write dispatcher
' either stamps an erase message into the startup-config row, stores a generated configuration
' there, or shows the terminal output. Configuration variables sit one row per variable with one
' column per device, so lookups scan the column names for the one matching deviceused.
Imports System.Data.OleDb
Partial Module modswitchsim

#Region "IPV6"
    ''' <summary>
    ''' Splits the command on single spaces and picks a case by word position. Second word "eigrp"
    ''' binds the current interface to an EIGRP number. First word "router-id" sets the router ID on
    ''' the device's EIGRP rows and its named OSPF interface rows. "no shutdown" sets shut_down to
    ''' 1. A line of four or more words with "router eigrp" as words two and three renumbers the
    ''' device's EIGRP rows.
    ''' </summary>
    Private Sub update_ipv6_eigrpinfo(ByVal queryrec As String)
        Dim ref As Integer
        Dim split_string() As String
        Dim eigrpnum As Integer
        Dim com As OleDbCommand
        Dim read As OleDbDataReader
        ' The first column of the matching device row becomes ref. If the device is not found, ref
        ' stays 0 and every later statement targets ref 0.
        com = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        read = com.ExecuteReader
        If read.HasRows Then
            read.Read()
            ref = read.Item(0)
        End If
        read.Close()
        ' Splitting on one space means doubled spaces produce empty words, which shift the
        ' positions tested below.
        split_string = Split(queryrec, " ")
        If UBound(split_string) > 0 Then
            ' For "ipv6 eigrp 10", split_string(2) is "10" and is converted implicitly to the
            ' Integer 10. A non-numeric word there throws a conversion error.
            If split_string(1) = "eigrp" Then
                eigrpnum = split_string(2)
                ' The interface's IPV_info row is marked with protocol 'e' before its EIGRP row is
                ' written.
                com = New OleDbCommand("update IPV_info set nw_protocol ='e' where ref=" & ref & " and int_name=?", Connection)
                com.Parameters.AddWithValue("?", If(interface_type, ""))
                com.ExecuteNonQuery()
                ' This read only decides between update and insert, so each interface and device
                ' pair keeps a single EIGRP row. The reader is closed after the write.
                com = New OleDbCommand("select eigrp_num from IPV6_eigrp_info where int_name=? and ref=" & ref, Connection)
                com.Parameters.AddWithValue("?", If(interface_type, ""))
                read = com.ExecuteReader
                If read.HasRows Then
                    com = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & eigrpnum & " where int_name=? and ref=" & ref, Connection)
                    com.Parameters.AddWithValue("?", If(interface_type, ""))
                    com.ExecuteNonQuery()
                Else
                    com = New OleDbCommand("insert into IPV6_eigrp_info(int_name,eigrp_num,ref) values(?," & eigrpnum & "," & ref & ")", Connection)
                    com.Parameters.AddWithValue("?", If(interface_type, ""))
                    com.ExecuteNonQuery()
                End If
                read.Close()
            ElseIf split_string(0) = "router-id" Then
                ' There is no int_name filter here, so every EIGRP row of the device receives the
                ' same router ID.
                com = New OleDbCommand("update IPV6_eigrp_info set router_id =? where ref=" & ref, Connection)
                com.Parameters.AddWithValue("?", split_string(1))
                com.ExecuteNonQuery()
                ' Rows named 'UA' are skipped. Each remaining OSPF interface row gets the router
                ' ID, matched by both the int_name and the ref read back from that row.
                com = New OleDbCommand("select int_name,ref from IPV6_OSPF_Info where int_name<>'UA' and ref=" & ref, Connection)
                read = com.ExecuteReader
                While read.Read()
                    com = New OleDbCommand("update IPV6_OSPF_Info set router_id=? where int_name=? and ref=" & read.Item(1), Connection)
                    com.Parameters.AddWithValue("?", split_string(1))
                    com.Parameters.AddWithValue("?", read.Item(0))
                    com.ExecuteNonQuery()
                End While
                read.Close()
            ElseIf split_string(0) = "no" And split_string(1) = "shutdown" Then
                com = New OleDbCommand("update IPV6_eigrp_info set shut_down =1 where ref=" & ref, Connection)
                com.ExecuteNonQuery()
            ElseIf UBound(split_string) > 2 Then
                If split_string(1) = "router" And split_string(2) = "eigrp" Then
                    eigrpnum = split_string(3)
                    com = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & eigrpnum & " where ref=" & ref, Connection)
                    com.ExecuteNonQuery()
                End If
            End If
        End If
    End Sub

#End Region
#Region "read common interface config channels"
    ''' <summary>
    ''' Takes the address and mask from routvalues positions 0 and 1. They go to frame_ip_insert
    ''' only when check_subint_iprepeat finds no conflict; otherwise response carries the refusal
    ''' text and nothing is written.
    ''' </summary>
    Private Sub condfor_ipaddresscommand()
        Dim ip_address As String
        Dim mask_address As String
        ip_address = routvalues(0) 'address
        mask_address = routvalues(1) 'net_mask
        If check_subint_iprepeat(ip_address) = False Then
            frame_ip_insert(ip_address, mask_address)
        Else
            response = "This address is already assigned.Please choose another Address"
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the switch IP table already holds the address, or when a subinterface map
    ''' row holds it for a different device, interface or subinterface number. Re-entering the
    ''' address already mapped to the current subinterface is therefore not a repeat.
    ''' </summary>
    Private Function check_subint_iprepeat(ByVal ip_address As String) As Boolean
        Dim oldcommand As OleDbCommand
        Dim oldread As OleDbDataReader
        Dim vble_count As Integer
        Dim fr_count As Integer
        Dim eth_count As Integer
        ' Only the existence of a matching row matters; any row with an equal ip sets result to
        ' True.
        oldcommand = New OleDbCommand("SELECT ip FROM " & swiptbl & " where ip = ? ", Connection)
        oldcommand.Parameters.AddWithValue("?", If(ip_address, ""))
        oldread = oldcommand.ExecuteReader
        Dim result As Boolean = False
        If oldread.HasRows Then
            oldread.Read()
            result = True
        End If
        oldread.Close()
        oldcommand = New OleDbCommand("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        oldread = oldcommand.ExecuteReader
        Dim fcheck As Boolean = False
        Dim retr_fast_ip As String
        Do While oldread.Read
            retr_fast_ip = oldread.Item(0)
        Loop
        oldread.Close()

        ' The join runs from the device table's dev_no to the interface table's ref, then from the
        ' interface's int_index to the map table's ref. Each row returned gives the device name,
        ' interface name and subinterface number that hold the address.
        oldcommand = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name, " & frmaptble & ".subint_num," & frmaptble & ".subint_ip FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frmaptble & ".subint_ip = ? ", Connection)
        oldcommand.Parameters.AddWithValue("?", If(ip_address, ""))
        oldread = oldcommand.ExecuteReader
        Do While oldread.Read
            ' A row counts only when at least one of device, interface or subinterface number
            ' differs from the current ones. Interface name and subinterface number are compared
            ' without regard to case. Because Or is used, all three comparisons are always
            ' evaluated.
            If oldread.Item(0) <> deviceused Or StrComp(oldread.Item(1), interface_type, CompareMethod.Text) <> 0 Or StrComp(oldread.Item(2), subint_num, CompareMethod.Text) <> 0 Then
                fr_count = fr_count + 1
            End If
        Loop
        oldread.Close()
        ' A repeat is reported when any other subinterface holds the address, or when the
        ' switch IP table has it.
        If fr_count >= 1 Or result = True Or fcheck = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Needs a subinterface number: an empty subint_num only sets a prompt in response. Otherwise
    ''' the address goes to rout_ipadd under the dotted subinterface name, together with the device
    ''' name.
    ''' </summary>
    Public Sub frame_ip_insert(ByVal ip_add As String, ByVal mask_add As String)
        Dim intt_type As String
        Dim ref As Integer = 0
        Dim frcommand As OleDbCommand
        Dim frread As OleDbDataReader

        If subint_num = "" Then
            response = "Please create the suninterface fiirst"
        Else
            ' The interface's int_index is read into ref when the device and interface pair
            ' exists; otherwise ref stays 0.
            frcommand = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
            frcommand.Parameters.AddWithValue("?", If(deviceused, ""))
            frcommand.Parameters.AddWithValue("?", If(interface_type, ""))
            frread = frcommand.ExecuteReader
            If frread.HasRows Then
                frread.Read()
                ref = frread.Item(1)
            End If
            frread.Close()
            ' For example, interface "Serial0" with subint_num "1" gives "Serial0.1".
            intt_type = interface_type & "." & subint_num
            rout_ipadd(ip_add, mask_add, deviceused, intt_type)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Recognises the "switchport port-security" forms by word count and keywords and writes only
    ''' the column each form sets. The target is the port_security row for the current port and
    ''' device: it is inserted when check_portsecuritydetails_exists finds none and updated
    ''' otherwise. Several commands therefore fill one row over time.
    ''' </summary>
    Public Sub portsec_mac_add(ByVal maccmd As String)
        Dim devind As Integer
        ' devind is the ref value used in the existence check and in every insert or update below.
        devind = functoret_switchdevind()

        Dim port_name As String
        Dim SPLITTED() As String
        SPLITTED = Split(maccmd, " ")
        ' The port comes from module-level int_port, the same value the existence check filters
        ' on, so the check and the write address the same row.
        port_name = int_port
        Dim eth_command As OleDbCommand
        ' Exactly two words turn port security on for the port.
        If SPLITTED(0) = "switchport" And SPLITTED(1) = "port-security" And UBound(SPLITTED) = 1 Then
            If check_portsecuritydetails_exists(devind) = False Then
                ' Concatenating True yields the text True inside the SQL, which the database reads
                ' as a boolean literal.
                eth_command = New OleDbCommand("INSERT INTO port_security (port,port_security,ref) VALUES (?," & True & "," & devind & ")", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            Else
                ' OLE DB binds the ? markers by position, so the port name is supplied twice,
                ' first for SET and then for WHERE. Setting port to the value it is filtered on
                ' leaves only port_security changed.
                eth_command = New OleDbCommand("update port_security set port=?,port_security=True where ref=" & devind & " and port=?", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            End If
        ElseIf SPLITTED(0) = "switchport" And SPLITTED(1) = "port-security" And SPLITTED(2) = "violation" And UBound(SPLITTED) = 3 Then
            If check_portsecuritydetails_exists(devind) = False Then
                eth_command = New OleDbCommand("INSERT INTO port_security (port,violation_mode,ref) VALUES (?,?," & devind & ")", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(3))
                eth_command.ExecuteNonQuery()
            Else
                eth_command = New OleDbCommand("update port_security set port=?,violation_mode=? where ref=" & devind & " and port=?", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(3))
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            End If
        ElseIf SPLITTED(0) = "switchport" And SPLITTED(1) = "port-security" And SPLITTED(2) = "mac-address" And UBound(SPLITTED) = 3 Then
            If check_portsecuritydetails_exists(devind) = False Then
                eth_command = New OleDbCommand("INSERT INTO port_security (port,mac_addr,ref) VALUES (?,?," & devind & ")", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(3))
                eth_command.ExecuteNonQuery()
            Else
                eth_command = New OleDbCommand("update port_security set port=?,mac_addr=? where ref=" & devind & " and port=?", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(3))
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            End If
        ElseIf SPLITTED(0) = "switchport" And SPLITTED(1) = "port-security" And SPLITTED(2) = "maximum" And UBound(SPLITTED) = 3 Then
            If check_portsecuritydetails_exists(devind) = False Then
                eth_command = New OleDbCommand("INSERT INTO port_security (port,max_macaddr,ref) VALUES (?,?," & devind & ")", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(3))
                eth_command.ExecuteNonQuery()
            Else
                eth_command = New OleDbCommand("update port_security set port=?,max_macaddr=? where ref=" & devind & " and port=?", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(3))
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            End If

        ElseIf UBound(SPLITTED) = 4 AndAlso SPLITTED(0) = "switchport" AndAlso SPLITTED(1) = "port-security" AndAlso SPLITTED(2) = "mac-address" AndAlso SPLITTED(3) = "sticky" Then
            If check_portsecuritydetails_exists(devind) = False Then
                eth_command = New OleDbCommand("INSERT INTO port_security (port,sticky_macaddr,ref) VALUES (?,?," & devind & ")", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(4))
                eth_command.ExecuteNonQuery()
            Else
                eth_command = New OleDbCommand("update port_security set port=?,sticky_macaddr=? where ref=" & devind & " and port=?", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(4))
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            End If
        ElseIf UBound(SPLITTED) = 4 AndAlso SPLITTED(0) = "switchport" AndAlso SPLITTED(1) = "port-security" AndAlso SPLITTED(2) = "aging" AndAlso SPLITTED(3) = "time" Then
            If check_portsecuritydetails_exists(devind) = False Then
                eth_command = New OleDbCommand("INSERT INTO port_security (port,aging_time,ref) VALUES (?,?," & devind & ")", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(4))
                eth_command.ExecuteNonQuery()
            Else
                eth_command = New OleDbCommand("update port_security set port=?,aging_time =? where ref=" & devind & " and port=?", Connection)
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.Parameters.AddWithValue("?", SPLITTED(4))
                eth_command.Parameters.AddWithValue("?", If(port_name, ""))
                eth_command.ExecuteNonQuery()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches ref against the device number passed in, but takes the port from module-level
    ''' int_port rather than from a parameter. Any matching row gives True, and the reader is closed
    ''' on both paths before returning.
    ''' </summary>
    Private Function check_portsecuritydetails_exists(ByVal intdevnum As Integer) As Boolean
        Dim port_comm As OleDbCommand
        Dim port_read As OleDbDataReader
        port_comm = New OleDbCommand("select * from port_security where ref=" & intdevnum & " and port =?", Connection)
        port_comm.Parameters.AddWithValue("?", If(int_port, ""))
        port_read = port_comm.ExecuteReader
        If port_read.HasRows Then
            port_read.Close()
            Return True
        Else
            port_read.Close()
            Return False
        End If
    End Function

#Region "runningconfdetails of command write"
    ''' <summary>
    ''' Dispatches on the second command word. "erase" overwrites the startup-config entry. "memory"
    ''' sets device_cat from dev_used_ind before fncopy, which branches on it. "terminal" passes the
    ''' first two words to showcmddisplay. Any other word does nothing.
    ''' </summary>
    Private Sub condfor_writecommand()
        Dim command As String
        If CommandWords(1) = "erase" Then
            command = "startup-config"
            fnerase(command)
        ElseIf CommandWords(1) = "memory" Then
            ' Only 1 and 2 are mapped; any other value leaves device_cat at whatever it held
            ' before.
            If dev_used_ind = 1 Then
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                device_cat = "Switch"
            End If
            fncopy()
        ElseIf CommandWords(1) = "terminal" Then
            command = CommandWords(0) & " " & CommandWords(1)
            showcmddisplay(command)
        End If
    End Sub
#End Region
#Region "Functions used to obtain values for various categories"

    ''' <summary>
    ''' Reads the vtp_mode row and returns the value in the column whose name equals the device
    ''' name, compared without regard to case. Only the first row is examined.
    ''' </summary>
    Private Function findvtpmode(ByVal strdevname As String) As String
        Dim da As OleDbDataAdapter
        Dim dt As DataTable = New DataTable
        Dim clsvmode As String = ""
        da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        da.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                clsvmode = col.ColumnName
                If StrComp(clsvmode, strdevname, CompareMethod.Text) = 0 Then
                    findvtpmode = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
    End Function

#End Region
#Region "if command erase issued"
    ''' <summary>
    ''' Replaces the device's value in the con_query row with a fixed message. The write happens
    ''' only when that row exists and has a column named after deviceused.
    ''' </summary>
    Private Sub fnerase(ByVal con_query As String)
        Dim command As OleDbCommand

        Dim count As Integer = 0
        Dim da As OleDbDataAdapter
        Dim dt As DataTable = New DataTable
        Dim classval As String = ""
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ?", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", If(con_query, ""))
        da.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                classval = col.ColumnName
                If StrComp(classval, deviceused, CompareMethod.Text) = 0 Then
                    ' Parameters cannot name columns, so deviceused is concatenated as the column
                    ' name. The write is reached only after deviceused has matched an existing
                    ' column name.
                    command = New OleDbCommand("UPDATE " & swvblestbl & " SET " & deviceused & " = '" & "%% Non-volatile configuration memory is not present" & "' where Config_Variable = ? ", Connection)
                    command.Parameters.AddWithValue("?", If(con_query, ""))
                    command.ExecuteNonQuery()
                    Exit For
                End If
            Next
            ' Leaving the outer loop here means only the first returned row is ever examined.
            Exit For
        Next

    End Sub
#End Region
#Region "if command copy run start issued"
    ''' <summary>
    ''' Builds a configuration text and stores it in the device's column of the startup-config row.
    ''' For a router it lists each interface's IPv4 address, mask and description, plus its IPv6
    ''' address from IPV_Info or "Not Set", under a fixed header. The line password blocks follow
    ''' the interface blocks. For a switch it stores the text from fetch_runningconfdet.
    ''' </summary>
    Private Sub fncopy()
        Dim devnumber As Integer
        Dim ipaddress As String = ""
        Dim mask_address As String = ""
        Dim technology As String = ""
        Dim lineconsoldet As String = ""
        Dim auxdet As String = ""
        Dim vtydet As String = ""
        Dim interface_mainconfig As String
        Dim formedconfig As String = ""
        Dim formedinterfaceconfig As String
        Dim dev_platform As String
        Dim gencommand As OleDbCommand
        Dim genread, secondread As OleDbDataReader
        Dim ipadd As String
        Dim masg_add As String
        Dim description As String
        Dim current_forminterface_config As String = ""
        Dim gencommand1 As OleDbCommand
        Dim genread1 As OleDbDataReader
        Dim vlan_interface As String
        ' Create a new instance of a DataAdapter.
        Dim da As OleDbDataAdapter
        ' Create a new instance of a DataTable.
        Dim dt As DataTable = New DataTable
        Dim editcol As String
        Dim editvble As String

        dev_platform = fetchdevplatform(deviceused)

        ' devnumber is the ref used to look up each interface's IPv6 row.
        devnumber = functoret_devnumfrom_routdevtable(deviceused)
        ' The header is fixed text and is the same for every device.
        vlan_interface = "Current Configuration: 500 bytes" & vbNewLine
        vlan_interface = vlan_interface & "version 12.0" & vbNewLine
        vlan_interface = vlan_interface & "service timestamps debug uptime" & vbNewLine
        vlan_interface = vlan_interface & "service timestamps log uptime" & vbNewLine
        vlan_interface = vlan_interface & "no service password-encryption" & vbNewLine
        vlan_interface = vlan_interface & "!"
        If device_cat = "Router" Then
            ' Fields below are read by position from SELECT *, so they depend on the column order
            ' of int_device and int_det.
            gencommand = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", Connection)
            gencommand.Parameters.AddWithValue("?", If(deviceused, ""))
            ' The loop writes each row's interface name into module-level interface_type. It is
            ' saved here and restored after the loop so the caller's current interface survives.
            Dim saved_interface_type As String = interface_type
            genread = gencommand.ExecuteReader
            Do While genread.Read
                interface_type = genread(3)
                ipadd = genread(4)
                masg_add = genread(5)
                description = genread(9)

                ' Rows whose ip_fulladd is 'UA' are excluded, and only the first matching row is
                ' used.
                gencommand = New OleDbCommand("select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=" & devnumber & " and ip_fulladd<>'UA'", Connection)
                gencommand.Parameters.AddWithValue("?", If(interface_type, ""))
                genread1 = gencommand.ExecuteReader
                If genread1.HasRows Then
                    genread1.Read()
                    ipaddress = genread1(0)
                    mask_address = genread1(1)
                Else
                    ipaddress = "Not Set"
                    mask_address = "Not Set"
                End If
                genread1.Close()
                ' The line block is rebuilt on every row, so only the last row's version is
                ' appended after the loop. With no interface rows it stays Nothing, which
                ' concatenates as an empty string.
                lineconsoldet = fetchlineconsolpass()
                auxdet = fetchauxpass()
                vtydet = fetchvtypass()
                ' The value "nill" marks a line with no password; such a line prints only its
                ' header, without Password or login.
                If lineconsoldet <> "nill" Then
                    formedinterfaceconfig = vbNewLine & "line cons 0" & vbNewLine & "Password " & lineconsoldet & vbNewLine & "login"
                Else
                    formedinterfaceconfig = vbNewLine & "line cons 0"
                End If
                If auxdet <> "nill" Then
                    formedinterfaceconfig = formedinterfaceconfig & vbNewLine & "line aux 0" & vbNewLine & "Password " & auxdet & vbNewLine & "login"
                Else
                    formedinterfaceconfig = formedinterfaceconfig & vbNewLine & "line aux 0"
                End If
                If vtydet <> "nill" Then
                    formedinterfaceconfig = formedinterfaceconfig & vbNewLine & "line vty 0 4 " & vbNewLine & "Password " & vtydet & vbNewLine & "login"
                Else
                    formedinterfaceconfig = formedinterfaceconfig & vbNewLine & "line vty 0 4"
                End If
                ' Each interface block repeats the hostname taken from device, followed by the
                ' IPv4 fields from the join and the IPv6 fields from the lookup above.
                current_forminterface_config = vbNewLine & "hostname " & device & vbNewLine & "interface " & interface_type & vbNewLine & "ip address " & ipadd & vbNewLine & "mask address " & masg_add & vbNewLine & "ipv6 address " & ipaddress & vbNewLine & "ipv6 mask address " & mask_address & vbNewLine & "description " & description
                vlan_interface = vlan_interface & vbNewLine & current_forminterface_config

            Loop
            genread.Close()
            interface_type = saved_interface_type
            vlan_interface = vlan_interface & formedinterfaceconfig
            ' The text is saved only if the startup-config row has a column whose name equals
            ' deviceused, compared without regard to case.
            da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'startup-config' ", Connection)
            da.Fill(dt)
            For Each row As DataRow In dt.Rows

                For Each col As DataColumn In dt.Columns

                    editcol = col.ColumnName
                    If StrComp(editcol, deviceused, CompareMethod.Text) = 0 Then
                        gencommand = New OleDbCommand("UPDATE " & swvblestbl & " SET " & deviceused & " = ? where Config_Variable = 'startup-config' ", Connection)
                        gencommand.Parameters.AddWithValue("?", vlan_interface)
                        gencommand.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next

        ElseIf device_cat = "Switch" Then
            ' A switch's stored configuration is the same text that fetch_runningconfdet produces
            ' for display.
            vlan_interface = fetch_runningconfdet()
            da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'startup-config' ", Connection)
            da.Fill(dt)
            For Each row As DataRow In dt.Rows

                For Each col As DataColumn In dt.Columns

                    editcol = col.ColumnName
                    If StrComp(editcol, deviceused, CompareMethod.Text) = 0 Then
                        gencommand = New OleDbCommand("UPDATE " & swvblestbl & " SET " & deviceused & " = ? where Config_Variable = 'startup-config' ", Connection)
                        gencommand.Parameters.AddWithValue("?", vlan_interface)
                        gencommand.ExecuteNonQuery()
                        Exit For
                    End If
                Next
            Next

        End If
    End Sub
#End Region
#Region "Function to return the runslines of devices on which command run"

    ''' <summary>
    ''' Reads the hostname and the FastEthernet1 address, mask and shutdown variables from the
    ''' device's column, then fills a fixed template. The template holds a header, the hostname,
    ''' twelve FastEthernet interfaces without addresses, a Vlan 1 block with the stored values, and
    ''' closing lines. A variable with no row or no device column stays an empty string.
    ''' </summary>
    Private Function fetch_runningconfdet() As String
        Dim configforrun As String = ""
        Dim configforrun1 As String = ""
        Dim ethipadd As String = ""
        Dim ethmaskaddr As String = ""
        Dim ethinterface As String = ""
        Dim ethshutdown As String = ""
        Dim formedinterface_interface As String
        Dim i As Integer
        Dim vlantoint As String

        ' Create a new instance of a DataAdapter.
        Dim da As OleDbDataAdapter
        ' Create a new instance of a DataTable.
        Dim dt As DataTable = New DataTable
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'hostname' ", Connection)
        da.Fill(dt)
        For Each row As DataRow In dt.Rows

            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    configforrun = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Clearing the rows before each Fill stops the previous variable's row from being read
        ' again; the columns are reused because every query shares one schema.
        dt.Rows.Clear()
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        da.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    ethipadd = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next

        dt.Rows.Clear()
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_dec_mask' ", Connection)
        da.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    ethmaskaddr = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        dt.Rows.Clear()
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_shutdown' ", Connection)
        da.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    ethshutdown = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next

        configforrun1 = "Building configuration..." & vbNewLine & "Current configuration:" & vbNewLine & "!" & vbNewLine & "Version 12.1" & vbNewLine & "no service pad" & vbNewLine & "service timestamps debug uptime" & vbNewLine & "service timestamps log uptime" & vbNewLine & "no service password-encryption" & "!" & vbNewLine & "HostName" & vbNewLine & configforrun & vbNewLine & "!" & vbNewLine & "!" & vbNewLine & "ip subnet - zero" & vbNewLine & "!" & vbNewLine & "spanning-tree extend system-id" & vbNewLine & "!" & vbNewLine & "!" & vbNewLine & "spanning-tree extend system-id" & vbNewLine & "!" & vbNewLine & "!" & vbNewLine
        ' For example, i = 1 gives "interface FastEthernet0/1" followed by "no ip address" and
        ' "!".
        For i = 1 To 12
            formedinterface_interface = "interface FastEthernet0/" & i & vbNewLine & "no ip address" & vbNewLine & "!" & vbNewLine

            ethinterface = ethinterface & formedinterface_interface
        Next

        ' The stored address, mask and shutdown text are inserted verbatim, each on its own line,
        ' under the Vlan 1 heading.
        vlantoint = "interface Vlan 1" & vbNewLine & "ip address" & vbNewLine & ethipadd & vbNewLine & "mask address" & vbNewLine & ethmaskaddr & vbNewLine & "no ip route-cache" & vbNewLine & ethshutdown & vbNewLine & "!" & vbNewLine & "ip classless" & vbNewLine & "no ip http server" & vbNewLine & "!" & vbNewLine & "!" & vbNewLine & "line con 0" & vbNewLine & "transport input none" & vbNewLine & "line aux 0" & vbNewLine & "line vty 0 15" & vbNewLine & "!" & vbNewLine & "no scheduler allocate" & vbNewLine & "end"
        ethinterface = ethinterface & vbNewLine & vlantoint
        configforrun1 = configforrun1 & vbNewLine & ethinterface
        Return configforrun1
    End Function

#End Region

End Module
