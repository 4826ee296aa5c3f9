' Maintains the simulator's database records for interface configuration commands. It covers frame
' relay map updates, subinterface shutdown flags, layer-2 ISDN and frame relay readiness flags,
' repeated IP address detection and the general command dispatcher ConfigureDevice. All methods
' read shared module state (Connection, deviceused, interface_type, subint_num, prompt,
' CommandWords), so that state must describe the current command before any call. Each readiness
' check runs one lookup and returns False when no row matches. L2isdn_check and L2frame_check
' combine these checks and write a 1 or 0 flag into the current interface's IP-table row.
' ConfigureDevice turns variable names into interface-qualified column names, rejects repeated
' addresses through check_iprepeat, then sends the typed command to the matching update routine.
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D

Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Partial Module modswitchsim


    'This subroutine updates the frame relay table for packet encap configured as "framerelay".
    Private Sub update_tablefor_encapis_framerelay(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles As String())
        ' Writes two columns of the frame map row chosen by ref = frame_ip_index and subint_num.
        ' The column named by routvbles(0) gets framerelay, and the column named by routvbles(1)
        ' gets the map type. Column names are concatenated into the SQL because OleDb "?"
        ' placeholders can stand only for values, so routvbles must hold real column names of
        ' frmaptble.
        Dim com As OleDb.OleDbCommand
        Dim i As Integer
        i = 0
        Dim colname As String = routvbles(i)
        com = New OleDb.OleDbCommand("UPDATE " & frmaptble & " SET " & colname & "  =  'framerelay' where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        ' OleDb binds "?" placeholders by position, not by name. If(subint_num, "") sends an empty
        ' string instead of Nothing.
        com.Parameters.AddWithValue("?", If(subint_num, ""))
        com.ExecuteNonQuery()
        'updates table for packet encap map name 
        If CommandWords(2) = "" Then
            colname = routvbles(i + 1)

            com = New OleDb.OleDbCommand("UPDATE " + frmaptble & " SET " & colname & "  = 'cisco' where ref = " & frame_ip_index & " and subint_num = ?", Connection)
            com.Parameters.AddWithValue("?", If(subint_num, ""))
            com.ExecuteNonQuery()
        ElseIf CommandWords(2) <> "" Then
            colname = routvbles(i + 1)

            ' Two placeholders here, bound in the order they are added: the map type first, then
            ' subint_num, matching their order in the SQL text.
            com = New OleDb.OleDbCommand("UPDATE " + frmaptble & " SET " & colname & "  = ? where ref = " & frame_ip_index & " and subint_num = ?", Connection)
            com.Parameters.AddWithValue("?", If(CommandWords(2), ""))
            com.Parameters.AddWithValue("?", If(subint_num, ""))
            com.ExecuteNonQuery()
        End If
        com.Dispose()
    End Sub
    'This function checks whether the IP addrress has been assigned to same interface again.
    Function check_iprepeat(ByVal ip_address As String, ByVal dev As String, ByVal int_type As String) As Boolean

        ' Returns True when the address is already held in any of three places: the device/IP
        ' table join, the FastEthernet1_ip_address row of the variables table, or any subint_ip in
        ' the frame map table. All three are gathered first and ORed at the end, so one hit
        ' anywhere is enough.
        Dim conbool As Boolean

        Dim reader As OleDb.OleDbDataReader
        Dim ad As OleDb.OleDbDataAdapter
        Dim dt As New DataTable()
        Dim comd As OleDb.OleDbCommand
        'this section  query checks in both loopback and in vlan1 address table
        comd = New OleDb.OleDbCommand("SELECT [" + SwitchDeviceTable & "].[dev_name], [" + swiptbl & "].[ip],[" + swiptbl & "].[int_name] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" + SwitchDeviceTable & "].[dev_no]=[" + swiptbl & "].[ref] where ip = ? ", Connection)
        comd.Parameters.AddWithValue("?", If(ip_address, ""))
        reader = comd.ExecuteReader
        Dim mat As Integer
        mat = 0
        While reader.Read
            ' This counts rows on another device, or on this device under a different interface
            ' name. Any count of one or more is treated as a repeat further down.
            If reader(0) <> dev Or StrComp(reader(2), interface_type, CompareMethod.Text) <> 0 Then
                ' Example: the address is stored on device S1, interface vlan1. A call from S1
                ' with interface_type vlan1 counts nothing, but a call from S2, or from S1 with
                ' interface_type loopback0, raises mat to 1. The interface compared is the
                ' module's interface_type.
                mat = mat + 1
            End If
        End While
        reader.Close()
        ' The variables table keeps one column per device name, with each row holding one
        ' configuration variable; this query pulls only the FastEthernet1_ip_address row.
        ad = New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        ad.Fill(dt)
        Dim myvar As Boolean
        myvar = False
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                'if the ip is found in Fastethernet1_ip_address then compares whether query command showed the same address in vlan1 for different device
                If (CStr(row(col)) = ip_address And StrComp(col.ColumnName, deviceused, CompareMethod.Text) <> 0) Then
                    myvar = True
                    ' GoTo leaves both loops at once on the first hit.
                    GoTo checkipassignment
                End If
            Next
            ' Leaves after the first row, so only the first returned row is examined.
            Exit For
        Next
checkipassignment:
        Dim reader2 As OleDb.OleDbDataReader
        Dim comd2 As OleDb.OleDbCommand
        'checks whether in other devices ip address is repeated.
        Dim myvar2 As Boolean
        myvar2 = False

        ' Scans every subint_ip in the frame map table regardless of device; the first equal value
        ' stops the scan.
        comd2 = New OleDb.OleDbCommand("SELECT subint_ip from " & frmaptble & " ", Connection)
        reader2 = comd2.ExecuteReader
        While reader2.Read
            If reader2(0) = ip_address Then
                myvar2 = True
                Exit While
            End If
        End While
        reader2.Close()

        ' Example: mat = 0 and myvar = False, but myvar2 = True, still returns True.
        If mat >= 1 Or myvar = True Or myvar2 = True Then
            conbool = True
            Return conbool
        End If
        Return False
    End Function
    ' end of function check_iprepeat()
    'This subroutine updates the subinterface shutdown state in ip table and frame map table to yes
    Private Sub update_tablefor_noshutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        ' Builds the subinterface name from the parent interface and subint_num, so Serial0 and 1
        ' give Serial0.1. It then sets the frame map row's shutdown column and the matching
        ' IP-table row's int_status to yes, relying on interface_type and subint_num from the
        ' current subinterface prompt.
        Dim com As OleDb.OleDbCommand
        Dim int_name As String
        int_name = interface_type + "." + subint_num
        ' yes is an unquoted literal in the SQL text, not a bound parameter; only subint_num and
        ' the interface name are parameters.
        com = New OleDb.OleDbCommand("UPDATE " + frmaptble & " SET  shutdown  = yes where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        com.Parameters.AddWithValue("?", If(subint_num, ""))
        com.ExecuteNonQuery()
        com = New OleDb.OleDbCommand("UPDATE " + swiptbl & " SET int_status = yes  where int_name = ? and ref = " & dev_index, Connection)
        com.Parameters.AddWithValue("?", int_name)
        com.ExecuteNonQuery()
    End Sub
    'This subroutine updates shutdown state to no in the frame table and ip table.
    Private Sub update_tablefor_shutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        ' Touches the same two rows, keyed the same way as the routine above, but writes both
        ' flags as no, so the two routines must stay in step if the key columns change.
        Dim com As OleDb.OleDbCommand
        Dim int_name As String
        int_name = interface_type + "." + subint_num
        com = New OleDb.OleDbCommand("UPDATE " + frmaptble & " SET  shutdown  = no where ref = " & frame_ip_index & " and subint_num = ?", Connection)
        com.Parameters.AddWithValue("?", If(subint_num, ""))
        com.ExecuteNonQuery()
        com = New OleDb.OleDbCommand("UPDATE " + swiptbl & " SET int_status = no  where int_name = ? and ref = " & dev_index, Connection)
        com.Parameters.AddWithValue("?", int_name)
        com.ExecuteNonQuery()
    End Sub
    'Whenever an encap frame command is executed, this function should be called to retrieve index from FR_interface table.
    Private Function fetch_indexfrom_frameiptable() As Integer
        ' Finds the frame IP table row for the current device and interface and returns its
        ' int_index, which frame map rows use as their ref in the joins below. With no match the
        ' Integer default 0 is returned; with several matches only the first is read.
        Dim reader As OleDb.OleDbDataReader
        Dim comd As OleDb.OleDbCommand
        Dim frame_ip_index As Integer
        comd = New OleDb.OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        comd.Parameters.AddWithValue("?", If(deviceused, ""))
        comd.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = comd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ' reader(1) is int_index, the second selected column.
            frame_ip_index = reader(1)
        End If
        reader.Close()
        Return frame_ip_index
    End Function
    'This function fetches the id of the device from the interface_device table based on device name passed.
    Private Function find_devind_from_intdevicetable() As Integer
        ' Reads int_index from int_device for the current device name. Returns 0 when the device
        ' has no row, and only the first match is used. The int_det checks below join on this
        ' value through int_det.ref.
        Dim reader As OleDb.OleDbDataReader
        Dim comd As OleDb.OleDbCommand
        Dim dev_index As Integer
        comd = New OleDb.OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", Connection)
        comd.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = comd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            dev_index = reader(0)
        End If
        reader.Close()
        Return dev_index

    End Function


    ''' <summary>
    ''' Recomputes the layer-2 ISDN flag of the current interface from six lookups: switch type,
    ''' encapsulation, dialer map, dialer list, dialer group and dialer string. Every lookup runs
    ''' even after one has failed. The flag is written as 1 only if all six pass and as 0 otherwise,
    ''' so a later call clears a flag set earlier.
    ''' </summary>
    Public Sub L2isdn_check()
        Dim chkswitchtypexists As Boolean
        chkswitchtypexists = False
        Dim chkencapisdnexists As Boolean
        chkencapisdnexists = False
        Dim dialer_map_exist As Boolean
        dialer_map_exist = False
        Dim chkdialerlistexists As Boolean
        chkdialerlistexists = False
        Dim chkdialergroupexists As Boolean
        chkdialergroupexists = False
        Dim chkdialerstringxxists As Boolean
        chkdialerstringxxists = False
        Dim dev_num As Integer
        ' The device number from the switch device table matches the IP table's ref column in the
        ' update.
        dev_num = functo_retdevidfrom_routdevtable()
        chkswitchtypexists = checkswitchtypeexists()
        chkencapisdnexists = checkencapexists()
        dialer_map_exist = checkfordialermapexists()
        chkdialerlistexists = checkfordialerlistexists()
        chkdialergroupexists = checkfordialergroupexists()
        chkdialerstringxxists = checkfordialerstringexists()
        If chkswitchtypexists And chkencapisdnexists And dialer_map_exist And chkdialerlistexists And chkdialergroupexists And chkdialerstringxxists Then
            update_ripospfandeigrp_tableforl2isdn(1, dev_num)
        Else
            update_ripospfandeigrp_tableforl2isdn(0, dev_num)
        End If
    End Sub
    'This subroutine modifies int_table  l2_isdn column to 1
    Private Sub update_ripospfandeigrp_tableforl2isdn(ByVal l2isdn As Integer, ByVal dev_num As Integer)
        ' Writes 1 or 0 into l2_isdn of the IP-table row whose int_name equals interface_type and
        ' whose ref equals dev_num. The integer is concatenated into the SQL while the name is a
        ' parameter. If no row matches, ExecuteNonQuery changes nothing and raises no error.
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("UPDATE " + swiptbl + " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & dev_num, Connection)
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        com.ExecuteNonQuery()
    End Sub
    'This function checks dialer string is defined or not for ISDN 
    Private Function checkfordialerstringexists() As Boolean
        ' Returns True only when the interface's int_det row exists and d_string differs from Not
        ' Set in any letter case. A missing row leaves the result False, and only the first joined
        ' row is read.
        Dim reader As OleDb.OleDbDataReader
        checkfordialerstringexists = False
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("SELECT int_det.d_string FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialerstringexists = True
            End If
        End If
        reader.Close()
    End Function
    'Subroutine checks whether dialer group for ISND is assigned or not.
    Private Function checkfordialergroupexists() As Boolean
        ' Same pattern for d_group_num: no matching row, or a value of Not Set in any letter case,
        ' yields False.
        Dim reader As OleDb.OleDbDataReader
        checkfordialergroupexists = False
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("SELECT int_det.d_group_num FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialergroupexists = True
            End If
        End If
        reader.Close()
    End Function
    'Every set up command executed on a device should have a index id in the router table. Using that function index is found.
    Private Function functo_retdevidfrom_routdevtable() As Integer
        ' Returns the first column of the first switch device row named deviceused, used as the
        ' device number by the flag updates; 0 when there is no such device. Because of SELECT *,
        ' the result depends on the table's column order.
        Dim reader As OleDb.OleDbDataReader
        Dim rout_devtble_index As Integer
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("SELECT * from " & SwitchDeviceTable & " where dev_name = ?  ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            rout_devtble_index = reader(0)
        End If
        reader.Close()
        Return rout_devtble_index
    End Function
    'This function checks whether dialer list was defined previously for ISDN 
    Private Function checkfordialerlistexists() As Boolean
        ' Reads the dlist_type row of the variables table and returns True only when the column
        ' named after the current device holds permit in any letter case; any other value gives
        ' False.
        Dim dt As New DataTable()
        checkfordialerlistexists = False
        Dim ad As OleDb.OleDbDataAdapter
        ad = New OleDb.OleDbDataAdapter("select * from " + swvblestbl & " where Config_Variable = 'dlist_type' ", Connection)
        ad.Fill(dt)

        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                'checks each row of the table for matching to device name and variable name
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    'checks whether variable is set to "permit"
                    If StrComp(row(col), "permit", CompareMethod.Text) = 0 Then
                        checkfordialerlistexists = True
                        ' This Exit For leaves only the column loop; the outer Exit For then stops
                        ' after the first row, so a second dlist_type row is never read.
                        Exit For
                    End If
                End If
            Next
            Exit For
        Next
    End Function
    'This function checks whether encapisdn comman was entered earlier for the interface.True is returned if Encap isdn was entered previously
    Private Function checkencapexists() As Boolean
        ' Reads encap_short for the current device and interface and returns True only when it
        ' equals ppp. A different value or a missing row gives False.
        Dim reader As OleDb.OleDbDataReader
        checkencapexists = False
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            If reader(0) = "ppp" Then
                checkencapexists = True
            End If
        End If
        reader.Close()
    End Function
    ' This function checks if ISDN switch type command for the particlar device selected.
    Private Function checkswitchtypeexists() As Boolean
        Dim dt As New DataTable()
        checkswitchtypeexists = False
        Dim ad As OleDb.OleDbDataAdapter
        ' Pulls the isdn_switch_type row; the result becomes True only when the current device's
        ' column holds anything other than Not Set.
        ad = New OleDb.OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'isdn_switch_type'  ", Connection)
        ad.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                ' Checks Column name is same as the router name selected and checks the value is set
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 AndAlso StrComp(row(col), "Not Set", CompareMethod.Text) <> 0 Then
                    checkswitchtypeexists = True
                    Exit For
                End If

            Next
            ' Only the first isdn_switch_type row is considered.
            Exit For
        Next
    End Function
    'This function checks if the dialer map for a particlar ip has been entered earlier.
    Private Function checkfordialermapexists() As Boolean
        ' Returns True when the interface's dailer_dest_ip differs from Not Set in any letter
        ' case; a missing row gives False.
        Dim reader As OleDb.OleDbDataReader
        checkfordialermapexists = False
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("SELECT int_det.dailer_dest_ip FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = com.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialermapexists = True
            End If
        End If
        reader.Close()

    End Function
    'This function checks whether any frame encap command is entered by the user for physical interface.
    Private Function checkfor_encapframe() As Boolean
        ' The prompt selects the lookup. At (config-if)# the physical interface's encap_short in
        ' int_det is read; at (config-subif)# the three-table join reaches the frame map row for
        ' subint_num. Any other prompt returns False without a query, and True needs the exact
        ' value framerelay.
        Dim reader As OleDb.OleDbDataReader
        checkfor_encapframe = False
        If prompt = "(config-if)#" Then
            Dim com As OleDb.OleDbCommand
            com = New OleDb.OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            com.Parameters.AddWithValue("?", If(deviceused, ""))
            com.Parameters.AddWithValue("?", If(interface_type, ""))
            reader = com.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If reader(0) = "framerelay" Then
                    checkfor_encapframe = True
                End If
            End If
            reader.Close()
        ElseIf prompt = "(config-subif)#" Then
            Dim com As OleDb.OleDbCommand
            ' The chain goes device to frame IP row (dev_no = ref), then to frame map row
            ' (int_index = ref). The parentheses group the first join before the second.
            com = New OleDb.OleDbCommand("SELECT [" + frmaptble & "].[encap_short] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", Connection)
            com.Parameters.AddWithValue("?", If(deviceused, ""))
            com.Parameters.AddWithValue("?", If(interface_type, ""))
            com.Parameters.AddWithValue("?", If(subint_num, ""))
            reader = com.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If reader(0) = "framerelay" Then
                    checkfor_encapframe = True
                End If
            End If
            reader.Close()
        End If
    End Function
    'This subroutine checks if a frame encap command is entered it updates the router table field l2_iframe to 1.
    Public Sub L2frame_check()
        ' Recomputes the l2_frame flag. A physical interface needs frame relay encapsulation, a
        ' frame type and at least one frame map row. For a subinterface the map condition counts
        ' as met, so only encapsulation and type are checked. Any other prompt leaves all three
        ' False and writes 0.
        Dim dev_num As Integer
        Dim chkencapframeexists As Boolean
        chkencapframeexists = False
        Dim chkframtypeexists As Boolean
        chkframtypeexists = False
        Dim frame_map_exist As Boolean
        frame_map_exist = False
        dev_num = functo_retdevidfrom_routdevtable()
        If prompt = "(config-if)#" Then
            Dim mapint As String
            mapint = interface_type
            chkencapframeexists = checkfor_encapframe()
            chkframtypeexists = checkfor_frametypeexist()
            frame_map_exist = checkfor_framemapexist()
        ElseIf prompt = "(config-subif)#" Then
            Dim clsubinterface_type As String
            clsubinterface_type = interface_type + "." + subint_num
            chkencapframeexists = checkfor_encapframe()
            chkframtypeexists = checkfor_frametypeexist()
            ' The subinterface case counts the map as present without a lookup.
            frame_map_exist = True
        End If

        If chkencapframeexists = True And chkframtypeexists = True And frame_map_exist = True Then
            update_ripospfandeigrp_tableforl2frame(1, dev_num)
        Else
            update_ripospfandeigrp_tableforl2frame(0, dev_num)
        End If
    End Sub
    'This subroutine updates the router table to mark whether l2_frame i.e layer2 map table has been implemented on the interface.
    Private Sub update_ripospfandeigrp_tableforl2frame(ByVal l2frame As Integer, ByVal dev_num As Integer)

        Dim com As OleDb.OleDbCommand
        ' The flag goes to the row whose int_name is interface_type, so in subinterface mode the
        ' parent interface's row is updated rather than a dotted name.
        com = New OleDb.OleDbCommand("UPDATE " + swiptbl + " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & dev_num, Connection)
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        com.ExecuteNonQuery()
    End Sub
    'This function checks whether entries are populated in frame table
    Private Function checkfor_framemapexist() As Boolean
        ' Returns True as soon as the join yields any row for the current device and interface.
        ' The dest_ipadd value itself is not inspected, and rows for every subinterface count.
        Dim reader As OleDb.OleDbDataReader
        checkfor_framemapexist = False
        Dim com As OleDb.OleDbCommand
        com = New OleDb.OleDbCommand("SELECT " + frmaptble + ".dest_ipadd FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        com.Parameters.AddWithValue("?", If(deviceused, ""))
        com.Parameters.AddWithValue("?", If(interface_type, ""))
        reader = com.ExecuteReader
        If reader.HasRows Then
            checkfor_framemapexist = True
        End If
        reader.Close()
    End Function
    'This function checks if frame map type is defined or not i.e cisco or ietf
    Private Function checkfor_frametypeexist() As Boolean
        ' Uses the same prompt split as checkfor_encapframe but reads frame_type; a value other
        ' than Not Set, in any letter case, counts as defined. Other prompts return False.
        Dim reader As OleDb.OleDbDataReader
        checkfor_frametypeexist = False
        If prompt = "(config-if)#" Then
            Dim com As OleDb.OleDbCommand
            com = New OleDb.OleDbCommand("SELECT int_det.frame_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            com.Parameters.AddWithValue("?", If(deviceused, ""))
            com.Parameters.AddWithValue("?", If(interface_type, ""))
            reader = com.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                    checkfor_frametypeexist = True
                End If
            End If
            reader.Close()
        ElseIf prompt = "(config-subif)#" Then
            Dim com As OleDb.OleDbCommand
            com = New OleDb.OleDbCommand("SELECT [" + frmaptble & "].[frame_type] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", Connection)
            com.Parameters.AddWithValue("?", If(deviceused, ""))
            com.Parameters.AddWithValue("?", If(interface_type, ""))
            com.Parameters.AddWithValue("?", If(subint_num, ""))
            reader = com.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                If StrComp(reader(0), "Not Set", CompareMethod.Text) <> 0 Then
                    checkfor_frametypeexist = True
                End If
            End If
            reader.Close()
        End If
    End Function
    'This function returns a random letter used in generating a MAC address.
    Public Function RandomHexLetter() As String
        Dim s As String
        ' Rnd() is in [0,1) and the product is reduced Mod 6 before Int, so the offset is 0 to 5
        ' and Chr(97 + offset) is one of the characters a to f.
        s = Chr(97 + Int(Rnd() * 862150000 Mod 6))
        Return s
    End Function
    Public Function zerotoNine() As String
        Dim s As String
        ' Same method with Mod 10: an offset of 0 to 9 added to 48 gives a character from 0 to 9.
        s = Chr(48 + Int(Rnd() * 862150000 Mod 10))
        Return s
    End Function
    ''' <summary>
    ''' Builds a four-character string from two rounds of letter then digit, giving values such as
    ''' b4e0. Randomize reseeds Rnd on every call before the characters are drawn.
    ''' </summary>
    Public Function CreateMacAddr() As String
        Dim tempaddress, s As String
        tempaddress = ""
        Dim p As Integer
        Randomize()
        For p = 0 To 1
            tempaddress = tempaddress + RandomHexLetter() + zerotoNine()
        Next
        s = tempaddress

        Return s
    End Function
    Private Sub ConfigureDevice(ByVal routvbles() As String, ByVal strCmdTyped As String)
        ' When dev_used_ind is 3, an ip address command always targets ethernet0, overriding the
        ' current interface.
        If (dev_used_ind = 3 And CommandWords(0) = "ip" And CommandWords(1) = "address") Then
            ifacetype = "ethernet0"
            interface_type = "ethernet0"
        End If
        condtostore_usertypedcommands(strCmdTyped)
        Dim ipadd As String
        Dim i As Integer
        Dim subcmd As String
        Dim len As Integer
        len = UBound(routvbles)
        Dim arrcmds() As String
        ' arrcmds, the words of query_rec, supplies the arguments: arrcmds(2) and arrcmds(3) for
        ' ip address, and arrcmds(1) for hostname and disconnect.
        arrcmds = Split(query_rec, " ")

        Dim ar() As String
        strCmdTyped = RTrim(strCmdTyped)
        ar = Split(strCmdTyped, " ")

        ' Unless no interface is selected (nill), each variable name gets the interface as prefix,
        ' so shutdown becomes FastEthernet0_shutdown when ifacetype is FastEthernet0. When
        ' dev_used_ind is 2, the ip address, no ip address and description commands leave every
        ' name unprefixed, because the Exit For fires at i = 0 before any element changes.
        If ifacetype <> "nill" Then
            Dim l11 As Integer
            l11 = len
            For i = 0 To l11

                If UBound(ar) = 1 Then
                    If (ar(0) = "ip" And ar(1) = "address" And dev_used_ind = 2) Then
                        Exit For
                    End If
                    routvbles(i) = ifacetype & "_" & routvbles(i)
                ElseIf UBound(ar) > 1 Then
                    If (ar(0) = "no" And ar(1) = "ip" And ar(2) = "address" And dev_used_ind = 2) Then
                        Exit For
                    End If
                    routvbles(i) = ifacetype & "_" & routvbles(i)
                ElseIf UBound(ar) = 0 Then
                    If (ar(0) = "description" And dev_used_ind = 2) Then
                        Exit For
                    End If
                    routvbles(i) = ifacetype & "_" & routvbles(i)
                Else
                    routvbles(i) = ifacetype & "_" & routvbles(i)
                End If
            Next
        End If
        update_confvariable_trunkopmode(strCmdTyped)
        update_confvariable_trunkadmode(strCmdTyped)
        Dim lverr As Integer

        lverr = len
        For i = 0 To lverr
            ' After prefixing, the vlan1 line, protocol and shutdown variables are redirected to
            ' the FastEthernet1 columns, so vlan1_shutdown becomes FastEthernet1_shutdown; other
            ' vlan1 names keep their prefix.
            If routvbles(i) = "vlan1_line" Then
                routvbles(i) = "FastEthernet1_line"
            ElseIf routvbles(i) = "vlan1_prot" Then
                routvbles(i) = "FastEthernet1_prot"
            ElseIf routvbles(i) = "vlan1_shutdown" Then
                routvbles(i) = "FastEthernet1_shutdown"
            End If
        Next
        ' For IP address command based on the interface type selected by the user the appropiate instruction is delivered.
        If UBound(ar) = 1 Then
            If (ar(0) = "ip" And ar(1) = "address") Then
                ipadd = arrcmds(2)
                subcmd = arrcmds(3)
                If check_iprepeat(ipadd, deviceused, ifacetype) = True Then
                    response = "This address is already assigned.Please choose another Address"
                    Exit Sub
                End If
                If dev_used_ind = 3 Then
                    ' Only for dev_used_ind 3 is the address also recorded through rout_ipadd;
                    ' ip_swpc_populate runs for every accepted address.
                    rout_ipadd(ipadd, subcmd, deviceused, ifacetype)
                End If
                ip_swpc_populate(ipadd, subcmd)
            End If
        End If
        ' finds which command the user has typed as it helps in updating the variable table. 
        If StrComp(strCmdTyped, "disconnect", CompareMethod.Text) = 0 Then
            update_confvariablefordisconnectcommand(strCmdTyped, len, routvbles, arrcmds(1))
        End If
        ' Called for every command, before the chain below.
        update_confvariablefor_noipaddressforloopbackinterface(strCmdTyped, len)
        ' The chain compares the whole trimmed command text, ignoring case, and runs only the
        ' first matching branch. Commands matching no branch go to
        ' update_otherconfiguredevicetable.
        If StrComp(strCmdTyped, "shutdown", CompareMethod.Text) = 0 Then
            update_confvariablefor_shutdown(strCmdTyped, len, routvbles)
        ElseIf StrComp(strCmdTyped, "no shutdown", CompareMethod.Text) = 0 Then
            update_confvariablefor_noshutdown(strCmdTyped, len, routvbles)
        ElseIf StrComp(strCmdTyped, "login", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "ip routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "ipx routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "cdp run", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "cdp advertise-v2", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "vtp pruning", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "snmp-server enable traps vtp", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "switchport port-security", CompareMethod.Text) = 0 Then
            update_confvariable_loginandothercommand(strCmdTyped, len, routvbles)
        ElseIf StrComp(strCmdTyped, "interface loopback", CompareMethod.Text) = 0 Then
            update_confvariablefor_loopbackinterface()
        ElseIf StrComp(strCmdTyped, "no switchport port-security", CompareMethod.Text) = 0 Then
            update_confvariablefor_noswitchportsecurity(routvbles)
        ElseIf StrComp(strCmdTyped, "no ip routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no ip domain-lookup", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "ipx routing", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no cdp run", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no cdp run", CompareMethod.Text) = 0 And ifacetype = "loopback0" Then
            update_confvariable_noiproutingandothercommand(len, routvbles)
        ElseIf StrComp(strCmdTyped, "no ip route", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no banner motd", CompareMethod.Text) = 0 Or StrComp(strCmdTyped, "no ip address", CompareMethod.Text) = 0 Then
            update_confvariable_noiprouteandnobanner(len, routvbles, strCmdTyped)
        ElseIf StrComp(strCmdTyped, "switchport mode trunk", CompareMethod.Text) = 0 And ifacetype <> "nill" Then
            updateconfvariable_switchporttrunk(routvbles, len)
        ElseIf StrComp(strCmdTyped, "no switchport mode", CompareMethod.Text) = 0 And ifacetype <> "nill" Then
            updateconfvariable_noswitchportmode(routvbles, len)
        ElseIf StrComp(strCmdTyped, "switchport mode access", CompareMethod.Text) = 0 And ifacetype <> "nill" Then
            updateconfvariable_switchportmodeaccess(routvbles, len)

        ElseIf StrComp(strCmdTyped, "hostname", CompareMethod.Text) = 0 Then
            ' A True result means the host name is taken. The message is set and the method
            ' returns before the generic update and the two trailing calls.
            If update_hostname_configurevariable(arrcmds(1)) = True Then
                response = "this host name is already assigned"
                Exit Sub
            End If
            update_otherconfiguredevicetable(routvbles, len, strCmdTyped)
        Else
            update_otherconfiguredevicetable(routvbles, len, strCmdTyped)
        End If
        ' These two calls run after every command that was not rejected earlier.
        updateconfvariablefor_switchportaccvlannum()
        fetch_devicenamefor_assignedhostname(strCmdTyped)
    End Sub

End Module
