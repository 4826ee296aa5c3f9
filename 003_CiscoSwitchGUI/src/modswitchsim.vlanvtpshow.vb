' Builds the text printed by a simulated switch's show commands, using an open OleDb `Connection`
' and a configuration table named by `swvblestbl`. That table has one row per configuration
' variable, such as `FastEthernet0/3_vlan`, and one column per device; each lookup reads the cell
' whose column name matches the device, usually the shared `deviceused`. The VLAN listings take
' each VLAN row of a device and scan ports FastEthernet0/1 through 0/12 for ports set to that
' VLAN. The service-mode listing also shows other devices' VLANs, but only when
' `vtpdomainpassmodecheck` finds a matching VTP domain, password and trunked link to a
' neighbouring switch. Some routines return their text; the others write it into the shared
' `buffer1`.
Imports System.Data.OleDb
Partial Module modswitchsim

    '**********Function to return vlan service mode table for the switch*********
    Private Function functoret_vlanservmode(ByVal dev_ind As Integer) As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim vlanid As Integer
        Dim vname, intname As String
        Dim portlist As String = ""
        Dim a3 As Integer = 0
        Dim counts As Integer = 0
        Dim portname As String
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        Dim variablevalue As Integer
        Dim buffer As String = ""
        ' Selects this device's VLANs; item 0 of each row is read as the VLAN id and item 1 as its
        ' name.
        comm = New OleDbCommand("select * from vlan_info where ref_dev = ?", Connection)
        comm.Parameters.AddWithValue("?", dev_ind)
        reader = comm.ExecuteReader
        While reader.Read()

            vlanid = reader.Item(0)
            vname = reader.Item(1)
            a3 = 1
            ' Resetting `counts` for each VLAN makes the line breaks restart on each VLAN's row.
            counts = 0
            Do
                portname = "FastEthernet0/" & a3 & "_vlan"
                ' Queries the row for one port's VLAN setting; the value for the current device is
                ' in the column whose name matches `deviceused`, ignoring case.
                adap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                adap.SelectCommand.Parameters.AddWithValue("?", portname)
                ' `Fill` appends to `dt`, so the rows are cleared after each port. Otherwise the
                ' first row, the only one examined, would still be the previous port's.
                adap.Fill(dt)

                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            variablevalue = row(column)
                            If (variablevalue = vlanid) Then
                                ' counts holds the ports already listed for this VLAN. A line
                                ' break is added when it is 5, 9, 13 and so on.
                                If (counts Mod 4 = 1) And (counts > 4) Then
                                    portlist = portlist & "," & Chr(&HD) & _
                                        Chr(&HA) & Space(50) & "fa0/" & a3
                                Else
                                    portlist = portlist & ",fa0/" & a3
                                End If
                                counts += 1
                            End If
                            ' Once the device's column is found, no further columns are checked.
                            Exit For

                        End If
                    Next
                    ' Only the first returned row is examined.
                    Exit For
                Next
                dt.Rows.Clear()

                a3 = a3 + 1
            Loop Until a3 > 12
            ' Each port was added with a leading comma, so the first character is dropped;
            ' ",fa0/2,fa0/5" becomes "fa0/2,fa0/5".
            If portlist <> "" Then
                portlist = Microsoft.VisualBasic.Right(portlist, Len(portlist) - 1)
            End If
            ' Pads the id to 6 characters and the name to 36, then adds 8 for "active  ", so the
            ' ports begin at column 50; the 50 spaces on wrapped lines keep continued ports in
            ' that column. Example: VLAN 10 "sales" gives "10", 4 spaces, "sales", 31 spaces,
            ' "active  ", then the ports. A name longer than 36 characters makes `Space` receive a
            ' negative count, which it rejects.
            buffer = buffer & Chr(&HD) & Chr(&HA) & vlanid & Space(6 - Len(CStr(vlanid))) & vname & Space(36 - Len(vname)) & "active  " & portlist & Chr(&HD) & Chr(&HA)
            portlist = ""
        End While
        reader.Close()
        ' When the VTP check passes, the VLANs of every other device are listed too, each with an
        ' empty port list because `portlist` was just reset.
        If vtpdomainpassmodecheck() = True Then
            comm = New OleDbCommand("select * from vlan_info where ref_dev<>?", Connection)
            comm.Parameters.AddWithValue("?", dev_ind)
            reader = comm.ExecuteReader
            While reader.Read()

                vlanid = reader.Item(0)
                vname = reader.Item(1)
                buffer = buffer & Chr(&HD) & Chr(&HA) & vlanid & Space(6 - Len(CStr(vlanid))) & vname & Space(36 - Len(vname)) & "active  " & portlist & Chr(&HD) & Chr(&HA)
                portlist = ""
            End While
        End If
        reader.Close()
        ' Ends the listing with a blank line.
        buffer = buffer & Chr(&HD) & Chr(&HA)
        functoret_vlanservmode = buffer
    End Function

    '*************Function to check whether the device and the connected Device have same
    '                          VTP Mode, Domain Name and Password************************
    Private Function vtpdomainpassmodecheck() As Boolean
        ' `deviceconnectedto` receives this device's VTP mode, while the domain name and password
        ' fetched next are compared with a neighbour's further down.
        Dim deviceconnectedto As String = "", domain_name_device_connectedto, password_device_connectedto As String
        deviceconnectedto = modswitchsim.fetch_vtpmode(deviceused)
        domain_name_device_connectedto = modswitchsim.fetch_vtpdomainname(deviceused)
        password_device_connectedto = modswitchsim.fetch_vtppass(deviceused)
        Dim trunkmode As String
        Dim connectedtodevicemode As String = "", domain_name_connected_to_device As String = "", password_connected_to_device As String = ""
        Dim devindex, ref, bridge_connection_connected As String
        Dim intname1, intname_connected_to As String
        Dim oncomm, oncomm1 As OleDbCommand
        Dim reader1, reader2 As OleDbDataReader
        Dim next_hop_devname As String = "", next_hop_intname As String
        Dim swvblefortrunk1 As String = "", swvblefortrunk2, trunkmodei1, trunkmodei2 As String
        Dim isSwitch As Integer
        Dim trunkmode1 As String = "", trunkmode2 As String = ""
        Dim deviceconnectedtobridgeconnection As String = "", domain_name_connected_to_device_bridgeconnection As String = "", password_connected_to_device_bridgeconnection As String = "", trunkmodeconnected_bridge_connection As String = ""

        ' Joins the device table to its interface table to list this device's links that have a
        ' neighbour recorded, excluding rows whose neighbour is 'UA'.
        oncomm = New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
        oncomm.Parameters.AddWithValue("?", deviceused)
        reader1 = oncomm.ExecuteReader
        ' The neighbour values are overwritten on each qualifying row, so the last link whose
        ' neighbour has device id 2 supplies them.
        While reader1.Read()

            intname_connected_to = reader1.Item(0)
            next_hop_devname = reader1.Item(1)
            next_hop_intname = reader1.Item(2)
            swvblefortrunk1 = intname_connected_to & "_trunk_opmode"
            swvblefortrunk2 = next_hop_intname & "_trunk_opmode"
            isSwitch = modswitchsim.fetch_deviceid(next_hop_devname)
            If (isSwitch = 2) Then
                deviceconnectedtobridgeconnection = modswitchsim.fetch_vtpmode(next_hop_devname)
                domain_name_connected_to_device_bridgeconnection = modswitchsim.fetch_vtpdomainname(next_hop_devname)
                password_connected_to_device_bridgeconnection = modswitchsim.fetch_vtppass(next_hop_devname)
                ' Reads the trunk operating mode of the neighbour's interface on this link; the
                ' next line reads the mode of the local interface.
                trunkmodeconnected_bridge_connection = modswitchsim.fetch_trunkmode(next_hop_devname, swvblefortrunk2)
                trunkmode1 = modswitchsim.fetch_trunkmode(deviceused, swvblefortrunk1)
            End If

        End While
        reader1.Close()
        ' A transparent neighbour is looked through: its own links are read to find the switch one
        ' hop beyond it.
        If (deviceconnectedtobridgeconnection = "transparent") Then
            oncomm = New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
            oncomm.Parameters.AddWithValue("?", next_hop_devname)
            reader1 = oncomm.ExecuteReader
            While reader1.Read()

                intname_connected_to = reader1.Item(0)
                bridge_connection_connected = reader1.Item(1)
                next_hop_intname = reader1.Item(2)
                swvblefortrunk2 = next_hop_intname & "_trunk_opmode"
                isSwitch = modswitchsim.fetch_deviceid(bridge_connection_connected)
                If (isSwitch = 2) Then
                    connectedtodevicemode = modswitchsim.fetch_vtpmode(next_hop_devname)
                    ' The domain, password and trunk mode come from the switch beyond; again the
                    ' last qualifying row wins.
                    domain_name_connected_to_device = modswitchsim.fetch_vtpdomainname(bridge_connection_connected)
                    password_connected_to_device = modswitchsim.fetch_vtppass(bridge_connection_connected)
                    trunkmode2 = modswitchsim.fetch_trunkmode(bridge_connection_connected, swvblefortrunk2)
                End If
            End While
            reader1.Close()
        End If
        ' Transparent case: this device must match the far switch's domain and password, and all
        ' three trunk modes must be "trunk". Otherwise it must match the direct neighbour, with
        ' both ends of the link trunked. If no qualifying neighbour was found, `trunkmode1` stays
        ' "", so the result is False.
        If (deviceconnectedtobridgeconnection = "transparent") Then
            If (domain_name_device_connectedto = domain_name_connected_to_device) And (password_device_connectedto = password_connected_to_device) Then
                If (trunkmode1 = "trunk" And trunkmode2 = "trunk" And trunkmodeconnected_bridge_connection = "trunk") Then
                    vtpdomainpassmodecheck = True
                Else
                    vtpdomainpassmodecheck = False
                End If
            Else
                vtpdomainpassmodecheck = False
            End If
        Else
            If (domain_name_device_connectedto = domain_name_connected_to_device_bridgeconnection) And (password_device_connectedto = password_connected_to_device_bridgeconnection) Then
                If (trunkmodeconnected_bridge_connection = "trunk") And (trunkmode1 = "trunk") Then
                    vtpdomainpassmodecheck = True
                Else
                    vtpdomainpassmodecheck = False
                End If
            Else
                vtpdomainpassmodecheck = False
            End If
        End If
    End Function


    '**********Function to fetch VTP Mode for device**********
    Private Function fetch_vtpmode(ByVal devname As String) As String
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        Dim buf As String = ""
        ' Reads the `vtp_mode` variable row for the device named by `devname`.
        adap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        adap.Fill(dt)

        ' There is no outer `Exit For` here, so if several rows are returned the last one's value
        ' is kept; "" is returned when no column matches.
        For Each row As DataRow In dt.Rows
            For Each column2 As DataColumn In dt.Columns
                ' Without `vbTextCompare`, the column-name match follows the `Option Compare`
                ' setting in effect, not the case-insensitive match used elsewhere.
                If StrComp(column2.ColumnName, devname) = 0 Then
                    buf = row(column2)
                    Exit For
                End If
            Next
        Next
        fetch_vtpmode = buf
    End Function

    '**********Function to fetch trunk mode of interface of device*************
    Private Function fetch_trunkmode(ByVal strdevname As String, ByVal trunken As String) As String
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        Dim buf As String = ""
        ' `trunken` is the full variable name, such as "FastEthernet0/3_trunk_opmode"; the result
        ' is "" if there is no such row or device column.
        adap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        adap.SelectCommand.Parameters.AddWithValue("?", trunken)
        adap.Fill(dt)

        For Each row As DataRow In dt.Rows
            For Each column2 As DataColumn In dt.Columns
                If StrComp(column2.ColumnName, strdevname, vbTextCompare) = 0 Then
                    buf = row(column2)
                    Exit For
                End If
            Next
            Exit For
        Next

        fetch_trunkmode = buf
    End Function

    '********Function to return vlan table for the switch configured*****************
    Private Function functoret_vlantransmode(ByVal dev_ind As Integer) As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim vlanid As Integer
        Dim vname, intname As String
        Dim portlist As String = ""
        Dim a3 As Integer = 0
        Dim counts As Integer = 0
        Dim portname As String
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        Dim variablevalue As Integer
        Dim buffer As String = ""
        ' Same scan as the service-mode listing, limited to this device's VLANs.
        comm = New OleDbCommand("select * from vlan_info where ref_dev = ?", Connection)
        comm.Parameters.AddWithValue("?", dev_ind)
        reader = comm.ExecuteReader
        While reader.Read()

            vlanid = reader.Item(0)
            vname = reader.Item(1)
            a3 = 1
            Do
                portname = "FastEthernet0/" & a3 & "_vlan"
                adap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
                adap.SelectCommand.Parameters.AddWithValue("?", portname)
                adap.Fill(dt)

                For Each row As DataRow In dt.Rows
                    For Each column As DataColumn In dt.Columns
                        If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                            variablevalue = row(column)
                            If (variablevalue = vlanid) Then
                                ' Here `counts` is set to 0 only once per call, so the wrap points
                                ' depend on ports already listed for earlier VLANs as well.
                                If (counts Mod 4 = 1) And (counts > 4) Then
                                    portlist = portlist & "," & Chr(&HD) & _
                                        Chr(&HA) & Space(50) & "fa0/" & a3
                                Else
                                    portlist = portlist & ",fa0/" & a3
                                End If
                                counts += 1
                            End If
                            Exit For

                        End If
                    Next
                    Exit For
                Next
                dt.Rows.Clear()
                a3 = a3 + 1
            Loop Until a3 > 12
            If portlist <> "" Then
                portlist = Microsoft.VisualBasic.Right(portlist, Len(portlist) - 1)
            End If
            buffer = buffer & Chr(&HD) & Chr(&HA) & vlanid & Space(6 - Len(CStr(vlanid))) & vname & Space(36 - Len(vname)) & "active  " & portlist & Chr(&HD) & Chr(&HA)
            ' Adds a blank line after every VLAN row.
            buffer = buffer & Chr(&HD) & Chr(&HA)
            portlist = ""
        End While
        reader.Close()
        functoret_vlantransmode = buffer

    End Function

    '**********procedure to display default vlan for the device******
    Private Function disp_defvlandet(ByVal trmode() As String) As String
        Dim bu1 As String
        Dim vari As Object
        Dim portl As String = ""
        Dim a3 As Integer
        Dim counts As Integer = 0
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable

        ' The header puts "Ports" at column 50, the same column where port lists start and wrap.
        bu1 = "VLAN  NAME    " & Space(28) & "Status  Ports"
        bu1 = bu1 & Chr(&HD) & Chr(&HA) & "----------------------------------------------------------------------------------------------"
        a3 = 1
        Do
            ' `int_port` is not declared locally; this writes the shared field on each pass.
            int_port = "FastEthernet0/" & a3 & "_vlan"

            adap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            adap.SelectCommand.Parameters.AddWithValue("?", int_port)
            adap.Fill(dt)

            For Each row As DataRow In dt.Rows
                For Each column As DataColumn In dt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        vari = row(column)
                        ' A port is listed under default VLAN 1 when its VLAN value is 1 and its
                        ' trunk mode is not "trunk". `trmode(counts)` is the entry for port `a3`,
                        ' so `trmode` needs at least 12 entries, as returned by
                        ' `functoret_trunkmode`.
                        If ((vari = 1) And (trmode(counts) <> "trunk")) Then
                            ' Wrapping depends on the port number, not on how many ports were
                            ' listed: a listed port 5 or port 9 starts a new line.
                            If (a3 Mod 4 = 1) And (a3 > 4) Then
                                portl = portl & "," & Chr(&HD) & _
                                    Chr(&HA) & Space(50) & "fa0/" & a3
                            Else
                                portl = portl & ",fa0/" & a3
                            End If
                        End If
                        Exit For
                    End If
                Next
                Exit For
            Next
            ' `counts` advances for every port, even one with no row, so it stays aligned with the
            ' `trmode` index.
            counts = counts + 1
            dt.Rows.Clear()
            a3 += 1
        Loop Until a3 > 12
        If portl <> "" Then
            portl = Microsoft.VisualBasic.Right(portl, Len(portl) - 1)
        End If
        bu1 = bu1 & Chr(&HD) & Chr(&HA) & "1     default " & Space(28) & "active  " & portl & Chr(&HD) & Chr(&HA)
        bu1 = bu1 & Chr(&HD) & Chr(&HA)
        disp_defvlandet = bu1
    End Function

    '***********Function to fetch trunk mode of all interfaces**************
    Private Function functoret_trunkmode() As String()
        Dim a1 As Integer = 0
        Dim popen As String = ""
        Dim cadap As OleDbDataAdapter
        Dim cdt As New DataTable
        ' Twelve slots, indices 0 to 11; slot i holds the trunk mode of FastEthernet0/(i+1), and a
        ' port with no row or column leaves its slot as `Nothing`.
        Dim trmode(11) As String
        Dim count As Integer = 0
        a1 = 1
        Do
            popen = "FastEthernet0/" & a1 & "_trunk_opmode"
            cadap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
            cadap.SelectCommand.Parameters.AddWithValue("?", popen)
            cadap.Fill(cdt)

            For Each row As DataRow In cdt.Rows
                For Each column As DataColumn In cdt.Columns
                    If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                        trmode(count) = row(column)
                        Exit For
                    End If
                Next
                Exit For
            Next
            count += 1
            ' Clearing the rows keeps the first row examined on the next pass from being this
            ' port's.
            cdt.Rows.Clear()
            a1 = a1 + 1
        Loop Until a1 > 12
        functoret_trunkmode = trmode
    End Function

    Private Function functoret_switchdevind() As Integer
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader

        'to determine the device id of the device 
        comm = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        comm.Parameters.AddWithValue("?", deviceused)
        reader = comm.ExecuteReader
        ' If the name is not in the switch device table, the `device` table is tried; when neither
        ' has it, the function returns the Integer default 0.
        If reader.HasRows Then
            reader.Read()
            functoret_switchdevind = reader.Item(0)
        Else
            ' The first reader is closed before the fallback query is run on the same connection.
            reader.Close()
            comm = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            comm.Parameters.AddWithValue("?", deviceused)
            reader = comm.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                functoret_switchdevind = reader.Item(0)
            End If
        End If
        reader.Close()
    End Function

    '*************Procedure to display mac address table in detail*****************
    Private Sub disp_switch_macaddtbldet()
        Dim fn As Integer
        Dim bu1 As String
        Dim comm As OleDbCommand
        Dim reader As OleDbDataReader
        Dim vlan As Integer
        Dim myvlan, macadd, macacctype, portspecification As String
        fn = FreeFile()
        bu1 = "MAC Address Table"
        Dim fullbuf As String
        fullbuf = bu1
        bu1 = "-----------------------------------------"
        fullbuf = fullbuf & Chr(&HD) & Chr(&HA) & bu1
        bu1 = "Vlan    Mac Address       Type    Ports"
        fullbuf = fullbuf & Chr(&HD) & Chr(&HA) & bu1
        bu1 = "-----------------------------------------"
        fullbuf = fullbuf & Chr(&HD) & Chr(&HA) & bu1
        ' Fields are taken by position 0 to 3 and printed in that order; the first is padded to 8
        ' characters and the second to 18.
        comm = New OleDbCommand("select * from mac_addr", Connection)
        reader = comm.ExecuteReader
        While reader.Read()
            vlan = reader.Item(0)
            myvlan = reader.Item(1)
            macadd = reader.Item(2)
            macacctype = reader.Item(3)
            bu1 = vlan & Space(8 - Len(CStr(vlan))) & myvlan & Space(18 - Len(myvlan)) & macadd & Space(8 - Len(macadd)) & macacctype
            fullbuf = fullbuf & Chr(&HD) & Chr(&HA) & bu1
        End While
        reader.Close()
        Dim rows As Integer
        ' The total line comes from a separate count query on the same table.
        comm = New OleDbCommand("select count(mac_addr) from mac_addr", Connection)
        reader = comm.ExecuteReader
        reader.Read()
        rows = reader.Item(0)
        reader.Close()
        bu1 = "Total Mac Addresses for this criterion:" & rows
        fullbuf = fullbuf & Chr(&HD) & Chr(&HA) & bu1
        ' Replaces whatever `buffer1` held with the finished table.
        buffer1 = fullbuf & Chr(&HD) & Chr(&HA)
    End Sub

    '***************Procedure to process historycommand in switch************
    Private Sub proctodisp_historycomand()
        Dim t1 As Integer
        ' Starts at index 1, so element 0 of `CommandHistory` is never printed, and empty entries
        ' are skipped.
        For t1 = 1 To UBound(CommandHistory)
            If CommandHistory(t1) <> "" Then
                ' Appends to `buffer1` instead of replacing it, so the caller must clear it first
                ' for a clean listing.
                buffer1 = buffer1 & CommandHistory(t1) & Chr(&HD) & Chr(&HA)
            End If
        Next
    End Sub

    '*************Procedure to display switch flash details************
    Private Sub disp_switchflashdet()
        Dim bu1 As String

        ' Fixed text; the flash listing does not depend on the device or the database.
        bu1 = "Directory of flash:/" & Chr(&HD) & Chr(&HA) _
            & "1  -rwx     10064696   Mar 11 1993 00:02:59  c2960S-24PS-L-certsim_1.bin" _
            & Chr(&HD) & Chr(&HA) & "2  -rwx         720    Mar 01 1993 00:04:00  " _
            & "cert.dat" & Chr(&HD) & Chr(&HA) & "26881213 bytes total (16815797" _
            & " bytes free)"

        buffer1 = bu1 & Chr(&HD) & Chr(&HA)
    End Sub

    '**********Procedure to disp switch banner**********
    Private Sub disp_switchbanner()
        Dim band As String = ""
        Dim shbanner As String
        Dim adap As OleDbDataAdapter
        Dim dt As New DataTable
        ' Reads the `banner` variable row; only the first row is examined, and "" is shown when
        ' the device has no matching column.
        adap = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'banner' ", Connection)
        adap.Fill(dt)
        For Each row As DataRow In dt.Rows
            For Each column As DataColumn In dt.Columns
                If StrComp(column.ColumnName, deviceused, vbTextCompare) = 0 Then
                    band = row(column)
                    Exit For
                End If
            Next
            Exit For
        Next
        shbanner = "banner:- " & band
        buffer1 = shbanner & Chr(&HD) & Chr(&HA)
    End Sub


End Module
