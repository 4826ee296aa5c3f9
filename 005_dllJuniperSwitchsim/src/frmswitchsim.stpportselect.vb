' Works out spanning-tree port roles for the simulated switches and renders them as the text of
' interface-level spanning-tree show commands. proctosel_desport empties the tempstp table and
' refills it from interface_details_pmt. It marks ports on the root switch, on its direct
' neighbours and on devices one hop further as root or designated, and it hands links between two
' root neighbours to insertupdatestptbl, which decides by bridge priority and then by MAC. The
' three functoret_spanningtree_* functions read tempstp back for system_device and produce a
' detailed listing, a table or a single-interface row, showing ports that have no tempstp row as
' blocking and disabled. Small lookup helpers supply MAC addresses, port priorities and bridge
' priorities, defaulting to 128 and 32768 when rows are missing.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when interface stpintname on device number intdevnum has a row naming its
    ''' neighbour in next_dev and that neighbour has a vstp_details_pmt row for the VLAN in
    ''' commands(4). Any missing row gives False. The device number is concatenated into the SQL,
    ''' while names go through positional ? parameters, which OLE DB binds in the order they are
    ''' added.
    ''' </summary>
    Private Function findnextdevexistin_samevlan(ByVal stpintname As String, ByVal intdevnum As Integer) As Boolean
        Dim result As Boolean = False
        Dim tmpcmd As New OleDbCommand("select next_dev from interface_details_pmt where interface_name=? and dev_num=" & intdevnum, con)
        tmpcmd.Parameters.AddWithValue("?", If(stpintname, ""))
        Dim tmpreader As OleDbDataReader
        Dim tmpdevname As String
        tmpreader = tmpcmd.ExecuteReader
        If tmpreader.HasRows Then
            tmpreader.Read()
            ' Only the first matching row is used; further rows for the same interface name on
            ' this device are ignored.
            tmpdevname = tmpreader(0)
            Dim tmpcmd2 As New OleDbCommand("select dev_name from vstp_details_pmt where dev_name=? and vlan_id=?", con)
            tmpcmd2.Parameters.AddWithValue("?", If(tmpdevname, ""))
            ' The VLAN is the word at index 4 of the shared commands array, so the caller must
            ' have parsed a command of at least five words.
            tmpcmd2.Parameters.AddWithValue("?", If(commands(4), ""))
            Dim tmpreader2 As OleDbDataReader = tmpcmd2.ExecuteReader()
            If tmpreader2.HasRows Then
                result = True
            Else
                result = False
            End If
            tmpreader2.Close()

        End If
        tmpreader.Close()
        Return result
    End Function

    ''' <summary>
    ''' Formats a header plus one table row for the interface named in commands(3) on system_device.
    ''' It does not rebuild tempstp, so it reports whatever roles the last proctosel_desport run
    ''' left there.
    ''' </summary>
    Private Function functoret_spanningtree_interfacenamedet() As String
        Dim result As String
        Dim macaddress, procstring As String

        Dim tmpreader As OleDbDataReader
        Dim state, role, tmpintname As String
        Dim prtidentifier As Long
        Dim isroot, isdesig As Boolean
        state = ""
        role = ""
        procstring = "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        ' The local switch's own MAC fills the Designated bridge ID column for every port,
        ' whatever its role.
        macaddress = functofndmacadd(system_device)
        Dim tempcmd As New OleDbCommand("select * from tempstp where devname=? and ports=?", con)
        tempcmd.Parameters.AddWithValue("?", If(system_device, ""))
        tempcmd.Parameters.AddWithValue("?", If(commands(3), ""))
        tmpreader = tempcmd.ExecuteReader
        If tmpreader.HasRows Then
            tmpreader.Read()
            tmpintname = commands(3)
            ' The priority lookup uses the bare name, and the ".0" unit suffix is added only for
            ' display; for example, ge-0/0/1 is shown as ge-0/0/1.0.
            prtidentifier = findportpriority(tmpintname)
            tmpintname = commands(3) & ".0"
            ' Fields are read by position, so this depends on tempstp's column order: position 3
            ' is read as the root-port flag and position 4 as the designated flag. Root is tested
            ' first, so a row with both flags set shows as RP.
            isroot = tmpreader(3)
            isdesig = tmpreader(4)
            If isroot Then
                state = "RP"
                role = "FWD"
            ElseIf isdesig Then
                state = "DESG"
                role = "FWD"
            End If
            ' Each field is padded with Space(width - length) so that columns start at fixed
            ' offsets. A 10-character name gets 3 spaces to reach 13, and a priority of 128 gets 6
            ' spaces to reach 9. The priority appears twice, as Port ID and Designated port ID,
            ' and the cost is always 19. The value held in role goes under the State heading and
            ' the value in state goes under Role.
            procstring += tmpintname & Space(13 - Len(tmpintname)) & prtidentifier & Space(9 - Len(CStr(prtidentifier))) & prtidentifier & Space(20 - Len(CStr(prtidentifier))) & macaddress & Space(22 - Len(macaddress)) & "19" & Space(11 - Len("19")) & role & Space(7 - Len(role)) & state & vbCrLf
        Else
            ' With no tempstp row, the port received no role in the last computation, so it is
            ' printed as BLK/DIS with the same priority, MAC and cost columns.
            tmpintname = commands(3)
            prtidentifier = findportpriority(tmpintname)
            tmpintname = commands(3) & ".0"
            procstring += tmpintname & Space(13 - Len(tmpintname)) & prtidentifier & Space(9 - Len(CStr(prtidentifier))) & prtidentifier & Space(20 - Len(CStr(prtidentifier))) & macaddress & Space(22 - Len(macaddress)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
        End If
        tmpreader.Close()
        result = procstring
        Return result
    End Function
    ''' <summary>
    ''' Rebuilds tempstp and then returns one multi-line block per port of system_device. Ports that
    ''' received a role come first, followed by linked ports that did not.
    ''' </summary>
    Private Function functoret_spanningtree_interfacedet() As String
        Dim result As String
        Dim procstring, macaddress As String
        Dim devnum As Integer
        Dim tmpreader As OleDbDataReader
        Dim state, role As String
        Dim prtidentifier As Long
        Dim isroot, isdesig As Boolean
        state = ""
        role = ""
        ' LIKE takes the device name as its pattern, so a name without wildcard characters behaves
        ' as an exact match. devnum stays 0 when no device matches.
        Dim tmpcmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd.Parameters.AddWithValue("?", If(system_device, ""))
        tmpreader = tmpcmd.ExecuteReader
        If tmpreader.HasRows Then
            tmpreader.Read()
            devnum = tmpreader(0)
        End If
        tmpreader.Close()
        ' stpintarry grows with a spare trailing slot: each read fills the last element and then
        ' adds one. The filled entries are therefore 0 to UBound - 1, and an empty result leaves
        ' UBound at 0, so the later loop runs zero times.
        Dim stpintarry(0) As String
        ' Must run before tempstp is read below, because it deletes and recomputes every row for
        ' the current topology.
        proctosel_desport()
        procstring = "Spanning tree interface parameters for instance 0" & vbCrLf & vbCrLf
        macaddress = functofndmacadd(system_device)
        Dim tempcmd As New OleDbCommand("select * from tempstp where devname=?", con)
        tempcmd.Parameters.AddWithValue("?", If(system_device, ""))
        tmpreader = tempcmd.ExecuteReader
        Dim curintname As String
        ' Every tempstp row for this device is printed in the reader's order. Position 2 is read
        ' as the port name, 3 as the root flag and 4 as the designated flag.
        While tmpreader.Read
            curintname = tmpreader(2)
            prtidentifier = findportpriority(curintname)
            curintname = tmpreader(2) & ".0"
            isroot = tmpreader(3)
            isdesig = tmpreader(4)
            If isroot Then
                state = "Root Port"
                role = "Forwarding"
            ElseIf isdesig Then
                state = "Designated Port"
                role = "Forwarding"
            End If
            ' The Port state line shows the text held in role and the Port role line shows the
            ' text in state; the port ID, cost, link type and boundary lines are fixed apart from
            ' the priority.
            procstring += "Interface Name           : " & curintname & vbCrLf & "Port Identifier          : " & prtidentifier & vbCrLf & "Designated port ID       : " & prtidentifier & vbCrLf & "Port cost                : 19" & vbCrLf & "Port state               : " & role & vbCrLf & "Designated bridge ID     : " & macaddress & vbCrLf & "Port role                : " & state & vbCrLf & "Link type                : Pt-Pt/EDGE" & vbCrLf & "Boundary port            : NA" & vbCrLf
        End While
        tmpreader.Close()
        ' Interfaces whose next_dev is 'UA' are excluded, so only linked ports can appear in the
        ' blocking list.
        Dim tmpcmd2 As New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devnum & " and next_dev<>'UA'", con)
        tmpreader = tmpcmd2.ExecuteReader()
        While tmpreader.Read
            stpintarry(UBound(stpintarry)) = tmpreader(0)
            ReDim Preserve stpintarry(UBound(stpintarry) + 1)
        End While
        tmpreader.Close()

        For i1 As Integer = 0 To UBound(stpintarry) - 1
            Dim tempcmd3 As New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            tempcmd3.Parameters.AddWithValue("?", If(system_device, ""))
            tempcmd3.Parameters.AddWithValue("?", If(stpintarry(i1), ""))
            tmpreader = tempcmd3.ExecuteReader
            ' A linked port with no tempstp row is printed as Blocking with role Disabled. Ports
            ' already listed in the first pass fail this check and are not printed twice.
            If Not tmpreader.HasRows Then
                tmpreader.Read()
                curintname = stpintarry(i1)
                prtidentifier = findportpriority(curintname)
                curintname = stpintarry(i1) & ".0"
                procstring += vbCrLf & "Interface Name           : " & curintname & vbCrLf & "Port Identifier          : " & prtidentifier & vbCrLf & "Designated port ID       : " & prtidentifier & vbCrLf & "Port cost                : 19" & vbCrLf & "Port state               : Blocking" & vbCrLf & "Designated bridge ID     : " & macaddress & vbCrLf & "Port role                : Disabled" & vbCrLf & "Link type                : Pt-Pt/EDGE" & vbCrLf & "Boundary port            : NA" & vbCrLf
            End If
            tmpreader.Close()
        Next
        result = procstring
        Return result
    End Function

    ''' <summary>
    ''' Performs the same two passes as functoret_spanningtree_interfacedet but emits one padded
    ''' table row per port under a single header, using the RP/DESG/FWD and BLK/DIS abbreviations.
    ''' </summary>
    Private Function functoret_spanningtree_interfacebriefdet() As String
        Dim result, procstring, macaddress As String
        procstring = ""
        Dim devnum As Integer
        Dim tmpreader As OleDbDataReader
        Dim state, role As String
        Dim prtidentifier As Long
        Dim isroot, isdesig As Boolean
        state = ""
        role = ""
        Dim tmpcmd As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        tmpcmd.Parameters.AddWithValue("?", If(system_device, ""))
        tmpreader = tmpcmd.ExecuteReader
        If tmpreader.HasRows Then
            tmpreader.Read()
            devnum = tmpreader(0)
        End If
        tmpreader.Close()
        Dim stpintarry(0) As String
        proctosel_desport()
        procstring = "Spanning tree interface parameters for instance 0" & vbCrLf & vbCrLf
        procstring += "Interface    Port ID  Designated port ID  Designated bridge ID  Port Cost  State  Role" & vbCrLf
        macaddress = functofndmacadd(system_device)
        Dim tempcmd As New OleDbCommand("select * from tempstp where devname=?", con)
        tempcmd.Parameters.AddWithValue("?", If(system_device, ""))
        tmpreader = tempcmd.ExecuteReader
        Dim curintname As String
        While tmpreader.Read
            curintname = tmpreader(2)
            prtidentifier = findportpriority(curintname)
            curintname = tmpreader(2) & ".0"
            isroot = tmpreader(3)
            isdesig = tmpreader(4)
            If isroot Then
                state = "RP"
                role = "FWD"
            ElseIf isdesig Then
                state = "DESG"
                role = "FWD"
            End If
            ' Uses the same column widths as functoret_spanningtree_interfacenamedet, so rows from
            ' both commands line up under the identical header.
            procstring += curintname & Space(13 - Len(curintname)) & prtidentifier & Space(9 - Len(CStr(prtidentifier))) & prtidentifier & Space(20 - Len(CStr(prtidentifier))) & macaddress & Space(22 - Len(macaddress)) & "19" & Space(11 - Len("19")) & role & Space(7 - Len(role)) & state & vbCrLf
        End While
        tmpreader.Close()
        Dim tmpcmd2 As New OleDbCommand("select interface_name from interface_details_pmt where dev_num=" & devnum & " and next_dev<>'UA'", con)
        tmpreader = tmpcmd2.ExecuteReader()
        While tmpreader.Read
            stpintarry(UBound(stpintarry)) = tmpreader(0)
            ReDim Preserve stpintarry(UBound(stpintarry) + 1)
        End While
        tmpreader.Close()

        ' One query is run per linked interface, and each reader is closed before the next command
        ' runs on the shared connection.
        For i1 As Integer = 0 To UBound(stpintarry) - 1
            Dim tempcmd3 As New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            tempcmd3.Parameters.AddWithValue("?", If(system_device, ""))
            tempcmd3.Parameters.AddWithValue("?", If(stpintarry(i1), ""))
            tmpreader = tempcmd3.ExecuteReader
            If Not tmpreader.HasRows Then
                tmpreader.Read()
                curintname = stpintarry(i1)
                prtidentifier = findportpriority(curintname)
                curintname = stpintarry(i1) & ".0"
                procstring += curintname & Space(13 - Len(curintname)) & prtidentifier & Space(9 - Len(CStr(prtidentifier))) & prtidentifier & Space(20 - Len(CStr(prtidentifier))) & macaddress & Space(22 - Len(macaddress)) & "19" & Space(11 - Len("19")) & "BLK" & Space(7 - Len("BLK")) & "DIS" & vbCrLf
            End If
            tmpreader.Close()
        Next
        result = procstring
        Return result
    End Function
    ''' <summary>
    ''' Returns the first mac_addr stored for the device, or Nothing when the device has no row.
    ''' Callers order MACs with plain string comparison.
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String
        Dim macaddress As String
        Dim tmpcmd As New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        tmpcmd.Parameters.AddWithValue("?", If(tmpdevname, ""))
        Dim tmpreader As OleDbDataReader = tmpcmd.ExecuteReader()
        If tmpreader.HasRows Then
            tmpreader.Read()
            macaddress = tmpreader(0)
        End If
        tmpreader.Close()
        Return macaddress
    End Function

    ''' <summary>
    ''' Returns the configured priority of interface stpinterface. A missing row and a stored 0 both
    ''' give 128. The query always filters on system_device, so it gives priorities for the current
    ''' switch only.
    ''' </summary>
    Private Function findportpriority(ByVal stpinterface As String) As Long
        Dim portpriortiy As Long
        Dim tempcmd As New OleDbCommand("select port_priority from stp_interfacedet_pmt where int_name=? and dev_name=?", con)
        tempcmd.Parameters.AddWithValue("?", If(stpinterface, ""))
        tempcmd.Parameters.AddWithValue("?", If(system_device, ""))
        Dim stpreader As OleDbDataReader
        stpreader = tempcmd.ExecuteReader
        If stpreader.HasRows Then
            stpreader.Read()
            If stpreader(0) = 0 Then
                portpriortiy = 128
            Else
                portpriortiy = stpreader(0)
            End If
        Else
            portpriortiy = 128
        End If
        stpreader.Close()
        Return portpriortiy
    End Function

    ''' <summary>
    ''' Recomputes tempstp from scratch. Every linked port of the root switch becomes designated,
    ''' and each direct neighbour of the root gets root ports toward it. Links between two
    ''' neighbours are settled by insertupdatestptbl. For a device one hop beyond a neighbour, that
    ''' neighbour's facing port is marked designated. The far device gets a root port toward the
    ''' neighbour only if the neighbour wins on bridge priority, then MAC, among the far device's
    ''' links to root neighbours. If no root switch is found, the table is left empty.
    ''' </summary>
    Private Sub proctosel_desport()
        Dim rootswitch As String = ""
        Dim rootdevnum As Integer
        Dim ntnodedevnum As Integer
        Dim tmpintarry(0) As Long
        Dim tmpintmacaddarry(0) As String
        Dim exteminpri As Long
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim winmacadd As String
        Dim tmpflg As Boolean
        ' Clearing first makes the result depend only on the current interface data; otherwise
        ' rows from an earlier run would survive next to the new ones.
        Dim delcmd As New OleDbCommand("delete * from tempstp", con)
        delcmd.ExecuteNonQuery()
        ' functofind_rootswitch returns '#'-separated text. Its first field is taken as the root's
        ' name only when there are at least two fields; otherwise rootswitch stays empty and
        ' nothing is inserted.
        Dim tmpsarry() As String = Split(functofind_rootswitch(), "#")
        If UBound(tmpsarry) > 0 Then
            rootswitch = tmpsarry(0)
        End If
        rootdevnum = functofnddevid(rootswitch)
        If rootswitch <> "" Then
            Dim tmparry(0) As String
            Dim stpintreader As OleDbDataReader
            Dim tempcmd5 As New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & rootdevnum & " and next_dev<>'UA'", con)
            stpintreader = tempcmd5.ExecuteReader
            While stpintreader.Read
                ' tmparry collects the neighbour name of every linked root port using the
                ' spare-slot pattern. A neighbour reached over two links therefore appears twice
                ' and is processed twice.
                tmparry(UBound(tmparry)) = stpintreader(1)
                ' Each root port is stored with both rootswitch and desport set. True is
                ' concatenated into the SQL text, while the device and port names are bound as
                ' parameters.
                Dim inscmd As New OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", con)
                inscmd.Parameters.AddWithValue("?", rootswitch)
                inscmd.Parameters.AddWithValue("?", stpintreader(0).ToString())
                inscmd.ExecuteNonQuery()
                ReDim Preserve tmparry(UBound(tmparry) + 1)
            End While
            stpintreader.Close()

            Dim tempcmd4 As OleDbDataReader
            Dim nextdevreader As OleDbDataReader

            For i = 0 To UBound(tmparry) - 1
                ntnodedevnum = functofnddevid(tmparry(i))
                Dim tempcmd3 As New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & ntnodedevnum & " and next_dev<>'UA' order by next_dev", con)
                stpintreader = tempcmd3.ExecuteReader()
                While stpintreader.Read
                    tmpflg = False
                    ' A link from this neighbour back to the root becomes a root port on the
                    ' neighbour. If there are two such links, both are marked root.
                    If stpintreader(1) = rootswitch Then
                        Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        inscmd.Parameters.AddWithValue("?", If(tmparry(i), ""))
                        inscmd.Parameters.AddWithValue("?", stpintreader(0).ToString())
                        inscmd.ExecuteNonQuery()
                    Else
                        For j = 0 To UBound(tmparry) - 1
                            ' When the far end is another root neighbour, both ends are passed as
                            ' "device#port" strings, and insertupdatestptbl marks the stronger
                            ' bridge's end as designated. Exit For stops at the first match, and
                            ' tmpflg records that the link has been handled.
                            If stpintreader(1) = tmparry(j) Then
                                Dim devname1 As String = tmparry(i) & "#"
                                devname1 = devname1 & stpintreader(0)
                                Dim port1 As String = stpintreader(1) & "#"
                                port1 = port1 & stpintreader(2)
                                insertupdatestptbl(devname1, port1)
                                tmpflg = True
                                Exit For
                            End If
                        Next
                        If tmpflg = False Then
                            ' Otherwise the far end lies two hops from the root, and its own links
                            ' are read to find which root neighbours it reaches.
                            ntnodedevnum = functofnddevid(stpintreader(1))
                            Dim tmpcmd4 As New OleDbCommand("select interface_name,next_dev,next_interface_name from interface_details_pmt where dev_num=" & ntnodedevnum & " and next_dev<>'UA' order by next_dev", con)
                            ' ReDim without Preserve resets both arrays to one spare slot. They
                            ' stay parallel: index k holds one neighbour's priority and MAC.
                            ReDim tmpintarry(0)
                            ReDim tmpintmacaddarry(0)
                            nextdevreader = tmpcmd4.ExecuteReader
                            While nextdevreader.Read
                                ' The priorities and MACs are collected afresh for each far device,
                                ' so the minimum below covers only that device's root-neighbour
                                ' candidates.
                                For j = 0 To UBound(tmparry) - 1
                                    If nextdevreader(1) = tmparry(j) Then
                                        tmpintarry(UBound(tmpintarry)) = findswitchpriority(nextdevreader(1))
                                        ReDim Preserve tmpintarry(UBound(tmpintarry) + 1)
                                        tmpintmacaddarry(UBound(tmpintmacaddarry)) = functofndmacadd(nextdevreader(1))
                                        ReDim Preserve tmpintmacaddarry(UBound(tmpintmacaddarry) + 1)
                                        Exit For
                                    End If
                                Next
                                ' The far device's link back to the current neighbour marks the
                                ' neighbour's end, next_interface_name, as designated, stored
                                ' under the neighbour's name.
                                If nextdevreader(1) = tmparry(i) Then
                                    Dim tmpcmd6 As New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                                    tmpcmd6.Parameters.AddWithValue("?", nextdevreader(1).ToString())
                                    tmpcmd6.Parameters.AddWithValue("?", nextdevreader(2).ToString())
                                    tmpcmd6.ExecuteNonQuery()
                                End If
                            End While
                            nextdevreader.Close()
                            ' Takes a linear minimum over the filled entries; for example,
                            ' priorities 8192, 4096 and 32768 give 4096.
                            exteminpri = tmpintarry(0)
                            For k = 0 To UBound(tmpintarry) - 1
                                If tmpintarry(k) < exteminpri Then
                                    exteminpri = tmpintarry(k)
                                End If
                            Next
                            ' A minimum of 0 or of the default 32768 is treated as a tie on
                            ' priority, and the lowest MAC of the neighbours at that priority
                            ' decides instead.
                            If exteminpri = 0 Or exteminpri = 32768 Then
                                winmacadd = ""
                                For k = 0 To UBound(tmpintmacaddarry) - 1
                                    ' Only neighbours at the minimum priority compete, and the MAC
                                    ' that sorts first as a string wins. For example, with two
                                    ' candidates both at 32768, the smaller MAC string is chosen.
                                    If tmpintarry(k) = exteminpri And (winmacadd = "" Or tmpintmacaddarry(k) < winmacadd) Then
                                        winmacadd = tmpintmacaddarry(k)
                                    End If
                                Next
                                Dim maccmd As New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
                                maccmd.Parameters.AddWithValue("?", If(winmacadd, ""))
                                nextdevreader = maccmd.ExecuteReader()
                                If nextdevreader.HasRows Then
                                    nextdevreader.Read()
                                    ' The far device gets a root port only when the winning MAC
                                    ' belongs to the neighbour now being processed. Otherwise this
                                    ' pass inserts nothing for the far device, and the pass for
                                    ' the winning neighbour records it.
                                    If nextdevreader(0) = tmparry(i) Then
                                        ' Finds the far device's own interface facing this
                                        ' neighbour. The first such row supplies the port, which
                                        ' is stored as root under the far device's name,
                                        ' stpintreader(1).
                                        tempcmd5 = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & ntnodedevnum, con)
                                        tempcmd5.Parameters.AddWithValue("?", If(tmparry(i), ""))
                                        tempcmd4 = tempcmd5.ExecuteReader()
                                        If tempcmd4.HasRows Then
                                            tempcmd4.Read()
                                            Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                                            inscmd.Parameters.AddWithValue("?", stpintreader(1).ToString())
                                            inscmd.Parameters.AddWithValue("?", tempcmd4(0).ToString())
                                            inscmd.ExecuteNonQuery()
                                        End If
                                        tempcmd4.Close()
                                    End If
                                End If
                                nextdevreader.Close()
                            ElseIf functofinddevname(exteminpri) = tmparry(i) Then
                                tempcmd5 = New OleDbCommand("select interface_name,next_interface_name from interface_details_pmt where next_dev=? and dev_num=" & ntnodedevnum, con)
                                tempcmd5.Parameters.AddWithValue("?", If(tmparry(i), ""))
                                nextdevreader = tempcmd5.ExecuteReader()
                                If nextdevreader.HasRows Then
                                    nextdevreader.Read()
                                    Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                                    inscmd.Parameters.AddWithValue("?", stpintreader(1).ToString())
                                    inscmd.Parameters.AddWithValue("?", nextdevreader(0).ToString())
                                    inscmd.ExecuteNonQuery()
                                End If
                                nextdevreader.Close()
                            End If

                        End If
                    End If
                End While
                stpintreader.Close()
            Next

        End If

    End Sub

    ''' <summary>
    ''' Returns the first dev_name in stp_details_pmt with the given bridge_priority, or Nothing
    ''' when none matches. The number is concatenated into the SQL text.
    ''' </summary>
    Private Function functofinddevname(ByVal priority As Long) As String
        Dim returndev As String
        Dim devcmd5 As New OleDbCommand("select dev_name from stp_details_pmt where bridge_priority=" & CStr(priority), con)
        Dim devreader As OleDbDataReader
        devreader = devcmd5.ExecuteReader

        If devreader.HasRows Then
            devreader.Read()
            returndev = devreader(0)
        End If
        devreader.Close()
        Return returndev
    End Function
    ''' <summary>
    ''' Returns a device's bridge priority, defaulting to 32768 when stp_details_pmt has no row for
    ''' it. insertupdatestptbl uses the same default.
    ''' </summary>
    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim nxtswitchpriortiy As Long
        Dim devcmd5 As New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        devcmd5.Parameters.AddWithValue("?", If(tmpdevname, ""))
        Dim devreader As OleDbDataReader
        devreader = devcmd5.ExecuteReader
        If devreader.HasRows Then
            devreader.Read()
            nxtswitchpriortiy = devreader(0)
        Else
            nxtswitchpriortiy = 32768

        End If
        devreader.Close()
        Return nxtswitchpriortiy
    End Function
    ''' <summary>
    ''' Decides which end of a link between two root neighbours is designated. s1 and s2 are
    ''' "device#port" pairs, and both must contain '#' because index 1 of each split is read. The
    ''' lower bridge priority wins. On equal priority the lower MAC string wins, and when the MACs
    ''' are also equal the second end wins.
    ''' </summary>
    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)
        Dim tmparry1() As String = Split(s1, "#")
        Dim tmparry2() As String = Split(s2, "#")
        Dim devname1 As String = tmparry1(0)
        Dim devname1port As String = tmparry1(1)
        Dim devname2 As String = tmparry2(0)
        Dim devname2port As String = tmparry2(1)
        ' A device with no stp_details_pmt row counts as the default priority 32768.
        Dim priority1 As Long = 32768, priority2 As Long = 32768
        Dim devcmd5 As New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        devcmd5.Parameters.AddWithValue("?", devname1)
        Dim devreader As OleDbDataReader
        devreader = devcmd5.ExecuteReader
        If devreader.HasRows Then
            devreader.Read()
            priority1 = CLng(devreader(0))
        End If
        devreader.Close()
        devcmd5 = New OleDbCommand("select bridge_priority from stp_details_pmt where dev_name=?", con)
        devcmd5.Parameters.AddWithValue("?", devname2)
        devreader = devcmd5.ExecuteReader
        If devreader.HasRows Then
            devreader.Read()
            priority2 = CLng(devreader(0))
        End If
        devreader.Close()
        ' Example: priorities 4096 and 32768 mark devname1's port designated, while 32768 and
        ' 32768 fall through to the MAC comparison.
        If priority1 < priority2 Then
            ' Deleting before inserting keeps a single row for the port when the same link is met
            ' again from the other neighbour's pass.
            Dim delcmd As New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            delcmd.Parameters.AddWithValue("?", devname1)
            delcmd.Parameters.AddWithValue("?", devname1port)
            delcmd.ExecuteNonQuery()
            Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            inscmd.Parameters.AddWithValue("?", devname1)
            inscmd.Parameters.AddWithValue("?", devname1port)
            inscmd.ExecuteNonQuery()
            Exit Sub
        ElseIf priority2 < priority1 Then
            Dim delcmd As New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            delcmd.Parameters.AddWithValue("?", devname2)
            delcmd.Parameters.AddWithValue("?", devname2port)
            delcmd.ExecuteNonQuery()
            Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            inscmd.Parameters.AddWithValue("?", devname2)
            inscmd.Parameters.AddWithValue("?", devname2port)
            inscmd.ExecuteNonQuery()
            Exit Sub
        ElseIf priority1 = priority2 Then
            Dim macaddress1, macaddress2 As String
            macaddress1 = functofndmacadd(devname1)
            macaddress2 = functofndmacadd(devname2)
            ' The comparison is a strict less-than, so equal MAC strings fall to the Else branch
            ' and devname2's port is chosen.
            If macaddress1 < macaddress2 Then
                Dim delcmd As New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                delcmd.Parameters.AddWithValue("?", devname1)
                delcmd.Parameters.AddWithValue("?", devname1port)
                delcmd.ExecuteNonQuery()
                Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                inscmd.Parameters.AddWithValue("?", devname1)
                inscmd.Parameters.AddWithValue("?", devname1port)
                inscmd.ExecuteNonQuery()
                Exit Sub
            Else
                Dim delcmd As New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                delcmd.Parameters.AddWithValue("?", devname2)
                delcmd.Parameters.AddWithValue("?", devname2port)
                delcmd.ExecuteNonQuery()
                Dim inscmd As New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                inscmd.Parameters.AddWithValue("?", devname2)
                inscmd.Parameters.AddWithValue("?", devname2port)
                inscmd.ExecuteNonQuery()
            End If
        End If
    End Sub

End Class
