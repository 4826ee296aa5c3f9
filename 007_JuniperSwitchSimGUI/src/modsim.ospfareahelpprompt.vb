' Keeps OSPF settings in the temporary tables for the device named by system_device, and builds
' completion help for the simulated command line. An interface is bound to an area through an
' ospf_interfaces_temp row whose ref is an area_temp.area_index, and a neighbor is bound to that
' interface row through an ospf_neighbors_temp row whose ref is its ospf_index. Each insert first
' finds dev_num by name, gives the new row max(ospf_index)+1 and sets config_modified. The help
' routines read commands1 or configmode_cmds1 for the current mode and dev_used_ind and leave
' their text in cmd_status. help_CmdComplete must fill cmd_typed_split before
' check_help_commandinfirstlevel runs, because that routine branches on it.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' Binds strIFace to area intAreaId on the current device. If it is already bound to that area,
    ''' only the interface protocol is synced. Otherwise any binding to another area on the device
    ''' is removed, an area left with no interfaces is dropped, the new row is inserted, the
    ''' interface is stamped with the protocol, and con_to_backbone is recomputed for the device's
    ''' areas.
    ''' </summary>
    Public Sub insert_ospf_interfaces(ByVal intAreaId As Integer, ByVal strIFace As String)
        Dim rowsaffected As Integer
        Dim dev_num As Integer
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        Dim area_ind As Integer
        Dim ospfinterfacesindex As Integer
        Dim propro As String
        Dim test_num As Integer

        ' The protocol tag comes from the second word of the parsed command in commands(1),
        ' compared without case: OSPF gives "o", OSPF3 gives "ospf3", and any other word leaves it
        ' empty.
        propro = ""
        If UCase(commands(1)) = "OSPF" Then
            propro = "o"
        ElseIf UCase(commands(1)) = "OSPF3" Then
            propro = "ospf3"
        End If
        test_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        test_cmd.Parameters.AddWithValue("?", If(system_device, ""))
        test_reader = test_cmd.ExecuteReader
        ' Read is not guarded here, so the device named in system_device must have a dev_names
        ' row. When LIKE matches more than one name, the first row is used.
        test_reader.Read()
        dev_num = test_reader.Item(0)
        test_reader.Close()
        test_cmd = New OleDbCommand("select area_index from area_temp where area_num = " & intAreaId & " and dev_num  = " & dev_num, Connection)
        test_reader = test_cmd.ExecuteReader
        ' When the area has no row for this device, area_ind keeps its default of 0, and the later
        ' lookup and insert use ref 0.
        If test_reader.HasRows = True Then
            test_reader.Read()
            area_ind = test_reader.Item(0)
        End If
        test_reader.Close()
        test_cmd = New OleDbCommand("select * from ospf_interfaces_temp where interface_name = ? and ref  = " & area_ind, Connection)
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        test_reader = test_cmd.ExecuteReader
        ' Same interface already in the same area: only the protocol recorded in the interface
        ' table is checked, and nothing else changes.
        If test_reader.HasRows = True Then
            checkfor_ospfprotocolin_interfacetable(dev_num, strIFace, propro)
            test_reader.Close()
            Exit Sub
        End If
        test_reader.Close()
        ' The same-area case has already returned, so any row found here binds the interface to a
        ' different area of this device. Only the first row read is deleted, and test_num keeps
        ' that row's area_index.
        test_cmd = New OleDbCommand("SELECT ospf_interfaces_temp.ospf_index ,ospf_interfaces_temp.ref FROM area_temp INNER JOIN ospf_interfaces_temp ON area_temp.area_index = ospf_interfaces_temp.ref where ospf_interfaces_temp.interface_name = ? and area_temp.dev_num = " & dev_num, Connection)
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows = True Then
            test_reader.Read()
            test_num = test_reader.Item(1)
            test_cmd = New OleDbCommand("DELETE * from ospf_interfaces_temp where ospf_index = " & test_reader.Item(0), Connection)
            rowsaffected = test_cmd.ExecuteNonQuery

        End If
        test_reader.Close()
        ' Example: moving an interface from the area whose area_index is 5 deletes its row with
        ' ref 5. If no other interface still refers to 5, area_temp row 5 is deleted too. When
        ' nothing was moved, test_num is 0 and the check runs against ref 0.
        test_cmd = New OleDbCommand("SELECT * FROM ospf_interfaces_temp where ref =  " & test_num, Connection)
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows = False Then
            test_cmd = New OleDbCommand("DELETE * from area_temp where area_index = " & test_num, Connection)
            rowsaffected = test_cmd.ExecuteNonQuery
        End If
        test_reader.Close()
        test_cmd = New OleDbCommand("select max(ospf_index) from ospf_interfaces_temp", Connection)
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows = True Then
            test_reader.Read()
            ' The maximum is taken over the whole table, not per device. An empty table gives
            ' DBNull, which maps to 0, so the first row gets index 1.
            ospfinterfacesindex = IIf(IsDBNull(test_reader.Item(0)), 0, test_reader.Item(0))
        End If
        test_reader.Close()
        ospfinterfacesindex += 1
        test_cmd = New OleDbCommand("INSERT INTO " & "ospf_interfaces_temp (ospf_index,interface_name,ref) VALUES (" & ospfinterfacesindex & ", ?," & area_ind & ")", Connection)
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        rowsaffected = test_cmd.ExecuteNonQuery

        test_cmd = New OleDbCommand("UPDATE interface_details_temp SET " & "interface_protocol = ? where interface_name = ? and dev_num = " & dev_num, Connection)
        test_cmd.Parameters.AddWithValue("?", If(propro, ""))
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        rowsaffected = test_cmd.ExecuteNonQuery
        ' Whether this device has area 0 decides con_to_backbone for all of its areas.
        test_cmd = New OleDbCommand("select area_index from area_temp where dev_num = " & dev_num & " and area_num = 0  ", Connection)
        test_reader = test_cmd.ExecuteReader

        If test_reader.HasRows = True Then
            test_reader.Close()

            test_cmd = New OleDbCommand("select area_num from area_temp where dev_num = " & dev_num & " ", Connection)
            test_reader = test_cmd.ExecuteReader

            Do While test_reader.Read
                ' This update matches on area_num alone, so rows of other devices with the same
                ' area number are set to true as well.
                test_cmd = New OleDbCommand("UPDATE area_temp SET " & "con_to_backbone = true where area_num = " & test_reader.Item(0), Connection)
                rowsaffected = test_cmd.ExecuteNonQuery
            Loop
            test_reader.Close()
        Else
            test_reader.Close()

            test_cmd = New OleDbCommand("select area_num from area_temp where dev_num = " & dev_num, Connection)
            test_reader = test_cmd.ExecuteReader

            Do While test_reader.Read
                ' Without a backbone, each of this device's areas is cleared, matched by area_num
                ' and dev_num. The single update after the loop clears the same rows for the
                ' device in one statement.
                test_cmd = New OleDbCommand("UPDATE area_temp SET " & "con_to_backbone = false where area_num = " & test_reader.Item(0) & " and dev_num = " & dev_num, Connection)
                rowsaffected = test_cmd.ExecuteNonQuery
            Loop
            test_reader.Close()

            test_cmd = New OleDbCommand("UPDATE area_temp SET " & "con_to_backbone = false where dev_num = " & dev_num, Connection)
            rowsaffected = test_cmd.ExecuteNonQuery

        End If
        test_reader.Close()
        ' Marks the configuration as changed. It is reached only when a new interface row was
        ' inserted.
        config_modified = True

    End Sub
    ''' <summary>
    ''' Compares the protocol stored for the interface in interface_details_pmt with strintprot. It
    ''' writes strintprot into interface_details_temp only when the two differ. When there is no pmt
    ''' row, the old value is taken as empty, so an empty strintprot causes no update.
    ''' </summary>
    Private Sub checkfor_ospfprotocolin_interfacetable(ByVal intdevnum As Integer, ByVal strIFace As String, ByVal strintprot As String)
        Dim rowsaffected As Integer
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader

        Dim oldintprot As String


        oldintprot = ""

        test_cmd = New OleDbCommand("select interface_protocol from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, Connection)
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows Then
            test_reader.Read()
            oldintprot = test_reader.Item(0)
        End If
        test_reader.Close()

        If oldintprot = strintprot Then
            Exit Sub
        End If
        test_cmd = New OleDbCommand("UPDATE interface_details_temp SET " & "interface_protocol = ? where interface_name = ? and dev_num = " & intdevnum, Connection)
        test_cmd.Parameters.AddWithValue("?", If(strintprot, ""))
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        rowsaffected = test_cmd.ExecuteNonQuery
    End Sub
    ''' <summary>
    ''' Adds neighbor strNeighbor under the interface row that binds strIFace to area intAreaId on
    ''' the current device. An existing neighbor/interface pair returns without any change and
    ''' without setting config_modified.
    ''' </summary>
    Public Sub insert_ospf_neighbors(ByVal intAreaId As Integer, ByVal strIFace As String, ByVal strNeighbor As String)
        Dim rowsaffected As Integer
        Dim dev_num As Integer
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        Dim ospfneighborindex As Integer
        Dim ospfinterfaceindex As Integer


        test_cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        test_cmd.Parameters.AddWithValue("?", If(system_device, ""))
        test_reader = test_cmd.ExecuteReader
        test_reader.Read()
        dev_num = test_reader.Item(0)
        test_reader.Close()
        ' When the interface is not bound to that area on this device, ospfinterfaceindex stays 0.
        ' The duplicate check and the insert then use ref 0.
        test_cmd = New OleDbCommand("SELECT ospf_interfaces_temp.ospf_index FROM area_temp INNER JOIN ospf_interfaces_temp ON area_temp.area_index = ospf_interfaces_temp.ref where area_temp.area_num = " & intAreaId & " and area_temp.dev_num  = " & dev_num & " and ospf_interfaces_temp.interface_name = ? ", Connection)
        test_cmd.Parameters.AddWithValue("?", If(strIFace, ""))
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows = True Then
            test_reader.Read()
            ospfinterfaceindex = test_reader.Item(0)
        End If
        test_reader.Close()
        test_cmd = New OleDbCommand("select * from ospf_neighbors_temp where neighbor = ? and ref  = " & ospfinterfaceindex, Connection)
        test_cmd.Parameters.AddWithValue("?", If(strNeighbor, ""))
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows = True Then
            test_reader.Close()
            Exit Sub
        End If
        test_reader.Close()
        test_cmd = New OleDbCommand("select max(ospf_index) from ospf_neighbors_temp", Connection)
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows = True Then
            test_reader.Read()
            ' Same numbering as for interfaces: table-wide maximum plus one, starting at 1 when
            ' the table is empty.
            ospfneighborindex = IIf(IsDBNull(test_reader.Item(0)), 0, test_reader.Item(0))
        End If
        test_reader.Close()
        ospfneighborindex += 1
        test_cmd = New OleDbCommand("INSERT INTO " & "ospf_neighbors_temp (ospf_index,neighbor,ref) VALUES (" & ospfneighborindex & ", ?," & ospfinterfaceindex & ")", Connection)
        test_cmd.Parameters.AddWithValue("?", If(strNeighbor, ""))
        rowsaffected = test_cmd.ExecuteNonQuery
        config_modified = True
    End Sub

    ''' <summary>
    ''' Sets area_type for area intAreaId on the current device. Area 0 is refused with a message.
    ''' On success the result is never assigned, so the caller gets Nothing.
    ''' </summary>
    Private Function CreateStubArea(ByVal intAreaId As Integer, ByVal strAreaType As String) As String
        Dim rowsaffected As Integer
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        Dim dev_num As Integer

        If intAreaId = 0 Then
            CreateStubArea = "Backbone area(Area 0) cannot be set as stub type"
            Exit Function
        End If
        test_cmd = New OleDbCommand("select dev_num from dev_names where dev_name like ? ", Connection)
        test_cmd.Parameters.AddWithValue("?", If(system_device, ""))
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows Then
            test_reader.Read()
            ' If the device is not found, dev_num stays 0 and the update matches only rows with
            ' dev_num 0.
            dev_num = test_reader.Item(0)
        End If
        test_reader.Close()


        test_cmd = New OleDbCommand("UPDATE area_temp SET " & "area_type  = ? where area_num = " & intAreaId & " and dev_num = " & dev_num, Connection)
        test_cmd.Parameters.AddWithValue("?", If(strAreaType, ""))
        rowsaffected = test_cmd.ExecuteNonQuery
    End Function
    ''' <summary>
    ''' Handles one end of a virtual link between the current device and the device owning interface
    ''' IP strDevId. The first call for a pair stores a pending entry. The matching call from the
    ''' other device completes it: it marks backbone connectivity and removes the pending entry. It
    ''' returns the stub message when the transit area is refused and Nothing otherwise.
    ''' </summary>
    Public Function CreateVirtualLink(ByVal intAreaId As Integer, ByVal strDevId As String) As String
        'Made the assumption that the area is temporary. It can also be a permanent area
        'To see if the area is already a transit area just by type of area
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        Dim ccount, ccount1 As Integer
        Dim linkfound As Boolean
        Dim curstr As String
        Dim devname As String
        Dim rowsaffected As Integer
        curstr = ""
        devname = ""

        test_cmd = New OleDbCommand("SELECT " & _
                                     "dev_names.dev_name " & _
                                     "FROM " & _
                                     "interface_details_temp " & _
                                     "INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num " & _
                                     "where interface_details_temp.interface_ip = ? ", Connection)
        test_cmd.Parameters.AddWithValue("?", If(strDevId, ""))
        test_reader = test_cmd.ExecuteReader
        If test_reader.HasRows Then
            test_reader.Read()
            ' curstr is the name of the device owning that IP. It stays empty when no interface
            ' has the IP.
            curstr = test_reader.Item(0)
        End If
        test_reader.Close()

        ' linkfound acts as a gate: each later check runs only while every earlier check has
        ' passed.
        linkfound = True

        test_cmd = New OleDbCommand("SELECT area_type FROM area_temp where area_num = " & intAreaId & " ", Connection)
        test_reader = test_cmd.ExecuteReader
        Do While test_reader.Read
            ' Any area_temp row with this area number, on any device, whose type is "T" or "S"
            ' rejects the request.
            If test_reader.Item(0) = "T" Or test_reader.Item(0) = "S" Then
                linkfound = False
                CreateVirtualLink = "Stub areas cannot act as transit areas"
                test_reader.Close()
                Exit Function
            End If
        Loop
        test_reader.Close()
        If linkfound = True Then
            linkfound = False
            ' The current device must itself have the transit area configured.
            test_cmd = New OleDbCommand("SELECT area_temp.area_num FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", Connection)
            test_cmd.Parameters.AddWithValue("?", If(system_device, ""))
            test_reader = test_cmd.ExecuteReader
            Do While test_reader.Read
                If test_reader.Item(0) = intAreaId Then
                    linkfound = True
                    Exit Do
                End If
            Loop
            test_reader.Close()
        End If
        If linkfound = True Then
            linkfound = False
            ' At least one of the two devices must have area 0. devname is the owner of the first
            ' area-0 row read, so it depends on row order when both devices have area 0.
            test_cmd = New OleDbCommand("SELECT area_temp.area_num,dev_names.dev_name FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? or dev_names.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", Connection)
            test_cmd.Parameters.AddWithValue("?", If(system_device, ""))
            test_cmd.Parameters.AddWithValue("?", If(strDevId, ""))
            test_reader = test_cmd.ExecuteReader
            Do While test_reader.Read
                If test_reader.Item(0) = 0 Then
                    devname = test_reader.Item(1)
                    linkfound = True
                    Exit Do
                End If
            Loop
            test_reader.Close()
        End If
        If linkfound = True Then
            ' gstrVLinkPair must already hold at least one element. An empty string marks an
            ' unused slot. Entries are stored as first device name followed by second device name.
            For ccount = 0 To UBound(gstrVLinkPair)
                ' Example: device A asking for a link to B stores "AB". Later B asking for a link
                ' to A has curstr "A" and system_device "B", so "A"&"B" matches "AB" and the link
                ' completes.
                If gstrVLinkPair(ccount) = curstr & system_device Then
                    linkfound = False
                    Dim devnam As String
                    devnam = system_device
                    ' devnam is the end that does not hold area 0: the current device, unless the
                    ' current device itself owns the area-0 row, in which case it is the remote
                    ' device.
                    If devname = system_device Then
                        devnam = curstr
                    End If
                    test_cmd = New OleDbCommand("UPDATE area_temp SET " & " con_to_backbone  = true where dev_num = (SELECT dev_num FROM dev_names where dev_name = ?)", Connection)
                    test_cmd.Parameters.AddWithValue("?", If(devnam, ""))
                    rowsaffected = test_cmd.ExecuteNonQuery
                    test_cmd = New OleDbCommand("SELECT area_temp.area_num FROM area_temp INNER JOIN dev_names ON area_temp.dev_num = dev_names.dev_num where dev_names.dev_name = ? ", Connection)
                    test_cmd.Parameters.AddWithValue("?", If(devnam, ""))
                    test_reader = test_cmd.ExecuteReader
                    Do While test_reader.Read

                        ' These updates match area_num only, so every device's rows for those area
                        ' numbers become connected.
                        test_cmd = New OleDbCommand("UPDATE area_temp SET " & "con_to_backbone = true where area_num = " & test_reader.Item(0), Connection)
                        rowsaffected = test_cmd.ExecuteNonQuery
                    Loop
                    test_reader.Close()
                    ' The completed entry is removed by shifting later entries down one place and
                    ' then shrinking the array. The last remaining element is blanked instead of
                    ' removed, so the array never becomes empty.
                    For ccount1 = ccount To UBound(gstrVLinkPair) - 1
                        gstrVLinkPair(ccount1) = gstrVLinkPair(ccount1 + 1)
                    Next
                    If UBound(gstrVLinkPair) > 0 Then
                        ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) - 1)
                    Else
                        gstrVLinkPair(0) = ""
                    End If
                    Exit For
                End If
            Next
        End If
        If linkfound = True Then
            ' A pending entry reuses a blank last slot, otherwise the array grows by one. Reaching
            ' this point means no reverse entry was found.
            If gstrVLinkPair(UBound(gstrVLinkPair)) <> "" Then
                ReDim Preserve gstrVLinkPair(UBound(gstrVLinkPair) + 1)
                gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & curstr
            Else
                gstrVLinkPair(UBound(gstrVLinkPair)) = system_device & curstr
            End If
        End If
    End Function
    ''' <summary>
    ''' Lists every command available in the current mode. Operational mode ("om") reads commands1
    ''' rows for dev_used_ind; any other mode reads all of configmode_cmds1. Each name is padded to
    ''' a column of width 14.
    ''' </summary>
    Public Sub Help_CmdLinePrompt()
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        Dim outputstring As String
        Dim inputstring As String

        outputstring = vbCrLf & "Possible completions:"
        If mode = "om" Then
            test_cmd = New OleDbCommand("SELECT * from commands1 where commandmode = 'om' and ref=" & dev_used_ind & " ORDER BY command " & " ", Connection)
            test_reader = test_cmd.ExecuteReader
            Do While test_reader.Read
                inputstring = test_reader("command")
                outputstring &= vbCrLf & test_reader("command") & Space(14 - Len(test_reader("command"))) & IIf(IsDBNull(test_reader("command_desc")), "", test_reader("command_desc"))
            Loop
            test_reader.Close()
        Else

            test_cmd = New OleDbCommand("SELECT * from configmode_cmds1 ORDER BY command ", Connection)
            test_reader = test_cmd.ExecuteReader
            Do While test_reader.Read
                Dim disp_str As String
                Dim disp_str1 As String

                disp_str = IIf(IsDBNull(test_reader("command_desc")), "", test_reader("command_desc"))
                ' Descriptions of 93 characters or more are split after character 80, and the rest
                ' goes on a new line indented 13 spaces. Example: a 100-character description
                ' becomes 80 characters plus a second line of 20. Lengths from 81 to 92 stay on
                ' one line.
                If Len(disp_str) >= 93 Then
                    disp_str = Mid(disp_str, 1, 80)
                    disp_str1 = Mid(test_reader("command_desc"), 81)
                    disp_str = disp_str & vbCrLf & Space(13) & disp_str1
                End If
                outputstring &= vbCrLf & test_reader("command") & Space(14 - Len(test_reader("command"))) & disp_str

            Loop
            test_reader.Close()

        End If

        cmd_status = outputstring
        ' No rows were appended, so the header alone is followed by the not-available line.
        If cmd_status = vbCrLf & "Possible completions:" Then
            cmd_status &= vbCrLf & "Commands Not Available"
        End If


    End Sub
    ''' <summary>
    ''' Returns False, with "Commands Not Available" in cmd_status, when nothing was listed. The
    ''' appended % turns config_cmd into a prefix pattern for LIKE.
    ''' </summary>
    Private Function Help_Conf_FirstLevel(ByVal config_cmd As String) As Boolean
        Help_Conf_FirstLevel = True
        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        Dim outputstring As String

        outputstring = vbCrLf & "Possible completions:"
        config_cmd = (config_cmd & "%")
        ' In the mid-command case, only configmode_cmds1 entries starting with the prefix are
        ' listed, padded to width 40.
        If Hlp_CmdMid = True Then
            test_cmd = New OleDbCommand("SELECT * from configmode_cmds1 where command like ? ", Connection)
            test_cmd.Parameters.AddWithValue("?", config_cmd)
            test_reader = test_cmd.ExecuteReader
            Do While test_reader.Read
                outputstring &= vbCrLf & test_reader("command")
                outputstring &= Space(40 - Len(test_reader("command"))) & IIf(IsDBNull(test_reader("command_desc")), "", test_reader("command_desc"))
            Loop
            test_reader.Close()
        Else

            test_cmd = New OleDbCommand("SELECT * from configmode_cmds1 where command like ? ", Connection)
            test_cmd.Parameters.AddWithValue("?", config_cmd)
            test_reader = test_cmd.ExecuteReader
            ' Otherwise the prefix only has to match some configmode command. When it does, the
            ' full 'cm' list from commands1 for dev_used_ind is shown, unfiltered and sorted by
            ' name.
            If test_reader.HasRows Then
                test_reader.Close()
                test_cmd = New OleDbCommand("SELECT * From commands1 WHERE commandmode = 'cm' and ref=" & dev_used_ind & " order by command", Connection)
                test_reader = test_cmd.ExecuteReader
                Do While test_reader.Read
                    outputstring &= vbCrLf & test_reader("command")
                    outputstring &= Space(40 - Len(test_reader("command"))) & IIf(IsDBNull(test_reader("command_desc")), "", test_reader("command_desc"))
                Loop
                test_reader.Close()
            Else
                test_reader.Close()
            End If
        End If

        cmd_status = outputstring
        If cmd_status = vbCrLf & "Possible completions:" Then
            Help_Conf_FirstLevel = False
            cmd_status &= vbCrLf & "Commands Not Available"
        End If

    End Function


    ''' <summary>
    ''' Entry point for completion help. It clears commands(0) to commands(9), normalizes the typed
    ''' line, splits it into the shared cmd_typed_split, and then shows either the config-mode
    ''' first-level list or the completions under the first command word.
    ''' </summary>
    Public Sub help_CmdComplete(ByVal cmd_typed_banner As String, ByVal cmd_typed As String)
        'cmd_typed is type string variable, which has the arguments that are typed so far
        Dim ccount As Integer
        Dim cmd_spc_help_char As String
        Dim cmd_make_cmdsplit() As String

        cmd_help = vbCrLf & "Possible completions:"


        cmd_spc_help_char = Space((40 - Len("carriage return"))) & "Press Enter"
        cmd_response = ""

        For ccount = 0 To 9
            commands(ccount) = ""
        Next ccount
        If mode = "om" Then
            ' In operational mode the line gets "omcmd " in front, so the real first word is
            ' always at index 1, which the call below reads.
            cmd_typed_banner = "omcmd " & cmd_typed_banner
        End If
        ' Single quotes are doubled, and "[" becomes "[[]" so that LIKE treats it as a literal
        ' bracket.
        cmd_typed_banner = Replace(cmd_typed_banner, "'", "''")
        cmd_typed_banner = Replace(cmd_typed_banner, "[", "[[]")
        cmd_typed_split = Split(cmd_typed_banner, " ")

        cmd_make_cmdsplit = Split(cmd_typed_banner, " ")

        If mode = "cm" Then
            ' A single typed word in config mode whose prefix matches nothing stops here, leaving
            ' the not-available text in cmd_status.
            If InStr(cmd_typed, " ") = 0 Then
                Hlp_CmdMid = False
                If Help_Conf_FirstLevel(cmd_typed) = False Then
                    Exit Sub
                End If

            End If
            ' A one-word banner is listed at first level and returns. That means the index-1 read
            ' below is reached in config mode only when at least two words were typed.
            If UBound(cmd_typed_split) = 0 Then
                Hlp_CmdMid = False
                Help_Conf_FirstLevel(cmd_typed_split(0))
                Exit Sub
            End If

        End If
        check_help_commandinfirstlevel(cmd_make_cmdsplit(1), cmd_typed)

        ' check_help_commandinfirstlevel has appended to or replaced cmd_help, and the header
        ' alone means nothing was found.
        cmd_status = cmd_help
        If cmd_status = vbCrLf & "Possible completions:" Then
            cmd_status = cmd_status & vbCrLf & "Commands Not Available"
        End If

    End Sub
    ''' <summary>
    ''' Looks up the command word as a prefix in commands1 for the current mode and dev_used_ind.
    ''' Only a single match adds help; zero matches or two or more leave cmd_help unchanged. With a
    ''' single match, it records the command in commands(0) and cmd_index in cmdindex(1), then
    ''' chooses the follow-up from the nextlevel flag and how many words were split.
    ''' </summary>
    Private Sub check_help_commandinfirstlevel(ByVal cmdtyped As String, ByVal cmd_typed As String)
        Dim cmd_spc_help_char As String
        Dim nxtlvl As Boolean, same_hier As Boolean
        Dim cmdstrinearlyver As String
        Dim reccount As Integer
        cmd_spc_help_char = ""

        cmdtyped = cmdtyped & "%"

        Dim test_cmd As OleDbCommand
        Dim test_reader As OleDbDataReader
        cmdstrinearlyver = "SELECT * From commands1 WHERE command like ? and commandmode = ? and ref=" & dev_used_ind
        test_cmd = New OleDbCommand(cmdstrinearlyver, Connection)
        test_cmd.Parameters.AddWithValue("?", cmdtyped)
        test_cmd.Parameters.AddWithValue("?", If(mode, ""))
        test_reader = test_cmd.ExecuteReader
        reccount = 0
        ' The matches are counted by reading the whole result, so the single match is read again
        ' from a fresh reader below.
        Do While test_reader.Read
            reccount = reccount + 1
        Loop
        test_reader.Close()
        If reccount = 0 Then
        ElseIf reccount >= 2 Then
            'commands deals with the first level , but if not equal to one, too many commands might be typed or the command is wrong, deal with the command if its same
            'as the one typed
        ElseIf reccount = 1 Then
            test_cmd = New OleDbCommand(cmdstrinearlyver, Connection)
            test_cmd.Parameters.AddWithValue("?", cmdtyped)
            test_cmd.Parameters.AddWithValue("?", If(mode, ""))
            test_reader = test_cmd.ExecuteReader
            test_reader.Read()
            commands(0) = test_reader("Command")
            cmdindex(1) = test_reader("cmd_index")
            ' Three or more split words with deeper levels go to the second-level routine. The
            ' exception is a leaf statement whose first word is "edit", which gets no second-level
            ' help.
            If test_reader("nextlevel") = True And UBound(cmd_typed_split) > 1 Then
                cmdindex(1) = test_reader("cmd_index")
                If test_reader("leaf_stmt") = False Or cmd_typed_split(0) <> "edit" Then
                    check_help_commandinseclevel(cmd_typed)
                End If
            ElseIf test_reader("nextlevel") = False And UBound(cmd_typed_split) = 1 Then
                ' Only config mode can meet this test, since in operational mode the first split
                ' word is always "omcmd". Here cmd_spc_help_char is empty, so only the "carriage
                ' return" line is added.
                If test_reader("leaf_stmt") = False And cmd_typed_split(0) = "edit" And InStr(cmd_typed, " ") <> 0 And test_reader("nextcmd_same_hierarchy") = False Then
                    cmd_help &= vbCrLf & "carriage return"
                    cmd_help &= cmd_spc_help_char

                End If
                If mode = "om" Then
                    cmd_help &= vbCrLf & "carriage return"
                    cmd_help &= cmd_spc_help_char

                End If
            ElseIf test_reader("nextlevel") = True And UBound(cmd_typed_split) = 1 Then

                nxtlvl = test_reader("leaf_stmt")
                same_hier = test_reader("nextcmd_same_hierarchy")
                ' Here cmd_help is replaced, not appended to, so its header comes from whatever
                ' fetch_nextlevelcommand1 returns.
                cmd_help = fetch_nextlevelcommand1(cmd_typed, nxtlvl, same_hier)


            ElseIf test_reader("nextlevel") = False And UBound(cmd_typed_split) > 1 Then
            End If


            test_reader.Close()
        End If

    End Sub
End Module
