' Saves the simulator's database tables and a few module variables to a line-based text stream,
' and loads them back from a configuration file. Each table save writes a section marker, then one
' line per column for every row, with an "EOR" line closing each row. Each loader opens the file
' again by name, skips to its start marker and reads until the marker of the section it expects
' next. The file must therefore hold the sections in this order: description, vlan, mac, port
' security, interface device, interface detail, STP switch MAC and image coordinates. Most loaders
' read column names and types from the target table and insert each record with positional OleDb
' parameters converted by configvalue, while lastattempted_configfile drives the whole load in a
' fixed order.
Imports System.IO
Imports System.Data.OleDb
Imports System.Collections.Generic
Partial Module modswitchsim
#Region "variable_declaration"
#End Region
#Region "save_state"
    '*************************************************************************************************************
    '** This subroutine is responsible to save the int_device table information to the file stream  ***
    '*************************************************************************************************************
    Private Sub save_int_deviceinfotofile(ByVal sw As StreamWriter)
        Dim str, cmdstr As String
        Dim num As Integer
        Dim i As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        ' The bare "intdevice" marker, without angle brackets, is the exact text intdev_fromfile
        ' searches for, so both must change together.
        sw.WriteLine("intdevice")
        cmdstr = "SELECT * FROM  int_device "
        cmd = New OleDbCommand(cmdstr, Connection)
        rd = cmd.ExecuteReader

        ' Each row becomes FieldCount lines in column order followed by "EOR"; the loader maps
        ' lines back to columns purely by position, so the table's column order must be the same
        ' when saving and when loading.
        While (rd.Read)
            num = rd.FieldCount
            i = 0

            For i = 0 To num - 1
                str = ""
                ' Null and empty values both become an empty line, and on load configvalue turns
                ' an empty line into DBNull, so an empty string comes back as a null; for example
                ' the row ("Fa0/1", null) is written as "Fa0/1", "", "EOR".
                If CStr(IIf(IsDBNull(rd(i)), "", rd(i))) <> "" Then
                    str = rd(i)
                End If
                sw.WriteLine(str)
            Next
            sw.WriteLine("EOR")
        End While
        rd.Close()

    End Sub
    '*************************************************************************************************************
    '** This subroutine is responsible to save the port_security table information to the file stream  ***
    '*************************************************************************************************************
    Private Sub save_portsecuritytblinfo(ByVal sw As StreamWriter)
        Dim str, cmdstr As String
        Dim num As Integer
        Dim i As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader

        ' port_security_fromfile starts reading after this exact marker and assigns the following
        ' lines to columns by their position within each record.
        sw.WriteLine("<port security>")
        cmdstr = "SELECT * FROM  port_security "
        cmd = New OleDbCommand(cmdstr, Connection)
        rd = cmd.ExecuteReader

        While (rd.Read)
            num = rd.FieldCount
            i = 0

            For i = 0 To num - 1
                str = ""
                If CStr(IIf(IsDBNull(rd(i)), "", rd(i))) <> "" Then
                    str = rd(i)
                End If
                sw.WriteLine(str)
            Next
            sw.WriteLine("EOR")
        End While
        rd.Close()

    End Sub
    ''' <summary>
    ''' Writes vlan_info in the row and EOR layout; vlanadd_fromfile reads these rows until the
    ''' "&lt;mac information&gt;" marker, so the MAC section must come straight after this one in
    ''' the file.
    ''' </summary>
    Private Sub save_vlaninfotofile(ByVal sw As StreamWriter)
        Dim cmdstr, str As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim num As Integer
        Dim i As Integer
        str = ""
        sw.WriteLine("<vlan information>")

        cmdstr = "SELECT * FROM  vlan_info "
        cmd = New OleDbCommand(cmdstr, Connection)
        rd = cmd.ExecuteReader
        While (rd.Read)
            num = rd.FieldCount
            i = 0

            For i = 0 To num - 1
                str = ""
                If CStr(IIf(IsDBNull(rd(i)), "", rd(i))) <> "" Then
                    str = rd(i)
                End If
                sw.WriteLine(str)
            Next
            sw.WriteLine("EOR")
        End While
        rd.Close()
    End Sub
    ''' <summary>
    ''' Writes mac_addr rows in the row and EOR layout; macadd_fromfile stops at "&lt;port
    ''' security&gt;", the marker that save_portsecuritytblinfo writes.
    ''' </summary>
    Private Sub save_macaddtofile(ByVal sw As StreamWriter)
        Dim cmdstr, str As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim num As Integer
        Dim i As Integer

        sw.WriteLine("<mac information>")

        cmdstr = "SELECT * FROM  mac_addr "
        cmd = New OleDbCommand(cmdstr, Connection)
        rd = cmd.ExecuteReader
        While (rd.Read)
            num = rd.FieldCount
            i = 0
            For i = 0 To num - 1
                str = ""
                If CStr(IIf(IsDBNull(rd(i)), "", rd(i))) <> "" Then
                    str = rd(i)
                End If
                sw.WriteLine(str)
            Next
            sw.WriteLine("EOR")
        End While
        rd.Close()
    End Sub
    ''' <summary>
    ''' Writes the marker followed by net_des unchanged; net_des_fromfile rejoins every line up to
    ''' "&lt;vlan information&gt;" with CRLF, so a multi-line description survives but each line
    ''' comes back trimmed.
    ''' </summary>
    Private Sub save_networkdescription(ByVal sw As StreamWriter)
        sw.WriteLine("<description>")
        sw.WriteLine(net_des)
    End Sub
    ''' <summary>
    ''' Function to save the rip and static route details of the each router to the stream
    ''' </summary>
    Private Sub Saveriprouting_tblinfo(ByVal sw As StreamWriter)
        ' Rows of the device table joined to the IP table on dev_no = ref are written in rip_index
        ' order, with the first two columns wrapped in angle brackets and the rest as plain lines,
        ' and with no EOR between rows; with SELECT * the device table's columns come first
        ' because it is named first in the join.
        Dim cmdstrdev As String
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim i, num As Integer
        Dim str As String
        sw.WriteLine("<routing information>")
        cmdstrdev = "SELECT * FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] order by [" & swiptbl & "].[rip_index] "
        cmd = New OleDbCommand(cmdstrdev, Connection)
        rd = cmd.ExecuteReader
        While (rd.Read)
            num = rd.FieldCount
            i = 0
            ' rd(0) and rd(1) are assigned straight to a String, so these two columns are expected
            ' to hold non-null values.
            str = rd(0)
            str = "<" & str & ">"
            sw.WriteLine(str)
            str = rd(1)
            str = "<" & str & ">"
            sw.WriteLine(str)
            ' The remaining columns start at index 2, and null or empty values become blank lines
            ' so that each column still takes exactly one line.
            For i = 2 To num - 1
                str = ""
                If CStr(IIf(IsDBNull(rd(i)), "", rd(i))) <> "" Then
                    str = rd(i)
                End If
                sw.WriteLine(str)
            Next
        End While
        rd.Close()
    End Sub
    '*************************************************************************************************************
    '** This subroutine is responsible to save the device's value information to the file stream  ***
    '*************************************************************************************************************
    Private Sub save_deviceinfotofile(ByVal sw As StreamWriter)
        ' For each device column of swvblestbl, writes "<os>", where os is column 1 of the device
        ' row whose Device_Name equals the column name, then "[column name]", then one
        ' "name:value" line per row that pairs column 0 with that device's column.
        Dim os As String = ""
        Dim num, i As Integer
        Dim cmd As OleDbCommand
        Dim rd, rdobj As OleDbDataReader
        Dim cmdstrdev, str As String
        ' num is the column count of swvblestbl; column 0 holds the names printed before the
        ' colon.
        num = functo_retfieldcntfrom_routervariablestable()
        i = 1
        ' For "switchvariables" every column from 1 onward is written, so num = 4 visits columns
        ' 1, 2 and 3; any other table is read from column 2 in steps of 2, so num = 5 visits
        ' columns 2 and 4.
        If (swvblestbl = "switchvariables") Then
            For i = 1 To num - 1
                cmdstrdev = "select * from " & swvblestbl & ""
                cmd = New OleDbCommand(cmdstrdev, Connection)
                ' This reader is opened only so that GetName can supply the column name; it stays
                ' open while the device lookup runs and is closed before the table is read again.
                rd = cmd.ExecuteReader
                rd.Read()
                cmdstrdev = rd.GetName(i)
                cmd = New OleDbCommand("select * from device where Device_Name = ? ", Connection)
                cmd.Parameters.AddWithValue("?", cmdstrdev)
                rdobj = cmd.ExecuteReader()
                ' A column name with no matching device row gives an empty OS, which is written as
                ' "<>".
                If rdobj.HasRows = True Then
                    rdobj.Read()
                    os = rdobj(1)
                Else
                    os = ""
                End If
                rdobj.Close()
                str = "<" & os & ">"
                sw.WriteLine(str)
                str = "[" & rd.GetName(i) & "]"
                sw.WriteLine(str)
                rd.Close()
                cmdstrdev = "select * from " & swvblestbl & ""
                cmd = New OleDbCommand(cmdstrdev, Connection)
                ' The table is queried again so that its rows are read from the first one, because
                ' the earlier reader had already advanced past that row.
                rd = cmd.ExecuteReader
                While (rd.Read)
                    str = rd(0) & ":" & rd(i)
                    sw.WriteLine(str)
                End While
                rd.Close()
            Next
        Else
            ' Steps of 2 visit columns 2, 4, 6 and so on; the columns in between are not written.
            For i = 2 To num Step 2
                cmdstrdev = "select * from " & swvblestbl & ""
                cmd = New OleDbCommand(cmdstrdev, Connection)
                rd = cmd.ExecuteReader
                rd.Read()
                cmdstrdev = rd.GetName(i)
                cmd = New OleDbCommand("select * from device where Device_Name = ? ", Connection)
                cmd.Parameters.AddWithValue("?", cmdstrdev)
                rdobj = cmd.ExecuteReader()
                If rdobj.HasRows = True Then
                    rdobj.Read()
                    ' os is assigned only when a device row matches; otherwise it keeps the value
                    ' from the previous column, or the empty initial value on the first pass.
                    os = rdobj(1)
                End If
                rdobj.Close()
                str = "<" & os & ">"
                sw.WriteLine(str)
                str = "[" & rd.GetName(i) & "]"
                sw.WriteLine(str)
                rd.Close()
                cmdstrdev = "select * from " & swvblestbl & ""
                cmd = New OleDbCommand(cmdstrdev, Connection)
                rd = cmd.ExecuteReader
                While (rd.Read)
                    str = rd(0) & ":" & rd(i)
                    sw.WriteLine(str)
                End While
                rd.Close()

            Next
        End If

    End Sub
#End Region
#Region "save_netdgm"
    Private Sub save_netdgmpath(ByVal sw As StreamWriter)
        ' Written as a single line, with the path in ndgmpath directly after the "netpath:"
        ' prefix.
        sw.WriteLine("netpath:" & ndgmpath)
    End Sub
#End Region
#Region "load_state"

    '***************************************************************************************************************
    '**  Function to return the number of fields in the device variable table
    '***************************************************************************************************************
    Private Function functo_retfieldcntfrom_routervariablestable() As Integer
        ' Counts columns from the reader's schema, which is available after ExecuteReader even
        ' when the table has no rows.
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim cnt As Integer
        Dim cmdstr As String
        cmdstr = "select * from " & swvblestbl & ""
        cmd = New OleDbCommand(cmdstr, Connection)
        rd = cmd.ExecuteReader
        rd.Read()
        cnt = rd.FieldCount
        rd.Close()
        Return cnt
    End Function

    '*************************************************************************************************************
    '** This function is responsible get last attempted config file for loading**  ***
    '*************************************************************************************************************

    Private Sub lastattempted_configfile(ByVal strconfname As String)
        strconfname = gstrpath & "\user_guiconf\" & strconfname

        If strconfname <> "" Then
            'file is selected and loaded..
            '-- current network description need to be clared
            assigntblnameto_variable()
            net_des = ""
            clearthetable_entries()
            insertinto_routervariablestable()
            delcolumn()
            openfile(strconfname)
            fetchthedevusedandind()
            ' Each loader from here on opens the file again by name and seeks its own marker, so
            ' they share no read position; populate_ethiplisttable runs last, after every table
            ' has been reloaded.
            net_des_fromfile(strconfname)
            vlanadd_fromfile(strconfname)
            macadd_fromfile(strconfname)
            port_security_fromfile(strconfname)
            rempcswitchfrom_inttbl()
            intdev_fromfile(strconfname)
            intdet_fromfile(strconfname)
            stp_switchmacaddress(strconfname)
            exppathfromfile(strconfname)
            populate_ethiplisttable()
            ' The description, vlan, mac, port security, interface and path loaders test
            ' File.Exists and skip reading when the file is absent, although intdev_fromfile and
            ' intdet_fromfile still empty their tables first.
            MsgBox("Configuration file loaded successfully into the simulator")

        End If

    End Sub
#Region "populate_nametables"
    ''' <summary>
    ''' For every IP row joined to its device, looks up the device by name. When column 0 of that
    ''' row is 1 and the interface name contains "ethernet" in any case, it passes the IP and mask
    ''' to ip_router_populate_new, and add_sw_riplist runs once after all rows.
    ''' </summary>
    Private Sub populate_ethiplisttable()
        Dim cmd As OleDbCommand
        Dim rd, rdobj As OleDbDataReader
        Dim cmdstrint, devname, int_type, ip, mask As String
        Dim dev As Integer

        cmdstrint = "SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] ,[" & swiptbl & "].[mask],[" & swiptbl & "].[int_name]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]"
        cmd = New OleDbCommand(cmdstrint, Connection)
        rd = cmd.ExecuteReader()

        While rd.Read
            devname = rd(0)
            int_type = rd(3)
            ip = rd(1)
            mask = rd(2)
            ' One lookup query runs for each interface row while the outer reader stays open; a
            ' name not found in device gives dev = 0, and the row is skipped.
            cmd = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            cmd.Parameters.AddWithValue("?", devname)
            rdobj = cmd.ExecuteReader()
            If rdobj.HasRows = True Then
                rdobj.Read()
                dev = rdobj(0)
            Else
                dev = 0
            End If
            rdobj.Close()
            ' The comparison ignores case, so "FastEthernet0/1" and "Ethernet0" both pass, and any
            ' name containing "fastethernet" already matches the first InStr.
            If dev = 1 And (InStr(1, int_type, "ethernet", CompareMethod.Text) <> 0 Or InStr(1, int_type, "fastethernet", CompareMethod.Text) <> 0) Then
                ip_router_populate_new(ip, mask)
            End If
        End While
        rd.Close()
        add_sw_riplist()
    End Sub
