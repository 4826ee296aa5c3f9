' Reads and writes simulated switch and router state in an OLE DB database, driven by shared
' module state (Connection, deviceused, interface_type, int_port, subint_num, ifacetype,
' CommandWords) that the command parser sets before these routines run. It covers IPv6 EIGRP and
' OSPF settings, frame-relay sub-interface IP assignment with a duplicate check, per-port security
' settings, and the write commands that erase or copy the startup configuration. The variables
' table holds one row per configuration variable and one column per device, so several routines
' scan the column names for one matching deviceused before they read or update that cell. Outcomes
' for the user go into the shared response string, not return values. condfor_ipaddresscommand
' calls check_subint_iprepeat before frame_ip_insert, and portsec_macaddress calls
' condfor_switchportmode first.
Imports System.Data.OleDb
Partial Module modswitchsim

#Region "Codescreatedearlier"


    ''' <summary>
    ''' Splits the command text on spaces and chooses an action by word position. Example: "ipv6
    ''' eigrp 10" has word 1 "eigrp", so the current interface is marked as EIGRP and its AS number
    ''' is stored as 10. "router-id X" writes X to the EIGRP rows and the OSPF rows for the device,
    ''' "no shutdown" sets shut_down, and "ipv6 router eigrp N" renumbers every EIGRP row of the
    ''' device.
    ''' </summary>
    Private Sub update_ipv6_eigrpinfo(ByVal queryrec As String)
        'fn used to execute and configure the Ipv6 eigrp routing
        'Created on : 2/2/13
        Dim cmd, cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intdevnum As Integer
        Dim strarraystring() As String
        Dim intasno As Integer
        'Execute query
        cmd1 = New OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ?", Connection)
        ' If(deviceused, "") binds an empty string instead of Nothing, so the OLE DB parameter
        ' always has a value.
        cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
        dr = cmd1.ExecuteReader()
        'Find the switch device number from sw_device table :Modified started on : 31/07/13: Error on executing the router eigbrp command
        If dr.HasRows Then
            dr.Read()
            ' The first column is taken as the device number. If no device row matches, intdevnum
            ' stays 0 and all later statements target ref=0.
            intdevnum = dr.Item(0)
        End If
        dr.Close()
        ' Split uses single spaces, so a double space produces an empty element and shifts every
        ' later word index by one.
        strarraystring = Split(queryrec, " ")
        ' Check the first split of queryrec determines eigrp or ospf or router-id
        'Added on 9/04/13:started
        If UBound(strarraystring) > 0 Then
            ' Word 1 is tested before the word-0 branches, so "ipv6 eigrp N" is handled here even
            ' though its first word is not examined.
            If strarraystring(1) = "eigrp" Then
                'Find the Eigrp number
                intasno = strarraystring(2)
                'Update the route info:
                cmd = New OleDbCommand("update IPV_info set nw_protocol ='e' where ref=" & intdevnum & " and int_name=?", Connection)
                cmd.Parameters.AddWithValue("?", If(interface_type, ""))
                cmd.ExecuteNonQuery()
                'Modified started on 31/07/13:
                Dim cmd4 As New OleDbCommand("select eigrp_num from IPV6_eigrp_info where int_name=? and ref=" & intdevnum, Connection)
                cmd4.Parameters.AddWithValue("?", If(interface_type, ""))
                ' The reader is used only through HasRows, to choose between updating the existing
                ' row for this interface and device and inserting a new one.
                dr = cmd4.ExecuteReader
                If dr.HasRows Then
                    Dim cmd5 As New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & intasno & " where int_name=? and ref=" & intdevnum, Connection)
                    cmd5.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd5.ExecuteNonQuery()
                Else
                    Dim cmd5 As New OleDbCommand("insert into IPV6_eigrp_info(int_name,eigrp_num,ref) values(?," & intasno & "," & intdevnum & ")", Connection)
                    cmd5.Parameters.AddWithValue("?", If(interface_type, ""))
                    cmd5.ExecuteNonQuery()
                End If
                dr.Close()
                'Modified ended
                Exit Sub
            ElseIf strarraystring(0) = "router-id" Then
                ' The router id is applied to all EIGRP rows of the device, not only to the
                ' current interface.
                cmd = New OleDbCommand("update IPV6_eigrp_info set router_id =? where ref=" & intdevnum, Connection)
                cmd.Parameters.AddWithValue("?", strarraystring(1))
                cmd.ExecuteNonQuery()
                'update the router id of OSPF
                cmd1 = New OleDbCommand("select int_name,ref from IPV6_OSPF_Info where int_name<>'UA' and ref=?", Connection)
                cmd1.Parameters.AddWithValue("?", intdevnum)
                dr = cmd1.ExecuteReader
                While dr.Read()
                    ' OLE DB binds ? placeholders by position, so the parameters must be added in
                    ' the order router_id, int_name, ref.
                    Dim cmd2 As New OleDbCommand("update IPV6_OSPF_Info set router_id=? where int_name=? and ref=?", Connection)
                    cmd2.Parameters.AddWithValue("?", strarraystring(1))
                    cmd2.Parameters.AddWithValue("?", dr.Item(0))
                    cmd2.Parameters.AddWithValue("?", dr.Item(1))
                    cmd2.ExecuteNonQuery()
                End While
                dr.Close()
            ElseIf strarraystring(0) = "no" And strarraystring(1) = "shutdown" Then
                ' "no shutdown" sets shut_down to 1 on every EIGRP row of the device, whatever the
                ' current interface.
                cmd = New OleDbCommand("update IPV6_eigrp_info set shut_down =1 where ref=" & intdevnum, Connection)
                cmd.ExecuteNonQuery()
            ElseIf UBound(strarraystring) > 2 Then
                If strarraystring(1) = "router" And strarraystring(2) = "eigrp" Then
                    intasno = strarraystring(3)
                    Dim cmd3 As New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" & intasno & " where ref=" & intdevnum, Connection)
                    cmd3.ExecuteNonQuery()
                End If
            End If
        End If
        'Added ended on 9/04/13
        Exit Sub
    End Sub



    ''' <summary>
    ''' routvalues(0) and routvalues(1) hold the address and mask parsed earlier. A new address is
    ''' stored through frame_ip_insert; a repeated one only sets the response message.
    ''' </summary>
    Private Sub condfor_ipaddresscommand()
        ' fn to create the sub interface ip address in frame relay
        Dim ip_address, mask_address As String
        ip_address = routvalues(0)
        mask_address = routvalues(1)
        If check_subint_iprepeat(ip_address) = False Then
            frame_ip_insert(ip_address, mask_address)
            Exit Sub
        Else
            response = "This address is already assigned.Please choose another Address"
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the address is already in the switch IP table, or when the join of device,
    ''' interface and sub-interface map finds exactly one row with this address that belongs to a
    ''' different device, interface or sub-interface. Rows for the current sub-interface are not
    ''' counted, so assigning its own address again returns False.
    ''' </summary>
    Private Function check_subint_iprepeat(ByVal ip_address As String) As Boolean
        ' fn to check if the ip address is already assigned
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim blnip, blnswipexist, blnrtipexist As Boolean
        Dim introw As Integer
        ' Each flag starts False and is set only by a matching row, so an empty table never
        ' reports a duplicate.
        blnswipexist = False
        'check that the ip address is not already assigned to sw_ip_info
        'Updated on 3/2/13
        cmd = New OleDbCommand("SELECT ip FROM " & swiptbl & " where ip = ?", Connection)
        cmd.Parameters.AddWithValue("?", If(ip_address, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            blnswipexist = True
        End If
        '2/2/13
        dr.Close()
        blnrtipexist = False
        'Updated on 3/2/13
        cmd = New OleDbCommand("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        dr = cmd.ExecuteReader()
        While dr.Read()
            Dim var As String = dr(0)
        End While
        '2/2/13
        dr.Close()
        introw = 0
        ' Added on 3/4/13: started
        'Check that the cuurent switch is not using the same ip address
        cmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name, " & frmaptble & ".subint_num," & frmaptble & ".subint_ip FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frmaptble & ".subint_ip = ?", Connection)
        cmd.Parameters.AddWithValue("?", If(ip_address, ""))
        dr = cmd.ExecuteReader()
        While dr.Read()
            'Check that device name and int_name and subint_num is not repeated
            'Updated on 3/2/13
            If dr.Item(0) <> deviceused Or (StrComp(dr.Item(1), interface_type, CompareMethod.Text)) <> 0 Or (StrComp(dr.Item(2), subint_num, CompareMethod.Text)) <> 0 Then
                introw = introw + 1
            End If
        End While
        '2/2/13 *****
        dr.Close()

        ' Worked cases: count 1 gives True; count 0 or 2 with no address in the switch table gives
        ' False.
        If introw = 1 Or blnswipexist = True Or blnrtipexist = True Then
            blnip = True
        Else
            blnip = False
        End If
        Return blnip
    End Function

    ''' <summary>
    ''' Needs subint_num to be set before it runs; when it is empty, only the response message is
    ''' set and nothing is stored.
    ''' </summary>
    Public Sub frame_ip_insert(ByVal ip_add As String, ByVal mask_add As String)
        'created on 10/2/13
        'fn to create the sub interface and add ip address in SW_rc_int_ipNode folder    
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim interface_type1 As String
        Dim intdevno As Integer

        'Modified on 9/4/13: Started
        If subint_num = "" Then
            response = "Please create the suninterface fiirst"
            Exit Sub
        End If
        'Modified on 9/4/13: Ended
        'To fetch the Interfaceindex of the device if the device is switch or router 
        'Moved out of this fn  split the interface type and sub interface number on 2/2/13
        cmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ?", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            intdevno = dr.Item(1)
        End If
        dr.Close()
        'Updated line on 9/4/13
        interface_type1 = interface_type & "." & subint_num
        rout_ipadd(ip_add, mask_add, deviceused, interface_type1)

    End Sub


    ''' <summary>
    ''' Handles the "switchport port-security ..." forms. Each form writes one column of the
    ''' port_security row keyed by the device index and int_port, inserting the row when
    ''' check_portsecuritydetails_exists finds none and updating it otherwise. The exact word count
    ''' (UBound) separates forms that share leading words.
    ''' </summary>
    Public Sub portsec_mac_add(ByVal maccmd As String)
        Dim cmd1 As OleDbCommand
        Dim strarraystring() As String
        Dim intdevnum As Integer
        Dim strport As String
        intdevnum = functoret_switchdevind()
        strarraystring = Split(maccmd, " ")
        strport = int_port
        ' UBound = 1 means exactly two words, which turns port security on. Example: "switchport
        ' port-security maximum 5" has UBound 3 and word 2 "maximum", so it reaches the
        ' max_macaddr branch and stores "5".
        If strarraystring(0) = "switchport" And strarraystring(1) = "port-security" And UBound(strarraystring) = 1 Then
            'Check if the record exists
            If check_portsecuritydetails_exists(intdevnum) = False Then
                ' True concatenated into a string gives the text "True", which the SQL reads as a
                ' boolean literal.
                cmd1 = New OleDbCommand("INSERT INTO port_security (port,port_security,ref) VALUES (?," & True & "," & intdevnum & ")", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            Else
                ' The port placeholder appears twice, once in SET and once in WHERE, so the same
                ' value is bound twice in positional order.
                cmd1 = New OleDbCommand("update port_security set port=?,port_security=True where ref=" & intdevnum & " and port=?", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            End If
            Exit Sub
        ElseIf strarraystring(0) = "switchport" And strarraystring(1) = "port-security" And strarraystring(2) = "violation" And UBound(strarraystring) = 3 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                cmd1 = New OleDbCommand("INSERT INTO port_security (port,violation_mode,ref) VALUES (?,?," & intdevnum & ")", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(3))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update port_security set port=?,violation_mode=? where ref=" & intdevnum & " and port=?", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(3))
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            End If
            Exit Sub
        ElseIf strarraystring(0) = "switchport" And strarraystring(1) = "port-security" And strarraystring(2) = "mac-address" And UBound(strarraystring) = 3 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                cmd1 = New OleDbCommand("INSERT INTO port_security (port,mac_addr,ref) VALUES (?,?," & intdevnum & ")", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(3))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update port_security set port=?,mac_addr=? where ref=" & intdevnum & " and port=?", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(3))
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            End If
            Exit Sub
        ElseIf strarraystring(0) = "switchport" And strarraystring(1) = "port-security" And strarraystring(2) = "maximum" And UBound(strarraystring) = 3 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                cmd1 = New OleDbCommand("INSERT INTO port_security (port,max_macaddr,ref) VALUES (?,?," & intdevnum & ")", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(3))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update port_security set port=?,max_macaddr=? where ref=" & intdevnum & " and port=?", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(3))
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            End If
            Exit Sub
        ElseIf strarraystring(0) = "switchport" And strarraystring(1) = "port-security" And strarraystring(2) = "mac-address" And strarraystring(3) = "sticky" And UBound(strarraystring) = 4 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                cmd1 = New OleDbCommand("INSERT INTO port_security (port,sticky_macaddr,ref) VALUES (?,?," & intdevnum & ")", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(4))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update port_security set port=?,sticky_macaddr=? where ref=" & intdevnum & " and port=?", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(4))
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            End If
            Exit Sub
        ElseIf strarraystring(0) = "switchport" And strarraystring(1) = "port-security" And strarraystring(2) = "aging" And strarraystring(3) = "time" And UBound(strarraystring) = 4 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                cmd1 = New OleDbCommand("INSERT INTO port_security (port,aging_time,ref) VALUES (?,?," & intdevnum & ")", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(4))
                cmd1.ExecuteNonQuery()
            Else
                cmd1 = New OleDbCommand("update port_security set port=?,aging_time =? where ref=" & intdevnum & " and port=?", Connection)
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.Parameters.AddWithValue("?", strarraystring(4))
                cmd1.Parameters.AddWithValue("?", If(strport, ""))
                cmd1.ExecuteNonQuery()
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Looks up the port from the shared int_port, not from a parameter, so callers must use the
    ''' same int_port value they later write as the port.
    ''' </summary>
    Private Function check_portsecuritydetails_exists(ByVal intdevnum As Integer) As Boolean
        'created on 16/12/12
        'Check the record already exists in port_security
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim blntru As Boolean
        cmd = New OleDbCommand("select * from port_security where ref=" & intdevnum & " and port =?", Connection)
        cmd.Parameters.AddWithValue("?", If(int_port, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            blntru = True
        Else
            blntru = False
        End If
        dr.Close()
        Return blntru
    End Function

    ''' <summary>
    ''' Stores a MAC address for the current port, but only after condfor_switchportmode confirms
    ''' access mode. Rows here are keyed by ref_dev and the device id from functoret_finddeviceid,
    ''' while portsec_mac_add keys by ref and functoret_switchdevind.
    ''' </summary>
    Private Sub portsec_macaddress(ByVal maccmd As String)
        ' fn to create the  port security mac address
        Dim strmacarray() As String
        Dim strmacaddress, strint_port As String
        Dim intdevnum As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim msgstr As String = ""
        If condfor_switchportmode() = False Then
            'Updated on 2/2/13
            msgstr = functtoret_switchportmode()
            'Updated on 2/2/13
            response = ifacetype & " is a " & msgstr & ", port security parameters cannot be set"
            Exit Sub
        End If


        strmacarray = Split(maccmd, " ")
        ' The fourth word (index 3) is the MAC address.
        strmacaddress = strmacarray(3)
        strint_port = int_port
        intdevnum = functoret_finddeviceid()
        'check that the entry already there in port_security if so update the mac address else insert the details
        cmd = New OleDbCommand("select * from port_security where ref_dev=" & intdevnum & " and port=?", Connection)
        cmd.Parameters.AddWithValue("?", If(strint_port, ""))
        dr = cmd.ExecuteReader()
        ' HasRows decides between updating mac_addr on the existing row for this device and port
        ' and inserting a new row.
        If dr.HasRows Then
            cmd = New OleDbCommand("update port_security set mac_addr=? where ref_dev=" & intdevnum & " and port =?", Connection)
            cmd.Parameters.AddWithValue("?", strmacaddress)
            cmd.Parameters.AddWithValue("?", If(strint_port, ""))
            cmd.ExecuteNonQuery()
        Else
            cmd = New OleDbCommand("INSERT INTO port_security (port,mac_addr,ref_dev) VALUES (?,?," & intdevnum & ")", Connection)
            cmd.Parameters.AddWithValue("?", If(strint_port, ""))
            cmd.Parameters.AddWithValue("?", strmacaddress)
            cmd.ExecuteNonQuery()
        End If
        dr.Close()
    End Sub

    ''' <summary>
    ''' Reads the cell in the row named ifacetype &amp; "_trunk_admode" and in the column whose name
    ''' equals deviceused, ignoring case. "dynamic desirable" maps to "dynamic port" and "trunk" to
    ''' "trunk port"; any other value is returned unchanged, and "" is returned when no row or
    ''' column matches.
    ''' </summary>
    Private Function functtoret_switchportmode() As String
        'created on 21/03/13
        'Find the trunking mode from sw_varible table for the particular interface type
        Dim strmsgtext As String = ""
        Dim strquery As String
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        Dim dtr As DataRow
        Dim dtc As DataColumn
        strmsgtext = ""
        strquery = ifacetype & "_trunk_admode"
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ?", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", strquery)
        da.Fill(dt)
        ' Only the first row is scanned, because of Exit For. The GoTo leaves both loops as soon
        ' as the device column is found.
        For Each dtr In dt.Rows
            For Each dtc In dt.Columns
                If StrComp(dtc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strmsgtext = dtr.Item(dtc)
                    GoTo lbtrunmodefound
                End If
            Next
            Exit For
        Next
lbtrunmodefound:
        If strmsgtext = "dynamic desirable" Then
            strmsgtext = "dynamic port"
        Else
            If strmsgtext = "trunk" Then
                strmsgtext = "trunk port"
            End If
        End If
        Return strmsgtext
    End Function

    ''' <summary>
    ''' Uses the same row and column lookup as functtoret_switchportmode, but on the "_trunk_opmode"
    ''' variable. Returns True only when the value equals "access" in any letter case; a missing row
    ''' or column leaves "", which gives False.
    ''' </summary>
    Private Function condfor_switchportmode() As Boolean
        'created on 16/03/13
        'Find the trunking operational mode from SW_Variables table and check the IOS supports port security feature
        Dim boltext As Boolean
        Dim strmsgtext As String
        Dim strquery As String
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        Dim dtr As DataRow
        Dim dtc As DataColumn
        strmsgtext = ""
        strquery = ifacetype & "_trunk_opmode"
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ?", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", strquery)
        da.Fill(dt)
        For Each dtr In dt.Rows
            For Each dtc In dt.Columns
                If StrComp(dtc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strmsgtext = dtr.Item(dtc)
                    GoTo lbcontd
                End If
            Next
            Exit For
        Next
lbcontd:
        If UCase(strmsgtext) = "ACCESS" Then
            boltext = True
        Else
            boltext = False
        End If
        Return boltext
    End Function

#End Region

#Region "GlobalconfschCommands"

    ''' <summary>
    ''' Dispatches on the second command word: "erase" clears the stored startup-config, "memory"
    ''' copies the configuration into it, and "terminal" passes the first two words to
    ''' showcmddisplay.
    ''' </summary>
    Private Sub condfor_writecommand()
        Select Case CommandWords(1)
            Case "erase"
                '  'fnerase - clears the stored startup configuration
                fnerase("startup-config")
            Case "memory"
                '  fncopy() - perform all the copy command functionality
                If dev_used_ind = 1 Then
                    device_cat = "Router"
                ElseIf dev_used_ind = 2 Then
                    device_cat = "Switch"
                End If
                fncopy()
            Case "terminal"
                showcmddisplay(CommandWords(0) & " " & CommandWords(1))
        End Select
    End Sub

    ''' <summary>
    ''' Returns the device's cell from the vtp_mode row. If no row or no matching column exists, the
    ''' function name is never assigned and the result is Nothing.
    ''' </summary>
    Private Function findvtpmode(ByVal strdevname As String) As String
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        Dim dtr As DataRow
        Dim dtc As DataColumn

        da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        da.Fill(dt)
        For Each dtr In dt.Rows
            For Each dtc In dt.Columns
                If StrComp(dtc.ColumnName, strdevname, CompareMethod.Text) = 0 Then
                    findvtpmode = dtr.Item(dtc)
                    Exit Function
                End If
            Next
            Exit For
        Next
    End Function

    ''' <summary>
    ''' Replaces the device's cell for the given variable with a fixed "not present" message, so
    ''' later reads of that variable get this text.
    ''' </summary>
    Private Sub fnerase(ByVal con_query As String)
        'created on 23/07/12
        'fn to clear the stored configuration of the device
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        Dim dtr As DataRow
        Dim dtc As DataColumn
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ?", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", If(con_query, ""))
        da.Fill(dt)
        For Each dtr In dt.Rows
            For Each dtc In dt.Columns
                If StrComp(dtc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    ' Column names cannot be parameters, so deviceused is concatenated into the
                    ' SQL. This runs only after a column with that name has been found.
                    Dim cmd As New OleDbCommand("UPDATE " & swvblestbl & " SET " & deviceused & " = '%% Non-volatile configuration memory is not present' where Config_Variable = ?", Connection)
                    cmd.Parameters.AddWithValue("?", If(con_query, ""))
                    cmd.ExecuteNonQuery()
                    Exit Sub
                End If
            Next
            Exit For
        Next

    End Sub

    ''' <summary>
    ''' Builds a startup-config text and stores it in the device's cell of the "startup-config" row.
    ''' For routers it is a fixed header, then one block per interface row of the device (hostname,
    ''' interface, IPv4 address and mask, IPv6 address and mask, description), then the line
    ''' passwords. For switches it is the text from fetch_runningconfdet. Any other device_cat
    ''' writes nothing.
    ''' </summary>
    Private Sub fncopy()
        'created on 03/12/13
        'fn to copy the running config details to the startup
        'Modified on 8/4/13: full fb is modified
        Dim strintip, strintname, strintsubnet, strhstname, strlinecons, strlinevty, strlineaux, strintstatus, strrunconf As String
        Dim strqry As String
        Dim strlinecons1, strlineaux1, strlinevty1 As String
        Dim strrunconf1 As String = ""
        Dim cmd, cmd1 As OleDbCommand
        Dim dr, dr1 As OleDbDataReader
        Dim intdevno As Integer
        Dim dt As New DataTable
        Dim da As OleDbDataAdapter
        Dim dtr As DataRow
        Dim dtc As DataColumn
        Dim stripv61, stripv62 As String

        fetchdevplatform(deviceused)
        ' The device number is used to find IPv6 rows in IPV_Info.
        intdevno = functoret_devnumfrom_routdevtable(deviceused)

        ' The header text is fixed and does not depend on the device.
        strqry = "Current Configuration: 500 bytes" & vbCrLf & "version 12.0" & vbCrLf & "service timestamps debug uptime" & vbCrLf & "service timestamps log uptime" & vbCrLf & "no service password-encryption" & vbCrLf & "!"
        'Query to be created
        If device_cat = "Router" Then
            cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ?", Connection)
            cmd.Parameters.AddWithValue("?", If(deviceused, ""))
            dr = cmd.ExecuteReader()
            While dr.Read()
                ' Overwrites the shared interface_type, so after the loop it holds the last
                ' interface name read.
                interface_type = dr.Item(3)
                strintip = dr.Item(4)
                strintsubnet = dr.Item(5)
                strintstatus = dr.Item(9)
                ' IPv6 rows marked 'UA' are excluded, and only the first matching row is used;
                ' with no row, both IPv6 fields read "Not Set".
                cmd1 = New OleDbCommand("select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=" & intdevno & " and ip_fulladd<>'UA'", Connection)
                cmd1.Parameters.AddWithValue("?", If(interface_type, ""))
                dr1 = cmd1.ExecuteReader()
                If dr1.HasRows Then
                    dr1.Read()
                    stripv61 = dr1.Item(0)
                    stripv62 = dr1.Item(1)
                Else
                    stripv61 = "Not Set"
                    stripv62 = "Not Set"
                End If
                dr1.Close()
                'Updated below line on 14/2/13
                strlinecons = fetchlineconsolpass()
                strlineaux = fetchauxpass()
                strlinevty = fetchvtypass()
                If strlinecons <> "nill" Then
                    strlinecons1 = vbCrLf & "line cons 0" & vbCrLf & "Password " & strlinecons & vbCrLf & "login"
                Else
                    strlinecons1 = vbCrLf & "line cons 0"
                End If
                If strlineaux <> "nill" Then
                    strlineaux1 = vbCrLf & "line aux 0" & vbCrLf & "Password " & strlineaux & vbCrLf & "login"
                Else
                    strlineaux1 = vbCrLf & "line aux 0"
                End If
                If strlinevty <> "nill" Then
                    strlinevty1 = vbCrLf & "line vty 0 4 " & vbCrLf & "Password " & strlinevty & vbCrLf & "login"
                Else
                    strlinevty1 = vbCrLf & "line vty 0 4"
                End If
                ' The hostname comes from the shared device value and is repeated in every
                ' interface block.
                strhstname = device
                strintname = dr.Item(3)
                strintip = dr.Item(4)
                strintsubnet = dr.Item(5)
                strintstatus = dr.Item(9)

                strrunconf1 = vbCrLf & "hostname " & strhstname & vbCrLf & "interface " & strintname & vbCrLf & "ip address " & strintip & vbCrLf & "mask address " & strintsubnet & vbCrLf & "ipv6 address " & stripv61 & vbCrLf & "ipv6 mask address " & stripv62 & vbCrLf & "description " & strintstatus
                strqry = strqry & vbCrLf & strrunconf1

            End While
            dr.Close()
            ' With no interface rows these line strings are never assigned. String concatenation
            ' treats Nothing as empty, so only the header is stored.
            strqry = strqry & strlinecons1 & strlineaux1 & strlinevty1
            da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'startup-config' ", Connection)
            da.Fill(dt)
            For Each dtr In dt.Rows
                For Each dtc In dt.Columns
                    If StrComp(dtc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & deviceused & " = ? where Config_Variable = 'startup-config' ", Connection)
                        cmd.Parameters.AddWithValue("?", strqry)
                        cmd.ExecuteNonQuery()
                        GoTo lbdone
                    End If
                Next
' The label sits before the outer Next, so the GoTo ends the column scan for the current row once
' the cell has been written.
lbdone:
            Next
        ElseIf device_cat = "Switch" Then
            ' The switch path stores the running-configuration text as returned; a Nothing result
            ' is stored as an empty string.
            strrunconf = fetch_runningconfdet()
            da = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'startup-config' ", Connection)
            da.Fill(dt)
            For Each dtr In dt.Rows
                For Each dtc In dt.Columns
                    If StrComp(dtc.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        cmd = New OleDbCommand("UPDATE " & swvblestbl & " SET " & deviceused & " = ? where Config_Variable = 'startup-config' ", Connection)
                        cmd.Parameters.AddWithValue("?", If(strrunconf, ""))
                        cmd.ExecuteNonQuery()
                        GoTo lbdone1
                    End If
                Next
lbdone1:
            Next
        End If
    End Sub

#End Region
End Module
