Imports System.IO
Imports System.Data.OleDb


Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole table named by tbl_nat_dev as a text section. The section is a header line,
    ''' then one line per column for each row in the reader's column order, then a line "EOR". A
    ''' NULL field, or one whose text is empty, becomes an empty line, so every record takes
    ''' FieldCount + 1 lines and a reader can match values to columns by position. For a row (5,
    ''' NULL, "in") the output is "5", "", "in", "EOR". The caller owns sw and the open connection
    ''' con.
    ''' </summary>
    Private Sub save_NATdevtblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save nat device information into file
        Dim cmdaclist As OleDbCommand
        Dim rsreadaclist As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("nat device")
        ' The table name is concatenated into the SQL, so assigntblnameto_variable must have run
        ' first or the query will not name the intended table.
        cmdaclist = New OleDbCommand("SELECT * FROM " & tbl_nat_dev & " ", con)
        rsreadaclist = cmdaclist.ExecuteReader
        While rsreadaclist.Read
            Dim intColIndex As Integer = rsreadaclist.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                ' IIf evaluates both arguments, so the field is always read. A NULL is mapped to
                ' "" before CStr sees it, because CStr cannot convert DBNull.
                If CStr(IIf(IsDBNull(rsreadaclist(i)) = True, "", rsreadaclist(i))) <> "" Then
                    ' Assigning the Object to a String uses implicit conversion, so numeric or
                    ' date fields are written as their converted text.
                    strtext = rsreadaclist(i)
                End If
                sw.WriteLine(strtext)
            Next i
            ' Closes the record. stp_switchmacaddress treats a line that starts with EOR as the
            ' end of a row's column values.
            sw.WriteLine("EOR")
        End While
        ' Closes the reader so the next section's command can run on the shared connection.
        rsreadaclist.Close()
    End Sub


    ''' <summary>
    ''' Same header/values/EOR layout as save_NATdevtblinfotofile, but for the table named by
    ''' tbl_nat_inout under the header "nat mapping".
    ''' </summary>
    Private Sub save_NATmaptblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save nat mapping information into file
        Dim cmdaclist As OleDbCommand
        Dim rsreadaclist As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("nat mapping")
        cmdaclist = New OleDbCommand("SELECT * FROM " & tbl_nat_inout & " ", con)
        rsreadaclist = cmdaclist.ExecuteReader
        While rsreadaclist.Read
            Dim intColIndex As Integer = rsreadaclist.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadaclist(i)) = True, "", rsreadaclist(i))) <> "" Then
                    strtext = rsreadaclist(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadaclist.Close()
    End Sub


    ''' <summary>
    ''' Uses a fixed table name, so unlike the NAT sections it does not depend on
    ''' assigntblnameto_variable.
    ''' </summary>
    Private Sub save_accesslisttblinfo(ByVal sw As IO.StreamWriter)
        'sub used to save access list information into file
        Dim cmdaclist As OleDbCommand
        Dim rsreadaclist As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("Access list")
        cmdaclist = New OleDbCommand("SELECT * FROM access_list", con)
        rsreadaclist = cmdaclist.ExecuteReader
        While rsreadaclist.Read
            Dim intColIndex As Integer = rsreadaclist.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadaclist(i)) = True, "", rsreadaclist(i))) <> "" Then
                    strtext = rsreadaclist(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadaclist.Close()
    End Sub

    ''' <summary>
    ''' Headers act as section markers. The shown loader finds its section by comparing a whole line
    ''' for equality, so changing a header's text needs a matching change wherever it is read.
    ''' </summary>
    Private Sub save_extaccesslisttblinfo(ByVal sw As IO.StreamWriter)
        'sub used to save extended access list information into file
        Dim cmdextaclist As OleDbCommand
        Dim rsreadextaclist As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("Extended Access list")
        cmdextaclist = New OleDbCommand("SELECT * FROM Ext_Aclist", con)
        rsreadextaclist = cmdextaclist.ExecuteReader
        While rsreadextaclist.Read
            Dim intColIndex As Integer = rsreadextaclist.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadextaclist(i)) = True, "", rsreadextaclist(i))) <> "" Then
                    strtext = rsreadextaclist(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadextaclist.Close()
    End Sub

    ''' <summary>
    ''' Writes only Namd_Aclist rows. The detail rows of Namd_Aclist_Det go to a separate "Named acl
    ''' det" section written by the next routine.
    ''' </summary>
    Private Sub save_namedacllist(ByVal sw As IO.StreamWriter)
        'sub used to save named access list information into file
        Dim cmdnamedacl As OleDbCommand
        Dim rsreadnamedacl As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("Named acl")
        cmdnamedacl = New OleDbCommand("SELECT * FROM Namd_Aclist", con)
        rsreadnamedacl = cmdnamedacl.ExecuteReader
        While rsreadnamedacl.Read
            Dim intColIndex As Integer = rsreadnamedacl.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadnamedacl(i)) = True, "", rsreadnamedacl(i))) <> "" Then
                    strtext = rsreadnamedacl(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadnamedacl.Close()
    End Sub


    Private Sub save_namedacllistdet(ByVal sw As IO.StreamWriter)
        'sub used to save named access list details into file
        Dim cmdnamedacl As OleDbCommand
        Dim rsreadnamedacl As OleDbDataReader
        Dim strtext As String
        ' This header starts with the text of the "Named acl" header, so header matching must
        ' compare whole lines to keep the two sections apart.
        sw.WriteLine("Named acl det")
        cmdnamedacl = New OleDbCommand("SELECT * FROM Namd_Aclist_Det", con)
        rsreadnamedacl = cmdnamedacl.ExecuteReader
        While rsreadnamedacl.Read
            Dim intColIndex As Integer = rsreadnamedacl.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadnamedacl(i)) = True, "", rsreadnamedacl(i))) <> "" Then
                    strtext = rsreadnamedacl(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadnamedacl.Close()
    End Sub
    ''' <summary>
    ''' Dumps the ARP table under "MAC-Address Information" with the same one-value-per-line,
    ''' EOR-per-row layout.
    ''' </summary>
    Private Sub save_arptbl_macaddtofile(ByVal sw As IO.StreamWriter)
        'sub used to save arp mac-address information
        Dim cmdreadmac As OleDbCommand
        Dim rsreadmac As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("MAC-Address Information")
        cmdreadmac = New OleDbCommand("select * from ARP", con)
        rsreadmac = cmdreadmac.ExecuteReader
        While rsreadmac.Read
            Dim intColIndex As Integer = rsreadmac.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadmac(i)) = True, "", rsreadmac(i))) <> "" Then
                    strtext = rsreadmac(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadmac.Close()
    End Sub

    ''' <summary>
    ''' Dumps IPV_Info in the shared record layout.
    ''' </summary>
    Private Sub save_ipv6tblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save ipv6info information
        Dim cmdreadipv6 As OleDbCommand
        Dim rsreadipv6 As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("IPV6-Information")
        cmdreadipv6 = New OleDbCommand("select * from IPV_Info", con)
        rsreadipv6 = cmdreadipv6.ExecuteReader
        While rsreadipv6.Read
            Dim intColIndex As Integer = rsreadipv6.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadipv6(i)) = True, "", rsreadipv6(i))) <> "" Then
                    strtext = rsreadipv6(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadipv6.Close()
    End Sub

    ''' <summary>
    ''' Dumps dhcp_info_tbl in the shared record layout.
    ''' </summary>
    Private Sub save_dhcptblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save dhcpinfo information
        Dim cmdreaddhcp As OleDbCommand
        Dim rsreaddhcp As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("DHCP-Information")
        cmdreaddhcp = New OleDbCommand("select * from dhcp_info_tbl", con)
        rsreaddhcp = cmdreaddhcp.ExecuteReader
        While rsreaddhcp.Read
            Dim intColIndex As Integer = rsreaddhcp.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreaddhcp(i)) = True, "", rsreaddhcp(i))) <> "" Then
                    strtext = rsreaddhcp(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreaddhcp.Close()
    End Sub
    Private Sub save_bgptblinfotofile(ByVal sw As IO.StreamWriter)
    End Sub

    ''' <summary>
    ''' Dumps bgp_negtbl in the shared record layout.
    ''' </summary>
    Private Sub save_bgpnegtblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save bgp neighbour table information
        Dim cmdreadbgpneg As OleDbCommand
        Dim rsreadbgpneg As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("BGPneg-Information")
        cmdreadbgpneg = New OleDbCommand("select * from bgp_negtbl", con)
        rsreadbgpneg = cmdreadbgpneg.ExecuteReader
        While rsreadbgpneg.Read
            Dim intColIndex As Integer = rsreadbgpneg.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadbgpneg(i)) = True, "", rsreadbgpneg(i))) <> "" Then
                    strtext = rsreadbgpneg(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadbgpneg.Close()
    End Sub

    ''' <summary>
    ''' Dumps redist_tbl in the shared record layout.
    ''' </summary>
    Private Sub save_routeredist_tblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save route redistribution information
        Dim cmdredist As OleDbCommand
        Dim rsreadredist As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("route_redist_information")
        cmdredist = New OleDbCommand("select * from redist_tbl", con)
        rsreadredist = cmdredist.ExecuteReader
        While rsreadredist.Read
            Dim intColIndex As Integer = rsreadredist.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadredist(i)) = True, "", rsreadredist(i))) <> "" Then
                    strtext = rsreadredist(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadredist.Close()
    End Sub
    ''' <summary>
    ''' The header is written unconditionally, but rows follow only when gblnopenexp is True. When
    ''' it is False, the "device_coordinates" line is followed directly by whatever section is
    ''' written next.
    ''' </summary>
    Private Sub save_devcoordinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save device coordinates information
        Dim cmdreaddevname As OleDbCommand
        Dim rsreaddevname As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("device_coordinates")
        If gblnopenexp = True Then
            cmdreaddevname = New OleDbCommand("select * from devicenames", con)
            rsreaddevname = cmdreaddevname.ExecuteReader
            While rsreaddevname.Read
                Dim intColIndex As Integer = rsreaddevname.FieldCount
                Dim i As Integer = 0
                For i = 0 To intColIndex - 1
                    strtext = ""
                    If CStr(IIf(IsDBNull(rsreaddevname(i)) = True, "", rsreaddevname(i))) <> "" Then
                        strtext = rsreaddevname(i)
                    End If
                    sw.WriteLine(strtext)
                Next i
                sw.WriteLine("EOR")
            End While
            rsreaddevname.Close()
        End If
    End Sub

    ''' <summary>
    ''' Dumps eigrp_asnum in the shared record layout.
    ''' </summary>
    Private Sub save_eigrpasnumtofile(ByVal sw As IO.StreamWriter)
        'sub used to save eigrpasnum information
        Dim cmdeigrpas As OleDbCommand
        Dim rsreadeigrpas As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("eigrp_asnum")
        cmdeigrpas = New OleDbCommand("select * from eigrp_asnum", con)
        rsreadeigrpas = cmdeigrpas.ExecuteReader
        While rsreadeigrpas.Read
            Dim intColIndex As Integer = rsreadeigrpas.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadeigrpas(i)) = True, "", rsreadeigrpas(i))) <> "" Then
                    strtext = rsreadeigrpas(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadeigrpas.Close()
    End Sub


    ''' <summary>
    ''' Dumps dev_conntype in the shared record layout.
    ''' </summary>
    Private Sub save_devconntypetofile(ByVal sw As IO.StreamWriter)
        'sub used to save device connection information
        Dim cmddevconntype As OleDbCommand
        Dim rsreaddevconntype As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("dev_conntype")
        cmddevconntype = New OleDbCommand("select * from dev_conntype", con)
        rsreaddevconntype = cmddevconntype.ExecuteReader
        While rsreaddevconntype.Read
            Dim intColIndex As Integer = rsreaddevconntype.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreaddevconntype(i)) = True, "", rsreaddevconntype(i))) <> "" Then
                    strtext = rsreaddevconntype(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreaddevconntype.Close()
    End Sub


    ''' <summary>
    ''' Unlike the table dumps, this section is exactly two lines with no EOR: the header and the
    ''' current expfilepath. Its "image_coordinates" header also ends the STP switch MAC section in
    ''' stp_switchmacaddress.
    ''' </summary>
    Private Sub save_imagecoordinatestofile(ByVal sw As IO.StreamWriter)
        'sub used to save image coordinates information
        sw.WriteLine("image_coordinates")
        sw.WriteLine(expfilepath)
    End Sub

    ''' <summary>
    ''' Dumps MPLS_prot_det in the shared record layout.
    ''' </summary>
    Private Sub save_mplsdet_tofile(ByVal sw As IO.StreamWriter)
        'sub used to save mpls details information
        Dim cmd1 As OleDbCommand
        Dim rsread1 As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("mplsdet")
        cmd1 = New OleDbCommand("SELECT * FROM MPLS_prot_det", con)
        rsread1 = cmd1.ExecuteReader
        While rsread1.Read
            Dim intColIndex As Integer = rsread1.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsread1(i)) = True, "", rsread1(i))) <> "" Then
                    strtext = rsread1(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsread1.Close()
    End Sub


    ''' <summary>
    ''' Dumps nat_pool in the shared record layout.
    ''' </summary>
    Private Sub save_natpooltblinfotofile(ByVal sw As IO.StreamWriter)
        'sub used to save nat pool information
        Dim cmdreadimage As OleDbCommand
        Dim rsreadimage As OleDbDataReader
        Dim strtext As String
        sw.WriteLine("nat pool")
        cmdreadimage = New OleDbCommand("SELECT * FROM nat_pool", con)
        rsreadimage = cmdreadimage.ExecuteReader
        While rsreadimage.Read
            Dim intColIndex As Integer = rsreadimage.FieldCount
            Dim i As Integer = 0
            For i = 0 To intColIndex - 1
                strtext = ""
                If CStr(IIf(IsDBNull(rsreadimage(i)) = True, "", rsreadimage(i))) <> "" Then
                    strtext = rsreadimage(i)
                End If
                sw.WriteLine(strtext)
            Next i
            sw.WriteLine("EOR")
        End While
        rsreadimage.Close()
    End Sub
    ''' <summary>
    ''' Loads a saved .con file back into the simulator's database, and does nothing if no file was
    ''' chosen. Table names are assigned first, then the working tables are emptied and rebuilt.
    ''' Each section of the file is then read by its own routine, each taking the file name, and
    ''' finally the derived interface lists are rebuilt.
    ''' </summary>
    Private Sub procto_loadconfig()
        'subroutine to load the configuration file into the simulator
        Dim sfilename As String
        Dim i As Integer
        sfilename = fetch_configuration_filename()
        ' The bar starts at 10 and gains 10 after each of 17 steps: 10 + 17 × 10 = 180, exactly
        ' Maximum. Adding a step without raising Maximum would push Value past Maximum, which
        ' ProgressBar rejects with an exception.
        i = 10
        If sfilename <> "" Then
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 180
            ProgressBar1.Value = i
            ' Must come first, because later steps build SQL from the table-name variables it
            ' sets.
            assigntblnameto_variable()
            i = i + 10
            ProgressBar1.Value = i
            ' Resets net_des before net_des_fromfile reads the new file.
            net_des = ""
            ' Empties the working tables before any loader refills them, so the loaded
            ' configuration replaces the current one instead of merging with it.
            clearthetable_entries()
            i = i + 10
            ProgressBar1.Value = i
            ' Two increments run back to back with no step between them; both count toward the 17
            ' that reach 180.
            i = i + 10
            ProgressBar1.Value = i
            insertinto_routervariablestable()
            i = i + 10
            ProgressBar1.Value = i
            delcolumn()
            i = i + 10
            ProgressBar1.Value = i
            openfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            fetchthedevusedandind()
            i = i + 10
            ProgressBar1.Value = i
            net_des_fromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            vlanadd_fromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            macadd_fromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            port_security_fromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            rempcswitchfrom_inttbl()
            i = i + 10
            ProgressBar1.Value = i
            intdev_fromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            intdet_fromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            ' stp_switchmacaddress clears switch_macaddr itself and reads only the "STP-Switchmac"
            ' section.
            stp_switchmacaddress(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            exppathfromfile(sfilename)
            i = i + 10
            ProgressBar1.Value = i
            ' Runs after all file-driven steps, since it reads switch_dev, switch_ip and device as
            ' they stand after loading.
            populate_ethiplisttable()
            i = i + 10
            ProgressBar1.Value = i

            ' Reached only if no step threw. The bar is hidden only after the user dismisses this
            ' modal message box.
            MsgBox("Configuration file loaded successfully into the simulator")
            ProgressBar1.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Joins switch_dev to switch_ip on dev_no = ref to get each interface's device name, IP, mask
    ''' and interface name. It looks the device up in the device table and calls
    ''' ip_router_populate_new with the IP and mask only when that row's first column is 1 and the
    ''' interface name contains "ethernet" in any case. add_sw_riplist runs once after all rows.
    ''' </summary>
    Private Sub populate_ethiplisttable()
        'sub which populates the eth_iplist table
        Dim cmdreaddevip As OleDbCommand
        Dim cmdchkswrouter As OleDbCommand
        Dim rsreaddevip As OleDbDataReader
        Dim rschkswrouter As OleDbDataReader
        Dim strdevname As String
        Dim sintname As String
        Dim strip, strmask As String
        Dim devno As Integer
        ' The column order in this SELECT fixes the indexes read below: 0 dev_name, 1 ip, 2 mask,
        ' 3 int_name.
        cmdreaddevip = New OleDbCommand("SELECT [" & swdevtbl & "].[dev_name], [" & swiptbl & "].[ip] ,[" & swiptbl & "].[mask],[" & swiptbl & "].[int_name]  FROM " & swdevtbl & " INNER JOIN " & swiptbl & " ON [" & swdevtbl & "].[dev_no]=[" & swiptbl & "].[ref]", con)
        rsreaddevip = cmdreaddevip.ExecuteReader
        While rsreaddevip.Read
            strdevname = rsreaddevip(0)
            sintname = rsreaddevip(3)
            strip = rsreaddevip(1)
            strmask = rsreaddevip(2)
            'check if the device is a switch or router
            cmdchkswrouter = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmdchkswrouter.Parameters.AddWithValue("?", strdevname)
            rschkswrouter = cmdchkswrouter.ExecuteReader
            If rschkswrouter.HasRows = True Then
                rschkswrouter.Read()
                ' The first column of the matching device row is the code compared below. A name
                ' with no row gives 0, which never passes the test.
                devno = rschkswrouter(0)
            Else
                devno = 0
            End If
            rschkswrouter.Close()
            ' InStr with vbTextCompare ignores case and returns 0 when the text is absent. For
            ' example, "FastEthernet0/1" matches and "Serial0/0" does not.
            If devno = 1 And (InStr(1, sintname, "ethernet", vbTextCompare) <> 0 Or InStr(1, sintname, "fastethernet", vbTextCompare) <> 0) Then
                ip_router_populate_new(strip, strmask)

            End If
        End While
        rsreaddevip.Close()
        add_sw_riplist()
    End Sub


    ''' <summary>
    ''' Restores switch_macaddr from the "STP-Switchmac" section of a saved file. It skips lines
    ''' until that header, then takes the table's column names and types from a reader and empties
    ''' the table. It then reads value lines until "image_coordinates", converting each with
    ''' configstr for its column type and inserting one row at each EOR line. The file is closed in
    ''' Finally even if a query fails.
    ''' </summary>
    Private Sub stp_switchmacaddress(ByVal fname As String)
        Dim intnamefile As Integer
        Dim strline As String
        Dim iEOR As Integer
        Dim strcmd, strvalue, strdatavalue As String
        Dim iFldCount, iv As Integer
        Dim stype() As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        strcmd = ""
        strdatavalue = ""
        'code to open the configuration file
        intnamefile = FreeFile()
        FileOpen(intnamefile, fname, OpenMode.Input)
        Try
        'loop to read the input file until the stp switch mac section is reached
        Do While Not EOF(intnamefile) 'loop to check the end of the file
            strline = LineInput(intnamefile) 'read a line from the input file
            If strline = "STP-Switchmac" Then 'check if the line is the start of the stp switch mac section
                Exit Do
            End If
        Loop
        'loop to get the structure of table
        cmd = New OleDbCommand("select * from switch_macaddr", con)
        rs = cmd.ExecuteReader
        ' FieldCount - 1 is the highest column index, so ReDim stype(iFldCount) gives one slot per
        ' column.
        iFldCount = rs.FieldCount - 1
        ReDim stype(iFldCount)
        For iv = 0 To iFldCount
            strcmd = strcmd & rs.GetName(iv) & ","
            stype(iv) = rs.GetFieldType(iv).ToString
        Next iv
        ' Strips the trailing comma left by the loop.
        strcmd = Microsoft.VisualBasic.Left(strcmd, Len(strcmd) - 1)
        iv = 0
        'code to delete the contents of the table
        cmd = New OleDbCommand("delete * from switch_macaddr", con)
        cmd.ExecuteNonQuery()
        Do While Not EOF(intnamefile) 'loop to check the end of the file
            strline = LineInput(intnamefile) 'read a line from the input file
            If strline = "image_coordinates" Then 'check if the variable is start of image coordinates
                Exit Do
            End If
            ' InStr returns 1 only when the line starts with EOR, which is how the save routines
            ' end each record.
            iEOR = InStr(strline, "EOR") 'check for end of the record
            If iEOR = 1 Then 'condition to check end of the record
                ' Drops the trailing comma, then inserts the values in column order. The number of
                ' values must equal the column count, which the one-line-per-column save format
                ' provides.
                strdatavalue = Microsoft.VisualBasic.Left(strdatavalue, Len(strdatavalue) - 1)

                cmd = New OleDbCommand("insert into switch_macaddr(" & strcmd & ") values(" & strdatavalue & ")", con)
                cmd.ExecuteNonQuery()
                strdatavalue = ""
                iv = 0
            Else
                ' iv counts value lines within the current record and selects the matching column
                ' type. It is reset to 0 at each EOR, so the k-th line of a record maps to column
                ' k.
                strvalue = configstr(strline, stype(iv)) 'routine to find the value enclosed between the quotes
                strdatavalue = strdatavalue & strvalue & ","
                iv = iv + 1
            End If
        Loop
        'close the table
        rs.Close()
        Finally
        FileClose(intnamefile) 'close the file reference
        End Try

    End Sub


    ''' <summary>
    ''' Sets the table-name variables that other routines concatenate into SQL. The values are
    ''' fixed, so repeated calls give the same result.
    ''' </summary>
    Private Sub assigntblnameto_variable()
        'routine to assign the table names to variables
        swvblestbl = "switchvariables"
        swdevtbl = "switch_dev"
        swiptbl = "switch_ip"
        frdevtble = "frame_device"
        friptble = "frame_ip"
        frmaptble = "frame_map"
        osdevtble = "ospf_dev"
        osiptbl = "ospf_ip"
        eidevtble = "eigrp_dev"
        eiiptbl = "eigrp_ip"
        tbl_nat_dev = "nat_dev"
        tbl_nat_inout = "nat_inout"
    End Sub

    ''' <summary>
    ''' Shows an Open dialog limited to *.con files, starting in user_guiconf under gstrpath. It
    ''' returns the chosen full path, or an empty string when the dialog closes with anything but
    ''' OK, which procto_loadconfig treats as no file.
    ''' </summary>
    Private Function fetch_configuration_filename() As String
        'function that fetches the configuration filename
        Dim sOpenFile As New OpenFileDialog
        Dim sconffile As String
        sconffile = ""
        sOpenFile.Title = "Load Config File"
        sOpenFile.Filter = "conf files (*.con)|*.con"
        sOpenFile.DefaultExt = ".con"
        sOpenFile.InitialDirectory = gstrpath & "\user_guiconf\"
        If sOpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sconffile = sOpenFile.FileName
        End If
        Return sconffile
    End Function

    ''' <summary>
    ''' Removes all rows from eight working tables while keeping the tables themselves, so later
    ''' loaders can insert into them.
    ''' </summary>
    Private Sub clearthetable_entries()
        'routine to clear entries in the table
        Dim cmdclrtable As OleDbCommand
        cmdclrtable = New OleDbCommand("DELETE * from device", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from vlan_info", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from mac_addr", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from port_security", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from int_device", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from int_det", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from eth_iplist", con)
        cmdclrtable.ExecuteNonQuery()
        cmdclrtable = New OleDbCommand("DELETE * from sw_riplist", con)
        cmdclrtable.ExecuteNonQuery()
    End Sub


    ''' <summary>
    ''' Rebuilds switchvariables from scratch: drops it, recreates it with one TEXT column, then
    ''' copies every Config_Variable value from config_template in read order. The DROP raises if
    ''' the table does not exist, and swvblestbl must already be set by assigntblnameto_variable.
    ''' </summary>
    Private Sub insertinto_routervariablestable()
        'sub to insert the variables names into the switchvariables table
        Dim cmdswithvbles As OleDbCommand
        Dim cmdreadswitchvblestbl As OleDbCommand
        Dim rsreadswitchvblestbl As OleDbDataReader
        Dim strtransvble As String

        cmdswithvbles = New OleDbCommand("DROP TABLE " & swvblestbl, con)
        cmdswithvbles.ExecuteNonQuery()
        cmdswithvbles = New OleDbCommand("CREATE TABLE " & swvblestbl & " (Config_Variable TEXT)", con)
        cmdswithvbles.ExecuteNonQuery()
        cmdreadswitchvblestbl = New OleDbCommand("SELECT Config_Variable FROM config_template  ", con)
        rsreadswitchvblestbl = cmdreadswitchvblestbl.ExecuteReader
        While rsreadswitchvblestbl.Read
            strtransvble = rsreadswitchvblestbl(0)
            ' Inserts one row per template row while the reader on config_template stays open.
            cmdswithvbles = New OleDbCommand("INSERT INTO " & swvblestbl & " (Config_Variable) VALUES (?)", con)
            cmdswithvbles.Parameters.AddWithValue("?", strtransvble)
            cmdswithvbles.ExecuteNonQuery()
        End While
        rsreadswitchvblestbl.Close()
    End Sub


End Class
