' Builds the text for spanning tree interface reports about the switch named in system_device,
' working from topology and STP tables reached through the shared Connection. proctosel_desport
' rebuilds the tempstp table: it marks the root switch's links as designated, the neighbours'
' links back to the root as root ports, and settles links farther out by comparing switch
' priorities and MAC addresses. The report functions list the rows of tempstp (or tempvstp for a
' VLAN), taking role and state from the root-port and designated flags. They then add every
' interface whose neighbour is not "UA" and which has no row as blocked and disabled. The VLAN
' number is read from commands(4) and a single interface name from commands(3).
' functoret_spanningtree_interfacedet and functoret_spanningtree_interfacebriefdet call
' proctosel_desport before reading tempstp; the VLAN and single-interface reports read whatever
' the tables already hold.
Imports System.Data.OleDb

Partial Module modsim

    ''' <summary>
    ''' Returns a fixed-width table of one VLAN's ports, with the VLAN taken from commands(4)
    ''' through CLng, so non-numeric text raises. Port ID and Designated port ID both show the port
    ''' priority, the bridge ID is the device's own MAC, and the cost is the literal "19".
    ''' </summary>
    Private Function functo_retvstpinfo() As String
        Dim rstdatarecinfo As OleDbDataReader
        Dim cmddatarecinfo As OleDbCommand
        Dim stp_int_info, tempports, templastcoststpinterface() As String
        Dim devid, y As Integer
        Dim tempportid As Long
        Dim rootport, desport As Boolean
        Dim strportstate, strportrole As String
        Dim tmpdevmacaddr As String
        stp_int_info = ""
        strportstate = ""
        strportrole = ""
        ' devid stays 0 when the device name has no dev_names row, and the later interface query
        ' then looks for dev_num=0.
        devid = 0

        ' LIKE treats system_device as a pattern, so wildcard characters in it would widen the
        ' match; only the first row returned is used.
        cmddatarecinfo = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        If rstdatarecinfo.HasRows Then
            rstdatarecinfo.Read()
            devid = rstdatarecinfo.Item(0)
        End If
        rstdatarecinfo.Close()

        ' The array always carries one spare empty slot at its end: each read fills the last slot
        ' and then grows the array by one. The number of names is therefore UBound, e.g. two
        ' interfaces give UBound 2 and the later loop runs y=0..1, while none gives UBound 0 and
        ' the loop does not run.
        ReDim templastcoststpinterface(0)
        stp_int_info = "Spanning tree interface parameters for VLAN " & commands(4) & vbNewLine

        stp_int_info = stp_int_info & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbNewLine

        ' Looked up once for all rows. When the device has no switch_macaddr row this is Nothing,
        ' which prints as empty text and pads to 22 spaces.
        tmpdevmacaddr = functofndmacadd(system_device)
        cmddatarecinfo = New OleDbCommand("select * from tempvstp where devname=? and vlannum=?", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        cmddatarecinfo.Parameters.AddWithValue("?", CLng(commands(4)))
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        While rstdatarecinfo.Read
            ' Columns are read by position: 2 is the port name, 3 the root-port flag and 4 the
            ' designated flag, so this depends on the table's column order. The priority is looked
            ' up with the bare name before ".0" is appended.
            tempports = rstdatarecinfo.Item(2)
            tempportid = findportpriority(tempports)
            tempports = rstdatarecinfo.Item(2) & ".0"
            rootport = rstdatarecinfo.Item(3)
            desport = rstdatarecinfo.Item(4)

            If rootport = True Then
                strportrole = "RP"
                strportstate = "FWD"
            ElseIf desport = True Then
                strportrole = "DESG"
                strportstate = "FWD"
            End If

            ' A port keeps its computed role only when the device on its far end is set up for the
            ' same VLAN in vstp_details_pmt; otherwise it is printed as BLK/DIS even though it has
            ' a tempvstp row.
            If findnextdevexistin_samevlan(rstdatarecinfo.Item(2), devid) = True Then
                ' Each field is padded to its column with Space(width - Len). For example
                ' "ge-0/0/1.0" (10 characters) gets 3 spaces to fill 13, and priority 128 gets 6
                ' spaces to fill 9, then 17 to fill 20. A value longer than its column makes the
                ' count negative, and Space throws.
                stp_int_info = stp_int_info & tempports & Space(13 - Len(tempports)) & tempportid & Space(9 - Len(CStr(tempportid))) & tempportid & Space(20 - Len(CStr(tempportid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & strportstate & Space(7 - Len(strportstate)) & strportrole & vbNewLine
            Else
                stp_int_info = stp_int_info & tempports & Space(13 - Len(tempports)) & tempportid & Space(9 - Len(CStr(tempportid))) & tempportid & Space(20 - Len(CStr(tempportid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbNewLine
            End If
        End While
        rstdatarecinfo.Close()

        ' Collects every interface of this device that has a neighbour, i.e. next_dev is not "UA".
        ' devid is an Integer, so it is written straight into the SQL text.
        cmddatarecinfo = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'" & "UA" & "'", Connection)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        While rstdatarecinfo.Read
            templastcoststpinterface(UBound(templastcoststpinterface)) = rstdatarecinfo.Item(0)
            ReDim Preserve templastcoststpinterface(UBound(templastcoststpinterface) + 1)
        End While
        rstdatarecinfo.Close()

        ' Second pass: each connected interface with no tempvstp row for this VLAN is added as
        ' BLK/DIS, so linked ports still appear when spanning tree gave them no role.
        For y = 0 To UBound(templastcoststpinterface) - 1
            cmddatarecinfo = New OleDbCommand("select ports from tempvstp where devname=? and ports=? and vlannum=?", Connection)
            cmddatarecinfo.Parameters.AddWithValue("?", system_device)
            cmddatarecinfo.Parameters.AddWithValue("?", templastcoststpinterface(y))
            cmddatarecinfo.Parameters.AddWithValue("?", CLng(commands(4)))
            rstdatarecinfo = cmddatarecinfo.ExecuteReader
            If rstdatarecinfo.HasRows = False Then
                ' On an empty reader Read just returns False; the row below is built from the
                ' array entry, not from the reader.
                rstdatarecinfo.Read()
                tempports = templastcoststpinterface(y)
                tempportid = findportpriority(tempports)
                tempports = templastcoststpinterface(y) & ".0"
                stp_int_info = stp_int_info & tempports & Space(13 - Len(tempports)) & tempportid & Space(9 - Len(CStr(tempportid))) & tempportid & Space(20 - Len(CStr(tempportid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbNewLine
            End If
            rstdatarecinfo.Close()
        Next
        Return stp_int_info
    End Function

    ''' <summary>
    ''' Two-step check. It first finds the next_dev of the given interface on device intdevnum, then
    ''' checks whether that device has a vstp_details_pmt row for VLAN commands(4). It returns False
    ''' when the interface is not found or the neighbour has no such row, and only the first
    ''' matching interface row is used.
    ''' </summary>
    Private Function findnextdevexistin_samevlan(ByVal stpintname As String, ByVal intdevnum As Integer) As Boolean
        Dim cmddatarec As OleDbCommand
        Dim rstdatarec As OleDbDataReader
        Dim nextdev As String
        findnextdevexistin_samevlan = False
        cmddatarec = New OleDbCommand("select next_dev from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, Connection)
        cmddatarec.Parameters.AddWithValue("?", stpintname)
        rstdatarec = cmddatarec.ExecuteReader
        If rstdatarec.HasRows Then
            rstdatarec.Read()
            nextdev = rstdatarec.Item(0)
            cmddatarec = New OleDbCommand("select dev_name from vstp_details_pmt where dev_name=? and vlan_id=?", Connection)
            cmddatarec.Parameters.AddWithValue("?", nextdev)
            cmddatarec.Parameters.AddWithValue("?", CLng(commands(4)))
            Dim rstdatarec1 As OleDbDataReader = cmddatarec.ExecuteReader
            If rstdatarec1.HasRows Then
                findnextdevexistin_samevlan = True
            Else
                findnextdevexistin_samevlan = False
            End If
            rstdatarec1.Close()
        End If
        rstdatarec.Close()
    End Function

    ''' <summary>
    ''' Returns the header plus one table row for the interface named in commands(3). It does not
    ''' rebuild tempstp, so the result reflects the last rebuild. With no tempstp row the interface
    ''' is printed as BLK/DIS whether or not it exists.
    ''' </summary>
    Private Function functoret_spanningtree_interfacenamedet() As String
        Dim cmddatarecinfo As OleDbCommand
        Dim rstdatarecinfo As OleDbDataReader
        Dim temp_str_stp_info, temp_str_stpportid, tmpdevmacaddr As String
        Dim temp_portid As Long
        Dim temp_rootport, temp_desport As Boolean
        Dim strportstate As String = ""
        Dim strportrole As String = ""
        temp_str_stp_info = "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbNewLine
        tmpdevmacaddr = functofndmacadd(system_device)
        ' Filters on both device and port name; only the first matching row is read.
        cmddatarecinfo = New OleDbCommand("select * from tempstp where devname=? and ports=?", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        cmddatarecinfo.Parameters.AddWithValue("?", commands(3))
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        If rstdatarecinfo.HasRows Then
            rstdatarecinfo.Read()
            temp_str_stpportid = commands(3)
            temp_portid = findportpriority(temp_str_stpportid)
            temp_str_stpportid = commands(3) & ".0"
            temp_rootport = rstdatarecinfo.Item(3)
            temp_desport = rstdatarecinfo.Item(4)
            If temp_rootport = True Then
                strportrole = "RP"
                strportstate = "FWD"
            ElseIf temp_desport = True Then
                strportrole = "DESG"
                strportstate = "FWD"
            End If
            temp_str_stp_info = temp_str_stp_info & temp_str_stpportid & Space(13 - Len(temp_str_stpportid)) & temp_portid & Space(9 - Len(CStr(temp_portid))) & temp_portid & Space(20 - Len(CStr(temp_portid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & strportstate & Space(7 - Len(strportstate)) & strportrole & vbNewLine
        Else
            temp_str_stpportid = commands(3)
            temp_portid = findportpriority(temp_str_stpportid)
            temp_str_stpportid = commands(3) & ".0"
            temp_str_stp_info = temp_str_stp_info & temp_str_stpportid & Space(13 - Len(temp_str_stpportid)) & temp_portid & Space(9 - Len(CStr(temp_portid))) & temp_portid & Space(20 - Len(CStr(temp_portid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbNewLine
        End If
        rstdatarecinfo.Close()
        Return temp_str_stp_info
    End Function

    ''' <summary>
    ''' Same two passes as the VLAN table, but for instance 0 from tempstp and as a labelled block
    ''' per port. Link type and boundary port are fixed text.
    ''' </summary>
    Private Function functoret_spanningtree_interfacedet() As String
        Dim rstdatarecinfo As OleDbDataReader
        Dim cmddatarecinfo As OleDbCommand
        Dim stp_int_info, tempports, templastcoststpinterface() As String
        Dim devid, y As Integer
        Dim tempportid As Long
        Dim rootport, desport As Boolean
        Dim strportstate, strportrole As String
        Dim tmpdevmacaddr As String
        stp_int_info = ""
        strportstate = ""
        strportrole = ""
        devid = 0

        cmddatarecinfo = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        If rstdatarecinfo.HasRows Then
            rstdatarecinfo.Read()
            devid = rstdatarecinfo.Item(0)
        End If
        rstdatarecinfo.Close()

        ReDim templastcoststpinterface(0)
        ' Must come before tempstp is read, because proctosel_desport deletes and refills that
        ' table for the whole topology.
        Call proctosel_desport()
        stp_int_info = "Spanning tree interface parameters for instance 0" & vbNewLine & vbNewLine
        tmpdevmacaddr = functofndmacadd(system_device)
        cmddatarecinfo = New OleDbCommand("select * from tempstp where devname=?", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        While rstdatarecinfo.Read
            tempports = rstdatarecinfo.Item(2)
            tempportid = findportpriority(tempports)
            tempports = rstdatarecinfo.Item(2) & ".0"
            rootport = rstdatarecinfo.Item(3)
            desport = rstdatarecinfo.Item(4)
            If rootport = True Then
                strportrole = "Root Port"
                strportstate = "Forwarding"
            ElseIf desport = True Then
                strportrole = "Designated Port"
                strportstate = "Forwarding"
            End If

            ' Blocks from this pass are joined with no blank line between them, while each block
            ' from the second pass below starts with one.
            stp_int_info = stp_int_info & "Interface Name           : " & tempports & vbNewLine & "Port Identifier          : " & tempportid & vbNewLine & "Designated port ID       : " & tempportid & vbNewLine & "Port cost                : " & "19" & vbNewLine & "Port state               : " & strportstate & vbNewLine & "Designated bridge ID     : " & tmpdevmacaddr & vbNewLine & "Port role                : " & strportrole & vbNewLine & "Link type                : " & "Pt-Pt/EDGE" & vbNewLine & "Boundary port            : " & "NA" & vbNewLine
        End While
        rstdatarecinfo.Close()

        cmddatarecinfo = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'" & "UA" & "'", Connection)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        While rstdatarecinfo.Read
            templastcoststpinterface(UBound(templastcoststpinterface)) = rstdatarecinfo.Item(0)
            ReDim Preserve templastcoststpinterface(UBound(templastcoststpinterface) + 1)
        End While
        rstdatarecinfo.Close()

        For y = 0 To UBound(templastcoststpinterface) - 1
            cmddatarecinfo = New OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
            cmddatarecinfo.Parameters.AddWithValue("?", system_device)
            cmddatarecinfo.Parameters.AddWithValue("?", templastcoststpinterface(y))
            rstdatarecinfo = cmddatarecinfo.ExecuteReader
            If rstdatarecinfo.HasRows = False Then
                rstdatarecinfo.Read()
                tempports = templastcoststpinterface(y)
                tempportid = findportpriority(tempports)
                tempports = templastcoststpinterface(y) & ".0"
                stp_int_info = stp_int_info & vbNewLine & "Interface Name           : " & tempports & vbNewLine & "Port Identifier          : " & tempportid & vbNewLine & "Designated port ID       : " & tempportid & vbNewLine & "Port cost                : " & "19" & vbNewLine & "Port state               : " & "Blocking" & vbNewLine & "Designated bridge ID     : " & tmpdevmacaddr & vbNewLine & "Port role                : " & "Disabled" & vbNewLine & "Link type                : " & "Pt-Pt/EDGE" & vbNewLine & "Boundary port            : " & "NA" & vbNewLine
            End If
            rstdatarecinfo.Close()
        Next
        Return stp_int_info
    End Function

    ''' <summary>
    ''' Table form of functoret_spanningtree_interfacedet. It rebuilds tempstp first and then uses
    ''' the same column widths and BLK/DIS fallback as the VLAN table.
    ''' </summary>
    Private Function functoret_spanningtree_interfacebriefdet() As String
        Dim stp_brief_info As String = ""
        Dim rstdatarecinfo As OleDbDataReader
        Dim cmddatarecinfo As OleDbCommand
        Dim tempports, templastcoststpinterface() As String
        Dim devid, y As Integer
        Dim tempportid As Long
        Dim rootport, desport As Boolean
        Dim strportstate, strportrole As String
        Dim tmpdevmacaddr As String
        strportstate = ""
        strportrole = ""
        devid = 0

        cmddatarecinfo = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        If rstdatarecinfo.HasRows Then
            rstdatarecinfo.Read()
            devid = rstdatarecinfo.Item(0)
        End If
        rstdatarecinfo.Close()

        ReDim templastcoststpinterface(0)
        Call proctosel_desport()
        stp_brief_info = "Spanning tree interface parameters for instance 0" & vbNewLine & vbNewLine
        stp_brief_info = stp_brief_info & "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbNewLine
        tmpdevmacaddr = functofndmacadd(system_device)
        cmddatarecinfo = New OleDbCommand("select * from tempstp where devname=?", Connection)
        cmddatarecinfo.Parameters.AddWithValue("?", system_device)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        While rstdatarecinfo.Read
            tempports = rstdatarecinfo.Item(2)
            tempportid = findportpriority(tempports)
            tempports = rstdatarecinfo.Item(2) & ".0"
            rootport = rstdatarecinfo.Item(3)
            desport = rstdatarecinfo.Item(4)
            If rootport = True Then
                strportrole = "RP"
                strportstate = "FWD"
            ElseIf desport = True Then
                strportrole = "DESG"
                strportstate = "FWD"
            End If
            stp_brief_info = stp_brief_info & tempports & Space(13 - Len(tempports)) & tempportid & Space(9 - Len(CStr(tempportid))) & tempportid & Space(20 - Len(CStr(tempportid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & strportstate & Space(7 - Len(strportstate)) & strportrole & vbNewLine
        End While
        rstdatarecinfo.Close()
        cmddatarecinfo = New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devid & " and next_dev<>'" & "UA" & "'", Connection)
        rstdatarecinfo = cmddatarecinfo.ExecuteReader
        While rstdatarecinfo.Read
            templastcoststpinterface(UBound(templastcoststpinterface)) = rstdatarecinfo.Item(0)
            ReDim Preserve templastcoststpinterface(UBound(templastcoststpinterface) + 1)
        End While
        rstdatarecinfo.Close()

        For y = 0 To UBound(templastcoststpinterface) - 1
            cmddatarecinfo = New OleDbCommand("select ports from tempstp where devname=? and ports=?", Connection)
            cmddatarecinfo.Parameters.AddWithValue("?", system_device)
            cmddatarecinfo.Parameters.AddWithValue("?", templastcoststpinterface(y))
            rstdatarecinfo = cmddatarecinfo.ExecuteReader
            If rstdatarecinfo.HasRows = False Then
                rstdatarecinfo.Read()
                tempports = templastcoststpinterface(y)
                tempportid = findportpriority(tempports)
                tempports = templastcoststpinterface(y) & ".0"
                stp_brief_info = stp_brief_info & tempports & Space(13 - Len(tempports)) & tempportid & Space(9 - Len(CStr(tempportid))) & tempportid & Space(20 - Len(CStr(tempportid))) & tmpdevmacaddr & Space(22 - Len(tmpdevmacaddr)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbNewLine
            End If
            rstdatarecinfo.Close()
        Next
        Return stp_brief_info
    End Function

    ''' <summary>
    ''' Returns the first mac_addr stored for the named device. When there is no row the return
    ''' value is never assigned, so the caller gets Nothing. It is used both as the printed bridge
    ''' ID and as the tie-break key in proctosel_desport.
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String
        Dim cmddatarec1 As OleDbCommand
        Dim rstdatarec1 As OleDbDataReader
        cmddatarec1 = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", Connection)
        cmddatarec1.Parameters.AddWithValue("?", tmpdevname)
        rstdatarec1 = cmddatarec1.ExecuteReader
        If rstdatarec1.HasRows Then
            rstdatarec1.Read()
            functofndmacadd = rstdatarec1.Item(0)
        End If
        rstdatarec1.Close()
    End Function

    ''' <summary>
    ''' Returns the port priority of an interface on system_device, and always that device, whatever
    ''' switch the interface belongs to. A stored 0 or a missing row both give &amp;H80 (128); a
    ''' stored 64 is returned as 64.
    ''' </summary>
    Private Function findportpriority(ByVal stpinterface As String) As Long
        Dim cmddatarec1 As OleDbCommand
        Dim rstdatarec1 As OleDbDataReader
        cmddatarec1 = New OleDbCommand("select port_priority from stp_interfacedet_pmt where int_name=? and dev_name=?", Connection)
        cmddatarec1.Parameters.AddWithValue("?", stpinterface)
        cmddatarec1.Parameters.AddWithValue("?", system_device)
        rstdatarec1 = cmddatarec1.ExecuteReader
        If rstdatarec1.HasRows Then
            rstdatarec1.Read()
            If rstdatarec1.Item(0) = 0 Then
                findportpriority = &H80
            Else
                findportpriority = rstdatarec1.Item(0)
            End If
        Else
            findportpriority = &H80
        End If
        rstdatarec1.Close()
    End Function

    ''' <summary>
    ''' Rebuilds tempstp from the topology. The root's links are marked designated, each root
    ''' neighbour's link back to the root becomes its root port, and links between two root
    ''' neighbours are passed to insertupdatestptbl. Links from a root neighbour to a farther switch
    ''' mark the neighbour's side designated and pick the farther switch's root port by the lowest
    ''' priority among its root-neighbour links, with MAC as tie-break. The inserts made here only
    ''' name the root, its neighbours and their neighbours.
    ''' </summary>
    Private Sub proctosel_desport()
        Dim rstdatarecself, rstdatarecself1, rstdatarec, rstdatarec1 As OleDbDataReader
        Dim cmddatarecself, cmddatarec, cmddatarec1, cmddel As OleDbCommand
        Dim temprootswitch As String = ""
        Dim rootswitchinfo, tempdev(), tempnextdev, macaddrrootswitch() As String
        Dim lastprioritiesofswitch() As Long
        Dim rootswitchpriority As Long
        Dim i, j, rootswitch As Integer
        Dim tmpdesignatedname, tmpdesignatedport, temphighermacaddr As String
        ReDim lastprioritiesofswitch(0)
        ReDim macaddrrootswitch(0)
        ReDim tempdev(0)
        ' Starts from an empty table on every call, so repeated reports do not pile up rows.
        ' "delete * from" is Access/Jet syntax.
        cmddel = New OleDbCommand("delete * from tempstp", Connection)
        cmddel.ExecuteNonQuery()
        rootswitchinfo = functofind_rootswitch()
        ' The root's name is the first "#"-separated field. It is only taken when the text
        ' contains at least one "#": "sw1#x" gives "sw1", while text without "#" leaves the name
        ' empty and the Exit Sub below leaves tempstp empty.
        Dim rootprocess() As String = Split(rootswitchinfo, "#")
        If UBound(rootprocess) > 0 Then
            temprootswitch = rootprocess(0)
        End If
        rootswitch = functofnddevid(temprootswitch)
        If temprootswitch = "" Then Exit Sub

        ' Each connected interface of the root is inserted with the rootswitch and desport flags,
        ' and its neighbour is appended to tempdev using the spare-slot pattern. A neighbour
        ' reached over two links appears twice.
        cmddatarecself = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & rootswitch & " and next_dev<>'" & "UA" & "'", Connection)
        rstdatarecself = cmddatarecself.ExecuteReader
        While rstdatarecself.Read
            tempdev(UBound(tempdev)) = rstdatarecself.Item(1)
            ' The Boolean True is written into the SQL text as the word True, which Jet accepts as
            ' a Yes/No value.
            cmddatarecself = New OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", Connection)
            cmddatarecself.Parameters.AddWithValue("?", temprootswitch)
            cmddatarecself.Parameters.AddWithValue("?", rstdatarecself.Item(0))
            cmddatarecself.ExecuteNonQuery()
            ReDim Preserve tempdev(UBound(tempdev) + 1)
        End While
        rstdatarecself.Close()
        ' Walks each root neighbour j and classifies every one of its connected links by what lies
        ' at the far end.
        For j = 0 To UBound(tempdev) - 1
            Dim nextswitchid As Integer = functofnddevid(tempdev(j))
            cmddatarecself = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & nextswitchid & " and next_dev<>'" & "UA" & "' order by next_dev", Connection)
            rstdatarecself = cmddatarecself.ExecuteReader
            While rstdatarecself.Read
                Dim isabletofindpriority As Boolean = False
                tempnextdev = rstdatarecself.Item(1)
                ' A link from neighbour j straight back to the root becomes j's root port.
                If tempnextdev = temprootswitch Then
                    cmddatarec = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                    cmddatarec.Parameters.AddWithValue("?", tempdev(j))
                    cmddatarec.Parameters.AddWithValue("?", rstdatarecself.Item(0))
                    cmddatarec.ExecuteNonQuery()
                Else
                    ' When the far end is another root neighbour, both ends are passed as
                    ' "device#interface" strings to insertupdatestptbl, and the flag records that
                    ' the link was handled.
                    For i = 0 To UBound(tempdev) - 1
                        If tempnextdev = tempdev(i) Then
                            tmpdesignatedname = tempdev(j) & "#" & rstdatarecself.Item(0)
                            tmpdesignatedport = tempnextdev & "#" & rstdatarecself.Item(2)
                            Call insertupdatestptbl(tmpdesignatedname, tmpdesignatedport)
                            isabletofindpriority = True
                            Exit For
                        End If
                    Next
                    If isabletofindpriority = False Then
                        ' Otherwise the far end is a switch two hops from the root. nextswitchid
                        ' is reused for its id; the outer reader has already been opened with j's
                        ' id.
                        nextswitchid = functofnddevid(rstdatarecself.Item(1))
                        cmddatarec1 = New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & nextswitchid & " and next_dev<>'" & "UA" & "' order by next_dev", Connection)
                        ' Reset for each farther switch. The two arrays grow together, so index i
                        ' pairs a neighbour's priority with its MAC.
                        ReDim lastprioritiesofswitch(0)
                        ReDim macaddrrootswitch(0)
                        rstdatarecself1 = cmddatarec1.ExecuteReader()

                        While rstdatarecself1.Read()
                            For i = 0 To UBound(tempdev) - 1
                                ' Only the farther switch's neighbours that are also root
                                ' neighbours contribute a priority and a MAC, and each neighbour
                                ' row adds at most one entry.
                                If rstdatarecself1.Item(1) = tempdev(i) Then
                                    lastprioritiesofswitch(UBound(lastprioritiesofswitch)) = findswitchpriority(rstdatarecself1.Item(1))
                                    ReDim Preserve lastprioritiesofswitch(UBound(lastprioritiesofswitch) + 1)
                                    macaddrrootswitch(UBound(macaddrrootswitch)) = functofndmacadd(rstdatarecself1.Item(1))
                                    ReDim Preserve macaddrrootswitch(UBound(macaddrrootswitch) + 1)
                                    Exit For
                                End If
                            Next
                            ' For each link between the farther switch and j, j's end (the farther
                            ' switch's next_interface_name) is marked as a designated port on j.
                            If rstdatarecself1.Item(1) = tempdev(j) Then
                                cmddatarec = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", Connection)
                                cmddatarec.Parameters.AddWithValue("?", rstdatarecself1.Item(1))
                                cmddatarec.Parameters.AddWithValue("?", rstdatarecself1.Item(2))
                                cmddatarec.ExecuteNonQuery()
                            End If
                        End While
                        rstdatarecself1.Close()
                        ' Finds the lowest collected priority; for example priorities 32768 and
                        ' 4096 give 4096. The loop stops before the spare last slot.
                        rootswitchpriority = lastprioritiesofswitch(0)
                        For i = 0 To UBound(lastprioritiesofswitch) - 1

                            If lastprioritiesofswitch(i) < rootswitchpriority Then
                                rootswitchpriority = lastprioritiesofswitch(i)
                            End If
                        Next
                        ' A priority of 0 or 32768 is treated as the default. The tie is then
                        ' broken by the lowest MAC address of the neighbours at that priority,
                        ' using plain string comparison. For
                        ' example, "00:1a:..." sorts before "00:1b:...". This only holds when all
                        ' addresses use the same format.
                        If rootswitchpriority = 0 Or rootswitchpriority = 32768 Then

                            temphighermacaddr = ""
                            For i = 0 To (UBound(macaddrrootswitch) - 1)
                                If lastprioritiesofswitch(i) = rootswitchpriority And (temphighermacaddr = "" Or macaddrrootswitch(i) < temphighermacaddr) Then
                                    temphighermacaddr = macaddrrootswitch(i)
                                End If
                            Next

                            ' Maps the winning MAC back to a device name. Only when that device is
                            ' j does the farther switch get a root port, namely its first
                            ' interface whose next_dev is j.
                            cmddatarec1 = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", Connection)
                            cmddatarec1.Parameters.AddWithValue("?", If(temphighermacaddr, ""))
                            rstdatarec1 = cmddatarec1.ExecuteReader()
                            If rstdatarec1.HasRows Then
                                rstdatarec1.Read()
                                If rstdatarec1.Item(0) = tempdev(j) Then
                                    cmddatarec1 = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & nextswitchid, Connection)
                                    cmddatarec1.Parameters.AddWithValue("?", tempdev(j))
                                    rstdatarec = cmddatarec1.ExecuteReader()
                                    If rstdatarec.HasRows Then
                                        rstdatarec.Read()
                                        cmddatarec = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                                        ' The row belongs to the farther switch, whose name comes
                                        ' from the outer reader, and its port is that switch's own
                                        ' interface toward j.
                                        cmddatarec.Parameters.AddWithValue("?", rstdatarecself.Item(1))
                                        cmddatarec.Parameters.AddWithValue("?", rstdatarec.Item(0))
                                        cmddatarec.ExecuteNonQuery()
                                    End If
                                    rstdatarec.Close()
                                End If
                            End If
                            rstdatarec1.Close()

                        Else
                            ' With a non-default priority, the winning device is found from the
                            ' priority value alone through functofinddevname. A root port is
                            ' inserted only when that device is j.
                            tmpdesignatedname = functofinddevname(rootswitchpriority)
                            If tmpdesignatedname = tempdev(j) Then
                                cmddatarec1 = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & nextswitchid, Connection)
                                cmddatarec1.Parameters.AddWithValue("?", tempdev(j))
                                rstdatarec1 = cmddatarec1.ExecuteReader()

                                If rstdatarec1.HasRows Then
                                    rstdatarec1.Read()
                                    cmddatarec = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", Connection)
                                    cmddatarec.Parameters.AddWithValue("?", rstdatarecself.Item(1))
                                    cmddatarec.Parameters.AddWithValue("?", rstdatarec1.Item(0))
                                    cmddatarec.ExecuteNonQuery()
                                End If
                                rstdatarec1.Close()

                            End If
                        End If
                    End If

                End If
            End While
            ' Closed before the next neighbour so that a fresh reader can be opened on the same
            ' command variable.
            rstdatarecself.Close()
        Next

    End Sub

End Module
