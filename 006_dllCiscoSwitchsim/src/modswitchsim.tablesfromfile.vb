Imports Microsoft.VisualBasic
Imports System
Imports System.IO

Partial Module modswitchsim
    ''' <summary>
    ''' Builds sw_riplist rows. For each interface of a device whose device index is 1, or which has
    ''' no device row, it follows the next-hop device. When that neighbour's index is not 1, it
    ''' records the neighbour and then each device reached from it, all under the starting device's
    ''' name, interface and ip.
    ''' </summary>
    Sub add_sw_riplist()
        '******************************************************
        '*****inserts the data's into the sw_riplist table*****
        '******************************************************
        Dim a As Integer = 0
        Dim b As Integer = 0
        Dim master_dev As String
        Dim sub_dev As String
        Dim mask_int As String
        Dim sub_ip As String
        Dim comm As OleDb.OleDbCommand
        Dim dr, drnext As OleDb.OleDbDataReader
        Dim tmplist(0) As String
        ' The join yields, per interface, the owning device name (0), interface name (1), ip (2),
        ' next-hop device name (3) and next-hop interface name (4); later code reads them by these
        ' positions.
        comm = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        dr = comm.ExecuteReader
        Do While dr.Read
            master_dev = dr.Item(0)
            sub_dev = dr.Item(0)
            mask_int = dr.Item(1)
            sub_ip = dr.Item(2)
            a = fetch_deviceid(master_dev)
            ' fetch_deviceid returns 0 when the name is not in device, so an unknown device is
            ' handled the same as index 1.
            If a = 0 Then a = 1
            If a = 1 Then
                sub_dev = dr.Item(3)
                a = fetch_deviceid(sub_dev)
                If a = 0 Then a = 1
                If a <> 1 Then
                    ' tmplist comes back with one empty slot at the end, so its last filled entry
                    ' is at UBound - 1; for an empty result {""}, b starts at -1 and the walk is
                    ' skipped.
                    tmplist = insert_swriplisttable(sub_dev, sub_ip, mask_int, master_dev)
                    b = UBound(tmplist) - 1
                    ' b walks tmplist from the end. Each pass queries the neighbours of tmplist(b)
                    ' other than the current sub_dev. When a new row is inserted, that device is
                    ' appended and b jumps to it, so newly found devices are expanded before older
                    ' ones.
                    Do While b >= 0
                        Dim nxt_dev = tmplist(b)
                        Dim flag As Boolean
                        flag = False
                        comm = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[next_hop_devname] <> ? ", Connection)
                        ' OleDb binds ? placeholders by position, not by name, so the AddWithValue
                        ' calls must stay in the same order as the placeholders.
                        comm.Parameters.AddWithValue("@dev_name", nxt_dev)
                        comm.Parameters.AddWithValue("@next_hop_devname", sub_dev)
                        drnext = comm.ExecuteReader
                        Do While drnext.Read
                            sub_dev = drnext.Item(3)
                            a = fetch_deviceid(sub_dev)
                            ' Unlike the checks above, a 0 from fetch_deviceid is not turned into
                            ' 1 here, so a next hop missing from device passes this test.
                            If a <> 1 Then
                                Dim dr1 As OleDb.OleDbDataReader
                                comm = New OleDb.OleDbCommand("select * from sw_riplist where mast_dev = ? And mast_int = ? and sub_dev = ? ", Connection)
                                comm.Parameters.AddWithValue("@mast_dev", master_dev)
                                comm.Parameters.AddWithValue("@mast_int", mask_int)
                                comm.Parameters.AddWithValue("@sub_dev", sub_dev)
                                dr1 = comm.ExecuteReader
                                ' The lookup on (mast_dev, mast_int, sub_dev) keeps a device from
                                ' being stored twice for the same starting device and interface.
                                If Not dr1.HasRows Then
                                    dr1.Read()
                                    flag = True
                                    If sub_dev <> "UA" Then
                                        comm = New OleDb.OleDbCommand("INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)", Connection)
                                        comm.Parameters.AddWithValue("@sub_dev", sub_dev)
                                        ' dr still points at the outer row, so these values equal
                                        ' sub_ip, mask_int and master_dev.
                                        comm.Parameters.AddWithValue("@mast_ip", dr.Item(2))
                                        comm.Parameters.AddWithValue("@mast_int", dr.Item(1))
                                        comm.Parameters.AddWithValue("@mast_dev", dr.Item(0))
                                        comm.ExecuteNonQuery()
                                        ' The new device fills the empty last slot and a fresh
                                        ' empty slot is added, keeping the trailing-empty-slot
                                        ' layout; e.g. {"A",""} becomes {"A","B",""} and b becomes
                                        ' 1.
                                        tmplist(UBound(tmplist)) = sub_dev
                                        ReDim Preserve tmplist(UBound(tmplist) + 1)
                                        b = UBound(tmplist) - 1
                                    End If
                                End If
                                dr1.Close()
                            End If
                        Loop
                        drnext.Close()
                        ' When this pass inserted nothing, the walk moves to the previous entry; b
                        ' below 0 ends it.
                        If Not flag Then b = b - 1
                    Loop
                End If
            End If
        Loop
        dr.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the device row whose Device_Name matches, or 0, the function's
    ''' default, when no row matches; only the first matching row is read.
    ''' </summary>
    Private Function fetch_deviceid(ByVal nxtdev As String) As Integer
        'returns the index of wired/wireless device
        Dim comm As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        comm = New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
        comm.Parameters.AddWithValue("@Device_Name", nxtdev)
        dr = comm.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            fetch_deviceid = dr.Item(0)
        End If
        dr.Close()
    End Function
    ''' <summary>
    ''' Records dev_name under the given master values unless it is "UA". It then records each next
    ''' hop of dev_name whose device index is neither 0 nor 1 and whose name is not "UA", and
    ''' returns those next hops for the caller to expand further.
    ''' </summary>
    Private Function insert_swriplisttable(ByVal dev_name As String, master_ip As String, master_int As String, master_dev As String) As String()
        Dim strtmp As String
        Dim tmplist(0) As String
        If dev_name <> "UA" Then
            strtmp = "INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)"
            Dim comm As New OleDb.OleDbCommand(strtmp, Connection)
            comm.Parameters.AddWithValue("@sub_dev", dev_name)
            comm.Parameters.AddWithValue("@mast_ip", master_ip)
            comm.Parameters.AddWithValue("@mast_int", master_int)
            comm.Parameters.AddWithValue("@mast_dev", master_dev)
            comm.ExecuteNonQuery()
        End If
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name],[" & swiptbl & "].[int_name], [" & swiptbl & "].[ip], [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[next_hop_intname] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", dev_name)
        Dim dr As OleDb.OleDbDataReader
        dr = cmd.ExecuteReader
        ReDim tmplist(0)
        Do While dr.Read
            ' dev_name is reused to hold each row's next-hop device name (column 3), so it no
            ' longer holds the argument after the loop starts.
            dev_name = dr.Item(3)
            Dim a As Integer = 1
            a = fetch_deviceid(dev_name)
            If a = 0 Then a = 1
            If a <> 1 Then
                If dev_name = "UA" Then Continue Do
                strtmp = "INSERT INTO sw_riplist (sub_dev,mast_ip,mast_int,mast_dev) VALUES (?,?,?,?)"
                Dim comm As New OleDb.OleDbCommand(strtmp, Connection)
                comm.Parameters.AddWithValue("@sub_dev", dev_name)
                comm.Parameters.AddWithValue("@mast_ip", master_ip)
                comm.Parameters.AddWithValue("@mast_int", master_int)
                comm.Parameters.AddWithValue("@mast_dev", master_dev)
                comm.ExecuteNonQuery()
                ' Entries are appended before a trailing empty slot; e.g. next hops "B" and "C"
                ' give {"B","C",""}.
                tmplist(UBound(tmplist)) = dev_name
                ReDim Preserve tmplist(UBound(tmplist) + 1)
            End If
        Loop
        dr.Close()
        insert_swriplisttable = tmplist
    End Function

    ''' <summary>
    ''' The device and interface tables are loaded first because adddeviceinfo_tostptable copies
    ''' from SwitchDeviceTable and must see the freshly loaded devices.
    ''' </summary>
    Sub openfile(fname As String)
        insertdatato_devtblfromfile(fname)
        Call adddeviceinfo_tostptable()
    End Sub
    Sub adddeviceinfo_tostptable()
        Dim cmd As OleDb.OleDbCommand
        ' stp_info is emptied first so it ends up with exactly one row per SwitchDeviceTable row.
        cmd = New OleDb.OleDbCommand("delete * from stp_info", Connection)
        cmd.ExecuteNonQuery()
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("SELECT * from " & SwitchDeviceTable, Connection)
        dr = cmd.ExecuteReader
        Do While dr.Read
            cmd = New OleDb.OleDbCommand("insert into stp_info(devnum,devname) values(?,?)", Connection)
            ' The first two columns of each SwitchDeviceTable row become devnum and devname.
            cmd.Parameters.AddWithValue("@devnum", dr.Item(0))
            cmd.Parameters.AddWithValue("@devname", dr.Item(1))
            cmd.ExecuteNonQuery()
        Loop
        dr.Close()
    End Sub

    ''' <summary>
    ''' Reads the file's device section into device and into the per-device columns of swvblestbl.
    ''' It then lets insertdatato_riptablefromfile continue reading the same open reader for the
    ''' interface section. If the file does not exist, nothing is read or written.
    ''' </summary>
    Private Sub insertdatato_devtblfromfile(fname As String)
        Dim tmpstring As String = ""
        Dim value As String = ""
        Dim index As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim tmp As String = ""
        If File.Exists(fname) = True Then
            Dim fstr As New FileStream(fname, FileMode.Open,
                                       FileAccess.Read)
            ' objread is a module-level reader shared with insertdatato_riptablefromfile, which
            ' carries on from the line after the one this loop stopped on.
            objread = New StreamReader(fstr)
            Try
            Do While objread.Peek <> -1
                tmpstring = objread.ReadLine
                tmpstring = Trim(tmpstring)
                ' Either marker ends the device section; the marker line itself is consumed here.
                If tmpstring = "<routing information>" Or tmpstring = "<ospf information>" Then Exit Do
                Dim start_index As Integer = InStr(tmpstring, "<")
                Dim end_index As Integer = InStr(tmpstring, "[")
                ' A line starting with "<" opens a device block. Its inner text, with the first
                ' and last characters dropped, is the model; e.g. "<2950>" gives "2950". The very
                ' next line, stripped the same way, is the device name.
                If start_index = 1 Then
                    value = Left(tmpstring, Len(tmpstring) - 1)
                    value = Right(value, Len(value) - 1)
                    ' Listed models map to index 1, 2 or 3, and the model text becomes Dev_cat. A
                    ' model in no list keeps the index and category of the previous block, which
                    ' are 0 and "" before any match.
                    If value = "2501" Or value = "2503" Or value = "2610" Or value = "2620" Or value = "2621" Or value = "805" Or
                        value = "806" Or value = "1710" Or value = "1720" Or value = "3620" Or value = "3640" Or
                        value = "2610XM" Or value = "2620XM" Or value = "1905" Or value = "1921" Or value = "1941" Or value = "2611XM" Or
                        value = "2621XM" Then
                        index = 1
                        tmp = value
                    ElseIf value = "2950" Or value = "1912" Or value = "2960-8TC-L" Or value = "2960-24TT-L" Or
                        value = "2970G-24T" Or value = "2960S-24PS-L" Then
                        index = 2
                        tmp = value
                    ElseIf value = "PC" Or value = "Work Station" Then
                        index = 3
                        tmp = value
                    End If
                    tmpstring = objread.ReadLine
                    tmpstring = Trim(tmpstring)
                    value = Left(tmpstring, Len(tmpstring) - 1)
                    value = Right(value, Len(value) - 1)
                    cmd = New OleDb.OleDbCommand("INSERT INTO device (dev_index,Dev_cat,Device_Name) VALUES (?,?,?)", Connection)
                    cmd.Parameters.AddWithValue("@dev_index", index)
                    cmd.Parameters.AddWithValue("@Dev_cat", tmp)
                    cmd.Parameters.AddWithValue("@Device_Name", value)
                    cmd.ExecuteNonQuery()
                    ' Each device also gets its own MEMO column in swvblestbl, which the
                    ' "name:value" lines below fill in.
                    Call addingcolumnto_routervariables_table(value)
                ElseIf InStr(tmpstring, ":") > 0 Then
                    Dim separatorindex As Integer = InStr(tmpstring, ":")
                    Dim cmdstring As String = Right(tmpstring, Len(tmpstring) - separatorindex)
                    ' This reduces to Left(tmpstring, separatorindex - 1); for "ab:cd",
                    ' separatorindex is 3 and the result is "ab".
                    Dim Config_Variable As String = Left(tmpstring, Len(tmpstring) - (Len(tmpstring) - (separatorindex - 1)))
                    If Config_Variable = "netpath" Then
                        ndgmpath = cmdstring
                    Else
                        ' The setting goes into the column of the device named last, since value
                        ' still holds that name, on the row whose Config_Variable matches.
                        ' bracketname throws for a name containing a square bracket.
                        cmd = New OleDb.OleDbCommand("UPDATE " & swvblestbl & " SET " & bracketname(value) & " = ? WHERE Config_Variable = ?", Connection)
                        cmd.Parameters.AddWithValue("@value", cmdstring)
                        cmd.Parameters.AddWithValue("@Config_Variable", Config_Variable)
                        cmd.ExecuteNonQuery()
                    End If
                End If
            Loop
            ' This call sits inside the Try so objread is still open. The Finally closes it only
            ' after the interface section has been read, and also when an exception escapes.
            Call insertdatato_riptablefromfile(fname)
            Finally
            objread.Close()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds to swvblestbl a MEMO column named after the device.
    ''' </summary>
    Private Sub addingcolumnto_routervariables_table(ByVal colname As String)
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("ALTER TABLE " & swvblestbl & " ADD COLUMN " & bracketname(colname) & " MEMO", Connection)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Wraps a name in square brackets for use as an SQL identifier; e.g. "SW 1" becomes "[SW 1]".
    ''' Nothing, or any name holding "[" or "]", raises ArgumentException, because a bracket inside
    ''' the name would end the bracketed identifier early.
    ''' </summary>
    Private Function bracketname(ByVal name As String) As String
        If name Is Nothing OrElse name.IndexOfAny(New Char() {"["c, "]"c}) >= 0 Then
            Throw New ArgumentException("Invalid column name: " & name)
        End If
        Return "[" & name & "]"
    End Function
    ''' <summary>
    ''' Reads the interface section from objread into swiptbl. Devices are added to
    ''' SwitchDeviceTable, frdevtble and int_device as their name tags appear, and next-hop data is
    ''' filled in at the end. A record is a device number tag, a device name tag, then value lines
    ''' in swiptbl column order.
    ''' </summary>
    Private Sub insertdatato_riptablefromfile(ByVal fname As String)
        Dim tmpstr As String = ""
        Dim dr As OleDb.OleDbDataReader
        Dim tableheader As String
        Dim tmpdat As String = ""
        Dim tmpdattype(), objcmd As String
        Dim i, x, tmpindex, sid As Integer
        Dim tmpString As String
        Dim dev_index As String = ""
        ReDim deviceinfoarr(0)
        Dim cmd As OleDb.OleDbCommand
        cmd = New OleDb.OleDbCommand("select * from " & swiptbl, Connection)
        dr = cmd.ExecuteReader
        dr.Read()
        ' swiptbl's column names and .NET types are read once. tmpdat becomes the column list for
        ' the inserts, and tmpdattype lets configstr format each value line for its column.
        x = dr.FieldCount - 1
        ReDim tmpdattype(x)
        For i = 0 To x
            tableheader = dr.GetName(i)
            tmpdat = tmpdat & tableheader & ","
            tmpdattype(i) = dr.GetFieldType(i).ToString
        Next
        dr.Close()
        tmpdat = Left(tmpdat, Len(tmpdat) - 1)
        tmpindex = 0
        Do While objread.Peek <> -1
            tmpString = objread.ReadLine
            tmpString = Trim(tmpString)
            ' And binds tighter than Or, so this tests for "<ospf information>" with a record
            ' pending, or for "<description>". Either one flushes the pending record and ends the
            ' section.
            If tmpString = "<ospf information>" And Trim(tmpstr) <> "" Or tmpString = "<description>" Then
                If Trim(tmpstr) <> "" Then
                tmpstr = Left(tmpstr, Len(tmpstr) - 1)
                cmd = New OleDb.OleDbCommand("insert into " & swiptbl & "(" & tmpdat & ") values(" & tmpstr & ")", Connection)
                cmd.ExecuteNonQuery()
                End If
                tmpstr = ""
                tmpindex = 0
                Exit Do
            ElseIf (InStr(tmpString, "<R") Or InStr(tmpString, "<PC") Or InStr(tmpString, "<SW") Or InStr(tmpString, "<WS") Or InStr(tmpString, "<2950")) = 0 Then
                ' A tag without those prefixes is a device number tag. It ends any record in
                ' progress, inserting it, and sets dev_index and sid from the text between its
                ' first and last characters.
                If InStr(tmpString, "<") > 0 Then
                    If Trim(tmpstr) <> "" Then
                        tmpstr = Left(tmpstr, Len(tmpstr) - 1)
                        cmd = New OleDb.OleDbCommand("insert into " & swiptbl & "(" & tmpdat & ") values(" & tmpstr & ")", Connection)
                        cmd.ExecuteNonQuery()
                        tmpstr = ""
                        tmpindex = 0
                        dev_index = Mid(tmpString, 2, Len(tmpString) - 2) & ","
                        sid = dev_index
                        sid = Left(sid, Len(sid) - 1)
                    Else
                        dev_index = Mid(tmpString, 2, Len(tmpString) - 2) & ","
                        sid = dev_index
                        sid = Left(sid, Len(sid) - 1)
                    End If
                Else
                    ' A plain line is the record's next value. tmpindex picks its column, so value
                    ' lines must follow swiptbl column order and must not outnumber its columns.
                    tmpString = Trim(tmpString)
                    objcmd = configstr(tmpString, tmpdattype(tmpindex))
                    tmpstr = tmpstr & objcmd & ","
                    tmpindex = tmpindex + 1
                End If
            Else
                ' A device name tag is stored under the dev_no taken from the last number tag,
                ' sid. Its inner text is the name. The device is added to the three tables only
                ' when SwitchDeviceTable has no row with that dev_no, so a repeated number keeps
                ' its first name.
                cmd = New OleDb.OleDbCommand("select * from " & SwitchDeviceTable & " where dev_no = " & sid, Connection)
                dr = cmd.ExecuteReader
                tmpString = Left(tmpString, Len(tmpString) - 1)
                tmpString = Right(tmpString, Len(tmpString) - 1)
                dev_index = dev_index & "'" & tmpString & "'"
                If Not dr.HasRows Then
                    cmd = New OleDb.OleDbCommand("INSERT INTO " & SwitchDeviceTable & " (dev_no,dev_name) VALUES (?,?)", Connection)
                    cmd.Parameters.AddWithValue("@dev_no", sid)
                    cmd.Parameters.AddWithValue("@dev_name", tmpString)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDb.OleDbCommand("INSERT INTO " & frdevtble & " (dev_no,dev_name) VALUES (?,?)", Connection)
                    cmd.Parameters.AddWithValue("@dev_no", sid)
                    cmd.Parameters.AddWithValue("@dev_name", tmpString)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDb.OleDbCommand("INSERT INTO int_device (int_index,dev_name) VALUES (?,?)", Connection)
                    cmd.Parameters.AddWithValue("@int_index", sid)
                    cmd.Parameters.AddWithValue("@dev_name", tmpString)
                    cmd.ExecuteNonQuery()
                    dev_index = ""
                End If
                dr.Close()
            End If
        Loop
        ' This runs after every record is in swiptbl, because it reads that table whole.
        Call insertnexthopipinfotoritable()
    End Sub
    ''' <summary>
    ''' Copies swiptbl interfaces into friptble and int_det. It then fills each interface's
    ''' next_hopip and next_hopmask from the neighbour interface that the row names.
    ''' </summary>
    Private Sub insertnexthopipinfotoritable()
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        cmd = New OleDb.OleDbCommand("select * from " & swiptbl, Connection)
        dr = cmd.ExecuteReader
        Do While dr.Read
            ' Rows with rip_index 0 are left out of friptble and int_det.
            If dr("rip_index") <> 0 Then
                cmd = New OleDb.OleDbCommand("INSERT INTO " & friptble & " (int_index,int_name,ref) VALUES (?,?,?)", Connection)
                cmd.Parameters.AddWithValue("@int_index", dr("rip_index"))
                cmd.Parameters.AddWithValue("@int_name", dr("int_name"))
                cmd.Parameters.AddWithValue("@ref", dr("ref"))
                cmd.ExecuteNonQuery()
                cmd = New OleDb.OleDbCommand("INSERT INTO int_det (int_index,int_name,ip_address,mask_address,ref) VALUES (?,?,?,?,?)", Connection)
                cmd.Parameters.AddWithValue("@int_index", dr("rip_index"))
                cmd.Parameters.AddWithValue("@int_name", dr("int_name"))
                cmd.Parameters.AddWithValue("@ip_address", dr("ip"))
                cmd.Parameters.AddWithValue("@mask_address", dr("Mask"))
                cmd.Parameters.AddWithValue("@ref", dr("ref"))
                cmd.ExecuteNonQuery()
            End If
        Loop
        dr.Close()
        ' This joined SELECT * is read by position: item 0 is used as the device number, item 4 as
        ' the local interface name, and items 7 and 8 as the next-hop device and interface.
        cmd = New OleDb.OleDbCommand("SELECT * FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] ", Connection)
        dr = cmd.ExecuteReader
        Do While dr.Read
            ' When the next-hop device or interface is "UA", no neighbour lookup is done and the
            ' row keeps its current next-hop values.
            If dr.Item(7) <> "UA" And dr.Item(8) <> "UA" Then
                Dim refnum As Integer = dr.Item(0)
                Dim nxtipport As String = dr.Item(4)
                Dim nxtiphname As String = dr.Item(7)
                Dim nxtipinterface As String = dr.Item(8)
                cmd = New OleDb.OleDbCommand("SELECT [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[int_name] = ? ", Connection)
                cmd.Parameters.AddWithValue("@dev_name", nxtiphname)
                cmd.Parameters.AddWithValue("@int_name", nxtipinterface)
                Dim drnext As OleDb.OleDbDataReader
                Dim nxtiphostip As String
                Dim nxtiphostinterface As String
                drnext = cmd.ExecuteReader
                If drnext.HasRows() Then
                    drnext.Read()
                    nxtiphostip = drnext.Item(0)
                    ' Despite its name, nxtiphostinterface holds the neighbour's mask (column 1 of
                    ' the lookup), which goes into next_hopmask; an empty ip or mask is stored as
                    ' "UA".
                    nxtiphostinterface = drnext.Item(1)
                    If nxtiphostip = "" Then nxtiphostip = "UA"
                    If nxtiphostinterface = "" Then nxtiphostinterface = "UA"
                    ' Only the current device's row for that interface is updated, matched by
                    ' int_name and ref.
                    cmd = New OleDb.OleDbCommand("UPDATE " & swiptbl & " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = ?", Connection)
                    cmd.Parameters.AddWithValue("@next_hopip", nxtiphostip)
                    cmd.Parameters.AddWithValue("@next_hopmask", nxtiphostinterface)
                    cmd.Parameters.AddWithValue("@int_name", nxtipport)
                    cmd.Parameters.AddWithValue("@ref", refnum)
                    cmd.ExecuteNonQuery()
                End If
                drnext.Close()
            End If
        Loop
        dr.Close()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' For each "number:name" entry of deviceinfoarr, adds the device to SwitchDeviceTable,
    ''' frdevtble and int_device when its number is not yet in SwitchDeviceTable. The array's last
    ''' slot is not read.
    ''' </summary>
    Private Sub insertdatatoroutdevtable()
        Dim deviceno As Integer = 0
        Dim devicename As String = ""
        Dim rs As OleDb.OleDbDataReader
        For i = 0 To UBound(deviceinfoarr) - 1
            Dim car() As String
            car = Split(deviceinfoarr(i), ":")
            ' An entry without a colon reuses the number and name of the previous entry, which are
            ' 0 and "" at first.
            If UBound(car) > 0 Then
                deviceno = car(0)
                devicename = car(1)
            End If
            Dim cmd As OleDb.OleDbCommand
            cmd = New OleDb.OleDbCommand("select * from " & SwitchDeviceTable & " where dev_no = " & deviceno, Connection)
            rs = cmd.ExecuteReader
            If Not rs.HasRows Then
                rs.Read()
                cmd = New OleDb.OleDbCommand("INSERT INTO " & SwitchDeviceTable & " (dev_no,dev_name) VALUES (?,?)", Connection)
                cmd.Parameters.AddWithValue("@dev_no", deviceno)
                cmd.Parameters.AddWithValue("@dev_name", devicename)
                cmd.ExecuteNonQuery()
                cmd = New OleDb.OleDbCommand("INSERT INTO " & frdevtble & " (dev_no,dev_name) VALUES (?,?)", Connection)
                cmd.Parameters.AddWithValue("@dev_no", deviceno)
                cmd.Parameters.AddWithValue("@dev_name", devicename)
                cmd.ExecuteNonQuery()
                cmd = New OleDb.OleDbCommand("INSERT INTO int_device (int_index,dev_name) VALUES (?,?)", Connection)
                cmd.Parameters.AddWithValue("@int_index", deviceno)
                cmd.Parameters.AddWithValue("@dev_name", devicename)
                cmd.ExecuteNonQuery()
            End If
            rs.Close()
        Next
    End Sub
    ''' <summary>
    ''' Reads the file's "&lt;subint information&gt;" section up to "&lt;img_coordinates&gt;" and
    ''' stores each sub-interface number in frmaptble against the friptble interface it belongs to.
    ''' </summary>
    Private Sub subint_fromfile(ByVal fname As String)
        Dim txtline, fetdevname, fetinterface As String
        Dim ID As Integer
        fetdevname = ""
        fetinterface = ""
        Dim fileno As Integer = FreeFile()
        FileOpen(fileno, fname, OpenMode.Input)
        'input header information
        Do Until EOF(fileno)
            txtline = LineInput(fileno)
            If txtline = "<subint information>" Then Exit Do
        Loop
        'reading and adding subint number
        Do Until EOF(fileno)
            txtline = LineInput(fileno)
            If txtline = "<img_coordinates>" Then Exit Do
            Dim start_index As Integer = InStr(txtline, "<")
            ' "<name>" sets the current device, and a line containing "serial" in any case sets
            ' the current interface. Every other line is a sub-interface number for that device
            ' and interface pair.
            If start_index = 1 Then
                fetdevname = Left(txtline, Len(txtline) - 1)
                fetdevname = Right(fetdevname, Len(fetdevname) - 1)
            ElseIf InStr(UCase(txtline), "SERIAL") > 0 Then
                fetinterface = txtline
            Else
                Dim cmd As OleDb.OleDbCommand
                Dim rs As OleDb.OleDbDataReader
                cmd = New OleDb.OleDbCommand("SELECT " & friptble & ".int_index FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
                cmd.Parameters.AddWithValue("@dev_name", fetdevname)
                cmd.Parameters.AddWithValue("@int_name", fetinterface)
                rs = cmd.ExecuteReader
                ' The reader is closed before the insert. When the device and interface pair is
                ' not found through frdevtble and friptble, the number is skipped.
                Dim found As Boolean = rs.HasRows
                If found Then
                    rs.Read()
                    ID = rs.Item(0)
                End If
                rs.Close()
                If found Then
                cmd = New OleDb.OleDbCommand("insert into " & frmaptble & "(subint_num, ref) values(?,?)", Connection)
                ' The line is stored as it was read, untrimmed.
                cmd.Parameters.AddWithValue("@subint_num", txtline)
                cmd.Parameters.AddWithValue("@ref", ID)
                cmd.ExecuteNonQuery()
                End If
            End If
        Loop
        FileClose(fileno)
    End Sub
End Module