#End Region
#Region "load_configdata"
    ''' <summary>
    ''' Sets expfilepath from the lines after "image_coordinates": each non-blank line overwrites
    ''' it, so the last line before a blank line or the end of the file wins. The path is then cut
    ''' so that it starts at a known folder name with a leading backslash.
    ''' </summary>
    Private Sub exppathfromfile(ByVal fname As String)
        Dim strbuf As String = ""
        Dim f As FileStream
        Dim runto_findg As StreamReader
        Dim a As Integer
        If IO.File.Exists(fname) = True Then

            f = New FileStream(fname, FileMode.Open, FileAccess.Read)
            runto_findg = New StreamReader(f)
            While (runto_findg.Peek <> -1)
                strbuf = runto_findg.ReadLine()
                strbuf = Trim(strbuf)
                ' The marker must match exactly after trimming; if it is absent, this loop reaches
                ' the end of the file, the next loop does not run, and expfilepath keeps its
                ' earlier value, which the cutting below still processes.
                If strbuf = "image_coordinates" Then
                    Exit While
                End If
            End While
            While (runto_findg.Peek <> -1)
                strbuf = runto_findg.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "" Then
                    Exit While
                End If
                expfilepath = strbuf
            End While
            runto_findg.Close()
            'need to adjust expfilepath filename to current directory
            a = InStr(expfilepath, "labs", CompareMethod.Binary)
            Dim b As Integer = InStr(expfilepath, "def_switchsim", CompareMethod.Binary)
            If a > 0 Then
                expfilepath = Mid(expfilepath, a)
                expfilepath = "\" & expfilepath
            End If
            ' b is recomputed on the already cut path, so when both names occur "def_switchsim"
            ' wins, and "\labs\def_switchsim\x.bmp" becomes "\def_switchsim\x.bmp".
            b = InStr(expfilepath, "def_switchsim", CompareMethod.Binary)
            If b > 0 Then
                expfilepath = Mid(expfilepath, b)
                expfilepath = "\" & expfilepath
            End If
        End If
    End Sub
    ''' <summary>
    ''' Converts one saved line into a parameter value for a column whose .NET type name came from
    ''' GetFieldType. An empty line becomes DBNull, an unresolved type name or String keeps the
    ''' text, and other types go through Convert.ChangeType, so "24" with "System.Int32" yields the
    ''' integer 24; text that does not parse as the type makes ChangeType throw.
    ''' </summary>
    Private Function configvalue(ByVal strval As String, ByVal typename As String) As Object
        If strval = "" Then Return DBNull.Value
        Dim t As Type = Type.GetType(typename)
        If t Is Nothing OrElse t Is GetType(String) Then Return strval
        Return Convert.ChangeType(strval, t)
    End Function
    ''' <summary>
    ''' Restores switch_macaddr: skips to the exact "STP-Switchmac" line, reads the table's column
    ''' names and types, deletes all existing rows, and inserts one row per EOR until
    ''' "image_coordinates". It uses VB file-number I/O and, unlike the other loaders, does not trim
    ''' lines.
    ''' </summary>
    Private Sub stp_switchmacaddress(ByVal fname As String)
        Dim strbuf, strfld, strref As String
        Dim ip() As String
        Dim filenum As Integer
        Dim fieldnum, fieldcnt As Integer
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strdata2 As String
        Dim j As Integer
        Dim vals As New List(Of Object)
        strfld = ""
        strref = ""
        ' FreeFile returns an unused file number; there is no File.Exists test here, so FileOpen
        ' throws when the file is missing.
        filenum = FreeFile()
        FileOpen(filenum, fname, OpenMode.Input)
        Try
        While Not (EOF(filenum))
            strbuf = LineInput(filenum)
            If strbuf = "STP-Switchmac" Then
                Exit While
            End If
        End While
        cmd = New OleDbCommand("select * from switch_macaddr", Connection)
        rd = cmd.ExecuteReader
        ' ip holds each column's .NET type name by position, which configvalue uses to convert
        ' every value line.
        ReDim ip(0 To rd.FieldCount - 1)
        For j = 0 To rd.FieldCount - 1
            strfld = strfld & rd.GetName(j) & ","
            ip(j) = rd.GetFieldType(j).ToString
        Next
        ' Drops the trailing comma, so "a,b,c," becomes "a,b,c"; the reader stays open until the
        ' Finally block.
        strfld = Left(strfld, Len(strfld) - 1)
        fieldnum = 0
        ' All existing rows are removed before inserting, so loading replaces the table's contents
        ' rather than adding to them.
        cmd = New OleDbCommand("delete * from switch_macaddr", Connection)
        cmd.ExecuteNonQuery()
        While Not (EOF(filenum))
            strbuf = LineInput(filenum)
            If (strbuf = "image_coordinates") Then
                Exit While
            End If
            ' A line starting with "EOR" ends a record, and every other line is the next column's
            ' value. Each record must give exactly one line per column: fewer lines leave fewer
            ' placeholders than columns, and more lines run past the end of ip.
            fieldcnt = InStr(strbuf, "EOR", CompareMethod.Binary)
            If (fieldcnt = 1) Then
                strref = Left(strref, Len(strref) - 1)
                ' OleDb binds "?" placeholders by position, so the values are added in the
                ' column-list order; with columns mac,port and lines "m1", "1", "EOR", the command
                ' is insert into switch_macaddr(mac,port) values(?,?) with the two converted
                ' values.
                cmd = New OleDbCommand("insert into switch_macaddr(" & strfld & ") values(" & strref & ")", Connection)
                For Each v As Object In vals
                    cmd.Parameters.AddWithValue("?", v)
                Next
                cmd.ExecuteNonQuery()
                strref = ""
                vals.Clear()
                fieldnum = 0
            Else
                vals.Add(configvalue(strbuf, ip(fieldnum)))
                strref = strref & "?,"
                fieldnum = fieldnum + 1
            End If
        End While
        Finally
        ' rd is checked because an exception before ExecuteReader leaves it unassigned; FileClose
        ' releases the file number in every case.
        If rd IsNot Nothing Then rd.Close()
        FileClose(filenum)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces int_device with the "intdevice" section. The table is emptied first, even when the
    ''' file is missing, and then each EOR-terminated group of trimmed lines is inserted as one row
    ''' until the "intdet" marker.
    ''' </summary>
    Private Sub intdev_fromfile(ByVal fname As String)
        Dim ip As String
        Dim strbuf, cmdstr As String
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim add As String
        Dim Z As String
        Dim strfld As String
        Dim strref As String
        Dim inttypearr() As String
        Dim strdata2 As String
        Dim i As Integer
        Dim fieldnum As Integer
        Dim j As Integer
        Dim fieldcnt As Integer
        Dim vals As New List(Of Object)
        strfld = ""
        strref = ""
        cmdstr = "delete * from int_device"
        cmd = New OleDbCommand(cmdstr, Connection)
        cmd.ExecuteNonQuery()
        If IO.File.Exists(fname) = True Then
            Dim f As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim strm As New StreamReader(f)
            Try

            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "intdevice" Then
                    Exit While
                End If
            End While
            cmd = New OleDbCommand("select * from int_device", Connection)
            rd = cmd.ExecuteReader
            ' The table was just emptied, so Read finds no row; the reader is needed only for the
            ' column names and types, which are available regardless.
            rd.Read()
            ReDim inttypearr(0 To rd.FieldCount - 1)
            For j = 0 To rd.FieldCount - 1
                add = rd.GetName(j)
                strfld = strfld & add & ","
                inttypearr(j) = rd.GetFieldType(j).ToString
            Next
            rd.Close()
            ' strfld becomes the comma-separated column list in table order, which must match the
            ' order in which save_int_deviceinfotofile wrote the lines.
            strfld = Left(strfld, Len(strfld) - 1)
            fieldnum = 0
            While Not (strm.Peek = -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                ' Stops at the interface detail marker, which intdet_fromfile then seeks in its
                ' own read of the file.
                If (strbuf = "intdet") Then
                    Exit While
                End If
                fieldcnt = InStr(strbuf, "EOR", CompareMethod.Binary)
                If (fieldcnt = 1) Then
                    strref = Left(strref, Len(strref) - 1)
                    cmd = New OleDbCommand("insert into int_device(" & strfld & ") values(" & strref & ")", Connection)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    strref = ""
                    vals.Clear()
                    fieldnum = 0
                Else
                    ' Lines are trimmed before conversion, so leading or trailing spaces in saved
                    ' text values are lost on reload.
                    vals.Add(configvalue(strbuf, inttypearr(fieldnum)))
                    strref = strref & "?,"
                    fieldnum = fieldnum + 1
                End If
            End While
            Finally
            ' Closing the StreamReader also closes the FileStream beneath it.
            strm.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Applies the same process to int_det: the table is emptied first, then filled from the lines
    ''' after "intdet" until "STP-Switchmac".
    ''' </summary>
    Private Sub intdet_fromfile(ByVal fname As String)
        Dim ip As String
        Dim cmdstr, strbuf As String
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim add As String
        Dim Z As String
        Dim strfld As String
        Dim strref As String
        Dim inttypearr() As String
        Dim strdata2 As String
        Dim i As Integer
        Dim fieldnum As Integer
        Dim j As Integer
        Dim fieldcnt As Integer
        Dim vals As New List(Of Object)
        strfld = ""
        strref = ""
        cmdstr = "delete * from int_det"
        cmd = New OleDbCommand(cmdstr, Connection)
        cmd.ExecuteNonQuery()
        If IO.File.Exists(fname) = True Then
            Dim f As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim strm As New StreamReader(f)
            Try
            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "intdet" Then
                    Exit While
                End If
            End While
            cmd = New OleDbCommand("select * from int_det", Connection)
            rd = cmd.ExecuteReader
            rd.Read()
            ReDim inttypearr(0 To rd.FieldCount - 1)
            For j = 0 To rd.FieldCount - 1
                add = rd.GetName(j)
                strfld = strfld & add & ","
                inttypearr(j) = rd.GetFieldType(j).ToString
            Next
            rd.Close()
            strfld = Left(strfld, Len(strfld) - 1)
            fieldnum = 0
            While Not (strm.Peek = -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                ' This end marker is also the start marker that stp_switchmacaddress seeks, so the
                ' two sections must sit next to each other in the file.
                If (strbuf = "STP-Switchmac") Then
                    Exit While
                End If
                fieldcnt = InStr(strbuf, "EOR", CompareMethod.Binary)
                If (fieldcnt = 1) Then
                    strref = Left(strref, Len(strref) - 1)
                    cmd = New OleDbCommand("insert into int_det(" & strfld & ") values(" & strref & ")", Connection)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    strref = ""
                    vals.Clear()
                    fieldnum = 0
                Else
                    ' As in the other loaders, a value's position within its record selects both
                    ' its column and the type it is converted to.
                    vals.Add(configvalue(strbuf, inttypearr(fieldnum)))
                    strref = strref & "?,"
                    fieldnum = fieldnum + 1
                End If
            End While
            Finally
            strm.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Adds mac_addr rows from the "&lt;mac information&gt;" section until "&lt;port security&gt;";
    ''' unlike the interface loaders, it does not empty the table, so the rows are appended to
    ''' whatever the table already holds.
    ''' </summary>
    Private Sub macadd_fromfile(ByVal fname As String)
        Dim ip As String
        Dim strbuf, cmdstr As String
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim add As String
        Dim Z As String
        Dim strfld As String
        Dim strref As String
        Dim inttypearr() As String
        Dim strdata2 As String
        Dim i As Integer
        Dim fieldnum As Integer
        Dim j As Integer
        Dim fieldcnt As Integer
        Dim vals As New List(Of Object)
        strfld = ""
        strref = ""
        If IO.File.Exists(fname) = True Then
            Dim f As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim strm As New StreamReader(f)
            Try
            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "<mac information>" Then
                    Exit While
                End If
            End While
            cmd = New OleDbCommand("select * from mac_addr", Connection)
            rd = cmd.ExecuteReader
            rd.Read()
            ReDim inttypearr(0 To rd.FieldCount - 1)
            For j = 0 To rd.FieldCount - 1
                add = rd.GetName(j)
                strfld = strfld & add & ","
                inttypearr(j) = rd.GetFieldType(j).ToString
            Next
            rd.Close()
            strfld = Left(strfld, Len(strfld) - 1)
            fieldnum = 0
            While Not (strm.Peek = -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If (strbuf = "<port security>") Then
                    Exit While
                End If
                fieldcnt = InStr(strbuf, "EOR", CompareMethod.Binary)
                If (fieldcnt = 1) Then
                    ' The placeholder list loses its trailing comma, the collected values are
                    ' bound in order, and the buffers reset for the next record.
                    strref = Left(strref, Len(strref) - 1)
                    cmd = New OleDbCommand("insert into mac_addr(" & strfld & ") values(" & strref & ")", Connection)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    strref = ""
                    vals.Clear()
                    fieldnum = 0
                Else
                    vals.Add(configvalue(strbuf, inttypearr(fieldnum)))
                    strref = strref & "?,"
                    fieldnum = fieldnum + 1
                End If
            End While
            Finally
            strm.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Restores port_security row by row through a temporary rec_index column. A row with the next
    ''' rec_index is inserted whenever a record starts, and each following line updates the column
    ''' at the matching position in that row. The last EOR opens a row that receives no values, so
    ''' that row is deleted before rec_index is dropped; with no records, only row 1 is created and
    ''' then removed.
    ''' </summary>
    Private Sub port_security_fromfile(ByVal fname As String)
        Dim strbuf As String = ""
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim fieldname As String
        Dim cnt As Integer
        Dim fieldcnt As Integer
        Dim recno As Integer
        If IO.File.Exists(fname) = True Then
            Dim f As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim strm As New StreamReader(f)
            Try
            Dim dataend As Integer
            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "<port security>" Then
                    Exit While
                End If
            End While
            cnt = 0
            recno = 0
            ' The added column takes the last position, so positions 0 to n-1 still match the
            ' order of the saved fields.
            cmd = New OleDbCommand("ALTER TABLE port_security ADD COLUMN rec_index NUMBER ", Connection)
            cmd.ExecuteNonQuery()
            'insert a new record for port security static macaddress 
            recno = recno + 1
            cmd = New OleDbCommand("INSERT INTO port_security (rec_index) VALUES (" & recno & ")", Connection)

            cmd.ExecuteNonQuery()

            Dim cnt1 As Integer
            ' This reader only supplies column names through GetName, and cnt1 also counts
            ' rec_index.
            cmd = New OleDbCommand("select * from port_security ", Connection)
            rd = cmd.ExecuteReader

            rd.Read()
            cnt1 = rd.FieldCount
            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                ' Each line between "<port security>" and "framemap" or "intdevice" is handled
                ' below as a field value or an EOR marker.
                If strbuf = "framemap" Or strbuf = "intdevice" Then
                    Exit While
                End If

            fieldcnt = InStr(strbuf, "EOR", CompareMethod.Binary)

            ' An "EOR" line closes the current record, resets the column position and inserts the
            ' row for the next record; two saved records therefore produce rows 1 and 2 plus an
            ' empty row 3.
            If fieldcnt = 1 Then
                fieldcnt = 0
                cnt = 0
                'insert a new record for port security static macaddress 
                recno = recno + 1
                cmd = New OleDbCommand("INSERT INTO port_security (rec_index) VALUES (" & recno & ")", Connection)

                cmd.ExecuteNonQuery()
            Else
                ' Lines beyond the column count are ignored rather than written.
                If cnt < cnt1 Then
                    fieldname = rd.GetName(cnt)
                    ' Boolean text goes into the SQL as a literal, while other values are passed
                    ' through a parameter as text and left to the database to convert to the
                    ' column type.
                    If strbuf = "True" Or strbuf = "False" Then
                        cmd = New OleDbCommand("UPDATE port_security SET " & fieldname & "  = " & strbuf & " WHERE rec_index = " & recno, Connection)
                        cmd.ExecuteNonQuery()
                    Else
                        cmd = New OleDbCommand("UPDATE port_security SET " & fieldname & "  = ? WHERE rec_index = " & recno, Connection)
                        cmd.Parameters.AddWithValue("?", strbuf)
                        cmd.ExecuteNonQuery()
                    End If
                    cnt = cnt + 1
                End If

            End If
            End While
            rd.Close()
            Finally
            strm.Close()
            End Try

        ' recno now refers to the empty row opened by the last EOR, or to row 1 when no record was
        ' read; deleting that row and dropping rec_index returns the table to its original
        ' columns.
        cmd = New OleDbCommand("DELETE * from port_security where rec_index = " & recno, Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("ALTER TABLE port_security DROP COLUMN rec_index", Connection)
        cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Appends vlan_info rows from "&lt;vlan information&gt;" until "&lt;mac information&gt;",
    ''' using the same schema-driven insert as the interface loaders but without emptying the table
    ''' first.
    ''' </summary>
    Private Sub vlanadd_fromfile(ByVal fname As String)
        Dim strbuf As String = ""
        Dim vlasto, cmdstr As String
        Dim rd As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim add As String
        Dim strfld As String
        Dim strref As String
        Dim inttypearr() As String
        Dim strdata2 As String
        Dim i As Integer
        Dim fieldnum As Integer
        Dim j As Integer
        Dim fieldcnt As Integer
        Dim vals As New List(Of Object)
        strfld = ""
        strref = ""

        If IO.File.Exists(fname) = True Then
            Dim f As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim strm As New StreamReader(f)
            Try
            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "<vlan information>" Then
                    Exit While
                End If
            End While
            cmd = New OleDbCommand("select * from vlan_info ", Connection)
            rd = cmd.ExecuteReader
            rd.Read()
            ReDim inttypearr(0 To rd.FieldCount - 1)
            For j = 0 To rd.FieldCount - 1
                add = rd.GetName(j)
                strfld = strfld & add & ","
                inttypearr(j) = rd.GetFieldType(j).ToString
            Next
            rd.Close()
            strfld = Left(strfld, Len(strfld) - 1)
            fieldnum = 0
            While Not (strm.Peek = -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If (strbuf = "<mac information>") Then
                    Exit While
                End If
                ' InStr returns 1 only when the line starts with "EOR", so a value that contains
                ' "EOR" further along is still treated as data.
                fieldcnt = InStr(strbuf, "EOR", CompareMethod.Binary)
                If (fieldcnt = 1) Then
                    strref = Left(strref, Len(strref) - 1)
                    cmd = New OleDbCommand("insert into vlan_info(" & strfld & ") values(" & strref & ")", Connection)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    strref = ""
                    vals.Clear()
                    fieldnum = 0
                Else
                    vals.Add(configvalue(strbuf, inttypearr(fieldnum)))
                    strref = strref & "?,"
                    fieldnum = fieldnum + 1
                End If
            End While
            Finally
            strm.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds net_des from the lines after "&lt;description&gt;" up to "&lt;vlan
    ''' information&gt;", joining them with CRLF.
    ''' </summary>
    Private Sub net_des_fromfile(ByVal fname As String)
        net_des = ""

        Dim strbuf As String
        Dim strbuf1 As String
        strbuf = ""
        If IO.File.Exists(fname) = True Then
            Dim f As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim strm As New StreamReader(f)
            Try
            While (strm.Peek <> -1)
                strbuf = strm.ReadLine()
                strbuf = Trim(strbuf)
                If strbuf = "<description>" Then
                    Exit While
                End If
            End While
            ' If the marker is missing, ReadLine returns Nothing at the end of the file and VB's
            ' Trim turns that into an empty string, so net_des stays empty.
            strbuf1 = strm.ReadLine()
            strbuf1 = Trim(strbuf1)
            net_des = strbuf1
            While (strm.Peek <> -1)
                strbuf1 = strm.ReadLine()
                strbuf1 = Trim(strbuf1)
                If (strbuf1 = "<vlan information>") Then
                    Exit While
                End If
                ' Lines are trimmed before being joined, so any indentation inside the description
                ' is lost.
                net_des = net_des & vbCrLf & strbuf1
            End While
            Finally
            strm.Close()
            End Try
        End If
    End Sub


#End Region
#End Region

End Module
