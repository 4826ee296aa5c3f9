' Turns parsed simulator commands into reads and writes against the OLE DB database that holds
' each simulated device's state: IPv6 EIGRP settings, subinterface IP addresses, switch
' port-security entries, and the erase and write-memory handling of the startup configuration.
' Every routine works from module-level state set elsewhere (deviceused, interface_type,
' subint_num, int_port, CommandWords, routvalues) and reports problems by assigning response
' rather than throwing. Most tables link rows to a device through a numeric ref, but the
' configuration-variable table keeps one row per variable and one column per device name, so
' several routines scan its columns to find the current device before writing. Values are bound
' through addparam_text as positional '?' parameters, so the order of those calls must match the
' order of the placeholders.
Option Explicit On
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' OLE DB binds parameters by position, not by name, so each '?' in a statement is filled in
    ''' the order this helper is called; a Nothing value is stored as an empty string rather than
    ''' passed as a null.
    ''' </summary>
    Private Sub addparam_text(ByVal cmd As OleDbCommand, ByVal value As String)
        cmd.Parameters.AddWithValue("?", If(value, ""))
    End Sub

    ''' <summary>
    ''' Applies one IPv6 EIGRP command line to the current device. The device key is read from the
    ''' first column of its DeviceTable row; if no row matches, refdevname stays 0 and the later
    ''' statements target ref=0. The command is split on single spaces and dispatched by token
    ''' position, with the 'eigrp' test on the second word checked before the tests on the first
    ''' word.
    ''' </summary>
    Private Sub update_ipv6_eigrpinfo(ByVal queryrec As String)
        Dim qstrdevcom As String

        Dim comdevinfo As OleDbCommand, drdevinfo As OleDbDataReader
        Dim readstr() As String
        Dim refdevname As Integer

        qstrdevcom = "SELECT * from " & DeviceTable & " where dev_name = ? "
        comdevinfo = New OleDbCommand(qstrdevcom, Connection)
        addparam_text(comdevinfo, deviceused)
        drdevinfo = comdevinfo.ExecuteReader()
        If drdevinfo.HasRows Then
            drdevinfo.Read()
            refdevname = CInt(drdevinfo.Item(0))
        End If
        drdevinfo.Close()
        readstr = Split(queryrec, " ")
        'this portion is for getting the protocol number for 
        '  the eigrp protocol in the ipv6 static info table
        If UBound(readstr) > 0 Then
            ' Interface form such as 'ipv6 eigrp 10': a missing or non-numeric third token raises
            ' an exception at the CInt call.
            If readstr(1) = "eigrp" Then
                Dim protocolnomb As Integer
                protocolnomb = CInt(readstr(2))
                ' Sets nw_protocol to 'e' on this device's row for the interface in IPV_info; the
                ' device key is inlined and only the interface name is bound.
                Dim comifupdate As OleDbCommand = New OleDbCommand("update IPV_info set nw_protocol " & _
                                                                   "='e' where ref=" + CStr(refdevname) + " and int_name=?", Connection)
                addparam_text(comifupdate, interface_type)
                comifupdate.ExecuteNonQuery()


                Dim comdevinfo2 As OleDbCommand

                'update the ipv6_eigrp_info table here
                'check if record exists
                'if yes update the record with the eigrp_number
                'else insert the new record
                qstrdevcom = "select eigrp_num from IPV6_eigrp_info where int_name=? and ref=" + CStr(refdevname)
                comdevinfo2 = New OleDbCommand(qstrdevcom, Connection)
                addparam_text(comdevinfo2, interface_type)
                ' The existence check chooses between update and insert, so repeating the command
                ' for the same interface changes its eigrp_num instead of adding a second row for
                ' that interface and device.
                drdevinfo = comdevinfo2.ExecuteReader()
                If drdevinfo.HasRows Then
                    comifupdate = New OleDbCommand("update IPV6_eigrp_info set eigrp_num=" + CStr(protocolnomb) + " where int_name=? and ref=" + CStr(refdevname), Connection)
                    addparam_text(comifupdate, interface_type)
                    comifupdate.ExecuteNonQuery()
                Else
                    comifupdate = New OleDbCommand("insert into IPV6_eigrp_info(int_name,eigrp_num,ref) values(?," + CStr(protocolnomb) + "," + CStr(refdevname) + ")", Connection)
                    addparam_text(comifupdate, interface_type)
                    comifupdate.ExecuteNonQuery()
                End If
                drdevinfo.Close()
            ElseIf readstr(0) = "router-id" Then
                ' The router ID is written to every EIGRP row of the device, not to a single
                ' interface.
                Dim comifupdate As OleDbCommand = New OleDbCommand("update IPV6_eigrp_info set router_id " & _
                                                                      "=? where ref=" + CStr(refdevname), Connection)
                addparam_text(comifupdate, readstr(1))
                comifupdate.ExecuteNonQuery()

                Dim comdevinfo3 As OleDbCommand
                ' The same router ID is copied onto the device's IPv6 OSPF rows, skipping rows
                ' whose int_name is 'UA'; each row is updated one at a time using the ref and name
                ' read back from the reader.
                qstrdevcom = "select int_name,ref from IPV6_OSPF_Info where int_name<>'UA' and ref=" + CStr(refdevname)
                comdevinfo3 = New OleDbCommand(qstrdevcom, Connection)
                drdevinfo = comdevinfo3.ExecuteReader()
                While drdevinfo.Read()
                    Dim comifupdate2 As OleDbCommand = New OleDbCommand("update IPV6_OSPF_Info set router_id=? where int_name=? and ref=" & drdevinfo.Item(1), Connection)
                    addparam_text(comifupdate2, readstr(1))
                    ' Router ID is added first and interface name second, matching the order of
                    ' the two placeholders.
                    addparam_text(comifupdate2, drdevinfo.Item(0))
                    comifupdate2.ExecuteNonQuery()
                End While
                drdevinfo.Close()

            ElseIf readstr(0) = "no" And readstr(1) = "shutdown" Then
                ' 'no shutdown' sets shut_down to 1 on all of the device's EIGRP rows; the UBound
                ' > 0 test above guarantees readstr(1) exists here.
                Dim comifupdate As OleDbCommand = New OleDbCommand("update IPV6_eigrp_info set shut_down " & _
                                                                      "=1 where ref=" + CStr(refdevname), Connection)
                comifupdate.ExecuteNonQuery()


            ElseIf UBound(readstr) > 2 Then
                If readstr(1) = "router" And readstr(2) = "eigrp" Then
                    Dim eigrpnum As Integer
                    eigrpnum = CInt(readstr(3))
                    Dim comifupdate As OleDbCommand = New OleDbCommand("update IPV6_eigrp_info set eigrp_num" & _
                                            "=" + CStr(eigrpnum) & " where ref=" + CStr(refdevname), Connection)
                    comifupdate.ExecuteNonQuery()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handles an IP address command for a subinterface: routvalues holds the address at index 0
    ''' and the mask at index 1, and the address is stored only when check_subint_iprepeat reports
    ''' no clash; otherwise response carries the message.
    ''' </summary>
    Private Sub condfor_ipaddresscommand()

        Dim ipadd As String, maskadd As String

        ipadd = routvalues(0)
        maskadd = routvalues(1)

        If check_subint_iprepeat(ipadd) = False Then
            frame_ip_insert(ipadd, maskadd)
        Else
            response = "This address is already assigned.Please choose another Address"
        End If

    End Sub

    ''' <summary>
    ''' Returns True when the address is already in use in any of three places; a hit in any one of
    ''' them is enough.
    ''' </summary>
    Private Function check_subint_iprepeat(ByVal ip_address As String) As Boolean
        Dim strIPcom As String, ipcomm As OleDbCommand, ipdr As OleDbDataReader
        Dim ipexists As Boolean, readvarable_value As String
        'this is for checking if the ip address exists in the swiptble
        strIPcom = "SELECT ip FROM " & swiptbl & " where ip = ? "
        ipcomm = New OleDbCommand(strIPcom, Connection)
        addparam_text(ipcomm, ip_address)
        ipdr = ipcomm.ExecuteReader()
        ipexists = False
        If ipdr.HasRows Then
            ipdr.Read()
            ipexists = True
        End If
        ipdr.Close()
        'this is for checking whether the ip address is assigned to the vble table 
        strIPcom = "SELECT * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_ip_address" & "' "
        ipcomm = New OleDbCommand(strIPcom, Connection)
        ipdr = ipcomm.ExecuteReader()
        Dim readipadd As Boolean
        readipadd = False
        While ipdr.Read
            readvarable_value = ipdr(0)
            For i As Integer = 0 To ipdr.FieldCount - 1
                If Not IsDBNull(ipdr(i)) AndAlso CStr(ipdr(i)) = ip_address Then readipadd = True
            Next
        End While

        ipdr.Close()
        ' Joins devices, interfaces and frame relay map entries to find every subinterface already
        ' holding this address.
        strIPcom = "SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name, " _
                         & frmaptble & ".subint_num," & frmaptble & ".subint_ip FROM (" & frdevtble &
                         " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & _
                         frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & _
                         frmaptble & ".subint_ip = ? "
        ipcomm = New OleDbCommand(strIPcom, Connection)
        addparam_text(ipcomm, ip_address)
        Dim intcount As Integer
        ipdr = ipcomm.ExecuteReader()
        While ipdr.Read
            ' A hit on the subinterface being configured (same device, interface and subinterface
            ' number, with the last two compared case-insensitively) is not counted, so
            ' re-entering its own address is allowed; any other holder increments intcount.
            If ipdr(0) <> deviceused Or StrComp(CStr(ipdr(1)), interface_type, CompareMethod.Text) <> 0 _
                    Or StrComp(CStr(ipdr(2)), subint_num, CompareMethod.Text) <> 0 Then
                intcount = intcount + 1

            End If

        End While
        ipdr.Close()
        If intcount >= 1 Or ipexists = True Or readipadd = True Then
            check_subint_iprepeat = True
        Else
            check_subint_iprepeat = False
        End If
    End Function

    ''' <summary>
    ''' Requires a subinterface to have been selected first; the address is then passed to
    ''' rout_ipadd under the composite subinterface name.
    ''' </summary>
    Public Sub frame_ip_insert(ByVal ip_add As String, ByVal mask_add As String)
        Dim sqlcommand As OleDbCommand, dr As OleDbDataReader
        Dim intintnum As Integer
        Dim strsubintname As String
        If subint_num = "" Then
            response = "Please create the suninterface fiirst"
            Exit Sub
        End If
        'check if interface exists on the device.We not check if the interface exists on that device
        'that is made sure in the read_sscommands function .If the interface exists on 
        'the device then the question if the interface is default comes into the picture.
        sqlcommand = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " _
            & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & _
            frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        addparam_text(sqlcommand, deviceused)
        addparam_text(sqlcommand, interface_type)
        dr = sqlcommand.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            intintnum = CInt(dr.Item(1))
        End If
        dr.Close()
        ' For example interface_type 'Serial0/0' with subint_num '1' gives 'Serial0/0.1'.
        strsubintname = interface_type & "." & subint_num
        rout_ipadd(ip_add, mask_add, deviceused, strsubintname)

    End Sub

    ''' <summary>
    ''' Records one 'switchport port-security ...' command for the current switch port. The exact
    ''' token count picks the form and the column written: two tokens enable port security,
    ''' 'violation', 'mac-address' and 'maximum' take the fourth token, 'mac-address sticky' and
    ''' 'aging time' take the fifth. Each form inserts a row for the device and port when none
    ''' exists, or updates just that column, so several forms accumulate in one row.
    ''' </summary>
    Public Sub portsec_mac_add(ByVal maccmd As String)
        Dim intdevnum As Integer
        Dim ifaceport As String
        Dim readstr() As String
        intdevnum = functoret_switchdevind()
        readstr = Split(maccmd, " ")
        ' The port comes from the shared int_port, the same value check_portsecuritydetails_exists
        ' uses as its key, so the existence test and the write refer to the same row.
        ifaceport = int_port
        If readstr(0) = "switchport" And readstr(1) = "port-security" And UBound(readstr) = 1 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                Dim insertcommand As OleDbCommand
                ' CStr(True) is inlined into the SQL as the literal True; only the port name is a
                ' bound parameter here.
                insertcommand = New OleDbCommand("INSERT INTO port_security (port,port_security,ref) VALUES (?," _
                                              + CStr(True) + "," & CStr(intdevnum) + ")", Connection)
                addparam_text(insertcommand, ifaceport)
                insertcommand.ExecuteNonQuery()
            Else
                Dim updatecommand As OleDbCommand
                ' Update parameters go port for SET, then the value, then port for WHERE, in
                ' placeholder order; setting port to its own value leaves the key unchanged.
                updatecommand = New OleDbCommand("update port_security set port=?,port_security=True where ref=" + CStr(intdevnum) & " and port=?", Connection)
                addparam_text(updatecommand, ifaceport)
                addparam_text(updatecommand, ifaceport)
                updatecommand.ExecuteNonQuery()

            End If
        ElseIf readstr(0) = "switchport" And readstr(1) = "port-security" And readstr(2) = "violation" _
        And UBound(readstr) = 3 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                Dim insertcommand As OleDbCommand
                insertcommand = New OleDbCommand("INSERT INTO port_security (port,violation_mode,ref) VALUES (?,?," _
                                              & CStr(intdevnum) + ")", Connection)
                addparam_text(insertcommand, ifaceport)
                addparam_text(insertcommand, readstr(3))
                insertcommand.ExecuteNonQuery()
            Else
                Dim updatecommand As OleDbCommand
                updatecommand = New OleDbCommand("update port_security set port=?,violation_mode=? where ref=" + CStr(intdevnum) & " and port=?", Connection)
                addparam_text(updatecommand, ifaceport)
                addparam_text(updatecommand, readstr(3))
                addparam_text(updatecommand, ifaceport)
                updatecommand.ExecuteNonQuery()

            End If
        ElseIf readstr(0) = "switchport" And readstr(1) = "port-security" And readstr(2) = "mac-address" And UBound(readstr) = 3 _
            AndAlso readstr(3) <> "sticky" Then
            ' The 'sticky' exclusion stops 'mac-address sticky' from being stored as an address;
            ' the five-token sticky form is handled by its own branch below.
            If check_portsecuritydetails_exists(intdevnum) = False Then
                Dim insertcommand As OleDbCommand
                insertcommand = New OleDbCommand("INSERT INTO port_security (port,mac_addr,ref) VALUES (?,?," _
                                              & CStr(intdevnum) + ")", Connection)
                addparam_text(insertcommand, ifaceport)
                addparam_text(insertcommand, readstr(3))
                insertcommand.ExecuteNonQuery()
            Else
                Dim updatecommand As OleDbCommand
                updatecommand = New OleDbCommand("update port_security set port=?,mac_addr=? where ref=" + CStr(intdevnum) & " and port=?", Connection)
                addparam_text(updatecommand, ifaceport)
                addparam_text(updatecommand, readstr(3))
                addparam_text(updatecommand, ifaceport)
                updatecommand.ExecuteNonQuery()


            End If
        ElseIf readstr(0) = "switchport" And readstr(1) = "port-security" And readstr(2) = "maximum" And UBound(readstr) = 3 Then
            ' For example 'switchport port-security maximum 2' stores the text '2' in max_macaddr,
            ' since every value is bound as text.
            If check_portsecuritydetails_exists(intdevnum) = False Then
                Dim insertcommand As OleDbCommand
                insertcommand = New OleDbCommand("INSERT INTO port_security (port,max_macaddr,ref) VALUES (?,?," _
                                              & CStr(intdevnum) + ")", Connection)
                addparam_text(insertcommand, ifaceport)
                addparam_text(insertcommand, readstr(3))
                insertcommand.ExecuteNonQuery()
            Else
                Dim updatecommand As OleDbCommand
                updatecommand = New OleDbCommand("update port_security set port=?,max_macaddr=? where ref=" + CStr(intdevnum) & " and port=?", Connection)
                addparam_text(updatecommand, ifaceport)
                addparam_text(updatecommand, readstr(3))
                addparam_text(updatecommand, ifaceport)
                updatecommand.ExecuteNonQuery()

            End If
        ElseIf readstr(0) = "switchport" And readstr(1) = "port-security" And readstr(2) = "mac-address" _
            And readstr(3) = "sticky" And UBound(readstr) = 4 Then
            ' The sticky address is the fifth token, after 'mac-address sticky'.
            If check_portsecuritydetails_exists(intdevnum) = False Then
                Dim insertcommand As OleDbCommand
                insertcommand = New OleDbCommand("INSERT INTO port_security (port,sticky_macaddr,ref) VALUES (?,?," _
                                              & CStr(intdevnum) + ")", Connection)
                addparam_text(insertcommand, ifaceport)
                addparam_text(insertcommand, readstr(4))
                insertcommand.ExecuteNonQuery()
            Else
                Dim updatecommand As OleDbCommand
                updatecommand = New OleDbCommand("update port_security set port=?,sticky_macaddr=? where ref=" + CStr(intdevnum) & " and port=?", Connection)
                addparam_text(updatecommand, ifaceport)
                addparam_text(updatecommand, readstr(4))
                addparam_text(updatecommand, ifaceport)
                updatecommand.ExecuteNonQuery()

            End If
        ElseIf readstr(0) = "switchport" And readstr(1) = "port-security" And readstr(2) = "aging" _
            And readstr(3) = "time" And UBound(readstr) = 4 Then
            If check_portsecuritydetails_exists(intdevnum) = False Then
                Dim insertcommand As OleDbCommand
                insertcommand = New OleDbCommand("INSERT INTO port_security (port,aging_time,ref) VALUES (?,?," _
                                              & CStr(intdevnum) + ")", Connection)
                addparam_text(insertcommand, ifaceport)
                addparam_text(insertcommand, readstr(4))
                insertcommand.ExecuteNonQuery()
            Else
                Dim updatecommand As OleDbCommand
                updatecommand = New OleDbCommand("update port_security set port=?,aging_time =? where ref=" + CStr(intdevnum) & " and port=?", Connection)
                addparam_text(updatecommand, ifaceport)
                addparam_text(updatecommand, readstr(4))
                addparam_text(updatecommand, ifaceport)
                updatecommand.ExecuteNonQuery()

            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks for a row keyed by device number and the shared int_port; the port comes from module
    ''' state rather than a parameter, so int_port must be set before calling.
    ''' </summary>
    Private Function check_portsecuritydetails_exists(ByVal intdevnum As Integer) As Boolean
        Dim qstrportsec As String, portseccom As OleDbCommand, portsecdr As OleDbDataReader
        qstrportsec = "select * from port_security where ref=" + CStr(intdevnum) & " and port =?"
        portseccom = New OleDbCommand(qstrportsec, Connection)
        addparam_text(portseccom, int_port)
        portsecdr = portseccom.ExecuteReader()
        If portsecdr.HasRows Then
            check_portsecuritydetails_exists = True

        Else
            check_portsecuritydetails_exists = False
        End If
        portsecdr.Close()

    End Function
    ''' <summary>
    ''' Upserts mac_addr for the current port after checking the switchport mode. It keys rows by
    ''' the ref_dev column and functoret_finddeviceid, whereas portsec_mac_add keys by ref and
    ''' functoret_switchdevind.
    ''' </summary>
    Private Sub portsec_macaddress(ByVal maccmd As String)
        Dim mysplitcom() As String
        Dim fastethaddr As String, fasterport As String
        Dim portsecdr As OleDbDataReader
        Dim qstrportsec As String = "", portseccom As OleDbCommand
        Dim porttype As String = ""
        Dim intdevnum As Integer

        ' When the mode check fails, the port's current mode is named in response and nothing is
        ' written.
        If condfor_switchportmode() = False Then
            porttype = functtoret_switchportmode()
            response = ifacetype & " is a " & porttype & ", port security parameters cannot be set"
            Exit Sub

        End If
        mysplitcom = Split(maccmd, " ")
        ' The address is the fourth word, as in 'switchport port-security mac-address ADDRESS';
        ' fewer words raise an index error.
        fastethaddr = mysplitcom(3)
        fasterport = int_port
        intdevnum = functoret_finddeviceid()
        'check in the port security table and act accordingly
        qstrportsec = "select * from port_security where ref_dev=" + CStr(intdevnum) & " and port=?"
        portseccom = New OleDbCommand(qstrportsec, Connection)
        addparam_text(portseccom, fasterport)
        portsecdr = portseccom.ExecuteReader()
        ' The reader only tests for an existing row and stays open until after the update or
        ' insert has run.
        If portsecdr.HasRows Then
            Dim updatecommand As OleDbCommand
            updatecommand = New OleDbCommand("update port_security set mac_addr=? where ref_dev=" + CStr(intdevnum) & " and port =?", Connection)
            addparam_text(updatecommand, fastethaddr)
            addparam_text(updatecommand, fasterport)
            updatecommand.ExecuteNonQuery()

        Else
            Dim insertcommand As OleDbCommand
            insertcommand = New OleDbCommand("INSERT INTO port_security (port,mac_addr,ref_dev) VALUES (?,?," _
                                            & CStr(intdevnum) + ")", Connection)
            addparam_text(insertcommand, fasterport)
            addparam_text(insertcommand, fastethaddr)
            insertcommand.ExecuteNonQuery()

        End If
        portsecdr.Close()

    End Sub
    ''' <summary>
    ''' Dispatches 'write' by its second word: 'erase' resets the saved startup configuration,
    ''' 'memory' saves the running one, 'terminal' only displays output.
    ''' </summary>
    Private Sub condfor_writecommand()

        If CommandWords(1) = "erase" Then
            'If is erase command
            fnerase("startup-config")
        ElseIf CommandWords(1) = "memory" Then
            'We have to first find if the device is router or switch
            'If it is router then we have to manipulate routervirtualterm database
            'If it is swicth then we have to manipulate switchvirtualterm database
            'or if the write command is for the startup -config replace the new-config
            'from the values in run-config

            If dev_used_ind = 1 Then
                'it is a router
                device_cat = "Router"
            ElseIf dev_used_ind = 2 Then
                'it is a switch
                device_cat = "Switch"
            End If
            ' fncopy branches on device_cat, so it is set first; a dev_used_ind other than 1 or 2
            ' leaves device_cat as it was.
            fncopy()
        ElseIf CommandWords(1) = "terminal" Then
            ' Displays output for the two-word command, such as 'write terminal'.
            showcmddisplay(CommandWords(0) & " " & CommandWords(1))
        End If
    End Sub
    'This function finds whether a device in question is configured for vtp mode client or server
    Private Function findvtpmode(ByVal strdevname As String) As String
        ' Only the first row of the vtp_mode result is inspected, and the value comes from the
        ' column whose name equals the device name, compared case-insensitively. If no column
        ' matches, the function ends without assigning and returns Nothing.
        Dim swvlebledatatable As New DataTable, uppguidedataadapter As OleDbDataAdapter
        Dim drow As DataRow, col As DataColumn

        uppguidedataadapter = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" _
                             & "vtp_mode" & "' ", Connection)

        uppguidedataadapter.Fill(swvlebledatatable)

        For Each drow In swvlebledatatable.Rows()
            For Each col In swvlebledatatable.Columns()
                If StrComp(col.ColumnName, strdevname, CompareMethod.Text) = 0 Then
                    findvtpmode = drow(col)
                    Exit Function
                End If

            Next
            Exit For
        Next
    End Function

    ''' <summary>
    ''' Writes the non-volatile memory message into the current device's column of the named
    ''' variable row. Because the device name is concatenated into the UPDATE as a column name, the
    ''' column scan first confirms such a column exists; the routine leaves after the first row
    ''' either way and does nothing when the variable row is absent.
    ''' </summary>
    Private Sub fnerase(ByVal con_query As String)

        Dim vbleguidedatatable As New DataTable, vbleguidedataadapter As OleDbDataAdapter
        Dim drow As DataRow, col As DataColumn
        vbleguidedataadapter = New OleDbDataAdapter("select * from " & swvblestbl _
                    & " where Config_Variable = ?", Connection)
        addparam_text(vbleguidedataadapter.SelectCommand, con_query)

        vbleguidedataadapter.Fill(vbleguidedatatable)

        For Each drow In vbleguidedatatable.Rows()

            For Each col In vbleguidedatatable.Columns()
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                    Dim vblupdatecommand As OleDbCommand
                    vblupdatecommand = New OleDbCommand("UPDATE " & (swvblestbl) & _
                            " SET " & deviceused & " = '%% Non-volatile configuration memory is not present' " _
                                & "where Config_Variable = ? ", Connection)
                    addparam_text(vblupdatecommand, con_query)
                    vblupdatecommand.ExecuteNonQuery()
                    Exit Sub
                End If

            Next
            Exit Sub
        Next

    End Sub
#Region "copy comand"
    ''' <summary>
    ''' Saves the running configuration as the current device's startup-config entry in the variable
    ''' table. Routers get a text assembled here from the interface, IPv6 and line-password tables;
    ''' switches take the text from fetch_runningconfdet unchanged.
    ''' </summary>
    Private Sub fncopy()
        Dim vbleguidedatatable As New DataTable, vbleguidedataadapter As OleDbDataAdapter
        Dim drow As DataRow, col As DataColumn
        Dim startconfig As String, rdeviceindex As Integer
        Dim i_ipadd As String = ""
        Dim i_maskadd As String = ""
        Dim lineconp As String = ""
        Dim auxp As String = ""
        Dim vtyp As String = ""
        Dim vblecom As String = ""
        Dim sqlcommand As OleDbCommand, dr As OleDbDataReader
        Dim intipadd As String, intmaskadd As String, i_descadd As String
        Dim drvble As OleDbDataReader, strvblcom As String, vblcommand As OleDbCommand
        Dim intconfig As String = ""
        fetchdevplatform(deviceused)
        rdeviceindex = functoret_devnumfrom_routdevtable((deviceused))
        ' Fixed header at the top of every router startup configuration; interface blocks are
        ' appended after it.
        startconfig = "Current Configuration: 500 bytes" + vbNewLine +
           "version 12.0" + vbNewLine +
            "service timestamps debug uptime" + vbNewLine +
            "service timestamps log uptime" + vbNewLine +
            "no service password-encryption" + vbNewLine +
            "!"
        If device_cat = "Router" Then
            'just to copy the run-config to startup config
            sqlcommand = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", Connection)
            addparam_text(sqlcommand, deviceused)
            dr = sqlcommand.ExecuteReader()
            While dr.Read()
                ' Columns are read by position from the joined int_device/int_det row: 3 name, 4
                ' IPv4 address, 5 mask, 9 description, so a change in the join's column order
                ' changes what is saved. interface_type is shared module state and is left holding
                ' the last interface read.
                interface_type = dr.Item(3)
                intipadd = dr.Item(4)
                intmaskadd = dr.Item(5)
                i_descadd = dr.Item(9)

                ' Rows whose ip_fulladd is 'UA' are skipped; when no row remains, both IPv6 values
                ' print as 'Not Set'.
                strvblcom = "select ip_fulladd,subnet_mask from IPV_Info where int_name=? and ref=" & CStr(rdeviceindex) & " and ip_fulladd<>'UA'"
                vblcommand = New OleDbCommand(strvblcom, Connection)
                addparam_text(vblcommand, interface_type)
                drvble = vblcommand.ExecuteReader()
                If drvble.HasRows Then
                    drvble.Read()
                    i_ipadd = drvble(0)
                    i_maskadd = drvble(1)
                Else
                    i_ipadd = "Not Set"
                    i_maskadd = "Not Set"
                End If
                drvble.Close()

                ' vblecom is rebuilt from empty on each pass, so only one copy of the line section
                ' is appended after the loop; a fetch result of 'nill' omits the Password and
                ' login lines. With no interfaces it stays empty and the section is left out.
                vblecom = ""
                lineconp = fetchlineconsolpass()
                auxp = fetchauxpass()
                vtyp = fetchvtypass()
                If lineconp <> "nill" Then
                    vblecom = vblecom + vbNewLine + "line cons 0" + vbNewLine + "Password " + lineconp + vbNewLine + "login"
                Else
                    vblecom = vblecom + vbNewLine + "line cons 0"
                End If
                If auxp <> "nill" Then
                    vblecom = vblecom + vbNewLine + "line aux 0" + vbNewLine + "Password " + auxp + vbNewLine + "login"
                Else
                    vblecom = vblecom + vbNewLine + "line aux 0"
                End If
                If vtyp <> "nill" Then
                    vblecom = vblecom + vbNewLine + "line vty 0 4 " + vbNewLine + "Password " + vtyp + vbNewLine + "login"
                Else
                    vblecom = vblecom + vbNewLine + "line vty 0 4"
                End If

                ' Each interface adds a block of hostname, interface, IPv4, IPv6 and description
                ' lines, so the hostname repeats once per interface.
                intconfig = vbNewLine + "hostname " + device + vbNewLine + "interface " + interface_type + vbNewLine + "ip address " + intipadd + vbNewLine + "mask address " + intmaskadd + vbNewLine + "ipv6 address " + i_ipadd + vbNewLine + "ipv6 mask address " + _
                       i_maskadd + vbNewLine + "description " + i_descadd

                startconfig = startconfig + vbNewLine + intconfig

            End While
            dr.Close()
            startconfig = startconfig + vblecom
            ' The update runs only when a column matching the device name exists, because that
            ' name is placed directly into the SQL as the column to set.
            vbleguidedataadapter = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" _
                        & "startup-config" & "' ", Connection)
            vbleguidedataadapter.Fill(vbleguidedatatable)
            For Each drow In vbleguidedatatable.Rows()
                For Each col In vbleguidedatatable.Columns()

                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                        Dim vblupdatecommand As OleDbCommand
                        vblupdatecommand = New OleDbCommand("UPDATE " & (swvblestbl) & _
                                " SET " & deviceused & " = ? " _
                                    & "where Config_Variable = '" & "startup-config" & "' ", Connection)
                        addparam_text(vblupdatecommand, startconfig)
                        vblupdatecommand.ExecuteNonQuery()
                        ' Exit For leaves only the column loop; the row loop still visits any
                        ' further startup-config rows.
                        Exit For
                    End If

                Next
            Next

            'We have to copy the values of the runconfig to the start -up config
        ElseIf device_cat = "Switch" Then
            ' Switches save the running configuration text as it is, with no header or interface
            ' blocks added here.
            startconfig = fetch_runningconfdet()
            vbleguidedataadapter = New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = '" _
                    & "startup-config" & "' ", Connection)
            vbleguidedataadapter.Fill(vbleguidedatatable)
            For Each drow In vbleguidedatatable.Rows()
                For Each col In vbleguidedatatable.Columns()

                    If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then

                        Dim vblupdatecommand As OleDbCommand
                        vblupdatecommand = New OleDbCommand("UPDATE " & (swvblestbl) & _
                                " SET " & deviceused & " = ? " _
                                    & "where Config_Variable = '" & "startup-config" & "' ", Connection)
                        addparam_text(vblupdatecommand, startconfig)
                        vblupdatecommand.ExecuteNonQuery()

                        Exit For
                    End If

                Next
            Next

        End If
    End Sub


#End Region
End Module
