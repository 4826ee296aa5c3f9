' Builds the text of simulated spanning-tree and interface show commands and works out
' spanning-tree port roles. It does this by querying an OleDb database through the shared
' Connection for the device named in deviceused. For per-VLAN spanning tree, display_pvstinfo gets
' the VLAN's root as a "name#mac" string from functofind_rootswitchforpvst. When the current
' device is not the root, it also reads the root's timers through functofindrootswitchdetforpvst.
' display_switchipintdet reads per-device columns of the variables table and writes an interface
' summary into buffer1. proctosel_desport rebuilds tempstp from the root outward: root ports
' directly, neighbour-to-neighbour links through insertupdatestptbl, and links to further switches
' through insertupdate_desportdet.
Imports System.Data.OleDb
Partial Module modswitchsim

#Region "Spanning Tree Protocol"

    ''' <summary>
    ''' Returns the per-VLAN spanning-tree text for the current device, or Nothing when no root name
    ''' is found, because function_return_value is only set inside the branches below. Example: a
    ''' VLAN with no pvst_info rows yields "#" from the root search, which splits into two empty
    ''' parts, so rootswitchdet stays "".
    ''' </summary>
    Private Function display_pvstinfo(ByVal spvlannum As Integer, ByVal spvlanname As String) As String
        Dim tmpstatrootswitch As String
        Dim tempstring() As String
        Dim function_return_value As String
        Dim rootswitchdet As String = ""
        Dim rootmacaddr As String = ""
        Dim tmpdisplay As String = ""
        Dim roothellotime As Integer
        Dim rootmaxage As Integer
        Dim rootforwardtime As Integer
        Dim rootpriority As Long
        Dim str_retmacadd As String = ""

        tmpstatrootswitch = functofind_rootswitchforpvst(spvlannum)
        ' The root search returns "name#mac"; both parts are needed, so a result without "#"
        ' leaves both empty.
        tempstring = Split(tmpstatrootswitch, "#")
        If UBound(tempstring) > 0 Then
            rootswitchdet = tempstring(0)
            rootmacaddr = tempstring(1)
        End If
        If rootswitchdet <> "" Then
            ' When the current device is the root, Root ID and Bridge ID are printed from the same
            ' row and the same MAC.
            If rootswitchdet = deviceused Then
                ' The VLAN number is concatenated as an Integer; the device name goes in as the
                ' only positional parameter.
                Dim cmdgetinf As New OleDbCommand("select hello_time,max_age,forward_time,switch_priority from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
                cmdgetinf.Parameters.AddWithValue("@devname", rootswitchdet)
                Dim readrootinf As OleDbDataReader
                readrootinf = cmdgetinf.ExecuteReader
                If readrootinf.HasRows Then
                    readrootinf.Read()
                    roothellotime = readrootinf(0)
                    ' A stored zero is shown as the usual spanning-tree defaults of 2, 20 and 15
                    ' seconds. The same substitution is repeated in the non-root branch and in
                    ' functofindrootswitchdetforpvst, so all the printed timers agree.
                    If roothellotime = 0 Then
                        roothellotime = 2
                    End If
                    rootmaxage = readrootinf(1)
                    If rootmaxage = 0 Then
                        rootmaxage = 20
                    End If
                    rootforwardtime = readrootinf(2)
                    If rootforwardtime = 0 Then
                        rootforwardtime = 15
                    End If
                    ' If no pvst_info row exists, priority and timers stay 0 and are printed as 0.
                    rootpriority = readrootinf(3)
                End If
                readrootinf.Close()
                tmpdisplay = spvlanname & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & rootpriority & _
                vbNewLine & "        Address " & rootmacaddr & vbNewLine & "This bridge is the root" & _
               vbNewLine & "Hello time " & roothellotime & " sec Max Age " & rootmaxage & " sec Forward Delay " & rootforwardtime & " sec" & vbNewLine & _
                "Bridge ID Priority " & rootpriority & vbNewLine & "        Address " & rootmacaddr & vbNewLine & _
               "Hello time " & roothellotime & " sec Max Age " & rootmaxage & " sec Forward Delay " & rootforwardtime & " sec" & vbNewLine & _
                "[output omitted for brevity]"

                function_return_value = tmpdisplay
            Else
                ' Non-root case: the Bridge ID lines describe this device, so its own MAC and
                ' pvst_info row are read. The Root ID lines use the root's MAC from the election
                ' and its timers from functofindrootswitchdetforpvst.
                Dim cmdgetinf As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                cmdgetinf.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                Dim readrootinf As OleDbDataReader
                readrootinf = cmdgetinf.ExecuteReader
                If readrootinf.HasRows Then
                    readrootinf.Read()
                    str_retmacadd = readrootinf(0)
                End If
                readrootinf.Close()
                cmdgetinf = New OleDbCommand("select switch_priority,hello_time,max_age,forward_time from pvst_info where devname=? and vlan_num=" & spvlannum, Connection)
                cmdgetinf.Parameters.AddWithValue("@devname", If(deviceused, ""))
                readrootinf = cmdgetinf.ExecuteReader
                If readrootinf.HasRows Then
                    readrootinf.Read()
                    rootpriority = readrootinf(0)
                    roothellotime = readrootinf(1)
                    If roothellotime = 0 Then
                        roothellotime = 2
                    End If
                    rootmaxage = readrootinf(2)
                    If rootmaxage = 0 Then
                        rootmaxage = 20
                    End If
                    rootforwardtime = readrootinf(3)
                    If rootforwardtime = 0 Then
                        rootforwardtime = 15
                    End If
                End If
                readrootinf.Close()
                ' The helper returns "priority#hello#forward#maxage", so index 3 is Max Age and
                ' index 2 Forward Delay in the text below, unlike the order in which they are
                ' printed.
                tmpstatrootswitch = functofindrootswitchdetforpvst(rootswitchdet, spvlannum)
                Dim tempstring1 = Split(tmpstatrootswitch, "#")
                ' The helper always joins four fields, so this check holds whenever it returns.
                If UBound(tempstring1) > 0 Then
                    tmpdisplay = spvlanname & vbNewLine & "Spanning tree enabled protocol ieee" & vbNewLine & "Root ID Priority " & tempstring1(0) & vbNewLine & _
                   "        Address " & rootmacaddr & vbNewLine & "Hello time " & tempstring1(1) & " sec" & " Max Age " & tempstring1(3) & " sec " & _
                   "Forward Delay " & tempstring1(2) & " sec" & vbNewLine & "Bridge ID Priority " & rootpriority & vbNewLine & "        Address " & str_retmacadd & vbNewLine & _
                       "Hello time " & roothellotime & " sec" & " Max Age " & rootmaxage & " sec " & _
                "Forward Delay " & rootforwardtime & " sec" & vbNewLine & "[output omitted for brevity]"
                End If
                function_return_value = tmpdisplay

            End If
        End If
        Return function_return_value
    End Function
    ''' <summary>
    ''' Returns a switch's timers as "priority#hello#forward#maxage". Zeros are replaced by 2, 20
    ''' and 15 only when a row exists; with no row for the device and VLAN the result is "0#0#0#0".
    ''' Example: a row of 32769, 0, 15, 0 gives "32769#2#15#20".
    ''' </summary>
    Private Function functofindrootswitchdetforpvst(ByVal dev_name As String, ByVal vlannum As Integer)
        Dim returnstring As String
        Dim cmddet As New OleDbCommand("select switch_priority,hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, Connection)
        cmddet.Parameters.AddWithValue("@devname", If(dev_name, ""))
        Dim readdet As OleDbDataReader
        Dim switch_prior As Long
        Dim str_hellotime As Integer
        Dim str_max_age As Integer
        Dim str_forwardtime As Integer
        readdet = cmddet.ExecuteReader
        If readdet.HasRows Then
            readdet.Read()
            switch_prior = readdet(0)
            str_hellotime = readdet(1)
            str_forwardtime = readdet(2)
            str_max_age = readdet(3)
            If str_hellotime = 0 Then
                str_hellotime = 2
            End If
            If str_max_age = 0 Then
                str_max_age = 20
            End If
            If str_forwardtime = 0 Then
                str_forwardtime = 15
            End If
        End If
        readdet.Close()
        returnstring = switch_prior & "#" & str_hellotime & "#" & str_forwardtime & "#" & str_max_age
        functofindrootswitchdetforpvst = returnstring

    End Function

    ''' <summary>
    ''' Elects the root of VLAN vlnum and returns "devname#mac". An explicit root_switch flag wins.
    ''' Otherwise the lowest switch_priority wins, and ties go to the lowest MAC string, following
    ''' the bridge-ID ordering of spanning tree.
    ''' </summary>
    Private Function functofind_rootswitchforpvst(ByVal vlnum As Integer) As String
        Dim cmdrootsw As OleDbCommand, readrootsw As OleDbDataReader
        Dim tmpsearchstrg As String
        Dim min_spvalue As Long
        Dim tmpdeviceid As Integer
        Dim tmpdevicename As String = ""
        Dim tmpfurtherstrg As String
        Dim tmpmacaddress As String = ""
        Dim tmppositionarr() As String = New String(0) {}
        Dim tmpmacaddarr() As String = New String(0) {}
        Dim i2 As Integer
        Dim tmpequal_priority As Integer

        ' Only the first flagged row is used if several devices are flagged for the VLAN.
        cmdrootsw = New OleDbCommand("select devnum,devname from pvst_info where root_switch=Yes and vlan_num=" & vlnum, Connection)
        readrootsw = cmdrootsw.ExecuteReader
        If readrootsw.HasRows Then
            readrootsw.Read()
            tmpdevicename = readrootsw(1)
            tmpmacaddress = find_macaddressof_switch(tmpdevicename)
            tmpsearchstrg = tmpdevicename & "#" & tmpmacaddress
            functofind_rootswitchforpvst = tmpsearchstrg
            readrootsw.Close()
        Else
            readrootsw.Close()
            ' The subquery finds the minimum priority in the VLAN; the outer query returns every
            ' device at that priority, and only the first row is read here.
            tmpfurtherstrg = "select devnum,devname,switch_priority from pvst_info where switch_priority=(select min(switch_priority) from pvst_info where vlan_num=" & vlnum & ") and vlan_num=?"
            cmdrootsw = New OleDbCommand(tmpfurtherstrg, Connection)
            cmdrootsw.Parameters.AddWithValue("?", vlnum)
            readrootsw = cmdrootsw.ExecuteReader
            If readrootsw.HasRows Then
                readrootsw.Read()
                tmpdeviceid = readrootsw(0)
                tmpdevicename = readrootsw(1)
                min_spvalue = readrootsw(2)
            End If
            readrootsw.Close()
            ' chk if two devices' priority values are same & one is minimum
            cmdrootsw = New OleDbCommand("select count(switch_priority) from pvst_info where switch_priority=" & min_spvalue & " and vlan_num=" & vlnum, Connection)
            readrootsw = cmdrootsw.ExecuteReader
            If readrootsw.HasRows Then
                readrootsw.Read()
                tmpequal_priority = readrootsw(0)
            End If
            readrootsw.Close()
            If tmpequal_priority <> 0 Then
                If tmpequal_priority > 1 Then
                    'more than one device with equal switch_priorities so need to retrieve the names of the devices
                    cmdrootsw = New OleDbCommand("select devname from pvst_info where vlan_num=" & vlnum & " and switch_priority=?", Connection)
                    cmdrootsw.Parameters.AddWithValue("?", min_spvalue)
                    readrootsw = cmdrootsw.ExecuteReader
                    ' Growing-array pattern: each name fills the last slot and then an empty slot
                    ' is appended. After n rows the array has n+1 slots, so loops over it stop at
                    ' UBound - 1.
                    While readrootsw.Read()
                        tmppositionarr(UBound(tmppositionarr)) = readrootsw(0)
                        ReDim Preserve tmppositionarr(UBound(tmppositionarr) + 1)
                        i2 = i2 + 1
                    End While
                    readrootsw.Close()
                    ' i2 counts the names actually read; the MAC comparison runs only when more
                    ' than one came back.
                    If i2 = 1 Then
                        tmpdevicename = tmppositionarr(0)
                        cmdrootsw = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                        cmdrootsw.Parameters.AddWithValue("@dev_name", If(tmpdevicename, ""))
                        readrootsw = cmdrootsw.ExecuteReader
                        If readrootsw.HasRows Then
                            readrootsw.Read()
                            tmpmacaddress = readrootsw(0)
                            readrootsw.Close()
                        End If
                    Else
                        ' One MAC lookup per tied device, stored with the same growing pattern, so
                        ' tmpmacaddarr(i) lines up with tmppositionarr(i).
                        For i1 As Integer = 0 To UBound(tmppositionarr) - 1
                            cmdrootsw = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                            cmdrootsw.Parameters.AddWithValue("@dev_name", If(tmppositionarr(i1), ""))
                            readrootsw = cmdrootsw.ExecuteReader
                            If readrootsw.HasRows Then
                                readrootsw.Read()
                                tmpmacaddarr(UBound(tmpmacaddarr)) = readrootsw(0)
                            End If
                            readrootsw.Close()
                            ReDim Preserve tmpmacaddarr(UBound(tmpmacaddarr) + 1)
                        Next
                        readrootsw.Close()
                        tmpmacaddress = tmpmacaddarr(0)
                        ' The smallest MAC is chosen by string comparison. Example: tied MACs
                        ' "0002.1111.1111" and "0001.ffff.ffff" give "0001.ffff.ffff", decided at
                        ' the fourth character.
                        For i1 As Integer = 0 To UBound(tmpmacaddarr) - 1
                            If tmpmacaddarr(i1) < tmpmacaddress Then
                                tmpmacaddress = tmpmacaddarr(i1)
                            End If
                        Next
                        ' The winner's name is found by looking its MAC up again, so each MAC must
                        ' belong to only one device in switch_macaddr for the right name to come
                        ' back.
                        cmdrootsw = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
                        cmdrootsw.Parameters.AddWithValue("@mac_addr", If(tmpmacaddress, ""))
                        readrootsw = cmdrootsw.ExecuteReader
                        If readrootsw.HasRows Then
                            readrootsw.Read()
                            tmpdevicename = readrootsw(0)
                        End If
                        readrootsw.Close()
                    End If
                ElseIf tmpequal_priority = 1 Then
                    cmdrootsw = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
                    cmdrootsw.Parameters.AddWithValue("@dev_name", If(tmpdevicename, ""))
                    readrootsw = cmdrootsw.ExecuteReader
                    If readrootsw.HasRows Then
                        readrootsw.Read()
                        tmpmacaddress = readrootsw(0)
                    End If
                    readrootsw.Close()
                End If
            End If
            tmpsearchstrg = tmpdevicename & "#" & tmpmacaddress
            functofind_rootswitchforpvst = tmpsearchstrg
        End If
    End Function

    ''' <summary>
    ''' Writes an interface summary for the current device into buffer1: a header, a vlan 1 line and
    ''' 12 port lines. Every value comes from the table named in swvblestbl, whose rows are keyed by
    ''' Config_Variable and which has one column per device.
    ''' </summary>
    Private Sub display_switchipintdet()
        Dim tmphostdevint As String
        Dim tmpintgipaddr As String = ""
        Dim tmpintglayerstate As String = ""
        Dim tmpintgproto As String = ""
        Dim i As Integer
        Dim tempstring As String
        Dim adp As OleDbDataAdapter
        Dim ds1 As New DataTable
        Dim intgr(15) As String
        Dim tmpmodel As String = fetchdevplatform(deviceused)
        tmphostdevint = "Interface             IP-Address            OK?     Method      Status    Protocol"
        tempstring = tmphostdevint
        ' Each lookup reads only the first matching row and takes the column whose name equals
        ' deviceused, ignoring case. If no column matches, the value keeps its initial value.
        adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'FastEthernet1_ip_address' ", Connection)
        adp.Fill(ds1)

        For Each dr As DataRow In ds1.Rows
            For Each col As DataColumn In ds1.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmpintgipaddr = dr(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' ds1 is reused for every query. Clearing its rows stops Fill from adding the next result
        ' to the previous one; the columns it created remain.
        ds1.Rows.Clear()
        ' The key literals must match the stored Config_Variable text exactly, including the
        ' trailing space in this key and the next.
        adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable= 'FastEthernet1_line ' ", Connection)
        adp.Fill(ds1)

        For Each dr As DataRow In ds1.Rows
            For Each col As DataColumn In ds1.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmpintglayerstate = dr(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ds1.Rows.Clear()
        adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable= 'FastEthernet1_prot ' ", Connection)
        adp.Fill(ds1)
        For Each dr As DataRow In ds1.Rows
            For Each col As DataColumn In ds1.Columns
                If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    tmpintgproto = dr(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ds1.Rows.Clear()
        tmphostdevint = "vlan 1                " & tmpintgipaddr & Space(22 - Len(tmpintgipaddr)) & _
        "YES     Manual       " & tmpintglayerstate & Space(11 - Len(tmpintglayerstate)) & tmpintgproto
        tempstring = tempstring & vbNewLine & tmphostdevint
        ' Ports 1 to 12 fill slots 1 to 12; slot 0 and slots 13 to 15 of both arrays are never
        ' used. int_port is a module-level variable and is left holding the last key built.
        i = 1
        Do While i <= 12
            int_port = "FastEthernet0/" & i & "_line"
            adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
            adp.Fill(ds1)
            For Each dr As DataRow In ds1.Rows
                For Each col As DataColumn In ds1.Columns
                    If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        intgr(i) = dr(col)
                        Exit For
                    End If
                Next
                Exit For
            Next
            ds1.Rows.Clear()
            i = i + 1
        Loop
        Dim intgr_lprot(15) As String
        ds1.Rows.Clear()
        i = 1
        Do While i <= 12
            int_port = "FastEthernet0/" & i & "_prot"
            adp = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
            adp.Fill(ds1)
            For Each dr As DataRow In ds1.Rows
                For Each col As DataColumn In ds1.Columns
                    If StrComp(col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        intgr_lprot(i) = dr(col)
                        Exit For
                    End If
                Next
                Exit For
            Next
            ds1.Rows.Clear()
            i = i + 1
        Loop

        ' The model string only chooses the printed port name prefix; line and protocol values
        ' come from the same FastEthernet0 keys either way.
        If tmpmodel = "2970G-24T" Then
            For i = 1 To 9
                ' Ports 1 to 9 get one extra space so their one-digit names line up with ports 10
                ' to 12. Example: Space(22 - Len("GigabitEthernet0/12")) is 3, so
                ' "GigabitEthernet0/1" plus 1 plus 3 spaces makes 22 characters, the same as
                ' "GigabitEthernet0/10" plus 3. A missing line value has Len 0 and is followed by
                ' 11 spaces.
                tmphostdevint = "GigabitEthernet0/" & i & " " & Space(22 - Len("GigabitEthernet0/12")) & _
                 "Unassigned" & Space(12) & "YES     Manual       " & intgr(i) & Space(11 - Len(intgr(i))) & intgr_lprot(i)
                tempstring = tempstring & vbNewLine & tmphostdevint
            Next
            For i = 10 To 12
                tmphostdevint = "GigabitEthernet0/" & i & Space(22 - Len("GigabitEthernet0/12")) & _
                 "Unassigned" & Space(12) & "YES     Manual       " & intgr(i) & Space(11 - Len(intgr(i))) & intgr_lprot(i)
                tempstring = tempstring & vbNewLine & tmphostdevint
            Next
        Else
            For i = 1 To 9
                tmphostdevint = "FastEthernet0/" & i & " " & Space(22 - Len("FastEthernet0/12")) & _
                 "Unassigned" & Space(12) & "YES     Manual       " & intgr(i) & Space(11 - Len(intgr(i))) & intgr_lprot(i)
                tempstring = tempstring & vbNewLine & tmphostdevint
            Next
            For i = 10 To 12
                tmphostdevint = "FastEthernet0/" & i & Space(22 - Len("FastEthernet0/12")) & _
                 "Unassigned" & Space(12) & "YES     Manual       " & intgr(i) & Space(11 - Len(intgr(i))) & intgr_lprot(i)
                tempstring = tempstring & vbNewLine & tmphostdevint
            Next
        End If
        ' buffer1 holds the result; the trailing newline ends the last row.
        buffer1 = tempstring & vbNewLine
    End Sub
    ''' <summary>
    ''' Rebuilds tempstp with port roles worked out from the root outward. Order matters: tempstp is
    ''' emptied first so roles from an earlier run do not remain. remove_redundant_connection runs
    ''' before the root is looked up and before temptbl is read.
    ''' </summary>
    Private Sub proctosel_desport()
        Dim cmdinsert As OleDbCommand
        Dim readdet As OleDbDataReader
        Dim tmprootdevdet As String
        Dim splitstring1() As String
        Dim tmprootdevname As String = ""
        Dim tmprootdevid As Integer
        Dim tmpdevid As Integer = 0
        Dim nexthopdev() As String
        Dim tmpfndportname As Boolean
        Dim tmpnxthopdevname As String = ""
        Dim spos1 As String
        Dim spos2 As String
        'delete the contents in tempstp
        cmdinsert = New OleDbCommand("delete * from tempstp", Connection)
        cmdinsert.ExecuteNonQuery()
        'find out the root switch
        remove_redundant_connection()
        ' This uses functofind_rootswitch, not the per-VLAN search, and only the name before the
        ' first "#" is used.
        tmprootdevdet = functofind_rootswitch()
        'split String
        splitstring1 = Split(tmprootdevdet, "#")
        If UBound(splitstring1) > 0 Then
            tmprootdevname = splitstring1(0)
        End If
        tmprootdevid = functofnddevid(tmprootdevname)
        ' With no root name nothing is inserted and tempstp stays empty.
        If tmprootdevname <> "" Then
            'Then get the root switch name and determine all the devices which are connected to it
            ReDim nexthopdev(0)
            nexthopdev = functo_retnexthopdevnames(tmprootdevid, tmprootdevname)
            ' nexthopdev is walked to UBound - 1, so it is expected in the growing-array form with
            ' an empty last slot.
            For i3 As Integer = 0 To UBound(nexthopdev) - 1
                tmpdevid = functofnddevid(nexthopdev(i3))
                ' Each temptbl row for the neighbour is one link: its own port, the far device and
                ' the far port. Rows whose far end is "UA" are skipped.
                cmdinsert = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevid & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
                readdet = cmdinsert.ExecuteReader
                Do While readdet.Read() = True
                    tmpfndportname = False
                    tmpnxthopdevname = readdet(1)
                    ' Example: root S1 with neighbours S2 and S3. An S2 link to S1 inserts a
                    ' rootport row for S2's port. An S2 link to S3 passes "S2#port" and "S3#far
                    ' port" to insertupdatestptbl. An S2 link to S4, which is not a neighbour of
                    ' S1, goes to insertupdate_desportdet.
                    If tmpnxthopdevname = tmprootdevname Then
                        ' True is concatenated into the SQL text, so only devname and ports are
                        ' parameters, bound in that positional order.
                        cmdinsert = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                        cmdinsert.Parameters.AddWithValue("@devname", If(nexthopdev(i3), ""))
                        cmdinsert.Parameters.AddWithValue("@ports", readdet(0).ToString())
                        cmdinsert.ExecuteNonQuery()
                    Else
                        For i4 As Integer = 0 To UBound(nexthopdev) - 1
                            If tmpnxthopdevname = nexthopdev(i4) Then
                                spos1 = nexthopdev(i3) & "#" & readdet(0)
                                spos2 = tmpnxthopdevname & "#" & readdet(2)
                                insertupdatestptbl(spos1, spos2)
                                tmpfndportname = True
                                Exit For
                            End If
                        Next
                        ' Reached only when the far device is neither the root nor one of the
                        ' root's neighbours.
                        If tmpfndportname = False Then
                            tmpdevid = functofnddevid(readdet(1))
                            insertupdate_desportdet(tmpdevid, nexthopdev(i3), nexthopdev, tmpnxthopdevname)
                        End If
                    End If
                Loop
                readdet.Close()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Handles a switch two hops from the root. It reads that switch's links and collects the
    ''' priority and MAC of each root neighbour it links to. These are passed, with the names, to
    ''' checkfor_priorityandmacaddress.
    ''' </summary>
    Private Sub insertupdate_desportdet(ByVal tmpdevind As Integer, ByVal tmpdevname1 As String, ByVal tmpdevname() As String, ByVal tmpnxthopdevname As String)
        Dim cmdbpdu As OleDbCommand
        Dim readdet As OleDbDataReader
        Dim sp As String = ""
        Dim devprior(0) As Long
        Dim adde(0) As String
        cmdbpdu = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", Connection)
        readdet = cmdbpdu.ExecuteReader
        Do While readdet.Read = True
            ' devprior and adde grow in step, so index i of both describes the same neighbour, and
            ' each ends with an unused slot. A switch linked twice to the same neighbour adds that
            ' neighbour twice.
            For i As Integer = 0 To UBound(tmpdevname) - 1
                If readdet(1) = tmpdevname(i) Then
                    devprior(UBound(devprior)) = findswitchpriority(readdet(1))
                    ReDim Preserve devprior(UBound(devprior) + 1)
                    adde(UBound(adde)) = functofndmacadd(readdet(1))
                    ReDim Preserve adde(UBound(adde) + 1)
                    Exit For
                End If
            Next
            ' A link back to tmpdevname1 marks the far port, which is that neighbour's own port,
            ' as designated under the neighbour's name.
            If readdet(1) = tmpdevname1 Then
                cmdbpdu = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
                cmdbpdu.Parameters.AddWithValue("@devname", readdet(1).ToString())
                cmdbpdu.Parameters.AddWithValue("@ports", readdet(2).ToString())
                cmdbpdu.ExecuteNonQuery()
            End If
        Loop
        readdet.Close()
        ' Runs after the reader is closed, so it receives the fully collected arrays.
        checkfor_priorityandmacaddress(devprior, adde, tmpdevname1, tmpdevind, tmpnxthopdevname)
    End Sub

#End Region
End Module
