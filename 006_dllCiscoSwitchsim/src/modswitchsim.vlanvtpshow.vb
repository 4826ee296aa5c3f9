' Builds the text of simulated switch show outputs (VLAN membership, the VLAN list with member
' ports, the MAC address table, command history, the flash listing and the banner) and leaves each
' result in the shared buffer1 string. Most values come from the per-device variables table
' swvblestbl, where each row is one Config_Variable and each device has its own column named after
' it, so the code finds the column matching deviceused and reads that cell. disp_switch_vlandet
' chains functoret_switchdevind, functoret_trunkmode and disp_defvlandet, then picks one of three
' mode-specific builders by VTP mode. The client and server builders consult
' vtpdomainpassmodecheck, which follows neighbour links to compare VTP domain, password and trunk
' state.
Imports System.Data.OleDb
Partial Module modswitchsim

    Private Sub disp_switch_vlanmembershipdet()
        Dim tdf As Integer = 0
        Dim strvar As String 'VAR
        Dim j As Integer
        Dim tableDtl As DataTable
        Dim strfa As String
        Dim strbuf As String
        ' One VLAN number per port; tdf is the port number minus one, and only indexes 0 to 11 are
        ' printed. A port with no variable row keeps 0.
        Dim arrp(15) As Integer
        Dim dbreader As OleDbDataReader
        Dim vl_val As Integer
        Dim vl_name As String

        strfa = "Port      VLAN    Membership Type"
        strbuf = strfa
        strfa = "-------------------------------"
        strbuf = strbuf & vbCrLf & strfa
        j = 1
        tableDtl = New DataTable


        vl_val = 0

        ' tdf and j advance together, so arrp(tdf) always belongs to port j.
        Do While j <= 12 'no_of_ports
            strfa = "FastEthernet0/" & j & "_vlan"
            Dim sqlDtlAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strfa & "' ", Connection)
            sqlDtlAdapter.Fill(tableDtl)


            For Each rowDtl As DataRow In tableDtl.Rows
                For Each colDtl As DataColumn In tableDtl.Columns
                    ' Column names are compared as text, so the device column matches regardless
                    ' of letter case.
                    If StrComp(colDtl.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        arrp(tdf) = rowDtl(colDtl)
                        Dim sqlcmd1 As New OleDbCommand("select * from vlan_info where vlan_num = " & arrp(tdf), Connection)
                        dbreader = sqlcmd1.ExecuteReader

                        If dbreader.HasRows Then
                            dbreader.Read()
                            vl_val = CInt(dbreader(0))
                            vl_name = (dbreader(1))
                        End If
                        dbreader.Close()
                    Else
                        ' outfalf sits just before the column Next, so a non-matching column only
                        ' moves on to the next column.
                        GoTo outfalf
                    End If
                    ' A port keeps its VLAN only when vlan_info returned a matching vlan_num.
                    ' Example: cell 10 with a vlan_info row 10 gives vl_val 10 and prints 10; cell
                    ' 20 with no row while vl_val is still 0 prints 1. vl_val is not reset per
                    ' port, so it carries over from earlier ports.
                    If arrp(tdf) = Val(vl_val) Then
                        arrp(tdf) = vl_val
                        GoTo out1falf
                    End If
                    arrp(tdf) = 1
                    GoTo out1falf
outfalf:
                Next
                ' Only the first row is examined before leaving both loops.
                GoTo out1falf
            Next


out1falf:
            tdf = tdf + 1
            ' The same DataTable is refilled for each port, so its rows are cleared to keep the
            ' next Fill from adding to the old ones.
            tableDtl.Rows.Clear()
            j = j + 1
        Loop

        For j = 1 To 12 'no_of_ports
            ' Fixed-width columns of 10 characters. Example: port 3 in VLAN 10 gives "3", nine
            ' spaces, "10", eight spaces, then "Static".
            strvar = j & Space(10 - Len(CStr(j))) & arrp(j - 1) & Space(10 - Len(CStr(arrp(j - 1)))) & "Static"
            strbuf = strbuf & vbCrLf & strvar

        Next
        ' Replaces buffer1 rather than appending to it.
        buffer1 = strbuf & vbCrLf
    End Sub

    Private Sub disp_switch_vlandet()
        Dim strvar As String
        Dim varstr_normal As String = ""
        Dim varstr_to_man As String = ""
        Dim varstr_to_cli As String = ""

        Dim arrstr(11) As String
        Dim dev_staf As String = ""

        ' Device index used by the builders to pick vlan_info rows by ref_dev.
        Dim dev_ind As Integer = functoret_switchdevind()

        ' StrComp here is binary, so only the exact lowercase words "transparent", "server" and
        ' "client" select a builder. Any other mode leaves all three strings empty, and the output
        ' is the default VLAN block followed by blank lines.
        strvar = findvtpmode(deviceused)
        ' Trunk mode per port, index 0 to 11 for ports 1 to 12, so disp_defvlandet can leave trunk
        ' ports out of VLAN 1.
        arrstr = functoret_trunkmode()
        dev_staf = disp_defvlandet(arrstr)


        If StrComp(strvar, "transparent") = 0 Then
            varstr_normal = functoret_vlantransmode(dev_ind)
        ElseIf StrComp(strvar, "server") = 0 Then
            varstr_to_man = functoret_vlanservmode(dev_ind)
        ElseIf StrComp(strvar, "client") = 0 Then
            varstr_to_cli = functoret_vlanclientmode(dev_ind)
        End If

        ' Two of the three mode strings are always empty, so they add only line breaks.
        dev_staf = dev_staf & vbCrLf & varstr_normal & vbCrLf & varstr_to_man & vbCrLf & varstr_to_cli


        buffer1 = dev_staf & vbCrLf
    End Sub

    ''' <summary>
    ''' Lists every vlan_info row, but only when vtpdomainpassmodecheck succeeds; otherwise returns
    ''' just a line break. backref is never filled here, so the Ports column stays empty.
    ''' </summary>
    Private Function functoret_vlanclientmode(ByVal dev_ind As Integer) As String

        Dim strvar As String 'VAR
        Dim dbreader As OleDbDataReader
        Dim vlan_val As Integer
        Dim vlan_name As String
        Dim strndf As String

        Dim backref As String

        strndf = ""

        backref = ""

        If (vtpdomainpassmodecheck()) Then
            Dim sqlcmd1 As New OleDbCommand("select * from vlan_info", Connection)
            dbreader = sqlcmd1.ExecuteReader

            Do While dbreader.Read()
                vlan_val = dbreader(0)
                vlan_name = dbreader(1)
                ' Row layout: VLAN number padded to 6 characters, name padded to 36, then the
                ' status. Example: VLAN 10 named "sales" gives "10", four spaces, "sales", 31
                ' spaces, "active  ". Names are expected to fit within 36 characters, since Space
                ' needs a non-negative count.
                strndf = strndf & vbCrLf & vlan_val & Space(6 - Len(CStr(vlan_val))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & backref & vbCrLf
                backref = ""
            Loop
            dbreader.Close()

        End If

        strvar = strndf & vbCrLf

        functoret_vlanclientmode = strvar
    End Function

    ''' <summary>
    ''' First lists the VLANs whose ref_dev is this device, each with the ports 1 to 12 whose _vlan
    ''' cell equals that VLAN. Then, if vtpdomainpassmodecheck succeeds, appends VLANs owned by
    ''' other devices with an empty port list.
    ''' </summary>
    Private Function functoret_vlanservmode(ByVal dev_ind As Integer) As String

        Dim strvar As String 'VAR
        Dim dbreader As OleDbDataReader
        Dim vlan_val As Integer
        Dim vlan_name As String
        Dim strndf As String = ""

        Dim backref As String
        ' k counts ports added and drives line wrapping. It starts at 0 and is not reset between
        ' VLANs, so the wrap position follows the running count across all listed VLANs.
        Dim k As Integer
        Dim tabledatbs As New DataTable

        Dim j As Integer
        Dim strport As String
        backref = ""

        ' This reader stays open while the adapters below run more queries on the same Connection.
        Dim sqlcmd1 As New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind, Connection)
        dbreader = sqlcmd1.ExecuteReader

        Do While dbreader.Read()
            vlan_val = dbreader(0)
            vlan_name = dbreader(1)

            j = 1

            Do While j <= 12 'no_of_ports
                strport = "FastEthernet0/" & j & "_vlan"
                Dim sqlbsAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strport & "' ", Connection)
                sqlbsAdapter.Fill(tabledatbs)


                For Each rowDtl As DataRow In tabledatbs.Rows
                    For Each colDtl As DataColumn In tabledatbs.Columns
                        If StrComp(colDtl.ColumnName, deviceused, CompareMethod.Text) = 0 Then


                            ' A port whose cell differs from the current VLAN is skipped, and only
                            ' the first row of the variable is looked at.
                            If CInt(rowDtl(colDtl)) <> vlan_val Then
                                GoTo out1falfy
                            End If

                            ' With k starting at 0, the wrap fires at k = 5, 9, 13 and so on. The
                            ' sixth port added starts a new line indented by 50 spaces so it lines
                            ' up under Ports, and the earlier ports stay inline.
                            If k Mod 4 = 1 And k > 4 Then
                                backref = backref & "," & vbCrLf & Space(50) & "fa0/" & j
                            Else
                                backref = backref & ",fa0/" & j
                            End If
                            k = k + 1
                            GoTo out1falfy
                        End If
                    Next
                    GoTo out1falfy
                Next

out1falfy:
                j = j + 1
                tabledatbs.Rows.Clear()

            Loop

            If backref = "" Then
            Else
                ' Drops the leading comma added by the first port. For example, ",fa0/1,fa0/2"
                ' becomes "fa0/1,fa0/2".
                backref = Microsoft.VisualBasic.Right(backref, Len(backref) - 1)
            End If
            strndf = strndf & vbCrLf & vlan_val & Space(6 - Len(CStr(vlan_val))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & backref & vbCrLf


            backref = ""
        Loop
        dbreader.Close()

        If (vtpdomainpassmodecheck()) Then
            ' VLANs from other devices are listed without ports, because backref is empty at this
            ' point.
            Dim sqlcmd1asd As New OleDbCommand("select * from vlan_info where ref_dev<>" & dev_ind, Connection)
            dbreader = sqlcmd1asd.ExecuteReader

            Do While dbreader.Read()
                vlan_val = dbreader(0)
                vlan_name = dbreader(1)

                strndf = strndf & vbCrLf & vlan_val & Space(6 - Len(CStr(vlan_val))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & backref & vbCrLf
                backref = ""
            Loop
        End If

        dbreader.Close()

        strvar = strndf & vbCrLf

        functoret_vlanservmode = strvar
    End Function

    ''' <summary>
    ''' Returns True when this switch and a neighbour agree on VTP domain and password and the
    ''' linking interfaces are in trunk mode. Neighbours come from joining the device table to the
    ''' interface table on dev_no = ref, excluding next_hop_devname 'UA'. Only neighbours whose
    ''' fetch_deviceid is 2 are considered. If such a neighbour is in transparent mode, the
    ''' comparison is made against the device one hop beyond it instead.
    ''' </summary>
    Private Function vtpdomainpassmodecheck() As Boolean
        Dim vtpmn, vtpdomain, vtppass, trunk_oper, trunk_oper_trans As String
        Dim trunk_op_trans_mode, trunk_op_trans_dom, trunk_op_trans_pass As String

        Dim vtpmnn, vtpdomainn, vtppassn, trunk_oper_transn As String
        Dim vldev, vlintrknme As String
        Dim vblnew, vblknew, trunksf, trunksfname As String
        Dim dbreader As OleDbDataReader

        trunksfname = ""

        trunksf = ""

        vblnew = ""

        vldev = ""
        vlintrknme = ""

        vblknew = ""

        trunksfname = ""
        trunksf = ""
        trunk_oper_transn = ""
        trunk_op_trans_dom = ""
        trunk_op_trans_pass = ""


        vtpmn = ""
        vtpdomain = ""
        vtppass = ""
        trunk_oper = ""

        vtpmnn = ""
        vtpdomainn = ""
        vtppassn = ""
        trunk_oper_trans = ""

        vtpmn = fetch_vtpmode(deviceused)
        vtpdomain = fetch_vtpdomainname(deviceused)
        vtppass = fetch_vtppass(deviceused)
        'begin looping thr the table
        Dim sqlcmd As New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
        sqlcmd.Parameters.AddWithValue("?", If(deviceused, ""))

        dbreader = sqlcmd.ExecuteReader

        Do While dbreader.Read()

            vlintrknme = CStr(dbreader(0))
            vldev = CStr(dbreader(1))

            Dim varst As String = CStr(dbreader(2))
            vblnew = vlintrknme & "_trunk_opmode"
            vblknew = varst & "_trunk_opmode"
            ' Each matching neighbour overwrites the previous values, so only the last one in
            ' reader order counts. With no neighbour of id 2, the trunk strings stay empty and the
            ' function returns False.
            If (fetch_deviceid(vldev) = 2) Then
                vtpmnn = fetch_vtpmode(vldev)
                vtpdomainn = fetch_vtpdomainname(vldev)
                vtppassn = fetch_vtppass(vldev)
                trunk_oper_transn = fetch_trunkmode(vldev, vblknew)
                trunk_oper = fetch_trunkmode(deviceused, vblnew)
            End If

        Loop

        dbreader.Close()
        ' A transparent neighbour relays VTP, so this looks past it at that neighbour's own links
        ' and takes the domain, password and trunk mode of the far device.
        If StrComp(vtpmnn, "transparent") = 0 Then
            Dim sqlcmdtrans As New OleDbCommand("SELECT int_name,next_hop_devname,next_hop_intname,next_hopip FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and next_hop_devname <>'UA'", Connection)
            sqlcmdtrans.Parameters.AddWithValue("?", If(vldev, ""))
            dbreader = sqlcmdtrans.ExecuteReader
            Do While dbreader.Read()
                Dim trnkfs As String = CStr(dbreader(0))
                trunksf = CStr(dbreader(1))
                trunksfname = CStr(dbreader(2))
                trunk_op_trans_mode = trunksfname & "_trunk_opmode"
                If (fetch_deviceid(trunksf) = 2) Then
                    fetch_vtpmode(vldev)
                    trunk_op_trans_dom = fetch_vtpdomainname(trunksf)
                    trunk_op_trans_pass = fetch_vtppass(trunksf)
                    trunk_oper_trans = fetch_trunkmode(trunksf, trunk_op_trans_mode)
                End If
            Loop
            dbreader.Close()
        End If
        If StrComp(vtpmnn, "transparent") = 0 Then
            ' All three links must be "trunk". Example: local domain "lab" and password "p", a
            ' transparent neighbour, and a far switch with "lab" and "p" and trunk on every hop
            ' gives True. Any mismatch gives False.
            If StrComp(vtpdomain, trunk_op_trans_dom) = 0 And StrComp(vtppass, trunk_op_trans_pass) = 0 And (StrComp(trunk_oper, "trunk") = 0 And StrComp(trunk_oper_trans, "trunk") = 0 And StrComp(trunk_oper_transn, "trunk") = 0) Then
                vtpdomainpassmodecheck = True
            Else
                vtpdomainpassmodecheck = False
            End If
        Else
            If StrComp(vtpdomain, vtpdomainn) = 0 And StrComp(vtppass, vtppassn) = 0 And (StrComp(trunk_oper_transn, "trunk") = 0 And StrComp(trunk_oper, "trunk") = 0) Then
                vtpdomainpassmodecheck = True
            Else
                vtpdomainpassmodecheck = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the vtp_mode cell for the device column named devname, or "" when there is no row or
    ''' column. The name match is case-sensitive here. Exit For leaves only the column loop, so with
    ''' several rows the last one wins.
    ''' </summary>
    Private Function fetch_vtpmode(ByVal devname As String) As String
        Dim strvar As String 'VAR
        Dim tableDtl As DataTable
        Dim str3 As String
        Dim str1 As String

        str1 = ""
        tableDtl = New DataTable
        Dim sqlDtlAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'vtp_mode' ", Connection)
        sqlDtlAdapter.Fill(tableDtl)

        For Each rowDtl As DataRow In tableDtl.Rows
            For Each colDtl As DataColumn In tableDtl.Columns
                If StrComp(colDtl.ColumnName, devname) = 0 Then
                    str3 = rowDtl(colDtl)
                    str1 = str3
                    Exit For
                End If
            Next
        Next
        strvar = str1
        Return strvar
    End Function

    ''' <summary>
    ''' Returns the cell of variable trunken in the column named strdevname, matched without regard
    ''' to case, or "" if absent. The variable name is passed as a parameter instead of being
    ''' spliced into the SQL.
    ''' </summary>
    Private Function fetch_trunkmode(ByVal strdevname As String, ByVal trunken As String) As String
        Dim strvar As String
        Dim tableDtl As DataTable
        Dim str1 As String
        Dim str3 As String

        str1 = ""

        tableDtl = New DataTable
        Dim sqlDtlAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = ? ", Connection)
        sqlDtlAdapter.SelectCommand.Parameters.AddWithValue("?", If(trunken, ""))
        sqlDtlAdapter.Fill(tableDtl)

        For Each rowDtl As DataRow In tableDtl.Rows
            For Each colDtl As DataColumn In tableDtl.Columns
                If StrComp(colDtl.ColumnName, strdevname, CompareMethod.Text) = 0 Then
                    str3 = rowDtl(colDtl)
                    str1 = str3
                    GoTo out
                End If
            Next
            ' Only the first returned row is examined.
            GoTo out
        Next
out:
        strvar = str1
        Return strvar
    End Function

    ''' <summary>
    ''' Same port scan as the first part of functoret_vlanservmode, limited to VLANs whose ref_dev
    ''' is this device, with an extra blank line after each VLAN and no VTP check.
    ''' </summary>
    Private Function functoret_vlantransmode(ByVal dev_ind As Integer) As String

        Dim strvar As String 'VAR
        Dim dbreader As OleDbDataReader
        Dim vlan_val As Integer
        Dim vlan_name As String
        Dim strndf As String = ""

        Dim backref As String
        ' k is not reset per VLAN, so wrapping follows the running count of ports across all
        ' VLANs, as in the server builder.
        Dim k As Integer
        Dim tabledatbs As New DataTable


        Dim j As Integer
        Dim strport As String
        backref = ""

        Dim sqlcmd1 As New OleDbCommand("select * from vlan_info where ref_dev = " & dev_ind, Connection)
        dbreader = sqlcmd1.ExecuteReader

        Do While dbreader.Read()
            vlan_val = dbreader(0)
            vlan_name = dbreader(1)

            j = 1

            Do While j <= 12 'no_of_ports
                strport = "FastEthernet0/" & j & "_vlan"
                Dim sqlbsAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & strport & "' ", Connection)
                sqlbsAdapter.Fill(tabledatbs)


                For Each rowDtl As DataRow In tabledatbs.Rows
                    For Each colDtl As DataColumn In tabledatbs.Columns
                        If StrComp(colDtl.ColumnName, deviceused, CompareMethod.Text) = 0 Then


                            If CInt(rowDtl(colDtl)) <> vlan_val Then
                                GoTo out1falfy
                            End If

                            If k Mod 4 = 1 And k > 4 Then
                                backref = backref & "," & vbCrLf & Space(50) & "fa0/" & j
                            Else
                                backref = backref & ",fa0/" & j
                            End If
                            k = k + 1
                            GoTo out1falfy
                        End If
                    Next
                    GoTo out1falfy
                Next

out1falfy:
                j = j + 1
                tabledatbs.Rows.Clear()

            Loop


            If backref = "" Then
            Else
                backref = Microsoft.VisualBasic.Right(backref, Len(backref) - 1)
            End If
            strndf = strndf & vbCrLf & vlan_val & Space(6 - Len(CStr(vlan_val))) & vlan_name & Space(36 - Len(vlan_name)) & "active  " & backref & vbCrLf

            strndf = strndf & vbCrLf

            backref = ""

        Loop
        dbreader.Close()

        strvar = strndf

        functoret_vlantransmode = strvar
    End Function

    ''' <summary>
    ''' Builds the table header and the VLAN 1 line, listing ports whose _vlan cell is 1 and whose
    ''' trunk mode, trmode(i) with i = j - 1, is not "trunk". A port without a trunk row has Nothing
    ''' there, which StrComp treats as an empty string, so that port counts as non-trunk.
    ''' </summary>
    Private Function disp_defvlandet(ByVal trmode() As String) As String

        Dim strvar, strfa As String
        Dim backref As String = ""
        Dim tabledtla As DataTable
        Dim i, j As Integer
        i = 0

        tabledtla = New DataTable
        strfa = "VLAN  NAME    " & Space(28) & "Status  Ports"
        strfa = strfa & vbCrLf & "----------------------------------------------------------------------------------------------"
        j = 1
        Do While j <= 12 'no_of_ports
            ' Writes the module-level int_port, so after the call it holds the variable name for
            ' port 12.
            int_port = "FastEthernet0/" & j & "_vlan"
            Dim sqlDtlAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & int_port & "' ", Connection)
            sqlDtlAdapter.Fill(tabledtla)

            For Each rowDtl As DataRow In tabledtla.Rows
                For Each colDtl As DataColumn In tabledtla.Columns
                    If StrComp(colDtl.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        If rowDtl(colDtl) = 1 And StrComp(trmode(i), "trunk") <> 0 Then
                            ' Wrapping here follows the port number, not a count. Ports 5 and 9
                            ' start new lines when they are included. Example: ports 1 to 12 all
                            ' access in VLAN 1 print as three lines of four ports each.
                            If j Mod 4 = 1 And j > 4 Then
                                backref = backref & "," & vbCrLf & Space(50) & "fa0/" & j
                            Else
                                backref = backref & ",fa0/" & j
                            End If
                        Else
                            GoTo out
                        End If
                        GoTo out1
                    End If
                Next
                GoTo out
            Next

' Both labels mark the same spot: out1 after a port was added, out when it was skipped or the row
' lacked the device column.
out1:
out:
            i = i + 1
            tabledtla.Rows.Clear()
            j = j + 1
        Loop

        If backref = "" Then
        Else
            backref = Microsoft.VisualBasic.Right(backref, Len(backref) - 1)
        End If
        ' VLAN 1 is always printed as "default" and "active", even when no ports qualify.
        strfa = strfa & vbCrLf & "1     default " & Space(28) & "active  " & backref & vbCrLf
        strfa = strfa & vbCrLf

        strvar = strfa
        disp_defvlandet = strvar
    End Function

    ''' <summary>
    ''' Returns 12 trunk operating modes, index j - 1 for FastEthernet0/j, taken from the first
    ''' row's device column. Ports without a row keep Nothing.
    ''' </summary>
    Private Function functoret_trunkmode() As String()


        Dim i As Integer = 0
        Dim trunken As String = ""
        Dim tabledtlb As DataTable
        Dim strbck(11) As String

        Dim j As Integer
        tabledtlb = New DataTable


        j = 1
        Do While j <= 12 'no_of_ports
            trunken = "FastEthernet0/" & j & "_trunk_opmode"
            Dim sqlDtlAdapterf As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & trunken & "' ", Connection)
            sqlDtlAdapterf.Fill(tabledtlb)

            For Each rowDtlf As DataRow In tabledtlb.Rows
                For Each colDtlf As DataColumn In tabledtlb.Columns
                    If StrComp(colDtlf.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                        strbck(i) = rowDtlf(colDtlf)
                        GoTo out2
                    End If
                Next
                GoTo out2
            Next
out2:
            i = i + 1
            tabledtlb.Rows.Clear()
            j = j + 1
        Loop

        functoret_trunkmode = strbck
    End Function

    ''' <summary>
    ''' Looks up dev_no in SwitchDeviceTable by deviceused; if absent, falls back to the first
    ''' column of the device table matching Device_Name. Returns 0 when neither has a row.
    ''' </summary>
    Private Function functoret_switchdevind() As Integer
        Dim dev_ind As Integer

        Dim cmd As New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader As OleDbDataReader = cmd.ExecuteReader

        If reader.HasRows = True Then
            reader.Read()
            dev_ind = reader(0)
        Else
            Dim sqlcmd1 As New OleDbCommand("select * from device where Device_Name = ?", Connection)
            sqlcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            ' The first reader is closed before the variable is reused for the fallback query; the
            ' final Close handles whichever reader is current.
            reader.Close()
            reader = sqlcmd1.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                dev_ind = reader(0)
            End If
        End If
        reader.Close()

        functoret_switchdevind = dev_ind
    End Function

    ''' <summary>
    ''' Prints every mac_addr row, using columns 0 to 3 as VLAN, address, type and ports padded to
    ''' 8, 18 and 8 characters, followed by a total taken from a second count query.
    ''' </summary>
    Private Sub disp_switch_macaddtbldet()
        Dim strvar, strfa As String
        Dim strbuf As String
        Dim f1 As Integer

        f1 = FreeFile()

        strfa = "MAC Address Table"
        strbuf = strfa
        strfa = "-----------------------------------------"
        strbuf = strbuf & vbCrLf & strfa
        strfa = "Vlan    Mac Address       Type    Ports"
        strbuf = strbuf & vbCrLf & strfa
        strfa = "-----------------------------------------"
        strbuf = strbuf & vbCrLf & strfa

        Dim vlan_valu As Integer
        Dim maoth, mactype, ports As String
        Dim vlantl As Integer
        Dim cmd As New OleDbCommand("select * from mac_addr", Connection)
        Dim reader As OleDbDataReader = cmd.ExecuteReader()

        While reader.Read()
            vlan_valu = reader(0)
            maoth = reader(1)
            mactype = reader(2)
            ports = reader(3)
            strvar = vlan_valu & Space(8 - Len(CStr(vlan_valu))) & maoth & Space(18 - Len(maoth)) & mactype & Space(8 - Len(mactype)) & ports
            strbuf = strbuf & vbCrLf & strvar
        End While
        reader.Close()

        ' count(mac_addr) counts rows with a non-null mac_addr, so it can differ from the number
        ' of lines printed above.
        Dim cmd1 As New OleDbCommand("select count(mac_addr) from mac_addr", Connection)
        Dim reader1 As OleDbDataReader = cmd1.ExecuteReader()

        reader1.Read()
        vlantl = reader1(0)
        reader1.Close()

        strvar = "Total Mac Addresses for this criterion:" & vlantl
        strbuf = strbuf & vbCrLf & strvar
        buffer1 = strbuf & vbCrLf
    End Sub

    ''' <summary>
    ''' Appends each non-empty CommandHistory entry from index 1 to the upper bound onto buffer1.
    ''' Unlike the other display routines it appends instead of replacing, and index 0 is not shown.
    ''' </summary>
    Private Sub proctodisp_historycomand()
        Dim sizerr As Integer
        Dim i As Integer
        sizerr = UBound(CommandHistory)
        i = 1
        Do While i <= UBound(CommandHistory)
            If CommandHistory(i) = "" Then
            Else
                buffer1 = buffer1 & CommandHistory(i) & vbCrLf
            End If
            i = i + 1
        Loop
    End Sub

    Private Sub disp_switchflashdet()
        Dim strline As String

        ' Fixed flash listing text, built without any database query.
        strline = "Directory of flash:/" & vbCrLf & _
"1  -rwx     10064696   Mar 11 1993 00:02:59  c2960S-24PS-L-quavodex_1.bin" & vbCrLf & _
"2  -rwx         720    Mar 01 1993 00:04:00  cert.dat" & vbCrLf & _
"26881213 bytes total (16815797 bytes free)" & vbCrLf
        buffer1 = strline
    End Sub

    ''' <summary>
    ''' Shows the banner cell of the current device from the first banner row. The text after the
    ''' prefix is empty when no row or matching column exists.
    ''' </summary>
    Private Sub disp_switchbanner()
        Dim bodytxt, str1 As String
        Dim tableDtl As DataTable

        bodytxt = ""
        tableDtl = New DataTable
        Dim sqlDtlAdapter As New OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = 'banner' ", Connection)
        sqlDtlAdapter.Fill(tableDtl)

        For Each rowDtl As DataRow In tableDtl.Rows
            For Each colDtl As DataColumn In tableDtl.Columns
                If StrComp(colDtl.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    bodytxt = rowDtl(colDtl)
                    GoTo out6
                End If
            Next
            GoTo out6
        Next
out6:
        str1 = "banner:- " & bodytxt
        buffer1 = str1 & vbCrLf
    End Sub

End Module
