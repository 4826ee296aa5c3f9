' Loads a saved simulation file into the OLE DB database behind `Connection`, one marked section
' of the file at a time. insertdatato_devtblfromfile reads device headers and name:value settings,
' then passes the module-level `objread` reader to insertdatato_riptablefromfile, which carries on
' from the same line and then calls insertnexthopipinfotoritable to copy interface rows and fill
' in next hops. subint_fromfile and spanningtreeswmacaddr_fromfile each reopen the file and skip
' ahead to their own marker; subint_fromfile looks up the frdevtble and friptble rows written by
' the earlier chain. Column types read from a table's schema drive configparam, and addvalueparams
' binds those values to "?" placeholders. bracketname wraps identifiers taken from file text,
' which cannot be passed as parameters.
Imports System.IO
Imports System.Data.OleDb
Imports System.Collections.Generic

Partial Module modswitchsim
    'DataBase Connection 

    'table name

    'Used in sharing after the sim file is opened



    Private Sub insertdatato_devtblfromfile(ByVal fname As String)

        ' Parses the device section: a bracketed model line, then a bracketed name line, then
        ' name:value settings that belong to the last named device. The first loop stops at the
        ' routing or OSPF marker and leaves the reader there for the routing parser.
        Dim record As String = ""
        Dim pos As Integer
        Dim tempstr As String = ""
        Dim dev_type As Integer
        Dim dev_category As String = ""

        If System.IO.File.Exists(fname) = True Then

            Dim objreadfile As New FileStream(fname, FileMode.Open, FileAccess.Read)
            ' `objread` is module-level so insertdatato_riptablefromfile can go on reading from
            ' where this loop stopped, instead of reopening the file.
            objread = New StreamReader(objreadfile)
            Try
            Do While objread.Peek() <> -1
                record = objread.ReadLine() ' Reading the data from the file.
                record = Trim(record)
                If record = "<routing information>" Or record = "<ospf information>" Then
                    Exit Do
                End If
                pos = InStr(record, "<")
                Dim pos_b As Integer = InStr(record, "[")

                ' A line that starts with "<" is a model header; the first and last characters are
                ' cut, so "<2950>" gives "2950".
                If pos = 1 Then
                    pos = 0
                    tempstr = Left(record, Len(record) - 1)
                    tempstr = Right(tempstr, Len(tempstr) - 1)


                    ' Model text maps to dev_index 1, 2 or 3. A model in none of these lists
                    ' leaves dev_type and dev_category at the previous header's values, or at 0
                    ' and "" for the first header.
                    If (tempstr = "2501" Or tempstr = "2503" Or tempstr = "2610" Or tempstr = "2620" Or _
                    tempstr = "2621" Or tempstr = "805" Or tempstr = "806" Or tempstr = "1710" Or _
                    tempstr = "1720" Or tempstr = "3620" Or tempstr = "3640" Or tempstr = "2610XM" Or _
                    tempstr = "2620XM" Or tempstr = "1905" Or tempstr = "1921" Or tempstr = "1941" Or _
                    tempstr = "2611XM" Or tempstr = "2621XM") Then
                        dev_type = 1
                        dev_category = tempstr
                    ElseIf tempstr = "2950" Or tempstr = "1912" Or tempstr = "2960-8TC-L" Or tempstr = "2960-24TT-L" _
                    Or tempstr = "2970G-24T" Or tempstr = "2960S-24PS-L" Then
                        dev_type = 2
                        dev_category = tempstr
                    ElseIf (tempstr = "PC" Or tempstr = "Work Station") Then
                        dev_type = 3
                        dev_category = tempstr
                    End If
                    ' The line after a model header is taken as the device name in the same
                    ' bracketed form, for example "<R1>" gives "R1".
                    record = objread.ReadLine()
                    record = Trim(record)
                    tempstr = Left(record, Len(record) - 1)
                    tempstr = Right(tempstr, Len(tempstr) - 1)
                    Dim cmd As New OleDbCommand("INSERT INTO device (dev_index,Dev_cat,Device_Name) VALUES (?, ?, ?)", Connection)
                    cmd.Parameters.AddWithValue("@dev_index", dev_type)
                    cmd.Parameters.AddWithValue("@Dev_cat", dev_category)
                    cmd.Parameters.AddWithValue("@Device_Name", tempstr)
                    cmd.ExecuteNonQuery()

                    ' Each device gets its own MEMO column in the variables table, named after the
                    ' device, and the setting lines that follow write into that column.
                    addingcolumnto_routervariables_table(tempstr)
                ElseIf InStr(record, ":") > 0 Then
                    ' Example: "hostname:R1" gives poscnt 9, varval "R1" and varnam
                    ' "hostname". A line without a colon is skipped.
                    Dim poscnt As Integer = InStr(record, ":") ' Finding the colon position and update the information.
                    Dim varval As String = Right(record, Len(record) - poscnt)
                    Dim varnam As String = Left(record, Len(record) - (Len(record) - (poscnt - 1)))
                    ' "netpath" is kept in ndgmpath and not written to the table.
                    If varnam = "netpath" Then
                        ndgmpath = varval
                    Else
                        ' tempstr still holds the device name read at the last header, so the
                        ' value goes into that device's column on the row whose Config_Variable
                        ' matches the name before the colon.
                        Dim cmdnw As New OleDbCommand("UPDATE " & swvblestbl & " SET " & bracketname(tempstr) & " = ? WHERE Config_Variable = ?", Connection)
                        cmdnw.Parameters.AddWithValue("@varval", varval)
                        cmdnw.Parameters.AddWithValue("@varnam", varnam)
                        cmdnw.ExecuteNonQuery()
                    End If
                End If
            Loop
            ' Must run before the Finally block closes objread, since the routing parser reads the
            ' rest of the file through it.
            insertdatato_riptablefromfile(fname)
            Finally
                objread.Close()
            End Try
        End If
    End Sub

    Private Sub addingcolumnto_routervariables_table(ByVal colname As String)
        Dim cmd As New OleDbCommand("ALTER TABLE " & swvblestbl & " ADD COLUMN " & bracketname(colname) & " MEMO", Connection)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Reads the routing section into swiptbl. A "&lt;n&gt;" line starts a new row and saves the
    ''' previous one; a device header line ("&lt;R…", "&lt;PC…", "&lt;SW…", "&lt;WS…", "&lt;2950…")
    ''' registers that device under the index from the last "&lt;n&gt;"; any other line is the next
    ''' column value of the current row.
    ''' </summary>
    Private Sub insertdatato_riptablefromfile(ByVal fname As String)
        Dim record As String = ""
        Dim pos As Integer

        Dim cmdprm As OleDbCommand
        Dim dataread As OleDbDataReader
        Dim fieldname As String
        Dim insertstr As String = ""
        Dim disstr As String = ""
        Dim fieldtypearr() As String
        Dim fieldcount As Integer
        Dim cnt As Integer
        Dim ripvals As New List(Of Object)

        ' Reset to a one-element array; insertdatatoroutdevtable reads this array.
        deviceinfoarr = New String(0) {}

        ' Only the schema is used: column names give the INSERT column list and column types
        ' decide how each value line is converted.
        cmdprm = New OleDbCommand("select * from " & swiptbl, Connection)
        dataread = cmdprm.ExecuteReader()
        dataread.Read()

        fieldcount = dataread.FieldCount
        fieldcount = fieldcount - 1
        ReDim fieldtypearr(fieldcount)

        For cnt = 0 To fieldcount
            fieldname = dataread.GetName(cnt)
            insertstr = insertstr & fieldname & ","
            fieldtypearr(cnt) = dataread.GetFieldType(cnt).ToString()
        Next
        dataread.Close()
        ' Drops the final comma, so "a,b,c," becomes "a,b,c".
        insertstr = Left(insertstr, Len(insertstr) - 1)
        Dim num As Integer = 0
        Dim routerid As Integer
        ' value lines must follow the table's column order and must not outnumber its columns,
        ' since num indexes fieldtypearr.
        Do While objread.Peek() <> -1
            Dim str As String
            record = objread.ReadLine() ' Reading the data from the file.
            record = Trim(record)
            ' Checking the End of rip table
            If record = "<ospf information>" And Trim(disstr) <> "" Or record = "<description>" Then
                If Trim(disstr) <> "" Then
                disstr = Left(disstr, Len(disstr) - 1)
                cmdprm = New OleDbCommand("insert into " & swiptbl & "(" & insertstr & ") values(" & disstr & ")", Connection)
                addvalueparams(cmdprm, ripvals)
                cmdprm.ExecuteNonQuery()
                End If
                disstr = ""
                ripvals.Clear()
                num = 0
                Exit Do
            End If

            ' Or here combines the positions bitwise, so pos is nonzero when any prefix occurs;
            ' its value is only tested against zero.
            pos = InStr(record, "<R") Or InStr(record, "<PC") Or InStr(record, "<SW") Or InStr(record, "<WS") Or InStr(record, "<2950")

            If pos = 0 Then

                ' A bracketed line that is not a device header, such as "<3>", is a row index.
                pos = InStr(record, "<")
                If pos > 0 Then
                    If Trim(disstr) <> "" Then
                        disstr = Left(disstr, Len(disstr) - 1)
                        cmdprm = New OleDbCommand("insert into " & swiptbl & "(" & insertstr & ") values(" & disstr & ")", Connection)
                        addvalueparams(cmdprm, ripvals)
                        cmdprm.ExecuteNonQuery()
                        disstr = ""
                        ripvals.Clear()
                        num = 0
                        ' The trailing comma is kept on purpose: str is pasted straight into
                        ' the VALUES lists below as "n," ahead of the "?" placeholder. The
                        ' characters between the brackets are read, so an index line like "<3>" yields
                        ' "3,".
                        str = Mid(record, 2, Len(record) - 2) & ","
                        routerid = CType(str, Int32)
                        routerid = Left(routerid, Len(routerid) - 1)
                    Else
                        ' With no pending row, only the index is taken, without an insert.
                        str = Mid(record, 2, Len(record) - 2) & ","
                        routerid = CType(str, Int32)
                        routerid = Left(routerid, Len(routerid) - 1)
                    End If
                Else
                    record = Trim(record)
                    ' Each value is converted by the type of the column at the same position and
                    ' stands in the SQL as one "?" placeholder.
                    ripvals.Add(configparam(record, fieldtypearr(num)))
                    disstr = disstr & "?,"
                    num = num + 1
                End If
            Else
                ' routerid is the index from the last "<n>" line. A device whose dev_no already
                ' exists is not inserted again.
                cmdprm = New OleDbCommand("select * from " & SwitchDeviceTable & " where dev_no = " & routerid, Connection)
                dataread = cmdprm.ExecuteReader
                record = Left(record, Len(record) - 1)
                record = Right(record, Len(record) - 1)
                If dataread.HasRows = False Then
                    ' str still ends in a comma, so the VALUES list becomes "3,?" and the name
                    ' binds to the single placeholder.
                    cmdprm = New OleDbCommand("INSERT INTO " & SwitchDeviceTable & " (dev_no,dev_name) VALUES (" & str & "?)", Connection)
                    cmdprm.Parameters.AddWithValue("@dev_name", record)
                    cmdprm.ExecuteNonQuery()
                    cmdprm = New OleDbCommand("INSERT INTO " & frdevtble & " (dev_no,dev_name) VALUES (" & str & "?)", Connection)
                    cmdprm.Parameters.AddWithValue("@dev_name", record)
                    cmdprm.ExecuteNonQuery()

                    cmdprm = New OleDbCommand("INSERT INTO int_device (int_index,dev_name) VALUES (" & str & "?)", Connection)
                    cmdprm.Parameters.AddWithValue("@dev_name", record)
                    cmdprm.ExecuteNonQuery()

                    str = ""
                End If
                dataread.Close()
            End If
        Loop
        ' Runs after the whole routing section is saved, since it reads swiptbl back.
        insertnexthopipinfotoritable()
    End Sub

    Private Sub insertnexthopipinfotoritable()

        Dim cmdprm As OleDbCommand
        Dim dataread As OleDbDataReader

        ' The first pass copies each swiptbl row with a nonzero rip_index into friptble and
        ' int_det, keyed by rip_index and keeping the device reference in ref.
        cmdprm = New OleDbCommand("select * from " & swiptbl, Connection)
        dataread = cmdprm.ExecuteReader()
        Do While dataread.Read()

            If dataread.Item("rip_index") <> 0 Then
                cmdprm = New OleDbCommand("INSERT INTO " & friptble & " (int_index,int_name,ref) VALUES (" & _
                    dataread.Item("rip_index") & ",?," & dataread.Item("ref") & ")", Connection)
                cmdprm.Parameters.AddWithValue("@int_name", dataread.Item("int_name").ToString())
                cmdprm.ExecuteNonQuery()

                cmdprm = New OleDbCommand("INSERT INTO int_det (int_index,int_name,ip_address,mask_address,ref) VALUES (" & _
                      dataread.Item("rip_index") & ",?,?,?," & dataread.Item("ref") & ")", Connection)
                cmdprm.Parameters.AddWithValue("@int_name", dataread.Item("int_name").ToString())
                cmdprm.Parameters.AddWithValue("@ip_address", dataread.Item("ip").ToString())
                cmdprm.Parameters.AddWithValue("@mask_address", dataread.Item("Mask").ToString())
                cmdprm.ExecuteNonQuery()
            End If

        Loop
        dataread.Close()

        ' The second pass joins devices to their interface rows to fill next_hopip and
        ' next_hopmask for each row.
        cmdprm = New OleDbCommand("SELECT * FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & _
        SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] ", Connection)
        dataread = cmdprm.ExecuteReader()
        Do While dataread.Read()
            ' Items are read by position in the joined row, device table columns first and then
            ' swiptbl columns, so a change to either table's column order shifts 0, 4, 7 and 8.
            ' "UA" in item 7 or item 8 skips the row.
            If dataread.Item(7) <> "UA" And dataread.Item(8) <> "UA" Then
                Dim dev_number As Integer = dataread.Item(0)
                Dim ipadd As String = dataread.Item(4)
                Dim dev_name As String = dataread.Item(7)
                Dim int_name As String = dataread.Item(8)
                Dim next_hopip, next_hopmask As String

                ' Items 7 and 8 name another device and its interface; their ip and mask are taken
                ' as this row's next hop.
                cmdprm = New OleDbCommand("SELECT [" & swiptbl & "].[ip],[" & swiptbl & "].[mask] FROM " & _
            SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & _
            SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[int_name] = ? ", Connection)
                cmdprm.Parameters.AddWithValue("@dev_name", dev_name)
                cmdprm.Parameters.AddWithValue("@int_name", int_name)
                Dim cmdr As OleDbDataReader = cmdprm.ExecuteReader
                If cmdr.HasRows Then
                    cmdr.Read()
                    next_hopip = cmdr.Item(0)
                    next_hopmask = cmdr.Item(1)

                    ' An empty ip or mask is stored as the "UA" marker.
                    If next_hopip = "" Then
                        next_hopip = "UA"
                    End If
                    If next_hopmask = "" Then
                        next_hopmask = "UA"
                    End If

                    ' The row to update is found by matching int_name against item 4 together with
                    ' ref, the device number from item 0.
                    cmdprm = New OleDbCommand("UPDATE " & swiptbl & " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = ?", Connection)
                    cmdprm.Parameters.AddWithValue("@next_hopip", next_hopip)
                    cmdprm.Parameters.AddWithValue("@next_hopmask", next_hopmask)
                    cmdprm.Parameters.AddWithValue("@int_name", ipadd)
                    cmdprm.Parameters.AddWithValue("@ref", dev_number)
                    cmdprm.ExecuteNonQuery()
                End If
                cmdr.Close()
            End If
        Loop
        dataread.Close()
        cmdprm.Dispose()

    End Sub

    Private Sub insertdatatoroutdevtable()
        Dim devicecount As Integer = 0
        Dim fields() As String
        Dim dev_name As String = ""
        Dim cmdprm As OleDbCommand
        Dim cmdr As OleDbDataReader
        Dim dinfocnt As Integer
        Dim dev_no As Integer = 0

        ' The loop stops before the last element; with the one-element array set in
        ' insertdatato_riptablefromfile, UBound is 0 and the body does not run.
        For dinfocnt = 0 To UBound(deviceinfoarr) - 1
            fields = Split(deviceinfoarr(dinfocnt), ":")
            ' Entries have the form "number:name", for example "4:R2" gives dev_no 4 and dev_name
            ' "R2". An entry without a colon reuses the previous values.
            If UBound(fields) > 0 Then
                dev_no = CType(fields(0), Int32)
                dev_name = fields(1)
            End If
            ' Adds the device to the device table, frdevtble and int_device only when its dev_no
            ' is not yet present.
            cmdprm = New OleDbCommand("select * from " & SwitchDeviceTable & " where dev_no = " & dev_no, Connection)
            cmdr = cmdprm.ExecuteReader
            If cmdr.HasRows = False Then
                cmdr.Read()
                cmdprm = New OleDbCommand("INSERT INTO " & SwitchDeviceTable & " (dev_no,dev_name) VALUES (" & dev_no & ", ?)", Connection)
                cmdprm.Parameters.AddWithValue("@dev_name", dev_name)
                cmdprm.ExecuteNonQuery()
                cmdprm = New OleDbCommand("INSERT INTO " & frdevtble & " (dev_no,dev_name) VALUES (" & dev_no & ", ?)", Connection)
                cmdprm.Parameters.AddWithValue("@dev_name", dev_name)
                cmdprm.ExecuteNonQuery()

                cmdprm = New OleDbCommand("INSERT INTO int_device (int_index,dev_name) VALUES (" & dev_no & ", ?)", Connection)
                cmdprm.Parameters.AddWithValue("@dev_name", dev_name)
                cmdprm.ExecuteNonQuery()

            End If
            cmdr.Close()
        Next
    End Sub

    Public Sub subint_fromfile(ByVal fname As String)
        Dim record As String = ""
        Dim dev_name As String = ""
        Dim int_name As String = ""
        Dim Deviceid As Integer
        Dim strdata As String
        Dim pos As Integer

        ' Uses the VB runtime file functions with a free file number instead of objread; the file
        ' is reopened and read from the top.
        Dim filno As Integer = FreeFile()
        FileOpen(filno, fname, OpenMode.Input, OpenAccess.Default)

        ' Skips to the subinterface section; without "<subint information>" this consumes the
        ' whole file and nothing is inserted.
        Do While EOF(filno) = False
            strdata = LineInput(filno)
            If strdata = "<subint information>" Then
                Exit Do
            End If
        Loop

        Do While EOF(filno) = False
            strdata = LineInput(filno)
            If strdata = "<img_coordinates>" Then
                Exit Do
            End If
            ' "<name>" lines set the current device, and lines containing "serial" in any letter
            ' case set the current interface; any other line is a subinterface number for that
            ' pair.
            pos = InStr(strdata, "<")
            If pos = 1 Then
                pos = 0
                dev_name = Left(strdata, Len(strdata) - 1)
                dev_name = Right(dev_name, Len(dev_name) - 1)
            Else
                If InStr(UCase(strdata), "SERIAL") > 0 Then
                    int_name = strdata
                Else
                    ' Finds the interface's int_index in friptble through the device name in
                    ' frdevtble, so the routing chain must have filled both tables first.
                    Dim cmdprm As New OleDbCommand("SELECT " & friptble & ".int_index FROM " & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & _
                    ".ref where " & frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", Connection)
                    cmdprm.Parameters.AddWithValue("@dev_name", dev_name)
                    cmdprm.Parameters.AddWithValue("@int_name", int_name)
                    Dim cmdpm As OleDbDataReader = cmdprm.ExecuteReader
                    If cmdpm.HasRows Then
                        cmdpm.Read()
                        Deviceid = cmdpm.Item(0)
                    Else
                        ' With no match, no row is inserted.
                        Deviceid = 0
                    End If
                    cmdpm.Close()

                    ' The subinterface row refers to the interface through its int_index in ref.
                    If Deviceid <> 0 Then
                    cmdprm = New OleDbCommand("insert into " & frmaptble & "(subint_num, ref) values(?," & Deviceid & ")", Connection)
                    cmdprm.Parameters.AddWithValue("@subint_num", strdata)
                    cmdprm.ExecuteNonQuery()
                    End If
                End If
            End If

        Loop

        FileClose(filno)

    End Sub

    Public Sub spanningtreeswmacaddr_fromfile(ByVal fname As String)
        Dim filno As Integer
        Dim cmdprm As OleDbCommand
        Dim cmdr As OleDbDataReader
        Dim udata As String
        Dim pos As Integer
        Dim strdata As String = ""
        Dim fieldcount As Integer
        Dim inscl As String = ""
        Dim num As Integer
        Dim fieldname As String = ""
        Dim fieldtypearr() As String
        Dim cnt As Integer
        Dim fieldval As String
        Dim macvals As New List(Of Object)

        ' Reopens the file and skips to the "<switchmacaddress>" section.
        filno = FreeFile()
        FileOpen(filno, fname, OpenMode.Input, OpenAccess.Default)

        Do While EOF(filno) = False
            udata = LineInput(filno)
            If udata = "<switchmacaddress>" Then
                Exit Do
            End If
        Loop
        ' Only the column names and types of switch_macaddr are read here; they set the INSERT
        ' column list and how each value line is converted.
        cmdprm = New OleDbCommand("select * from switch_macaddr", Connection)
        cmdr = cmdprm.ExecuteReader
        ReDim fieldtypearr(cmdr.FieldCount - 1)

        For cnt = 0 To cmdr.FieldCount - 1
            fieldname = cmdr.GetName(cnt)
            inscl = inscl & fieldname & ","
            fieldtypearr(cnt) = cmdr.GetFieldType(cnt).ToString

        Next
        cmdr.Close()
        inscl = Left(inscl, Len(inscl) - 1)
        num = 0
        ' All existing MAC rows are deleted before loading, so the file's section replaces the
        ' table's contents.
        cmdprm = New OleDbCommand("delete * from switch_macaddr", Connection)
        cmdprm.ExecuteNonQuery()
        Do While EOF(filno) = False
            udata = LineInput(filno)
            If udata = "<subint information>" Or udata = "<dev_coordinates>" Then
                Exit Do
            End If
            ' "[EOR]" at the start of a line ends a record; lines before it are column values in
            ' table order.
            pos = InStr(udata, "[EOR]")
            If pos = 1 Then

                ' At least one value line must come before each "[EOR]", or Left is given a length
                ' of -1.
                strdata = Left(strdata, Len(strdata) - 1)
                cmdprm = New OleDbCommand("insert into switch_macaddr(" & inscl & ") values(" & strdata & ")", Connection)
                addvalueparams(cmdprm, macvals)
                cmdprm.ExecuteNonQuery()
                strdata = ""
                macvals.Clear()
                num = 0
            Else
                ' num resets after each record, so the first line after an "[EOR]" goes to the
                ' first column again.
                macvals.Add(configparam(udata, fieldtypearr(num)))
                strdata = strdata & "?,"
                num = num + 1
            End If
        Loop
        ' Values after the last "[EOR]" are not inserted.
        FileClose(filno)

    End Sub
    ''' <summary>
    ''' Turns text into SQL literal text by column type: strings are wrapped in single quotes, for
    ''' example "R1" becomes "'R1'", and Int32 uses Val, so "12abc" gives "12". A type not listed
    ''' returns Nothing.
    ''' </summary>
    Public Function configstr(ByVal fldval As String, ByVal fldtype As String) As String
        Dim ftype As String
        Select Case fldtype
            Case "System.String" : ftype = "'" & fldval & "'"
            Case "System.Int32" : ftype = Val(fldval)
            Case "System.Boolean" : ftype = CBool(fldval)
            Case "System.Decimal" : ftype = CDec(fldval)
        End Select
        Return ftype
    End Function

    ''' <summary>
    ''' Same type choice as configstr, but returns a typed value for a parameter. Val returns a
    ''' Double, so "42" for an Int32 column becomes 42.0. A type not listed gives DBNull.
    ''' </summary>
    Private Function configparam(ByVal fldval As String, ByVal fldtype As String) As Object
        Select Case fldtype
            Case "System.String" : Return fldval
            Case "System.Int32" : Return Val(fldval)
            Case "System.Boolean" : Return CBool(fldval)
            Case "System.Decimal" : Return CDec(fldval)
        End Select
        Return DBNull.Value
    End Function

    Private Sub addvalueparams(ByVal cmd As OleDbCommand, ByVal vals As List(Of Object))
        For i As Integer = 0 To vals.Count - 1
            cmd.Parameters.AddWithValue("@p" & i, vals(i))
        Next
    End Sub

    ''' <summary>
    ''' Identifiers cannot be parameters, so names from the file are wrapped in brackets, "R1"
    ''' becomes "[R1]", and a name that contains a bracket is rejected with an ArgumentException.
    ''' </summary>
    Private Function bracketname(ByVal name As String) As String
        If name.IndexOfAny(New Char() {"["c, "]"c}) >= 0 Then
            Throw New ArgumentException("Invalid column name: " & name)
        End If
        Return "[" & name & "]"
    End Function

    Public Sub rempcswitchfrom_inttbl()
        Dim cmdprm As OleDbCommand
        Dim cmdr As OleDbDataReader
        Dim devnamecl As OleDbDataReader
        Dim devname As String
        ' Removes switch and PC/workstation devices from the interface tables, leaving router
        ' entries. Item 1 of an int_device row is the device name and item 0 its index.
        cmdprm = New OleDbCommand("select * from int_device", Connection)
        cmdr = cmdprm.ExecuteReader
        Do While cmdr.Read()
            devname = cmdr.Item(1)
            cmdprm = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmdprm.Parameters.AddWithValue("@Device_Name", devname)
            devnamecl = cmdprm.ExecuteReader
            If devnamecl.HasRows Then
                devnamecl.Read()
                Dim devindex As Integer = CInt(devnamecl.Item(0))
                ' The first column of the matching device row is compared with 2 and 3, the
                ' dev_index values insertdatato_devtblfromfile gives to switches and to PCs or
                ' workstations.
                If devindex = 2 Or devindex = 3 Then
                    Dim devno As Integer = CType(cmdr.Item(0), Int32)
                    ' The device's int_device row and all of its int_det rows, linked through ref,
                    ' are deleted together.
                    cmdprm = New OleDbCommand("DELETE * from int_device where int_index = " & devno, Connection)
                    cmdprm.ExecuteNonQuery()
                    cmdprm = New OleDbCommand("DELETE * from int_det where ref = " & devno, Connection)
                    cmdprm.ExecuteNonQuery()
                End If

            End If
            devnamecl.Close()
        Loop
        cmdr.Close()
    End Sub

End Module
