' Builds simulated CLI output for MPLS and routing commands from the device tables reached through
' Connection. The route-table side returns fixed-width rows: a destination network, "user", the
' next-hop IP, "ucast", a random label and the outgoing interface. fetch_negipnetworkaddrdet
' records each network it emits in stripaddarr. fetchotheripsofthe_nexthopdev1 then skips those
' networks and records its own (network, next hop) pairs in deviceinfoarr. The Sub routines each
' turn one command's stored settings into a brace-nested configuration block, and each overwrites
' config_stmt.txt under App_path().
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D

Partial Module modsim
    ''' <summary>
    ''' Returns route rows for networks two hops from system_device, so that every row leaves
    ''' through one of this device's own interfaces.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev() As String

        ' This function if called for switch statement finds the next ip other devices.
        Dim cmd As OleDbCommand
        Dim red1 As OleDbDataReader
        Dim intdev As Integer
        Dim strfinal As String = ""
        Dim finalrestarr(0) As String
        intdev = function_toretdevicenumber(system_device)

        ' Links marked 'UA' have no neighbour and are left out; each remaining link is packed as
        ' "interface#neighbour#neighbour-side IP".
        cmd = New OleDbCommand("select interface_name,next_dev,next_interface_ip from interface_details_pmt where dev_num=" & intdev & " and next_dev<>'UA'", Connection)
        red1 = cmd.ExecuteReader()
        Do While red1.Read

            strfinal = red1.Item(0) & "#" & red1.Item(1) & "#" & red1.Item(2)
            ' The array always keeps one empty slot at the end, so a list of N links has UBound N
            ' and the loop below stops at UBound - 1.
            finalrestarr(UBound(finalrestarr)) = strfinal
            ReDim Preserve finalrestarr(UBound(finalrestarr) + 1)
        Loop
        red1.Close()


        strfinal = ""

        Dim strfinaldev_name, straddress, strint, strnexthopdev As String
        Dim spltarray() As String
        For i = 0 To UBound(finalrestarr) - 1

            spltarray = Split(finalrestarr(i), "#")
            strint = spltarray(0)
            strnexthopdev = spltarray(1)
            straddress = spltarray(2)

            intdev = function_toretdevicenumber(strnexthopdev)

            ' Finds the neighbour's own neighbours, excluding the link back to system_device so
            ' the path does not turn around.
            cmd = New OleDbCommand("select next_dev from interface_details_pmt where dev_num=" & intdev & " and next_dev<>'UA'  and next_dev<>?", Connection)
            cmd.Parameters.AddWithValue("?", If(system_device, ""))

            red1 = cmd.ExecuteReader()
            Do While red1.Read

                strfinaldev_name = red1.Item(0)

                ' The local interface and the neighbour's IP become the outgoing interface and
                ' next hop of every row built for the far device.
                strfinal = strfinal & fetchotheripsofthe_nexthopdev1(strint, straddress, strfinaldev_name)

            Loop
            red1.Close()
        Next

        Return strfinal
    End Function
    ''' <summary>
    ''' Emits one row per assigned interface of the device strtmpnxthopdev, using strdevip1 as next
    ''' hop and strint1 as outgoing interface.
    ''' </summary>
    Private Function fetchotheripsofthe_nexthopdev1(ByVal strint1, ByVal strdevip1, ByVal strtmpnxthopdev) As String
        Dim cmd As OleDbCommand
        Dim red3 As OleDbDataReader
        Dim straddress1, strintnames, straddwithmask As String
        Dim strnxtdevname As String
        Dim finalstr As String = ""
        Dim intdev As Integer
        Dim intrandnum As Integer

        intdev = function_toretdevicenumber(strtmpnxthopdev)
        cmd = New OleDbCommand("select interface_name,interface_ip,interface_mask from interface_details_pmt where dev_num=" & intdev & " and interface_ip<>'UA'", Connection)
        red3 = cmd.ExecuteReader()
        Do While red3.Read

            strintnames = red3.Item(0)

            straddress1 = red3.Item(1)
            straddwithmask = red3.Item(2)
            ' The stored mask is turned into the dotted form that subnetanding expects.
            straddwithmask = destntion_prefix_calculation(straddwithmask)


            ' Loopback (lo0) addresses are kept whole as host routes; every other address is
            ' reduced to its network address.
            If InStr(UCase(Trim(strintnames)), "LO0") > 0 Then
                straddress1 = straddress1
            Else
                straddress1 = subnetanding(straddress1, straddwithmask)
            End If

            ' Networks already listed by fetch_negipnetworkaddrdet are not repeated as two-hop
            ' routes.
            If checknegipexistalready(straddress1) = True Then
                Continue Do
            End If

            intrandnum = generatempls_label()

            ' A network may be reached through more than one neighbour, but only one row is kept
            ' for each (network, next hop) pair.
            If checkipaddfinalrepeat(deviceinfoarr, straddress1, strdevip1) = False Then

                finalstr = finalstr & straddress1 & Space(22 - Len(straddress1)) & "user" & "  " & "-" & Space(8 - Len("-")) & strdevip1 & Space(22 - Len(strdevip1)) & "ucast" & "  " & intrandnum & Space(7 - Len(CStr(intrandnum))) & "-" & Space(8 - Len("-")) & strint1 & vbCrLf

                ' The pair is stored as "network#nexthop" in the same format that
                ' checkipaddfinalrepeat splits.
                deviceinfoarr(UBound(deviceinfoarr)) = straddress1 & "#" & strdevip1
                ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
            End If
        Loop
        red3.Close()
        Return finalstr
    End Function
    ''' <summary>
    ''' Linear search over stripaddarr; the last slot is the empty growth slot and is not compared.
    ''' </summary>
    Private Function checknegipexistalready(ByVal strtmpip As String) As Boolean
        Dim flg = False
        For i As Integer = 0 To UBound(stripaddarr) - 1
            If stripaddarr(i) = strtmpip Then
                flg = True
                Exit For
            End If
        Next
        Return flg
    End Function
    ''' <summary>
    ''' Each filled entry must hold a "#" so that spl(1) exists; a match needs both the network and
    ''' the next hop to be equal.
    ''' </summary>
    Private Function checkipaddfinalrepeat(ByVal strfinalresarr() As String, ByVal stripadd As String, ByVal strdevip1 As String) As Boolean
        Dim flg = False
        Dim spl() As String
        Dim strtmpip, strtmpdevip As String
        For i As Integer = 0 To UBound(strfinalresarr) - 1
            spl = Split(strfinalresarr(i), "#")
            strtmpip = spl(0)
            strtmpdevip = spl(1)
            If strtmpip = stripadd And strdevip1 = strtmpdevip Then
                flg = True
                Exit For
            End If
        Next
        Return flg

    End Function
    Function subnetanding(ByVal ip As String, ByVal maskip As String) As String
        'Performs  and operation b/w ip addr and its subnet mask returns the network address.
        Dim spltarrayip() As String
        Dim spltarraymaskip() As String
        Dim resultip As String

        spltarrayip = Split(ip, ".")
        spltarraymaskip = Split(maskip, ".")
        ' And works on the Long values bit by bit, and the result is stored as text, so the octets
        ' are joined back into a string.
        resultip = CLng(spltarrayip(0)) And CLng(spltarraymaskip(0))
        For i = 1 To 3
            resultip = resultip & "." & (CLng(spltarrayip(i)) And CLng(spltarraymaskip(i)))
        Next
        Return resultip
    End Function
    ''' <summary>
    ''' Lists the directly connected networks of the neighbour strnegdevname, reached via its IP
    ''' strnegip and the local interface strdevintname. The neighbour's interface that holds
    ''' strnegip is itself left out.
    ''' </summary>
    Private Function fetch_negipnetworkaddrdet(ByVal strnegdevname As String, ByVal strnegip As String, ByVal strdevintname As String) As String

        Dim cmd As OleDbCommand
        Dim red3 As OleDbDataReader
        Dim straddress1, strintnames, straddwithmask As String
        Dim dev_num As Integer
        Dim intrandnum As Integer
        Dim strtmpint As String = ""
        Dim strtmpipaddr As String = ""
        Dim strfin As String = ""
        dev_num = function_toretdevicenumber(strnegdevname)
        ' Because of select *, the reads below depend on column order: 0 is the interface name, 1
        ' the IP and 3 the mask.
        cmd = New OleDbCommand("select * from  interface_details_pmt where dev_num=" & dev_num & " and interface_ip<>?", Connection)
        cmd.Parameters.AddWithValue("?", If(strnegip, ""))
        red3 = cmd.ExecuteReader()
        Do While red3.Read

            ' Only interfaces on which MPLS is enabled, according to checkmplsenabledonthedevice,
            ' produce a row.
            If checkmplsenabledonthedevice(dev_num, CStr(red3.Item(0))) = True Then


                strtmpint = CStr(red3.Item(0))
                strtmpipaddr = red3.Item(1)
                straddress1 = CStr(red3.Item(3))
                straddress1 = destntion_prefix_calculation(straddress1)
                ' "UA" passes through unchanged here so that the test below can drop unassigned
                ' interfaces, since it cannot be split into octets.
                If InStr(UCase(strtmpint), "LO0") > 0 Or strtmpipaddr = "UA" Then
                    strtmpipaddr = strtmpipaddr
                Else
                    strtmpipaddr = subnetanding(strtmpipaddr, straddress1)
                End If

                Dim dum_key_val = CStr(red3.Item(4))
                If strtmpipaddr <> "UA" Then
                    intrandnum = generatempls_label()

                    ' Recording the network here is what lets checknegipexistalready skip it later
                    ' in the two-hop pass.
                    stripaddarr(UBound(stripaddarr)) = strtmpipaddr
                    ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
                    strfin = strfin & strtmpipaddr & Space(22 - Len(strtmpipaddr)) & "user" & "  " & "-" & Space(8 - Len("-")) & strnegip & Space(22 - Len(strnegip)) & "ucast" & "  " & intrandnum & Space(7 - Len(CStr(intrandnum))) & "-" & Space(8 - Len("-")) & strdevintname & vbCrLf
                End If
            End If
        Loop
        red3.Close()
        Return strfin
    End Function

    ''' <summary>
    ''' Rnd gives a value in [0, 1), so Int(Rnd * 1000 + 16) lies between 16 and 1015, and labels 0
    ''' through 15 are never produced.
    ''' </summary>
    Private Function generatempls_label() As Integer
        Randomize()
        Return Int(Rnd() * 1000 + 16)
    End Function

    ''' <summary>
    ''' Writes the configuration block for one interface or protocol, chosen by tmpcmd ("family" or
    ''' "protocols") and, for protocols, by commands(1).
    ''' </summary>
    Private Sub proctostorethecurrentconf_incmds_show_formpls(ByVal tmpintname As String, ByVal intdev_num As Integer, ByVal tmpcmd As String)

        Dim fileinty, intintmask As String
        Dim stroutfinal As String = ""

        Dim intexptoutfile As Integer = FreeFile()
        Dim cmd As OleDbCommand
        Dim red2 As OleDbDataReader
        Dim intip As String = ""

        If tmpcmd = "family" Then
            cmd = New OleDbCommand("select interface_ip from interface_details_pmt where interface_name=? and dev_num=" & intdev_num, Connection)
            cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
            red2 = cmd.ExecuteReader
            If red2.HasRows = True Then
                red2.Read()
                intip = red2.Item(0)
            End If
            red2.Close()
            ' An interface with no stored IP, or one marked "UA", is shown as "unassigned".
            If intip = "" Or intip = "UA" Then
                intip = "unassigned"
            End If
            If tmpcmd = "family" Then
                stroutfinal = Space(5) & "interfaces {" & vbCrLf & Space(10) & tmpintname & " {" & vbCrLf & Space(15) & "unit 0 {" & vbCrLf & Space(20) & "family inet {" & vbCrLf & Space(25) & "address = " & intip & vbCrLf & Space(20) & "}" & vbCrLf & Space(20) & "family mpls;" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
            End If
        ElseIf tmpcmd = "protocols" Then

            If commands(1) = "mpls" Then
                ' "all" becomes the statement "interface all;", while a single interface name is
                ' written without a semicolon.
                If tmpintname = "all" Then
                    stroutfinal = Space(5) & "protocols {" & vbCrLf & Space(10) & "mpls {" & vbCrLf & Space(15) & "interface all;" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                Else
                    stroutfinal = Space(5) & "protocols {" & vbCrLf & Space(10) & "mpls {" & vbCrLf & Space(15) & "interface " & tmpintname & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                End If
            ElseIf commands(1) = "ldp" Then
                If tmpintname = "all" Then
                    stroutfinal = Space(5) & "protocols {" & vbCrLf & Space(10) & "ldp {" & vbCrLf & Space(15) & "interface all;" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                Else
                    stroutfinal = Space(5) & "protocols {" & vbCrLf & Space(10) & "ldp {" & vbCrLf & Space(15) & "interface " & tmpintname & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
                End If

            End If


        End If

        ' OpenMode.Output replaces any earlier contents, so the file holds only this block. When
        ' tmpcmd matches neither branch, an empty line is written.
        FileOpen(intexptoutfile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intexptoutfile, stroutfinal)
        FileClose(intexptoutfile)
    End Sub

    ''' <summary>
    ''' Writes every OSPF area of system_device, each with its interfaces, under a protocols block
    ''' named after commands(1).
    ''' </summary>
    Private Sub proctostore_ospfdettofile()
        Dim finaldata, intfinarealine, intext_line, intfinline As String
        finaldata = ""
        intfinarealine = ""
        intext_line = ""
        Dim intarea, intareanum, intint As Integer
        Dim intprots As String = ""
        Dim intexptoutfile As Integer = FreeFile()
        ' If commands(1) is neither ospf nor ospf3, intprots stays empty and the block has no
        ' protocol name.
        If commands(1) = "ospf" Then
            intprots = "ospf"
        ElseIf commands(1) = "ospf3" Then
            intprots = "ospf3"
        End If
        Dim cmd As OleDbCommand
        Dim red1 As OleDbDataReader
        intint = function_toretdevicenumber(system_device)

        cmd = New OleDbCommand("select * from area_temp where dev_num=" & intint, Connection)
        red1 = cmd.ExecuteReader()
        Do While red1.Read = True
            ' Column 0 of area_temp is the row key that ospf_interfaces_temp refers to, and column
            ' 1 is the area number that gets printed.
            intarea = red1.Item(0)
            intareanum = red1.Item(1)
            intext_line = fetchinterfacenamefor_ospfarea(intarea)
            intfinarealine = intfinarealine & vbCrLf & Space(15) & "area " & intareanum & "{" & vbCrLf & intext_line & vbCrLf & Space(15) & "}"
        Loop
        red1.Close()
        finaldata = Space(5) & "protocols {" & vbCrLf & Space(10) & intprots & "{" & vbCrLf & intfinarealine & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

        FileOpen(intexptoutfile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intexptoutfile, finaldata)
        FileClose(intexptoutfile)
    End Sub
    ''' <summary>
    ''' Gathers the interface names (column 1) of all ospf_interfaces_temp rows whose ref equals the
    ''' area key, one indented line each.
    ''' </summary>
    Private Function fetchinterfacenamefor_ospfarea(ByVal intareaind As Integer)

        Dim intline As String = ""
        Dim cmd As OleDbCommand
        Dim red2 As OleDbDataReader

        cmd = New OleDbCommand("select * from ospf_interfaces_temp where ref=" & intareaind, Connection)
        red2 = cmd.ExecuteReader()
        Do While red2.Read
            intline = intline & vbCrLf & Space(20) & "interface " & red2.Item(1)
        Loop

        red2.Close()
        Return intline
    End Function
    ''' <summary>
    ''' Checks every IP in all_paths against the interface table and returns True only if no found
    ''' interface lacks MPLS.
    ''' </summary>
    Private Function mplsenabled_forallpaths() As Boolean
        Dim flg As Boolean = False
        Dim cmd As OleDbCommand
        Dim red1 As OleDbDataReader
        Dim intipadd, strint As String
        Dim dev As Integer
        ' IPs that match no interface leave flg as it was, so an empty list, or one with no
        ' matches, returns False.
        For i As Integer = 0 To UBound(all_paths) - 1
            cmd = New OleDbCommand("select interface_name,dev_num from interface_details_pmt where interface_ip=?", Connection)
            cmd.Parameters.AddWithValue("?", If(all_paths(i), ""))
            red1 = cmd.ExecuteReader
            If red1.HasRows = True Then
                red1.Read()
                strint = red1.Item(0)
                dev = red1.Item(1)
                If checkmplsenabledonthedevice(dev, strint) = True Then
                    flg = True
                Else
                    flg = False
                    ' The reader is closed here because Exit For skips the Close at the bottom of
                    ' the loop.
                    red1.Close()
                    Exit For
                End If
            End If
            red1.Close()
        Next
        Return flg
    End Function
    ''' <summary>
    ''' Builds a routing-options block from the first static_routes_temp row of system_device, where
    ''' column 0 is the prefix, column 1 the mask length and column 2 the next hop.
    ''' </summary>
    Private Sub save_staticroutedettofile()

        Dim cmd As OleDbCommand
        Dim red3 As OleDbDataReader
        Dim intexptoutfile As Integer = FreeFile()
        Dim straddr, straddwithmask, strtmphop, strfinal As String
        Dim dev_num As Integer
        strfinal = ""
        dev_num = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from static_routes_temp where dev_num=" & dev_num, Connection)
        red3 = cmd.ExecuteReader()
        ' Only one route is read even if more rows exist. With no rows the block is written with
        ' an empty body.
        If red3.HasRows = True Then
            red3.Read()
            straddr = red3.Item(0)
            straddwithmask = red3.Item(1)
            strtmphop = red3.Item(2)
            strfinal = "static" & "{" & vbCrLf & Space(15) & "route" & " " & straddr & "/" & straddwithmask & " " & "next-hop" & " " & strtmphop & vbCrLf & Space(10) & "}"
        Else
            strfinal = ""
        End If
        red3.Close()

        Dim strdataforstaticroute As String = "     routing-options{" & vbCrLf & Space(10) & strfinal & vbCrLf & Space(5) & "}"


        FileOpen(intexptoutfile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intexptoutfile, strdataforstaticroute)
        FileClose(intexptoutfile)




    End Sub
    ''' <summary>
    ''' Same as save_staticroutedettofile, except that the route is nested under "rib inet6.0" and a
    ''' static block for IPv6.
    ''' </summary>
    Private Sub save_ipv6staticroute_tofile()

        Dim cmd As OleDbCommand
        Dim red3 As OleDbDataReader
        Dim intexptoutfile As Integer = FreeFile()
        Dim straddr, straddwithmask, strtmphop, strfinal As String
        Dim dev_num As Integer
        strfinal = ""
        dev_num = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from static_routes_temp where dev_num=" & dev_num, Connection)
        red3 = cmd.ExecuteReader()
        If red3.HasRows = True Then
            red3.Read()
            straddr = red3.Item(0)
            straddwithmask = red3.Item(1)
            strtmphop = red3.Item(2)

            strfinal = "rib inet6.0{" & vbCrLf & Space(15) & "static{" & vbCrLf & Space(20) & "route" & " " & straddr & "/" & straddwithmask & " " & "next-hop" & " " & strtmphop & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"


        Else
            strfinal = ""
        End If
        red3.Close()

        Dim strdataforstaticroute As String = "     routing-options{" & vbCrLf & Space(10) & strfinal & vbCrLf & Space(5) & "}"


        FileOpen(intexptoutfile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intexptoutfile, strdataforstaticroute)
        FileClose(intexptoutfile)


    End Sub
    ''' <summary>
    ''' Builds a rip or ripng block from the groups and neighbours of system_device, with all
    ''' neighbours listed after the last group.
    ''' </summary>
    Private Sub save_ripdettofile()

        Dim intexptoutfile As Integer = FreeFile()
        Dim intdev As Integer
        Dim strgrpline As String = ""
        Dim blngrpopen As Boolean = False

        Dim strgrpname, strexport, strnbrname, strimport As String
        Dim cmd As OleDbCommand
        Dim red2 As OleDbDataReader
        strgrpname = ""
        Dim strripnginitdetline = ""
        strexport = ""
        strnbrname = ""
        strimport = ""
        intdev = function_toretdevicenumber(system_device)
        If commands(1) = "rip" Then
            strripnginitdetline = Space(5) & "protocols{" & vbCrLf & Space(10) & "rip{" & vbCrLf

        ElseIf commands(1) = "ripng" Then
            strripnginitdetline = Space(5) & "protocols{" & vbCrLf & Space(10) & "ripng{" & vbCrLf
        End If


        cmd = New OleDbCommand("select * from gropus_temp where dev_num=" & intdev, Connection)
        red2 = cmd.ExecuteReader()
        Do While red2.Read
            ' A group stays open until the next one starts, so its closing brace is written just
            ' before the following group header.
            If blngrpopen Then
                strripnginitdetline = strripnginitdetline & vbCrLf & Space(15) & "}" & vbCrLf
            End If
            blngrpopen = True
            strgrpname = red2.Item(1)
            strexport = red2.Item(2)
            strripnginitdetline = strripnginitdetline & Space(15) & "group " & strgrpname & "{" & vbCrLf & Space(20) & "export " & strexport
        Loop
        red2.Close()
        cmd = New OleDbCommand("select * from neighbors_temp where dev_num=" & intdev, Connection)
        red2 = cmd.ExecuteReader()
        Do While red2.Read

            strnbrname = red2.Item(1)
            strimport = red2.Item(2)
            strgrpline = strgrpline & vbCrLf & Space(20) & "neighbor " & strnbrname & "{" & vbCrLf & Space(25) & "import " & strimport & vbCrLf & Space(20) & "}"

        Loop
        red2.Close()

        ' Whenever the header is present, a brace at indent 15 closes the last group.
        If strripnginitdetline <> "" And strgrpline <> "" Then
            strripnginitdetline = strripnginitdetline & vbCrLf & strgrpline & vbCrLf & Space(15) & "}"
        ElseIf strripnginitdetline = "" And strgrpline <> "" Then
            strripnginitdetline = strgrpline & vbCrLf & Space(15) & "}"
        ElseIf strripnginitdetline <> "" And strgrpline = "" Then
            strripnginitdetline = strripnginitdetline & vbCrLf & Space(15) & "}"
        End If
        ' The rip or ripng brace at indent 10 is closed only when at least one group was read. For
        ' example, one group with no neighbours ends with braces at indents 15, 10 and 5.
        If blngrpopen Then
            strripnginitdetline = strripnginitdetline & vbCrLf & Space(10) & "}"
        End If
        strripnginitdetline = strripnginitdetline & vbCrLf & Space(5) & "}"
        FileOpen(intexptoutfile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(intexptoutfile, strripnginitdetline)
        FileClose(intexptoutfile)
    End Sub

End Module
