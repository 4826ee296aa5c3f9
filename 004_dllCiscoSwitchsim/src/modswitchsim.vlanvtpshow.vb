' Builds the text of several simulated switch "show" outputs and leaves each result in the shared
' buffer1 string: VLAN membership, VLAN brief, MAC address table, command history, flash directory
' and banner. Most per-port and per-device settings come from the table named by swvblestbl. Each
' row of that table is a Config_Variable such as "FastEthernet0/3_vlan", and each column holds one
' device's value, found by matching the column name to deviceused. disp_switch_vlandet chains the
' helpers: it finds the device number, builds the default VLAN line from the port trunk modes,
' then adds the VLAN list for the device's VTP mode. The client list, and the server list's VLANs
' of other devices, appear only when vtpdomainpassmodecheck accepts the neighbour's VTP domain,
' password and trunk modes.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Partial Module modswitchsim


    ''' <summary>
    ''' Builds the per-port VLAN membership table for ports FastEthernet0/1 to 0/12 of deviceused.
    ''' value(k) holds the VLAN of port k+1, and a port with no row or no column for the device
    ''' keeps 0.
    ''' </summary>
    Private Sub disp_switch_vlanmembershipdet()

        Dim buff As String
        Dim bufftot As String
        Dim vlstat As String
        Dim result1 As OleDbDataReader
        Dim intr As Integer

        Dim value(15) As Integer
        Dim newvlan_num As Integer
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter

        ' newvlan_num is advanced once per port at exitloop whether or not a value was found,
        ' which keeps value() aligned with the port numbers.
        newvlan_num = 0
        Dim vlinfono As Integer
        Dim vlinfoname As String

        buff = "Port" & Space(6) & "VLAN" & Space(4) & "Membership Type"
        bufftot = buff
        buff = "-------------------------------"
        bufftot = bufftot & vbCrLf & buff

        For intr = 1 To 12
            vlstat = "FastEthernet0/" & intr & "_vlan"

            ' Only the first returned row is examined. A column match jumps to exitloop; otherwise
            ' the Exit For after the column loop leaves the row loop.
            da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & vlstat & "' ", Connection)
            da.Fill(ds)

            For Each r As DataRow In ds.Rows
                For Each Col As DataColumn In ds.Columns
                    ' Column names are compared case-insensitively, so the device column need not
                    ' match the letter case of deviceused.
                    If StrComp(Col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        value(newvlan_num) = r(Col)
                        Dim cmd14 As OleDbCommand

                        ' The port's VLAN number is checked against vlan_info. If this query
                        ' returns no row, vlinfono keeps the number read for an earlier port, or 0
                        ' at first.
                        cmd14 = New OleDbCommand("select * from vlan_info where vlan_num = " & value(newvlan_num), Connection)
                        result1 = cmd14.ExecuteReader
                        If result1.HasRows Then
                            result1.Read()
                            vlinfono = result1.Item(0)
                            vlinfoname = result1.Item(1)

                        End If
                        result1.Close()

                        ' A port keeps its VLAN only when it equals vlinfono; otherwise it is
                        ' shown in VLAN 1. Example: port value 10 with a vlan_info row for 10
                        ' prints 10, while value 10 with vlinfono 0 prints 1.
                        If value(newvlan_num) = Val(vlinfono) Then
                            value(newvlan_num) = vlinfono
                        Else
                            value(newvlan_num) = 1
                        End If
                        GoTo exitloop
                    End If
                Next
                Exit For
            Next
exitloop:
            newvlan_num = newvlan_num + 1
            ' Fill adds rows to the shared DataTable, so it is cleared here to hold only the next
            ' port's row.
            ds.Rows.Clear()

        Next

        For intr = 1 To 12
            ' Each field is padded to 10 characters by subtracting its length. For example, port 3
            ' in VLAN 20 gives "3" plus 9 spaces, then "20" plus 8 spaces, then "Static".
            buff = intr & Space(10 - Len(CStr(intr))) & value(intr - 1) & Space(10 - Len(CStr(value(intr - 1)))) & "Static"
            bufftot = bufftot & vbCrLf & buff
        Next

        buffer1 = bufftot & vbCrLf & ""


    End Sub

    ''' <summary>
    ''' Assembles the VLAN brief output: the header and default VLAN 1 line from disp_defvlandet,
    ''' followed by the VLAN list for the current VTP mode.
    ''' </summary>
    Private Sub disp_switch_vlandet()
        Dim intdevno As Integer

        Dim vtpmode As String
        Dim clientinfo As String
        Dim transinfo As String
        Dim servinfo As String
        Dim fastethtrmode(11) As String
        Dim trunkvlanbuff As String

        servinfo = ""
        clientinfo = ""
        transinfo = ""
        trunkvlanbuff = ""

        ' intdevno selects which vlan_info rows, by ref_dev, count as this device's own in the
        ' mode-specific lists.
        intdevno = functoret_switchdevind()

        vtpmode = findvtpmode(deviceused)
        ' functoret_trunkmode supplies each port's trunk opmode so that disp_defvlandet can leave
        ' trunk ports out of VLAN 1.
        trunkvlanbuff = disp_defvlandet(functoret_trunkmode())

        ' StrComp here is binary, so the mode must be exactly "transparent", "server" or "client"
        ' in lowercase. Only one of the three strings is filled; the other two add empty lines,
        ' and any other mode adds only empty lines.
        If StrComp(vtpmode, "transparent") = 0 Then
            transinfo = functoret_vlantransmode(intdevno)
        ElseIf StrComp(vtpmode, "server") = 0 Then
            servinfo = functoret_vlanservmode(intdevno)
        ElseIf StrComp(vtpmode, "client") = 0 Then
            clientinfo = functoret_vlanclientmode(intdevno)
        End If

        trunkvlanbuff = trunkvlanbuff & vbCrLf & transinfo & vbCrLf & servinfo & vbCrLf & clientinfo

        buffer1 = trunkvlanbuff & vbCrLf & ""

    End Sub

    ''' <summary>
    ''' Lists every VLAN in vlan_info, for all devices, when vtpdomainpassmodecheck succeeds;
    ''' otherwise it returns only a line break. dev_ind is not used, and no ports are listed.
    ''' </summary>
    Private Function functoret_vlanclientmode(ByVal dev_ind As Integer) As String


        Dim vlanbuffmain As String
        Dim vlanbuffmainno As Integer

        Dim vlanbuffmainname As String
        Dim paramcheck As Boolean
        Dim t As Integer

        vlanbuffmain = ""
        Dim trunkbuffer As String
        trunkbuffer = ""

        paramcheck = vtpdomainpassmodecheck()

        If paramcheck = True Then

            Dim cmd13 As OleDbCommand
            Dim result As OleDbDataReader

            cmd13 = New OleDbCommand("select * from vlan_info", Connection)
            result = cmd13.ExecuteReader

            Do While result.Read()
                vlanbuffmainno = result.Item(0)
                vlanbuffmainname = result.Item(1)
                ' A name of "UA" is replaced by "VLAN" and the number zero-padded to four digits.
                ' For 10, Len is 2, so the loop runs for t = 2 and 3 and gives "VLAN0010"; a
                ' four-digit number gets no padding.
                If StrComp(vlanbuffmainname, "UA") = 0 Then
                    vlanbuffmainname = CStr(vlanbuffmainno)
                    For t = Len(vlanbuffmainname) To 3
                        vlanbuffmainname = "0" & vlanbuffmainname
                    Next t

                    vlanbuffmainname = "VLAN" & vlanbuffmainname
                End If
                ' Each line holds the number padded to 6 characters, the name padded to 36, then
                ' "active  ". trunkbuffer stays empty in this function.
                vlanbuffmain = vlanbuffmain & vbCrLf & CStr(vlanbuffmainno) & Space(6 - Len(CStr(vlanbuffmainno))) & vlanbuffmainname & Space(36 - Len(vlanbuffmainname)) & "active  " & trunkbuffer & vbCrLf

                trunkbuffer = ""
            Loop

            result.Close()

        End If


        vlanbuffmain = vlanbuffmain & vbCrLf

        functoret_vlanclientmode = vlanbuffmain

    End Function

    ''' <summary>
    ''' Lists the VLANs owned by device dev_ind, each with the ports of deviceused assigned to it.
    ''' If vtpdomainpassmodecheck then succeeds, VLANs of other devices are added without ports.
    ''' </summary>
    Private Function functoret_vlanservmode(ByVal dev_ind As Integer) As String

        Dim result As OleDbDataReader
        Dim cmd12 As OleDbCommand
        Dim vlanbuffmainno As Integer
        Dim vlanbuffmainname As String
        Dim paramcheck As Boolean
        Dim int_req As Integer
        ' intchk is reset for each VLAN, so line wrapping depends on the count of ports listed
        ' for that VLAN.
        Dim intchk As Integer
        Dim trunkbuffer As String
        trunkbuffer = ""
        int_req = 0
        Dim int_port As String

        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim vlanbufftot As String
        vlanbufftot = ""

        cmd12 = New OleDbCommand("select * from vlan_info where ref_dev = " & CStr(dev_ind), Connection)
        result = cmd12.ExecuteReader

        Do While result.Read()
            vlanbuffmainno = result.Item(0)
            vlanbuffmainname = result.Item(1)
            intchk = 0
            If StrComp(vlanbuffmainname, "UA") = 0 Then
                vlanbuffmainname = CStr(vlanbuffmainno)
                int_req = Len(vlanbuffmainname)
                For int_req = int_req To 3
                    vlanbuffmainname = "0" & vlanbuffmainname
                Next int_req
                vlanbuffmainname = "VLAN" & vlanbuffmainname
            End If
            int_req = 1
            ' Scans ports 1 to 12 for each VLAN, running one query per port per VLAN.
            Do While int_req <= 12
                int_port = "FastEthernet0/" & int_req & "_vlan"
                da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
                da.Fill(ds)

                For Each r As DataRow In ds.Rows
                    For Each Col As DataColumn In ds.Columns
                        If StrComp(Col.ColumnName, deviceused, vbTextCompare) = 0 Then
                            ' A port whose VLAN differs from the current one leaves both loops and
                            ' moves on to the next port.
                            If CInt(r(Col)) <> vlanbuffmainno Then Exit For
                            ' Once five ports are listed, every fourth further port starts a new
                            ' line indented 50 spaces. Thus intchk 5 and 9, the sixth and tenth
                            ' ports listed, are wrapped.
                            If ((intchk Mod 4) = 1 And intchk > 4) Then
                                trunkbuffer = trunkbuffer & "," & vbCrLf & Space(50) & "fa0/" & int_req

                            Else
                                trunkbuffer = trunkbuffer & ",fa0/" & int_req
                            End If
                            intchk = intchk + 1

                            GoTo exitloop
                        End If
                    Next
                    Exit For
                Next

exitloop:
                ds.Rows.Clear()
                int_req = int_req + 1
            Loop

            ' Each entry was written with a leading comma, and intchk is 0 for the first entry so
            ' it is never wrapped. Dropping the first character removes that comma.
            If StrComp(trunkbuffer, "") <> 0 Then trunkbuffer = Right(trunkbuffer, Len(trunkbuffer) - 1)

            vlanbufftot = vlanbufftot & vbCrLf & CStr(vlanbuffmainno) & Space(6 - Len(CStr(vlanbuffmainno))) & vlanbuffmainname & Space(36 - Len(vlanbuffmainname)) & "active  " & trunkbuffer & vbCrLf
            trunkbuffer = ""
        Loop

        result.Close()
        ' The check runs after the device's own VLANs are listed, so its result affects only the
        ' VLANs of other devices.
        paramcheck = vtpdomainpassmodecheck()

        If paramcheck = True Then

            Dim cmd13 As OleDbCommand

            ' These VLANs get no port lookup, and their names are printed as stored, without the
            ' "UA" rewrite.
            cmd13 = New OleDbCommand("select * from vlan_info where ref_dev<>" & CStr(dev_ind), Connection)
            result = cmd13.ExecuteReader

            Do While result.Read()
                vlanbuffmainno = result.Item(0)
                vlanbuffmainname = result.Item(1)


                vlanbufftot = vlanbufftot & vbCrLf & CStr(vlanbuffmainno) & Space(6 - Len(CStr(vlanbuffmainno))) & vlanbuffmainname & Space(36 - Len(vlanbuffmainname)) & "active  " & trunkbuffer & vbCrLf
                trunkbuffer = ""
            Loop
        End If

        result.Close()
        vlanbufftot = vlanbufftot & vbCrLf
        functoret_vlanservmode = vlanbufftot
    End Function
    ''' <summary>
    ''' Returns True when the VTP domain name and password of deviceused match those of a
    ''' neighbouring device and the trunk opmodes on the link are "trunk". If the neighbour is
    ''' transparent, the device one hop beyond it is compared instead.
    ''' </summary>
    Private Function vtpdomainpassmodecheck() As Boolean


        Dim vtpmode As String
        Dim vtpname As String
        Dim vtppass As String
        Dim vtpmodeneigh As String
        Dim vtpnameneigh As String
        Dim vtppassneigh As String
        Dim result As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim devname As String
        Dim intname As String
        Dim intnameneigh As String
        Dim trunkingop_local As String
        Dim trunkingop_neigh As String
        Dim trunkingmode_local As String
        Dim neighdevname As String
        Dim trunkingopneigh As String
        Dim neigh_fast As String
        Dim neighsystname As String
        Dim neighvtpname As String
        Dim neighvtppass As String
        Dim neightrunkingop As String

        vtpmode = fetch_vtpmode(deviceused)
        vtpname = fetch_vtpdomainname(deviceused)
        vtppass = fetch_vtppass(deviceused)

        ' Joins the device table with the interface table on dev_no = ref to list the links of
        ' deviceused that have a known next hop, meaning next_hop_devname is not "UA". The device
        ' name is passed as a parameter.
        cmd = New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        result = cmd.ExecuteReader
        Do While result.Read()
            intname = result.Item(0)
            ' devname is set from every row, qualifying or not, and it is the device used for the
            ' second-hop query below.
            devname = result.Item(1)
            intnameneigh = result.Item(2)
            trunkingop_local = intname & "_trunk_opmode"
            trunkingop_neigh = intnameneigh & "_trunk_opmode"
            ' Only next hops for which fetch_deviceid returns 2 are compared. Each qualifying row
            ' overwrites the neighbour values, so when there are several, the last one read is
            ' used.
            If fetch_deviceid(devname) = 2 Then
                vtpmodeneigh = fetch_vtpmode(devname)
                vtpnameneigh = fetch_vtpdomainname(devname)
                vtppassneigh = fetch_vtppass(devname)
                trunkingopneigh = fetch_trunkmode(devname, trunkingop_neigh)
                trunkingmode_local = fetch_trunkmode(deviceused, trunkingop_local)

            End If
        Loop

        result.Close()
        ' If the neighbour is transparent, its own links are read the same way. Here column 1
        ' (neigh_fast) is the far device and column 2 is its interface, whose trunk opmode goes
        ' into neightrunkingop.
        If vtpmodeneigh = "transparent" Then
            cmd = New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & DeviceTable & " INNER JOIN " & swiptbl & " ON [" & DeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & DeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
            cmd.Parameters.AddWithValue("?", If(devname, ""))
            result = cmd.ExecuteReader
            Do While result.Read()
                neighdevname = result.Item(0)
                neigh_fast = result.Item(1)
                neighsystname = result.Item(2)
                neighsystname = neighsystname & "_trunk_opmode"
                If fetch_deviceid(neigh_fast) = 2 Then
                    fetch_vtpmode(devname)
                    neighvtpname = fetch_vtpdomainname(neigh_fast)
                    neighvtppass = fetch_vtppass(neigh_fast)
                    neightrunkingop = fetch_trunkmode(neigh_fast, neighsystname)

                End If
            Loop
            result.Close()
        End If
        ' In the transparent case, domain and password are compared with the far device, and three
        ' trunk modes must be "trunk": the local end, the neighbour's end of the link and the far
        ' device's end. Otherwise the neighbour itself is compared. StrComp treats unset strings
        ' as empty, so with no qualifying neighbour the result is False.
        If vtpmodeneigh = "transparent" Then
            If StrComp(vtpname, neighvtpname) = 0 And StrComp(vtppass, neighvtppass) = 0 And (StrComp(trunkingmode_local, "trunk") = 0 And StrComp(neightrunkingop, "trunk") = 0 And StrComp(trunkingopneigh, "trunk") = 0) Then
                vtpdomainpassmodecheck = True
            Else
                vtpdomainpassmodecheck = False
            End If
        ElseIf (StrComp(vtpname, vtpnameneigh) = 0 And StrComp(vtppass, vtppassneigh) = 0) And (StrComp(trunkingopneigh, "trunk") = 0 And StrComp(trunkingmode_local, "trunk") = 0) Then
            vtpdomainpassmodecheck = True
        Else
            vtpdomainpassmodecheck = False
        End If

    End Function
    ''' <summary>
    ''' Returns the value of devname in the vtp_mode row, or "" when there is no such row or column.
    ''' Unlike the other lookups, the column name must match case-sensitively, and every row is
    ''' scanned, so a later duplicate row wins.
    ''' </summary>
    Private Function fetch_vtpmode(ByVal devname As String) As String
        Dim Str As String
        Str = ""
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        da.Fill(ds)
        For Each r As DataRow In ds.Rows
            For Each Col As DataColumn In ds.Columns

                If StrComp(Col.ColumnName, devname) = 0 Then
                    Str = r(Col)
                    Exit For
                End If
            Next
        Next
        fetch_vtpmode = Str


    End Function
    ''' <summary>
    ''' Returns the value of strdevname in the row whose Config_Variable is trunken, which is passed
    ''' as a parameter. Only the first row is read, and "" is returned when nothing matches.
    ''' </summary>
    Private Function fetch_trunkmode(ByVal strdevname As String, ByVal trunken As String) As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim Str As String
        Str = ""

        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        da.SelectCommand.Parameters.AddWithValue("?", If(trunken, ""))

        da.Fill(ds)

        For Each r As DataRow In ds.Rows
            For Each Col As DataColumn In ds.Columns
                If StrComp(Col.ColumnName, strdevname, vbTextCompare) = 0 Then
                    Str = r(Col)
                    GoTo exitloop
                End If
            Next
            Exit For
        Next
exitloop:
        fetch_trunkmode = Str

    End Function

    ''' <summary>
    ''' Produces the same listing as the own-device part of the server mode, but without the VTP
    ''' check or the VLANs of other devices, and with an extra blank line after each VLAN.
    ''' </summary>
    Private Function functoret_vlantransmode(ByVal dev_ind As Integer) As String


        Dim result As OleDbDataReader
        Dim cmd12 As OleDbCommand
        Dim vlanbuffmainno As Integer
        Dim vlanbuffmainname As String
        Dim int_req As Integer
        ' intchk is not reset per VLAN here, so the line wrapping counts the ports listed across
        ' all VLANs so far.
        Dim intchk As Integer
        Dim trunkbuffer As String
        trunkbuffer = ""
        int_req = 0
        Dim int_port As String

        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim vlanbufftot As String
        vlanbufftot = ""

        cmd12 = New OleDbCommand("select * from vlan_info where ref_dev = " & CStr(dev_ind), Connection)
        result = cmd12.ExecuteReader

        Do While result.Read()
            vlanbuffmainno = result.Item(0)
            vlanbuffmainname = result.Item(1)

            If StrComp(vlanbuffmainname, "UA") = 0 Then
                vlanbuffmainname = CStr(vlanbuffmainno)
                int_req = Len(vlanbuffmainname)
                For int_req = int_req To 3
                    vlanbuffmainname = "0" & vlanbuffmainname
                Next int_req
                vlanbuffmainname = "VLAN" & vlanbuffmainname
            End If
            int_req = 1
            Do While int_req <= 12
                int_port = "FastEthernet0/" & int_req & "_vlan"
                da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
                da.Fill(ds)

                For Each r As DataRow In ds.Rows
                    For Each Col As DataColumn In ds.Columns
                        If StrComp(Col.ColumnName, deviceused, vbTextCompare) = 0 Then
                            If CInt(r(Col)) <> vlanbuffmainno Then Exit For
                            If ((intchk Mod 4) = 1 And intchk > 4) Then
                                trunkbuffer = trunkbuffer & "," & vbCrLf & Space(50) & "fa0/" & int_req

                            Else
                                trunkbuffer = trunkbuffer & ",fa0/" & int_req
                            End If
                            intchk = intchk + 1

                            GoTo exitloop
                        End If
                    Next
                    Exit For
                Next

exitloop:
                ds.Rows.Clear()
                int_req = int_req + 1
            Loop

            If StrComp(trunkbuffer, "") <> 0 Then trunkbuffer = Right(trunkbuffer, Len(trunkbuffer) - 1)

            vlanbufftot = vlanbufftot & vbCrLf & CStr(vlanbuffmainno) & Space(6 - Len(CStr(vlanbuffmainno))) & vlanbuffmainname & Space(36 - Len(vlanbuffmainname)) & "active  " & trunkbuffer & vbCrLf
            vlanbufftot = vlanbufftot & vbCrLf
            trunkbuffer = ""
        Loop
        result.Close()

        functoret_vlantransmode = vlanbufftot

    End Function

    ''' <summary>
    ''' Builds the header and the default VLAN 1 line, which lists the ports of deviceused that are
    ''' in VLAN 1 and not in trunk opmode. trmode must have at least 12 entries, indexed 0 to 11 in
    ''' port order.
    ''' </summary>
    Private Function disp_defvlandet(ByVal trmode() As String) As String

        Dim vlaninfo As String
        Dim int_count1 As Integer
        Dim buftot As String
        Dim t As Integer
        vlaninfo = ""
        Dim da As OleDbDataAdapter
        Dim ds As New DataTable

        buftot = "VLAN  NAME    " & Space(28) & "Status  Ports"

        buftot = buftot & vbCrLf & "----------------------------------------------------------------------------------------------"



        For int_count1 = 1 To 12
            int_port = "FastEthernet0/" & int_count1 & "_vlan"

            da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)

            da.Fill(ds)

            For Each r As DataRow In ds.Rows
                For Each Col As DataColumn In ds.Columns

                    If StrComp(Col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        ' A port is listed only when its VLAN value is 1 and its trunk mode is not
                        ' "trunk". An unset mode (Nothing) counts as non-trunk.
                        If CBool(r(Col) = 1 And (trmode(t) <> "trunk")) = False Then Exit For
                        ' Wrapping here depends on the port number, not on how many ports are
                        ' listed, so fa0/5 and fa0/9 start new indented lines when they are
                        ' listed.
                        If ((int_count1 Mod 4) = 1 And int_count1 > 4) Then
                            vlaninfo = vlaninfo & "," & vbCrLf & Space(50) & "fa0/" & int_count1
                        Else
                            vlaninfo = vlaninfo & ",fa0/" & int_count1
                        End If
                        GoTo exitloop
                    End If
                Next
                Exit For
            Next
exitloop:
            ' t advances for every port, including ports with no row, so trmode(t) stays matched
            ' to port int_count1.
            t = t + 1
            ds.Rows.Clear()

        Next

        ' Removes the leading comma of the first entry.
        If StrComp(vlaninfo, "") <> 0 Then vlaninfo = Right(vlaninfo, Len(vlaninfo) - 1)

        buftot = buftot & vbCrLf & "1     default " & Space(28) & "active  " & vlaninfo & vbCrLf

        buftot = buftot & vbCrLf

        disp_defvlandet = buftot

    End Function
    ''' <summary>
    ''' Returns 12 trunk opmodes for ports FastEthernet0/1 to 0/12 of deviceused, with index 0 for
    ''' port 1. Entries for ports without a row or column stay Nothing.
    ''' </summary>
    Private Function functoret_trunkmode() As String()
        Dim int_count As Integer
        Dim int_port As String
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        Dim trmode(11) As String
        Dim intk As Integer
        int_count = 0
        intk = 0

        For int_count = 1 To 12
            int_port = "FastEthernet0/" & int_count & "_trunk_opmode"


            da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
            da.Fill(ds)

            For Each r As DataRow In ds.Rows
                For Each Col As DataColumn In ds.Columns
                    If StrComp(Col.ColumnName, deviceused, vbTextCompare) = 0 Then
                        trmode(intk) = r(Col)
                        GoTo exitloop
                    End If
                Next
                Exit For
            Next
exitloop:
            intk = intk + 1
            ds.Rows.Clear()
        Next

        functoret_trunkmode = trmode

    End Function
    ''' <summary>
    ''' Returns the dev_no of deviceused from DeviceTable. If that finds nothing, it falls back to
    ''' the first column of the row in table device whose Device_Name matches; if neither finds it,
    ''' the Integer default 0 is returned.
    ''' </summary>
    Private Function functoret_switchdevind() As Integer


        Dim str1 As String

        str1 = "SELECT [" & DeviceTable & "].[dev_no]" & _
        "  FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? "

        Dim cmd21 As OleDbCommand
        Dim result1 As OleDbDataReader

        cmd21 = New OleDbCommand(str1, Connection)
        cmd21.Parameters.AddWithValue("?", If(deviceused, ""))
        result1 = cmd21.ExecuteReader

        If (result1.HasRows) Then
            result1.Read()
            functoret_switchdevind = result1.Item(0)
        Else
            Dim cmd14 As OleDbCommand
            cmd14 = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd14.Parameters.AddWithValue("?", If(deviceused, ""))
            ' The first reader is closed before the fallback command runs on the same Connection.
            result1.Close()
            result1 = cmd14.ExecuteReader

            If result1.HasRows Then
                result1.Read()
                functoret_switchdevind = result1.Item(0)
            End If
        End If
        result1.Close()
    End Function

    ''' <summary>
    ''' Lists every row of mac_addr as VLAN, MAC address, type and port, in columns 8, 18 and 8
    ''' characters wide, then adds a total line.
    ''' </summary>
    Private Sub disp_switch_macaddtbldet()

        Dim ff As Integer
        Dim buffl As String
        Dim buffltot As String
        ff = FreeFile()

        buffl = "MAC Address Table"
        buffltot = buffl
        buffl = "-----------------------------------------"
        buffltot = buffltot & vbCrLf & buffl
        buffl = "Vlan    Mac Address       Type    Ports"
        buffltot = buffltot & vbCrLf & buffl
        buffl = "-----------------------------------------"
        buffltot = buffltot & vbCrLf & buffl
        Dim vlanno As Integer
        Dim macadd As String
        Dim type As String
        Dim port As String

        Dim cmd26 As OleDbCommand
        Dim result26 As OleDbDataReader
        Dim probid As Integer

        cmd26 = New OleDbCommand("select * from mac_addr", Connection)
        result26 = cmd26.ExecuteReader
        Do While result26.Read
            vlanno = result26.Item(0)
            macadd = result26.Item(1)
            type = result26.Item(2)
            port = result26.Item(3)
            buffl = vlanno & Space(8 - Len(CStr(vlanno))) & macadd & Space(18 - Len(macadd)) & type & Space(8 - Len(type)) & port
            buffltot = buffltot & vbCrLf & buffl
        Loop
        result26.Close()

        Dim cmd1261 As OleDbCommand
        Dim result261 As OleDbDataReader
        ' The total comes from a separate COUNT over the whole table, with no filter.
        ' COUNT(mac_addr) counts only the non-null values in that column.
        cmd1261 = New OleDbCommand("select count(mac_addr) from mac_addr", Connection)
        result261 = cmd1261.ExecuteReader
        result261.Read()
        probid = result261.Item(0)
        result261.Close()
        buffl = "Total Mac Addresses for this criterion:" & CStr(probid)
        buffltot = buffltot & vbCrLf & buffl
        buffer1 = buffltot & vbCrLf & ""


    End Sub


    ''' <summary>
    ''' Appends each non-empty entry of CommandHistory, from index 1 upward, to buffer1 one per
    ''' line, instead of replacing buffer1. Index 0 is not shown.
    ''' </summary>
    Private Sub proctodisp_historycomand()
        Dim l As Integer

        For l = 1 To UBound(CommandHistory)
            If CommandHistory(l) = "" Then Continue For
            buffer1 = buffer1 & CommandHistory(l) & vbCrLf

        Next
    End Sub

    ''' <summary>
    ''' Sets buffer1 to fixed directory text, and no table is read.
    ''' </summary>
    Private Sub disp_switchflashdet()

        buffer1 = "Directory of flash:/" & vbCrLf & "1  -rwx     10064696   Mar 11 1993 00:02:59  c2960S-24PS-L-certsim_1.bin" & vbCrLf & _
        "2  -rwx         720    Mar 01 1993 00:04:00  cert.dat" & vbCrLf & "26881213 bytes total (16815797 bytes free)" & vbCrLf & ""

    End Sub


    ''' <summary>
    ''' Shows the value of deviceused in the banner row, or an empty banner when there is no row or
    ''' matching column. Only the first row is read.
    ''' </summary>
    Private Sub disp_switchbanner()
        Dim syss As String

        syss = ""
        Dim ds As New DataTable
        Dim da As OleDbDataAdapter
        da = New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'banner' ", Connection)
        da.Fill(ds)

        For Each r As DataRow In ds.Rows
            For Each Col As DataColumn In ds.Columns
                If StrComp(Col.ColumnName, deviceused, vbTextCompare) = 0 Then
                    syss = r(Col)
                    GoTo exitloop
                End If
            Next
            Exit For
        Next
exitloop:
        buffer1 = "banner:- " & syss & vbCrLf & ""


    End Sub
End Module
