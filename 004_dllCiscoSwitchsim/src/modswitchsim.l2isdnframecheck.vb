Imports System.Data.OleDb
Partial Module modswitchsim


    '/// This part of the module contains the variables that are commonly used throught 
    '/// the program  

    Private Sub update_tablefor_encapis_framerelay(ByVal frame_ip_index As Integer, ByVal dev_index As Integer, ByVal routvbles() As String)
        Dim encapfrCmd As OleDbCommand
        Dim currentvble As String
        Dim index As Integer = 0


        currentvble = routvbles(index)
        ' Column names cannot be bound as OleDb parameters, so the names from routvbles go into
        ' the SQL text while the values go through ? placeholders.
        encapfrCmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & currentvble & "  =  'framerelay' where ref = " & CInt(frame_ip_index) & " and subint_num = ?", Connection)
        ' Nothing is sent as an empty string, so an unset subint_num matches rows stored with an
        ' empty subint_num.
        encapfrCmd.Parameters.AddWithValue("?", If(subint_num, ""))
        encapfrCmd.ExecuteNonQuery()

        ' routvbles(0) receives 'framerelay' and routvbles(1) receives the encapsulation type:
        ' 'cisco' when the third command word is empty, otherwise that word. CommandWords must
        ' have at least three elements.
        If CommandWords(2) = "" Then
            currentvble = routvbles(index + 1)
            encapfrCmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & currentvble & "  = 'cisco' where ref = " & CInt(frame_ip_index) & " and subint_num = ?", Connection)
            encapfrCmd.Parameters.AddWithValue("?", If(subint_num, ""))
            encapfrCmd.ExecuteNonQuery()
        ElseIf CommandWords(2) <> "" Then
            currentvble = routvbles(index + 1)
            ' OleDb binds ? placeholders by position, so the type value must be added before
            ' subint_num.
            encapfrCmd = New OleDbCommand("UPDATE " & frmaptble & " SET " & currentvble & "  = ? where ref = " & CInt(frame_ip_index) & " and subint_num = ?", Connection)
            encapfrCmd.Parameters.AddWithValue("?", CommandWords(2))
            encapfrCmd.Parameters.AddWithValue("?", If(subint_num, ""))
            encapfrCmd.ExecuteNonQuery()

        End If
        encapfrCmd.Dispose()


    End Sub
    Public Function check_iprepeat(ByVal ip_address As String, _
                             ByVal dev As String, ByVal int_type As String) As Boolean

        Dim table As DataTable = New DataTable
        Dim table_status As Boolean
        Dim compare_device As New OleDbCommand("SELECT [" & DeviceTable & "].[dev_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[int_name] FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where ip = ? ", Connection)
        compare_device.Parameters.AddWithValue("?", If(ip_address, ""))
        Dim comp_reader As OleDbDataReader
        comp_reader = compare_device.ExecuteReader()
        Dim row_repeat As Integer = 0

        While comp_reader.Read()

            'if any other device has the same ipaddress or other the same interface has the device
            If comp_reader(0) <> dev Or StrComp(CStr(comp_reader(2)), interface_type, CompareMethod.Text) <> 0 Then
                row_repeat = row_repeat + 1
            End If
        End While
        ' An OleDbConnection serves one open reader at a time, so this reader is closed before the
        ' connection is used again.
        comp_reader.Close()
        'code to check for existence of ip address in the interface table for existence of router
        Dim compare_table As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        compare_table.Fill(table)
        Dim no_conflict As Boolean = False
        Dim compare_row As DataRow

        Dim compare_column As DataColumn
        For Each compare_row In table.Rows
            For Each compare_column In table.Columns

                ' The variables table keeps one column per device. The column named after the
                ' current device, matched case-insensitively, is skipped, and any other column
                ' holding the same address counts.
                If CStr(compare_row(compare_column)) = ip_address And StrComp(compare_column.ColumnName, deviceused, CompareMethod.Text) <> 0 Then
                    no_conflict = True
                    Exit For
                End If
            Next
            ' Only the first row returned for FastEthernet1_ip_address is examined.
            Exit For
        Next
        'code for checking whether router is own frame subinterface
        ' APPROACH 1 : WILL CHECK IPADDRESS IN FR MAP TABLE IRRESPECTIVE OF THE INTERFACE
        'Code for checking whether router is the frame subinterface
        Dim cardname_command As New OleDbCommand("SELECT subint_ip from " & frmaptble & " ", Connection)
        ' Reads subint_ip for every row of the frame map table, not only this device's, so a match
        ' anywhere counts.
        comp_reader = cardname_command.ExecuteReader()

        Dim is_framesubinterface As Boolean = False

        While comp_reader.Read()

            'if any frame subinterface has the same ipaddress
            If comp_reader(0) = ip_address Then
                is_framesubinterface = True
                Exit While
            End If
        End While
        comp_reader.Close()

        ' The result is True in three cases: one or more rows from the first query counted, or the
        ' first variables row holds this address under another device's column, or any frame
        ' subinterface on any device already uses it. Otherwise, with a count of zero, it is False.
        If (row_repeat >= 1 Or no_conflict = True Or is_framesubinterface) Then
            check_iprepeat = True
        Else
            check_iprepeat = False
        End If

    End Function
    Private Sub update_tablefor_noshutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        Dim noshut_tbleupdate As OleDbCommand
        Dim intface As String

        ' Subinterface rows in the IP table are named as interface and number joined by a dot, for
        ' example "Serial0" and "1" give "Serial0.1".
        intface = interface_type & "." & subint_num


        ' The frame map row and the IP table row for the subinterface receive the same value: yes
        ' here, and no in the shutdown sub below.
        noshut_tbleupdate = New OleDbCommand("UPDATE " & frmaptble & " SET  shutdown  = yes where ref = " & CInt(frame_ip_index) & " and subint_num = ?", Connection)
        noshut_tbleupdate.Parameters.AddWithValue("?", If(subint_num, ""))
        noshut_tbleupdate.ExecuteNonQuery()

        noshut_tbleupdate = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = yes " & " where int_name = ? and ref = " & CInt(dev_index), Connection)
        noshut_tbleupdate.Parameters.AddWithValue("?", intface)
        noshut_tbleupdate.ExecuteNonQuery()

    End Sub
    Private Sub update_tablefor_shutdowncommand_insubif(ByVal frame_ip_index As Integer, ByVal dev_index As Integer)
        Dim shut_tbleupdate As OleDbCommand
        Dim intface As String

        intface = interface_type & "." & subint_num

        shut_tbleupdate = New OleDbCommand("UPDATE " & frmaptble & " SET  shutdown  = no where ref = " & CInt(frame_ip_index) & " and subint_num = ?", Connection)
        shut_tbleupdate.Parameters.AddWithValue("?", If(subint_num, ""))
        shut_tbleupdate.ExecuteNonQuery()

        shut_tbleupdate = New OleDbCommand("UPDATE " & swiptbl & " SET int_status = no " & " where int_name = ? and ref = " & CInt(dev_index), Connection)
        shut_tbleupdate.Parameters.AddWithValue("?", intface)
        shut_tbleupdate.ExecuteNonQuery()

    End Sub

    Private Function fetch_indexfrom_frameiptable() As Integer
        Dim index_command As New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        index_command.Parameters.AddWithValue("?", If(deviceused, ""))
        index_command.Parameters.AddWithValue("?", If(interface_type, ""))
        Dim index_reader As OleDbDataReader

        index_reader = index_command.ExecuteReader()
        Dim ind As Integer
        If index_reader.HasRows = True Then


            index_reader.Read()

            ' Returns int_index of the first matching row. When nothing matches, the Integer
            ' default 0 is returned, and later updates will target ref = 0.
            ind = index_reader(1)
        End If

        index_reader.Close()
        fetch_indexfrom_frameiptable = ind


    End Function
    Private Function find_devind_from_intdevicetable() As Integer

        Dim indexint_command As New OleDbCommand("SELECT int_index from int_device where dev_name = ?  ", Connection)
        indexint_command.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim indexint_reader As OleDbDataReader
        indexint_reader = indexint_command.ExecuteReader()
        Dim device_index As Integer

        If indexint_reader.HasRows = True Then

            indexint_reader.Read()
            ' First row's int_index, or 0 when the device has no row.
            device_index = indexint_reader(0)

        End If

        indexint_reader.Close()

        find_devind_from_intdevicetable = device_index


    End Function
    Public Sub L2isdn_check()


        'if device has all basic commnds for lower layer isdn then update the isdn variable in the 
        'table as 1 

        Dim switchTypeExists As Boolean = False
        Dim encapExists As Boolean = False
        Dim dialerMapExists As Boolean = False
        Dim dialerListExists As Boolean = False
        Dim dialerGroupExists As Boolean = False
        Dim dialerStringExist As Boolean = False


        Dim dev_index As Integer

        'function to get device index from router device table
        dev_index = functo_retdevidfrom_routdevtable()
        'function to check the switchtype is configured for the interface
        switchTypeExists = checkswitchtypeexists()

        encapExists = checkencapexists()
        'functio to check whether the dialer map is configured for the dialer
        dialerMapExists = checkfordialermapexists()

        'functio to check whether the dialer list is configured for the dialer
        dialerListExists = checkfordialerlistexists()

        'functio to check whether the dialer group is attached to the interface
        dialerGroupExists = checkfordialergroupexists()

        'functio to check whether the dialer string is configured for the dialer
        dialerStringExist = checkfordialerstringexists()


        ' All six checks run every time, since each result is stored before this test. l2_isdn
        ' becomes 1 only when every one passes, and is otherwise reset to 0.
        If switchTypeExists And encapExists And dialerMapExists And dialerListExists And dialerGroupExists And dialerStringExist Then

            update_ripospfandeigrp_tableforl2isdn(1, dev_index)

        Else
            update_ripospfandeigrp_tableforl2isdn(0, dev_index)

        End If

    End Sub
    Private Sub update_ripospfandeigrp_tableforl2isdn(ByVal l2isdn As Integer, ByVal dev_num As Integer)

        Dim updaterepeat_command As OleDbCommand

        ' l2isdn is an Integer placed into the SQL text, and the callers shown pass only 0 or 1.
        updaterepeat_command = New OleDbCommand("UPDATE " & swiptbl & " SET  l2_isdn  = " & l2isdn & " where int_name = ? and ref = " & CInt(dev_num), Connection)
        updaterepeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
        updaterepeat_command.ExecuteNonQuery()

    End Sub

    Private Function checkfordialerstringexists() As Boolean

        checkfordialerstringexists = False 'False indicates the dialer string is not set
        Dim repeat_command As OleDbCommand
        Dim repeat_reader As OleDbDataReader

        'Code for checking whether dialer string is defined for the interface
        repeat_command = New OleDbCommand("SELECT int_det.d_string FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
        repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
        repeat_reader = repeat_command.ExecuteReader()

        If repeat_reader.HasRows = True Then

            repeat_reader.Read()

            'Compare whether the dialer string has been set
            If StrComp(CStr(repeat_reader(0)), "Not Set", CompareMethod.Text) <> 0 Then

                checkfordialerstringexists = True
            End If

        End If

        repeat_reader.Close()
    End Function
    Private Function checkfordialergroupexists() As Boolean
        checkfordialergroupexists = False 'False indicates the dialer group is not set

        Dim repeat_command As OleDbCommand
        Dim repeat_reader As OleDbDataReader

        'Code for checking whether dialer group is defined for the interface
        repeat_command = New OleDbCommand("SELECT int_det.d_group_num FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
        repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
        repeat_reader = repeat_command.ExecuteReader()

        If repeat_reader.HasRows = True Then

            repeat_reader.Read()

            'Compare whether the dialer group has been set
            If StrComp(CStr(repeat_reader(0)), "Not Set", CompareMethod.Text) <> 0 Then

                checkfordialergroupexists = True
            End If

        End If


        repeat_reader.Close()

    End Function
    Private Function functo_retdevidfrom_routdevtable() As Integer


        Dim select_com As OleDbCommand
        Dim select_rd As OleDbDataReader

        'Intializing the OLEDB command object through which we can query the database 
        'and select the table based on the table name 
        select_com = New OleDbCommand("SELECT * from " & DeviceTable & " where dev_name = ?  ", Connection)
        select_com.Parameters.AddWithValue("?", If(deviceused, ""))
        select_rd = select_com.ExecuteReader()
        Dim device_index As Integer
        If select_rd.HasRows = True Then

            select_rd.Read()
            ' Takes the first column of the first matching device row as the device number, and 0
            ' when the device is not found.
            device_index = select_rd(0)

        End If

        select_rd.Close()

        functo_retdevidfrom_routdevtable = device_index

    End Function
    Private Function checkfordialerlistexists() As Boolean
        checkfordialerlistexists = False 'False indicates the dial list doesnt exist
        Dim diallisttbl As New DataTable

        Dim diallist_is_te As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'dlist_type' ", Connection)
        Dim dial_row As DataRow
        Dim dial_column As DataColumn
        diallist_is_te.Fill(diallisttbl)

        For Each dial_row In diallisttbl.Rows
            For Each dial_column In diallisttbl.Columns

                If StrComp(dial_column.ColumnName, deviceused, CompareMethod.Text) = 0 And StrComp(CStr(dial_row(dial_column)), "permit", CompareMethod.Text) = 0 Then

                    checkfordialerlistexists = True
                    Exit For
                End If
            Next 'end for column
            ' Only the first dlist_type row is examined, and only the column named after the
            ' current device. The list counts as present only when its value is permit, compared
            ' case-insensitively.
            Exit For
        Next 'end for row

    End Function
    Private Function checkencapexists() As Boolean

        checkencapexists = False 'False indicates the encapsulation is not ppp
        Dim repeat_command As OleDbCommand
        Dim repeat_reader As OleDbDataReader

        'Code for checking whether the encapsulation is set as PPP
        repeat_command = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
        repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
        repeat_reader = repeat_command.ExecuteReader()

        If repeat_reader.HasRows = True Then

            repeat_reader.Read()

            'Compare whether the encapsulation is done as ppp
            If repeat_reader(0) = "ppp" Then

                checkencapexists = True
            End If


        End If
        repeat_reader.Close()


    End Function
    Private Function checkswitchtypeexists() As Boolean

        checkswitchtypeexists = False
        'Code to check whether the switch type is configured for the interface or not
        Dim switchtbl As New DataTable
        Dim is_switchtype As New OleDbDataAdapter("SELECT * from " & swvblestbl & " where Config_Variable = 'isdn_switch_type'  ", Connection)
        Dim switch_row As DataRow
        Dim switch_column As DataColumn
        is_switchtype.Fill(switchtbl)

        For Each switch_row In switchtbl.Rows
            For Each switch_column In switchtbl.Columns

                ' Any value other than "Not Set", even an empty string, counts as a configured
                ' switch type. Only the first isdn_switch_type row is examined.
                If StrComp(switch_column.ColumnName, deviceused, CompareMethod.Text) = 0 And StrComp(CStr(switch_row(switch_column)), "Not Set", CompareMethod.Text) <> 0 Then

                    checkswitchtypeexists = True
                    Exit For
                End If
            Next 'end for column
            Exit For
        Next 'end for row

    End Function

    Private Function checkfordialermapexists() As Boolean
        checkfordialermapexists = False 'False indicates the dailer map doesnt exist
        Dim repeat_command As OleDbCommand
        Dim repeat_reader As OleDbDataReader

        'Code for checking whether dailer map is enabled for the interface

        repeat_command = New OleDbCommand("SELECT int_det.dailer_dest_ip FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
        repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
        repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
        repeat_reader = repeat_command.ExecuteReader()
        If repeat_reader.HasRows = True Then

            repeat_reader.Read()

            'Compare whether the dialer map destination has been set
            If StrComp(CStr(repeat_reader(0)), "Not Set", CompareMethod.Text) <> 0 Then
                checkfordialermapexists = True

            End If

        End If
        repeat_reader.Close()
    End Function
    Private Function checkfor_encapframe() As Boolean

        'Function to check the presence of configuration commands related to frame encapsulation and 
        'return a boolean value
        checkfor_encapframe = False
        Dim repeat_reader As OleDbDataReader
        ' Only the interface and subinterface prompts are handled, and at any other prompt the
        ' function returns False.
        If prompt = "(config-if)#" Then

            Dim repeat_command As OleDbCommand = New OleDbCommand("SELECT int_det.encap_short FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
            repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
            repeat_reader = repeat_command.ExecuteReader()
            If repeat_reader.HasRows = True Then

                repeat_reader.Read()

                'Compare whether encapsulation is set to framerelay for the interface
                If repeat_reader(0) = "framerelay" Then

                    checkfor_encapframe = True


                End If
            End If
            repeat_reader.Close()
        ElseIf prompt = "(config-subif)#" Then

            ' At the subinterface prompt the encapsulation comes from the frame map row for this
            ' subint_num. The three parameters are bound in the order dev_name, int_name,
            ' subint_num.
            Dim repeat_command As OleDbCommand = New OleDbCommand("SELECT [" & frmaptble & "].[encap_short] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", Connection)
            repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
            repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
            repeat_command.Parameters.AddWithValue("?", If(subint_num, ""))
            repeat_reader = repeat_command.ExecuteReader()
            If repeat_reader.HasRows = True Then

                repeat_reader.Read()

                'Compare whether encapsulation is set to framerelay for the subinterface
                If repeat_reader(0) = "framerelay" Then

                    checkfor_encapframe = True


                End If
            End If
            repeat_reader.Close()
        End If
    End Function
    Public Sub L2frame_check()


        'Sub to check presence of configuration required for the frame ip interface
        'updates the l2_frame variable to true if all necessary configuration commands are available
        'Making all  necessary variables as true if there is no necessary for that check

        Dim encapExists As Boolean = False
        Dim frametypeExists As Boolean = False
        Dim framemapExists As Boolean = False
        Dim intface As String

        Dim dev_index As Integer

        'function to get device index from router device table
        dev_index = functo_retdevidfrom_routdevtable()

        'perform various checks only for frame intrace in frinterface table
        If prompt = "(config-if)#" Then

            intface = interface_type

            encapExists = checkfor_encapframe()


            'functio to check whether frametype exists
            frametypeExists = checkfor_frametypeexist()

            'functio to check whether the framemapExist
            framemapExists = checkfor_framemapexist()


        Else
            ' At any prompt other than these two, all three checks stay False, so l2_frame is
            ' written as 0.
            If prompt = "(config-subif)#" Then
                intface = interface_type & "." & subint_num

                'functio to check whether encapsulation is framerealay exists
                encapExists = checkfor_encapframe()

                'functio to check whether frametype exists
                frametypeExists = checkfor_frametypeexist()

                'if the interface is subinterface then the frame map check
                'criteria is been made true
                framemapExists = True

            End If
        End If
        'code to update the switchl3route table for the fact that l2 frame has all the necessary information

        If encapExists And frametypeExists And framemapExists Then

            update_ripospfandeigrp_tableforl2frame(1, dev_index)

        Else

            update_ripospfandeigrp_tableforl2frame(0, dev_index)

        End If
    End Sub

    Private Sub update_ripospfandeigrp_tableforl2frame(ByVal l2frame As Integer, ByVal dev_num As Integer)

        Dim updaterepeat_command As OleDbCommand

        ' l2_frame is written for the row named interface_type at the interface prompt, and for the
        ' subinterface row, interface and number joined by a dot, at the subinterface prompt.
        updaterepeat_command = New OleDbCommand("UPDATE " & swiptbl & " SET  l2_frame  = " & l2frame & " where int_name = ? and ref = " & CInt(dev_num), Connection)
        updaterepeat_command.Parameters.AddWithValue("?", If(prompt = "(config-subif)#", interface_type & "." & subint_num, If(interface_type, "")))
        updaterepeat_command.ExecuteNonQuery()

    End Sub
    Private Function checkfor_framemapexist() As Boolean
        checkfor_framemapexist = False
        'function to check whether frame map exists
        'update the variable as true if map exists else false
        Dim repeat_command As OleDbCommand
        Dim repeat_reader As OleDbDataReader

        repeat_command = New OleDbCommand("SELECT " & frmaptble & ".dest_ipadd FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
        repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
        repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
        repeat_reader = repeat_command.ExecuteReader()


        ' Any joined row counts, whatever dest_ipadd holds, and rows for every subinterface of the
        ' interface are included.
        If repeat_reader.HasRows = True Then
            checkfor_framemapexist = True
        End If

        repeat_reader.Close()

    End Function

    Private Function checkfor_frametypeexist() As Boolean

        'Function to check whether the framer type is configured for the device
        checkfor_frametypeexist = False
        Dim repeat_reader As OleDbDataReader
        ' The frame type is read from int_det at the interface prompt and from the frame map row
        ' for subint_num at the subinterface prompt. Other prompts return False.
        If prompt = "(config-if)#" Then

            Dim repeat_command As OleDbCommand = New OleDbCommand("SELECT int_det.frame_type FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", Connection)
            repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
            repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
            repeat_reader = repeat_command.ExecuteReader()
            If repeat_reader.HasRows = True Then

                repeat_reader.Read()

                'Compare whether framer can be configured as a framer for the interface
                If StrComp(CStr(repeat_reader(0)), "Not Set", CompareMethod.Text) <> 0 Then

                    checkfor_frametypeexist = True


                End If
            End If
            repeat_reader.Close()

        ElseIf prompt = "(config-subif)#" Then

            Dim repeat_command As OleDbCommand = New OleDbCommand("SELECT [" & frmaptble & "].[frame_type] FROM (" & frdevtble & " INNER JOIN " & friptble & " ON [" & frdevtble & "].[dev_no]=[" & friptble & "].[ref]) INNER JOIN " & frmaptble & " ON [" & friptble & "].[int_index]=[" & frmaptble & "].[ref] where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? and " & frmaptble & ".subint_num = ?", Connection)
            repeat_command.Parameters.AddWithValue("?", If(deviceused, ""))
            repeat_command.Parameters.AddWithValue("?", If(interface_type, ""))
            repeat_command.Parameters.AddWithValue("?", If(subint_num, ""))
            repeat_reader = repeat_command.ExecuteReader()
            If repeat_reader.HasRows = True Then

                repeat_reader.Read()

                'Compare whether framer can be configured as a framer for the interface
                If StrComp(CStr(repeat_reader(0)), "Not Set", CompareMethod.Text) <> 0 Then

                    checkfor_frametypeexist = True


                End If
            End If
            repeat_reader.Close()
        End If
    End Function

    Public Function RandomLetter() As String
        'The function Chr(AscW("a")) helps typecasting generates code representation of character
        'ascii value for 'a' is 97 to 'f' is 102
        RandomLetter = Chr(AscW("a") + Int(Rnd() * 862150000 Mod 6))

    End Function
    'Description:
    '   Generates random ACSII characters between 0 and 9

    Public Function zerotoNine() As String
        'The function Chr(AscW("0")) helps typecasting generates code representation of the character
        'ascii value for '0' is 48 to '9' 57
        zerotoNine = Chr(AscW("0") + Int(Rnd() * 862150000 Mod 10))


    End Function
    Public Function CreateMacAddr() As String

        Dim macaddress As String = ""
        Dim index As Integer

        ' Randomize with no argument seeds Rnd from the system timer once per call, so both passes
        ' and both helpers draw from that one sequence.
        Randomize()

        ' Two passes of letter then digit give a four-character string, for example "a3f7".
        For index = 0 To 1

            'constrain the generation of mac address in such a way that the mac address
            'is always displayed in 4 bit format with character
            'at the end
            macaddress = macaddress & RandomLetter() & zerotoNine()

        Next

        CreateMacAddr = macaddress

    End Function



End Module
