''' <summary>
''' Shows a network diagram image with its description, and fills a grid with each device's
''' interface address, interface name and hostname, read through the shared connection con. On load
''' it decodes the diagram path, works out the selected device (dev_sel) from the hostname row of
''' the variables table, and loads that device's interface details. If an export file is set, it
''' reloads the device coordinates table from that file. The grid is filled in two passes: devices
''' whose used index is not 2 list every interface, then devices whose index is 2 get one vlan1 row
''' each. Two private flags and the shared gblnnetdgmclose flag tell the rest of the program how the
''' form was closed.
''' </summary>
Public Class frmnetworkdgm
    ''' <summary>
    ''' dev_sel starts as the first device's hostname and is then replaced by the name of the column
    ''' that holds it; dev_hostname keeps the hostname. Later lookups depend on dev_sel, so
    ''' procto_find_devselanddevhostname must run first.
    ''' </summary>
    Dim dev_sel, dev_hostname As String
    ''' <summary>
    ''' Set only by butclose_Click and cleared again by FormClosing, so one close-button press
    ''' affects one closing.
    ''' </summary>
    Dim blncloseclk As Boolean = False
    Dim blnselcloseclk As Boolean = False
    ''' <summary>
    ''' strnetdes and strnetlabel are filled by checkfornetdes, which splits a description at its
    ''' first '#'.
    ''' </summary>
    Dim strnetlabel, strnetdes As String
    ''' <summary>
    ''' Maps the two flags onto gblnnetdgmclose and resets whichever flag is set. When neither is
    ''' set, as in a close from the title bar, the global becomes True. When both are True, no
    ''' branch matches and the global is left as it is.
    ''' </summary>
    Private Sub frmnetworkdgm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If blnselcloseclk = False And blncloseclk = False Then
            gblnnetdgmclose = True
        ElseIf blnselcloseclk = True And blncloseclk = False Then
            blnselcloseclk = False
            gblnnetdgmclose = False
        ElseIf blnselcloseclk = False And blncloseclk = True Then
            blncloseclk = False
            gblnnetdgmclose = True
        End If
    End Sub
    ''' <summary>
    ''' Clears the shared close flag first so that a value left by an earlier closing of this form
    ''' is not read as current.
    ''' </summary>
    Private Sub frmnetworkdgm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gblnnetdgmclose = False
        Dim strfilename As String = ""
        Dim pos As Integer = InStrRev(ndgmpath, ".")

        ' Swaps backslashes in the stored path for the platform separator so the same stored path
        ' loads on any OS.
        picnetdgm.Load(Replace(ndgmpath, "\", IO.Path.DirectorySeparatorChar))

        ' Must run before the grid is filled, because it sets dev_sel and dev_hostname.
        proctoload_defconf()
        ' The coordinates table is rebuilt only when an export file is named. An empty expfilepath
        ' leaves the existing rows alone.
        If expfilepath <> "" Then
            fetchdevcoord_savetotable()
        End If
        strnetdes = net_des
        txtNetDesc.Text = strnetdes
        fetchdevice_detailsincommunity()
    End Sub
    ''' <summary>
    ''' First pass of the grid. Every row of swiptbl is an interface, and column 11 holds the number
    ''' of the device it belongs to. Rows whose device has a used index other than 2 are added with
    ''' address (column 3), interface name (column 2) and hostname. The count of rows added is
    ''' passed to fetch_ipaddress_forswitch so it can append below them.
    ''' </summary>
    Private Sub fetchdevice_detailsincommunity()
        Dim oledbcmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim intindex As Integer = 0
        Dim intIndexUsed As Integer
        Dim intDevIndex As Integer
        Dim strswhostname, strInterfaceIp, strInterfaceName As String
        Dim strIPInterfaceName As String = ""
        Dim strinterfacename1 As String = ""
        oledbcmd = New OleDb.OleDbCommand("select * from " & swiptbl, con)
        dr = oledbcmd.ExecuteReader
        dgcommunityinfo.Rows.Clear()
        While dr.Read
            ' Each row costs three extra queries (device name, used index, hostname), all run
            ' while this reader is still open.
            intDevIndex = dr(11)
            strIPInterfaceName = fetch_devname(intDevIndex)
            intIndexUsed = fetch_deviceusedindex(strIPInterfaceName)
            If intIndexUsed <> 2 Then
                strInterfaceIp = dr(3)
                strInterfaceName = dr(2)
                strswhostname = fetchhostname(intDevIndex)
                dgcommunityinfo.Rows.Add()
                strinterfacename1 = functocheck_waninterfaces(strInterfaceName)
                ' An address stored as "UA" is shown as "Not Set". The name is run through
                ' functocheck_waninterfaces again from the raw name, giving the same value as the
                ' line above.
                If strInterfaceIp = "UA" Then
                    strInterfaceIp = "Not Set"
                    strinterfacename1 = strInterfaceName
                    strinterfacename1 = functocheck_waninterfaces(strinterfacename1)
                End If
                dgcommunityinfo.Rows(intindex).Cells(0).Value = strInterfaceIp
                dgcommunityinfo.Rows(intindex).Cells(1).Value = strinterfacename1
                dgcommunityinfo.Rows(intindex).Cells(2).Value = strswhostname
                intindex += 1
            End If
        End While
        dr.Close()
        fetch_ipaddress_forswitch(intindex)
    End Sub
    ''' <summary>
    ''' Second pass. It adds one "vlan1" row, with the address from fetch_switchipaddress, for each
    ''' run of interfaces that belong to a device with used index 2. Parameter i is the first free
    ''' grid row. index holds the last device number added, so only repeats next to each other are
    ''' skipped: refs 5,5,7,5 give rows for 5, 7 and 5. index starts at 0, so a first row whose ref
    ''' is 0 is not added.
    ''' </summary>
    Private Sub fetch_ipaddress_forswitch(ByVal i As Integer)
        Dim index As Integer
        Dim intIndexUsed, intDrDevIndex As Integer
        Dim strswhostname, strswipaddress, strInterfaceName As String
        Dim strinterfacename1 As String = ""
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("select * from " & swiptbl, con)
        dr = cmd.ExecuteReader
        While dr.Read
            intDrDevIndex = dr(11)
            strInterfaceName = fetch_devname(intDrDevIndex)
            intIndexUsed = fetch_deviceusedindex(strInterfaceName)
            strswhostname = fetchhostname(intDrDevIndex)
            If intDrDevIndex <> index And intIndexUsed = 2 Then
                dgcommunityinfo.Rows.Add()
                strswipaddress = fetch_switchipaddress(strInterfaceName)
                strinterfacename1 = "vlan1"
                dgcommunityinfo.Rows(i).Cells(0).Value = strswipaddress
                dgcommunityinfo.Rows(i).Cells(1).Value = strinterfacename1
                dgcommunityinfo.Rows(i).Cells(2).Value = strswhostname
                i = i + 1
                index = intDrDevIndex
            End If
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' The variables table holds one row per config variable and one column per device. This takes
    ''' the FastEthernet1_ip_address row and reads the column whose name matches the device name,
    ''' ignoring case. "NA" becomes "Unassigned". If no column matches, the result is "". Exit For
    ''' leaves only the column loop, so with several rows the last match wins.
    ''' </summary>
    Private Function fetch_switchipaddress(ByVal strdevused As String) As String
        Dim ipData As New DataTable
        Dim strswtipa As String
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim adp As OleDb.OleDbDataAdapter
        strswtipa = ""
        adp = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_ip_address" & "' ", con)
        adp.Fill(ipData)
        For Each dr In ipData.Rows
            For Each dc In ipData.Columns
                If StrComp(dc.ColumnName, strdevused, CompareMethod.Text) = 0 Then
                    If dr(dc) = "NA" Then
                        strswtipa = "Unassigned"
                    Else
                        strswtipa = dr(dc)
                    End If
                    Exit For
                End If
            Next
        Next
        fetch_switchipaddress = strswtipa
        ipData.Rows.Clear()
    End Function
    ''' <summary>
    ''' Same column-per-device lookup on the "hostname" row. The outer Exit For stops after the
    ''' first row, so only that row is read. The result is "" when no column matches or the table is
    ''' empty.
    ''' </summary>
    Private Function fetchhostname(ByVal intrefid As Integer) As String
        Dim strhostname As String = ""
        Dim ipData As New DataTable
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim adp As OleDb.OleDbDataAdapter
        Dim strdevname As String
        strdevname = fetch_devname(intrefid)
        adp = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "hostname" & "' ", con)
        adp.Fill(ipData)
        For Each dr In ipData.Rows
            For Each dc In ipData.Columns
                If StrComp(dc.ColumnName, strdevname, CompareMethod.Text) = 0 Then
                    strhostname = dr(dc)
                    Exit For
                End If
            Next
            Exit For
        Next
        fetchhostname = strhostname
    End Function
    ''' <summary>
    ''' Returns column 0 of the first device row whose Device_Name matches. When nothing matches,
    ''' the function result is never assigned, so it returns the Integer default 0. The callers then
    ''' treat that device like any device whose index is not 2.
    ''' </summary>
    Private Function fetch_deviceusedindex(ByVal strdevused As String) As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("select * from device where Device_Name = ?", con)
        ' Appending "" turns a Nothing argument into an empty string, so the parameter always gets
        ' a String value.
        cmd.Parameters.AddWithValue("?", strdevused & "")
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            fetch_deviceusedindex = dr(0)
        End If
        dr.Close()
    End Function
    ''' <summary>
    ''' Maps a device number to the name in column 1 of swdevtbl, or "" if no row has that dev_no.
    ''' The number is joined into the SQL as text, which is safe here only because it is an Integer.
    ''' </summary>
    Private Function fetch_devname(ByVal intrefid As Integer) As String
        Dim oledbcmd As OleDb.OleDbCommand
        Dim drint As OleDb.OleDbDataReader
        Dim strdevname As String = ""
        oledbcmd = New OleDb.OleDbCommand("SELECT * from " & swdevtbl & " where dev_no = " & intrefid, con)
        drint = oledbcmd.ExecuteReader
        If drint.HasRows Then
            drint.Read()
            strdevname = drint(1)
        End If
        drint.Close()
        fetch_devname = strdevname
    End Function
    ''' <summary>
    ''' Splits at the first '#': "Core#Lab" gives strnetdes "Core" and strnetlabel "Lab". With no
    ''' '#', both fields are left unchanged.
    ''' </summary>
    Private Function checkfornetdes(ByVal strdes As String)
        Dim strlength As Integer = InStr(strdes, "#")
        If strlength > 0 Then
            strnetdes = Mid(strdes, 1, strlength - 1)
            strnetlabel = Mid(strdes, strlength + 1)
        End If
    End Function
    Private Sub proctoload_defconf()
        'declare variables
        Dim intdevused As Integer = 0
        'find the selected device name and device hostname
        procto_find_devselanddevhostname()
        'fill the intefaces in the interface combo boxes from the lastindex
        filldevin_combobox()
        'get the index of selected device
        intdevused = functoret_deviceindex(dev_sel)
        ' The index comes from the device row for dev_sel. Index 2 takes the switch path, which
        ' reads FastEthernet1 values. Any other value, including 0 when no row is found, reads the
        ' interface table instead.
        If intdevused <> 2 Then
            'display the ip address for the selected device and selected device interface
            procto_add_ipaddandmaskaddandintnametolistbox()
        Else
            fetch_ipaddandmaskfor_switch()
        End If
    End Sub

    ''' <summary>
    ''' Reads the FastEthernet1 address and then the decimal mask from the dev_sel column, each
    ''' prefixed with a label and with "NA" shown as "Unassigned". The same DataTable is reused for
    ''' both reads. Rows.Clear empties it before the second Fill, and the columns stay the same
    ''' because both queries select the same table.
    ''' </summary>
    Private Sub fetch_ipaddandmaskfor_switch()
        Dim ipData As New DataTable
        Dim strswtipa, strswsipm As String
        Dim dr As DataRow
        Dim dc As DataColumn
        Dim adp As OleDb.OleDbDataAdapter
        adp = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_ip_address" & "' ", con)
        adp.Fill(ipData)
        For Each dr In ipData.Rows
            For Each dc In ipData.Columns
                If StrComp(dc.ColumnName, dev_sel, CompareMethod.Text) = 0 Then
                    If dr(dc) = "NA" Then
                        strswtipa = "Unassigned"
                    Else
                        strswtipa = dr(dc)
                    End If
                    strswtipa = "IpAddress:" & strswtipa
                    Exit For
                End If
            Next
        Next
        ipData.Rows.Clear()
        adp = New OleDb.OleDbDataAdapter("select * from " & swvblestbl & " where Config_Variable = '" & "FastEthernet1_dec_mask" & "' ", con)
        adp.Fill(ipData)
        For Each dr In ipData.Rows
            For Each dc In ipData.Columns
                If StrComp(dc.ColumnName, dev_sel, CompareMethod.Text) = 0 Then
                    If dr(dc) = "NA" Then
                        strswsipm = "Unassigned"
                    Else
                        strswsipm = dr(dc)
                    End If
                    strswsipm = "Subnetmask:" & strswsipm
                    Exit For
                End If
            Next
        Next
        ipData.Rows.Clear()
    End Sub
    ''' <summary>
    ''' The first query only checks whether dev_sel has at least one interface whose address is not
    ''' 'UA'. If so, the second query reads all of its interfaces, including 'UA' ones. Names with a
    ''' '.' (subinterfaces) are skipped here and handled by proctodisp_subintdet, which runs in
    ''' every case.
    ''' </summary>
    Private Sub procto_add_ipaddandmaskaddandintnametolistbox()
        'declare variables
        Dim oledbcmd As OleDb.OleDbCommand
        Dim dr, drint As OleDb.OleDbDataReader
        Dim ipaddress, dec_ipaddress As String
        Dim dec_subnetmask, subnetmask As String
        Dim intname1, intname2, intname3, intname4 As String
        Dim pos, lenstr As Integer
        Dim str As String
        Dim strsplit() As String
        Dim strtoinsert As String = ""
        Dim str1 As String = ""
        Dim strintname As String
        oledbcmd = New OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & swdevtbl & " INNER JOIN " & swiptbl & " ON [" & _
                                     swdevtbl & "].[dev_no]=[" & swiptbl & "].[ref] " & _
                                     "where [" & swdevtbl & "].[dev_name] = ? and [" & swiptbl & "].[ip]<>'UA'", con)
        oledbcmd.Parameters.AddWithValue("?", dev_sel & "")
        dr = oledbcmd.ExecuteReader
        If dr.HasRows Then
            oledbcmd = New OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & swdevtbl & " INNER JOIN " & swiptbl & " ON [" & _
                                          swdevtbl & "].[dev_no]=[" & swiptbl & "].[ref] " & _
                                          "where [" & swdevtbl & "].[dev_name] = ?", con)
            oledbcmd.Parameters.AddWithValue("?", dev_sel & "")
            drint = oledbcmd.ExecuteReader
            While drint.Read
                strintname = drint(0)
                str = strintname
                pos = InStr(strintname, ".")
                If pos = 0 Then
                    ' A name like "FastEthernet0/1" splits into "FastEthernet0" and "1". The short
                    ' form is made from the first and last characters of the prefix, giving "F0",
                    ' and the part after '/' goes on to the next step.
                    strsplit = Split(strintname, "/")
                    If UBound(strsplit) > 0 Then
                        strtoinsert = Strings.Left(strsplit(0), 1)
                        str1 = Strings.Right(strsplit(0), 1)
                        strtoinsert = strtoinsert & str1
                        strintname = strsplit(1)
                    End If
                    'After the separation of character and numeric part we need to check for the string whether the numerics
                    'has a range
                    lenstr = Len(strintname)
                    ' A part longer than one character keeps only its first and last characters,
                    ' so "1-4" becomes "14" and "12" stays "12". Asc codes 49 to 57 are the digits
                    ' '1' to '9'.
                    If lenstr > 1 Then
                        intname1 = Strings.Left(strintname, 1)
                        intname2 = Strings.Right(strintname, 1)
                        intname3 = Strings.Left(intname2, 1)
                        'Check this is a number or not in the spon string (after / like 3 or 4)
                        'Here if there is a range the 2nd number will be checked and taken into variable and stored in the array
                        If Not (Asc(intname3) >= 49 And Asc(intname3) <= 57) Then
                            intname2 = Strings.Right(strintname, 1)
                        End If
                        intname4 = intname1 & intname2
                    Else
                        intname4 = strintname
                    End If
                    'Here the device short form and the spon string are concatenated to finally display the exact interface names
                    If strtoinsert <> "" Then
                        ' "F0" and "1" together give "F0/1". Without a '/', the name is the
                        ' reduced part alone.
                        intname1 = strtoinsert & "/" & intname4
                    Else
                        intname1 = intname4
                    End If
                    ' An address that is "UA" or empty is shown as "Unassigned". The same rule is
                    ' used for the mask below.
                    If drint(1) = "UA" Or drint(1) = "" Then
                        ipaddress = "Unassigned"
                    Else
                        ipaddress = drint(1)
                    End If
                    dec_ipaddress = intname1 & "_" & "ipaddress" & ":" & ipaddress
                    If drint(2) = "UA" Or drint(2) = "" Then
                        subnetmask = "Unassigned"
                    Else
                        subnetmask = drint(2)
                    End If
                    dec_subnetmask = intname1 & "_" & "Subnetmask" & ":" & subnetmask
                End If
            End While
            drint.Close()
        End If
        dr.Close()
        proctodisp_subintdet()
    End Sub
    ''' <summary>
    ''' Handles only interface names that contain '.', using the same short-form rule as the parent
    ''' interfaces. For example, "Serial0.1" has no '/', so its prefix "SERIAL0" becomes "S0" and
    ''' the last two characters ".1" are added, giving "S0.1". For any other prefix, the last three
    ''' characters are added instead. An "F0" short form keeps only those trailing characters after
    ''' "F0/".
    ''' </summary>
    Private Sub proctodisp_subintdet()
        Dim oledbcmd As OleDb.OleDbCommand
        Dim drint As OleDb.OleDbDataReader
        Dim ipaddress, dec_ipaddress As String
        Dim dec_subnetmask, subnetmask As String
        Dim intname1, intname2, intname3, intname4 As String
        Dim pos As Integer
        Dim strsplit() As String
        Dim strtoinsert As String = ""
        Dim str1 As String = ""
        Dim intname As String
        Dim printeds0str As String
        oledbcmd = New OleDb.OleDbCommand("SELECT [" & swiptbl & "].[int_name], [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & swdevtbl & " INNER JOIN " & swiptbl & " ON [" & _
                       swdevtbl & "].[dev_no]=[" & swiptbl & "].[ref] " & _
                       "where [" & swdevtbl & "].[dev_name] = ?", con)
        oledbcmd.Parameters.AddWithValue("?", dev_sel & "")
        drint = oledbcmd.ExecuteReader()
        While drint.Read
            intname = drint(0)
            pos = InStr(intname, ".")
            If pos > 0 Then
                'split the spon string (component of interface name)
                strsplit = Split(intname, "/")
                'Here the device short form and the spon string are concatenated to finally display the exact interface names
                If UBound(strsplit) > 0 Then
                    strtoinsert = Strings.Left(strsplit(0), 1)
                    str1 = Strings.Right(strsplit(0), 1)
                    strtoinsert = strtoinsert & str1
                    intname = strsplit(1)
                End If
                Dim numbering() As String
                Dim numberings As String
                If Len(intname) > 1 Then
                    numbering = Split(intname, ".")
                    numberings = UCase(numbering(0))
                    intname1 = Strings.Left(numberings, 1)
                    intname2 = Strings.Right(numberings, 1)
                    intname4 = intname1 & intname2
                    ' Compared in upper case, so "serial0" and "Serial0" both take the
                    ' two-character branch.
                    If numberings = "SERIAL0" Then
                        intname3 = Strings.Right(intname, 2)
                    Else
                        intname3 = Strings.Right(intname, 3)
                    End If
                    If UCase(strtoinsert) = "F0" Then
                        printeds0str = intname3
                    Else
                        printeds0str = intname4 & intname3
                    End If
                Else
                    printeds0str = intname
                End If

                If strtoinsert <> "" Then
                    intname4 = strtoinsert & "/" & printeds0str
                Else
                    intname4 = printeds0str
                End If
                If drint(1) = "UA" Or drint(1) = "" Then
                    ipaddress = "Unassigned"
                Else
                    ipaddress = drint(1)
                End If
                dec_ipaddress = intname4 & "_" & "ipaddress" & ":" & ipaddress
                If drint(2) = "UA" Or drint(2) = "" Then
                    subnetmask = "Unassigned"
                Else
                    subnetmask = drint(2)
                End If
                dec_subnetmask = intname4 & "_" & "Subnetmask" & ":" & subnetmask
            End If
        End While
        drint.Close()
    End Sub
    ''' <summary>
    ''' Looks up the Device_Name row for dev_sel, not for the argument passed in. Returns column 0,
    ''' or 0 when no row matches.
    ''' </summary>
    Private Function functoret_deviceindex(ByVal strdevname As String) As Integer
        'declare variables
        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim intdevused As Integer = 0
        'fetch all the records from the device table
        cmd = New OleDb.OleDbCommand("select * from device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", dev_sel & "")
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            intdevused = dr(0)
        End If
        dr.Close()
        functoret_deviceindex = intdevused
    End Function

    ''' <summary>
    ''' Returns column 0 of the swdevtbl row whose dev_name equals the shared deviceused value. As
    ''' in fetch_deviceusedindex, the result is 0 when nothing matches.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("SELECT * from " & swdevtbl & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("?", deviceused & "")
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            functoret_devindex = dr(0)
        End If
        dr.Close()
    End Function

    ''' <summary>
    ''' Reads the HostName row and counts its fields, stepping through the device columns with the
    ''' same layout rule as procto_find_devselanddevhostname.
    ''' </summary>
    Private Sub filldevin_combobox()
        'declarations
        Dim oledbcmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim intcnt, intcntinc As Integer
        intcnt = 0
        oledbcmd = New OleDb.OleDbCommand("select * from " & swvblestbl & " where Config_Variable = '" & "HostName" & "'", con)
        dr = oledbcmd.ExecuteReader
        'when we are reading a forward only database record it is reading the first record
        dr.Read()
        'after reading the first record the total number of field are being counted
        intcnt = dr.FieldCount
        ' In "switchvariables" the device columns run from 1 to FieldCount-1, one per device. The
        ' other layout starts at column 2 and steps by 2.
        If swvblestbl = "switchvariables" Then
            intcnt = intcnt - 1
            intcntinc = 1
            While intcntinc <= intcnt
                intcntinc = intcntinc + 1
            End While

        Else
            intcnt = intcnt
            intcntinc = 2
            While intcntinc <= intcnt
                intcntinc = intcntinc + 2
            End While
        End If
        dr.Close()
    End Sub
    ''' <summary>
    ''' Takes the hostname in the first device column (1 for "switchvariables", else 2) as
    ''' dev_hostname. It then scans the device columns for the first one holding that hostname and
    ''' sets dev_sel to that column's name. The scan starts at the same column the hostname came
    ''' from, so that column is the match.
    ''' </summary>
    Private Sub procto_find_devselanddevhostname()
        Dim oledbcmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim intcnt As Integer = 0
        oledbcmd = New OleDb.OleDbCommand("select * from " & swvblestbl & " where Config_Variable = '" & "HostName" & "'", con)
        dr = oledbcmd.ExecuteReader
        ' Read is not checked. The code requires the table to have a HostName row before this form
        ' loads.
        dr.Read()
        intcnt = dr.FieldCount
        Dim intsetcount As Integer
        If swvblestbl = "switchvariables" Then
            intsetcount = 1
        Else
            intsetcount = 2
        End If
        dev_sel = dr(intsetcount)
        dev_hostname = dev_sel
        'fetch the devicename corresponding to the hostname
        Dim intsel As Integer
        If swvblestbl = "switchvariables" Then
            intcnt = intcnt - 1
            intsel = 1
            While intsel <= intcnt
                If dr(intsel) = dev_sel Then
                    dev_sel = dr.GetName(intsel)
                    Exit While
                End If
                intsel = intsel + 1
            End While
        Else
            intcnt = intcnt
            intsel = 2
            While intsel <= intcnt
                If dr(intsel) = dev_sel Then
                    dev_sel = dr.GetName(intsel)
                    Exit While
                End If
                intsel = intsel + 2
            End While
        End If
        dr.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds netdgm_devcoord from the export file. It skips lines up to
    ''' "&lt;img_coordinates&gt;" and reads the table's column names and types. Then it deletes
    ''' every row and inserts one row per record. Each following line is one field value, in column
    ''' order. A line starting with "EOR" ends a record, and a blank line or the end of the file
    ''' ends the section.
    ''' </summary>
    Private Sub fetchdevcoord_savetotable()
        Dim i As Integer
        Dim colname As String = ""
        Dim colvalue As String = ""
        Dim coltyp() As String
        Dim x As Integer
        Dim s As String
        Dim dr As OleDb.OleDbDataReader
        Dim cmd As OleDb.OleDbCommand
        Dim pth As String = gstrpath & expfilepath
        Dim read1line As String
        'The following section is for concerning the process whether a file exists
        If IO.File.Exists(pth) = True Then
            Dim fs As New IO.FileStream(pth, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sr As New IO.StreamReader(fs)
            'it moves to the img_coordinates section
            While sr.Peek <> -1
                read1line = sr.ReadLine
                read1line = Trim(read1line)
                If read1line = "<img_coordinates>" Then
                    Exit While
                End If
            End While
            cmd = New OleDb.OleDbCommand("select * from netdgm_devcoord", con)
            cmd.ExecuteNonQuery()
            dr = cmd.ExecuteReader
            dr.Read()
            ' Column names are joined into a comma list for the insert. Each type name is kept by
            ' position so every value can be formatted by configstr.
            i = dr.FieldCount - 1
            ReDim coltyp(i)
            For x = 0 To i
                colname = colname & dr.GetName(x) & ","
                coltyp(x) = dr.GetFieldType(x).ToString
            Next
            dr.Close()
            colname = Strings.Left(colname, Len(colname) - 1)
            i = 0
            ' The delete runs whenever the file exists. If the file has no "<img_coordinates>"
            ' line, the loop below reads nothing and the table is left empty.
            cmd = New OleDb.OleDbCommand("delete * from netdgm_devcoord", con)
            cmd.ExecuteNonQuery()
            Dim pos1 As Integer
            While sr.Peek <> -1
                read1line = sr.ReadLine
                read1line = Trim(read1line)
                If read1line = "" Then
                    Exit While
                End If
                pos1 = InStr(read1line, "EOR")
                ' Only a line that begins with "EOR" closes a record. The trailing comma is cut
                ' off, the row is inserted, and the column index goes back to 0 for the next
                ' record. For example, lines "3", "120", "45", "EOR" give values(v1,v2,v3), with
                ' each value formatted by configstr for its column type.
                If pos1 = 1 Then
                    colvalue = Strings.Left(colvalue, Len(colvalue) - 1)
                    cmd = New OleDb.OleDbCommand("insert into netdgm_devcoord(" & colname & ") values(" & colvalue & ")", con)
                    cmd.ExecuteNonQuery()
                    colvalue = ""
                    i = 0
                Else
                    s = configstr(read1line, coltyp(i))
                    colvalue = colvalue & s & ","
                    i = i + 1
                End If
            End While
            ' Closing the StreamReader also closes the FileStream under it.
            sr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets blncloseclk so that FormClosing takes its close-button branch, which clears the flag
    ''' again and leaves gblnnetdgmclose True.
    ''' </summary>
    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click

        gblnnetdgmclose = True
        blnselcloseclk = False
        blncloseclk = True
        Me.Close()
    End Sub
End Class
