' Loads a saved switch configuration from a sectioned text file into database tables over the
' shared OleDb connection con, and derives OSPF device ids. Each *_fromfile method opens the file
' on its own, skips lines until its trimmed section header, then reads one value per line until
' the next section's header, with a line starting "EOR" closing each record. Records are written
' in one of two ways: a parameterised INSERT built from the target table's column names and types,
' or a placeholder row tagged by a temporary rec_index column that is then filled column by column
' with UPDATEs. Table names come from the fields osdevtble, frmaptble, tbl_nat_dev and
' tbl_nat_inout, and the description text goes to net_des.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.IO

Partial Public Class CiscoSwitchSimForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each ospf_dev row, finds the numerically highest IPv4 address among the ospf_ip rows
    ''' with the same ref and stores it as device_id in the osdevtble row with that dev_no. The
    ''' outer reader dr stays open while the inner queries and the update run on the same
    ''' connection.
    ''' </summary>
    Private Sub device_id_populate()
        Dim cmd1 As OleDbCommand
        Dim dr, iddr As OleDbDataReader
        Dim refno As Integer = 0
        Dim myip As String = ""
        cmd1 = New OleDbCommand("SELECT * from ospf_dev ", con)
        dr = cmd1.ExecuteReader
        While dr.Read = True
            ' The first column of ospf_dev is used both as ref in ospf_ip and as dev_no in the
            ' update, so both must hold the same numbering.
            refno = dr(0)
            cmd1 = New OleDbCommand("SELECT ip from  ospf_ip where ref = " & refno & " ", con)
            iddr = cmd1.ExecuteReader
            ' The first address becomes the starting candidate. With no rows, myip keeps its
            ' previous value, which is "" for the first device and "UA" after that.
            If iddr.HasRows = True Then
                iddr.Read()
                myip = iddr(0)
            End If
            ' Each further address is compared with the current candidate, and the candidate is
            ' replaced when the new one is higher.
            While iddr.Read
                Dim mystr As String() = Split(myip, ".")
                Dim readstr As String() = Split(iddr(0), ".")

                ' Only dotted addresses with exactly four parts (UBound 3) take part in the
                ' numeric comparison. If the candidate is malformed but the read address is well
                ' formed, the read address replaces it. A malformed read address never replaces a
                ' candidate.
                If UBound(mystr) = 3 And UBound(readstr) = 3 Then

                    Dim mysubnet As String = mystr(0).PadLeft(3, "0"c)
                    Dim readsubnet As String = readstr(0).PadLeft(3, "0"c)
                    For i As Integer = 1 To 3

                        mysubnet = mysubnet + mystr(i).PadLeft(3, "0"c)
                        readsubnet = readsubnet + readstr(i).PadLeft(3, "0"c)
                    Next
                    ' Equal addresses keep the current candidate, so duplicates change nothing.
                    If mysubnet < readsubnet Then
                        myip = iddr(0)         'choses highest interface

                    End If

                ElseIf UBound(readstr) = 3 Then

                    myip = iddr(0)

                End If
            End While
            iddr.Close()
            ' The address goes in as a parameter. refno is an Integer read from the table, so it
            ' is concatenated into the SQL text.
            cmd1 = New OleDbCommand("UPDATE " & osdevtble & " SET  device_id  = ? where dev_no = " & refno, con)
            cmd1.Parameters.AddWithValue("@device_id", myip)
            cmd1.ExecuteNonQuery()
            ' Resetting to "UA" means a device with no ospf_ip rows is written as "UA" rather than
            ' inheriting the previous device's address.
            myip = "UA"      'unassigned

        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Builds net_des from every line after the "&lt;description&gt;" header up to, but not
    ''' including, "&lt;vlan information&gt;". Lines are trimmed and joined with CRLF. If the file
    ''' does not exist, net_des stays empty.
    ''' </summary>
    Private Sub net_des_fromfile(ByVal fname As String)
        net_des = ""
        Dim card As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try
            ' Skips everything before the description header. If the header is missing, the reader
            ' ends at end of file.
            While mytext.Peek <> -1
                card = mytext.ReadLine
                card = Trim(card)
                If card = "<description>" Then
                    Exit While
                End If
            End While
            ' The first description line is read without a Peek check. At end of file ReadLine
            ' gives Nothing, which Trim turns into "", so net_des ends up empty.
            card = mytext.ReadLine
            card = Trim(card)
            net_des = card
            While mytext.Peek <> -1
                card = mytext.ReadLine
                card = Trim(card)
                If card = "<vlan information>" Then

                    Exit While
                End If
                ' The header check comes before the append, so the "<vlan information>" line
                ' itself is never part of the text.
                net_des = net_des & vbCrLf & card
            End While


            Finally
            ' Closing the StreamReader also closes the underlying FileStream.
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Appends one vlan_info row per record found between "&lt;vlan information&gt;" and "&lt;mac
    ''' information&gt;". Each record lists one value per line in the table's column order and ends
    ''' with a line starting "EOR". Existing rows are not removed first.
    ''' </summary>
    Private Sub vlanadd_fromfile(ByVal fname As String)
        Dim card As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim findex As Integer = 0
        Dim i As Integer
        Dim fieldstr As String = ""
        Dim datatype(), writestr, outstr As String
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try
            While mytext.Peek <> -1

                card = mytext.ReadLine
                card = Trim(card)


                If card = "<vlan information>" Then

                    Exit While
                End If

            End While
            ' fieldvalues collects the typed values of the record currently being read, in column
            ' order.
            Dim fieldvalues As New List(Of Object)
            cmd1 = New OleDbCommand("select * from vlan_info ", con)
            dr = cmd1.ExecuteReader
            ' Column names and types come from the reader's schema, which is available even when
            ' the table has no rows. The result of Read is not used.
            dr.Read()
            findex = dr.FieldCount - 1
            ReDim datatype(findex)

            For i = 0 To findex
                fieldstr = fieldstr & dr.GetName(i) & ","
                ' The type is stored as its full name (for example "System.Int32") so that
                ' fieldvalue can resolve it again with Type.GetType.
                datatype(i) = dr.GetFieldType(i).ToString

            Next
            dr.Close()


            ' Drops the trailing comma, turning "a,b,c," into "a,b,c" for the INSERT column list.
            fieldstr = Strings.Left(fieldstr, Len(fieldstr) - 1)
            i = 0

            While mytext.Peek <> -1

                card = mytext.ReadLine
                card = Trim(card)

                If card = "<mac information>" Then
                    Exit While
                End If

                ' InStr is 1-based, so a result of 1 means the line begins with "EOR". A line with
                ' "EOR" elsewhere in it is treated as a value.
                If InStr(card, "EOR") = 1 Then           ' marker for end of records

                    ' Turns "?,?,?," into "?,?,?", one placeholder per value read. The count of
                    ' values in the record must match the column count, or the INSERT fails.
                    writestr = Strings.Left(writestr, Len(writestr) - 1)

                    cmd1 = New OleDbCommand("insert into vlan_info(" & fieldstr & ") values(" & writestr & ")", con)
                    For Each fvalue As Object In fieldvalues
                        ' OleDb binds ? placeholders by position, so the names @p0, @p1, … are
                        ' only labels. What matters is that fieldvalues is in the same order as
                        ' the columns.
                        cmd1.Parameters.AddWithValue("@p" & cmd1.Parameters.Count, fvalue)
                    Next
                    cmd1.ExecuteNonQuery()
                    ' Clearing the list and resetting i here starts the next record at the first
                    ' column.
                    fieldvalues.Clear()
                    writestr = ""
                    i = 0

                Else
                    outstr = "?"
                    ' i selects the column type for this line, so a record may not have more value
                    ' lines than the table has columns. Values read after the last EOR in the
                    ' section are never inserted.
                    fieldvalues.Add(fieldvalue(card, datatype(i)))

                    writestr = writestr & outstr & ","
                    i = i + 1

                End If
            End While

            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Appends one mac_addr row per "EOR"-terminated record found between "&lt;mac information&gt;"
    ''' and "&lt;port security&gt;". It uses the same schema-driven, positional-parameter INSERT as
    ''' vlanadd_fromfile.
    ''' </summary>
    Private Sub macadd_fromfile(ByVal fname As String)
        Dim card As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim findex As Integer = 0
        Dim i As Integer
        Dim fieldstr As String = ""
        Dim datatype(), writestr, outstr As String
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try
            While mytext.Peek <> -1

                card = mytext.ReadLine
                card = Trim(card)

                If card = "<mac information>" Then

                    Exit While
                End If

            End While
            Dim fieldvalues As New List(Of Object)
            cmd1 = New OleDbCommand("select * from mac_addr", con)
            dr = cmd1.ExecuteReader
            ' Only the column metadata is used, so an empty mac_addr table still yields its names
            ' and types.
            dr.Read()
            findex = dr.FieldCount - 1
            ReDim datatype(findex)

            For i = 0 To findex
                fieldstr = fieldstr & dr.GetName(i) & ","
                datatype(i) = dr.GetFieldType(i).ToString

            Next
            dr.Close()


            fieldstr = Strings.Left(fieldstr, Len(fieldstr) - 1)
            i = 0

            While mytext.Peek <> -1


                card = mytext.ReadLine
                card = Trim(card)


                If card = "<port security>" Then

                    Exit While
                End If

                ' A line beginning with "EOR" flushes the collected values as one row. For
                ' example, three value lines followed by EOR produce "?,?,?" with three
                ' parameters.
                If InStr(card, "EOR") = 1 Then      ' marker for end of records
                    writestr = Strings.Left(writestr, Len(writestr) - 1)

                    cmd1 = New OleDbCommand("insert into mac_addr(" & fieldstr & ") values(" & writestr & ")", con)
                    For Each fvalue As Object In fieldvalues
                        cmd1.Parameters.AddWithValue("@p" & cmd1.Parameters.Count, fvalue)
                    Next
                    cmd1.ExecuteNonQuery()
                    fieldvalues.Clear()
                    writestr = ""
                    i = 0

                Else

                    outstr = "?"
                    ' Each line is converted to the type of column i before being stored. Blank
                    ' lines become DBNull for non-string columns.
                    fieldvalues.Add(fieldvalue(card, datatype(i)))

                    writestr = writestr & outstr & ","
                    i = i + 1

                End If
            End While

            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads the "&lt;port security&gt;" section, which ends at "framemap" or "intdevice". A
    ''' temporary rec_index column is added, an empty row carrying only its rec_index is inserted
    ''' for each record, and each value line is written into the next column of that row by UPDATE.
    ''' At the end the last placeholder row is deleted and the column dropped.
    ''' </summary>
    Private Sub port_security_fromfile(ByVal fname As String)
        Dim card As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim findex As Integer = 0
        Dim used_fields As Integer
        Dim rec_index As Integer

        Dim fieldstr As String = ""
        Dim schar As Integer
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1

                card = mytext.ReadLine()
                card = Trim(card)
                If card = "<port security>" Then

                    Exit While
                End If

            End While
            findex = 0
            rec_index = 0
            ' The temporary column is the key for every UPDATE below, so the table must not
            ' already have a column named rec_index.
            cmd1 = New OleDbCommand("ALTER TABLE port_security ADD COLUMN rec_index NUMBER ", con)
            cmd1.ExecuteNonQuery()
            rec_index = rec_index + 1
            ' The first record's row is created before any value is read. Each EOR then creates
            ' the next record's row in advance.
            cmd1 = New OleDbCommand("INSERT INTO port_security (rec_index) VALUES (" & rec_index & ")", con)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("select * from port_security ", con)
            dr = cmd1.ExecuteReader
            dr.Read()
            ' used_fields includes the added rec_index column. dr stays open for the whole loop so
            ' that GetName can map each line's position to a column name.
            used_fields = dr.FieldCount

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                ' Either header ends this section, because the file may continue with either
                ' framemap or intdevice.
                If card = "framemap" Or card = "intdevice" Then

                    Exit While
                End If



            ' EOR starts a new record: the column position goes back to 0 and a fresh placeholder
            ' row with the next rec_index is inserted. For example, two records fill rows 1 and 2,
            ' and row 3 is created empty after the second EOR.
            schar = InStr(card, "EOR")
            If schar = 1 Then  ' marker for end records
                schar = 0
                findex = 0
                rec_index = rec_index + 1
                cmd1 = New OleDbCommand("INSERT INTO port_security (rec_index) VALUES (" & rec_index & ")", con)
                cmd1.ExecuteNonQuery()

            Else

                ' Lines beyond the table's column count are ignored until the next EOR.
                If findex < used_fields Then
                    fieldstr = dr.GetName(findex)
                    ' Boolean text is written into the SQL as a literal True/False. Any other text
                    ' is passed as a string parameter, and the provider converts it to the column
                    ' type.
                    If card = "True" Or card = "False" Then        ' dealing with boolean 
                        cmd1 = New OleDbCommand("UPDATE port_security SET " & fieldstr & "  = " & card & " WHERE rec_index = " & rec_index, con)
                        cmd1.ExecuteNonQuery()
                    Else

                        cmd1 = New OleDbCommand("UPDATE port_security SET " & fieldstr & "  = ? WHERE rec_index = " & rec_index, con)
                        cmd1.Parameters.AddWithValue("@value", card)
                        cmd1.ExecuteNonQuery()

                    End If
                    findex = findex + 1

                End If

            End If
            End While


            dr.Close()

            Finally
            mytext.Close()
            End Try
        ' Removes the row with the highest rec_index, which is the empty one left after the final
        ' EOR. A section whose last record lacks an EOR line loses that record here.
        cmd1 = New OleDbCommand("DELETE * from port_security where rec_index = " & rec_index, con)
        cmd1.ExecuteNonQuery()
        ' Dropping the column returns the table to its original shape.
        cmd1 = New OleDbCommand("ALTER TABLE port_security DROP COLUMN rec_index", con)
        cmd1.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Appends rows to the table named by frmaptble from the lines after the first "framemap" or
    ''' "intdevice" header, stopping at "intdevice". Records end with "EOR", and each is inserted
    ''' using column names and types read from the table.
    ''' </summary>
    Private Sub framemap_fromfile(ByVal fname As String)
        Dim card As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim findex As Integer = 0
        Dim i As Integer

        Dim fieldstr As String = ""
        Dim datatype(), writestr, outstr As String
        Dim schar As Integer
        Dim schstr As String = ""
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                If card = "framemap" Or card = "intdevice" Then

                    Exit While
                End If

            End While

            Dim fieldvalues As New List(Of Object)
            ' The table name comes from frmaptble, so the column list and types follow whichever
            ' table it names.
            cmd1 = New OleDbCommand("select * from " & frmaptble, con)
            dr = cmd1.ExecuteReader
            dr.Read()
            findex = dr.FieldCount - 1
            ReDim datatype(findex)

            For i = 0 To findex
                schstr = dr.GetName(i)

                fieldstr = fieldstr & schstr & ","
                datatype(i) = dr.GetFieldType(i).ToString

            Next
            dr.Close()


            ' Trailing comma removed, giving the exact column list used by every INSERT in this
            ' section.
            fieldstr = Strings.Left(fieldstr, Len(fieldstr) - 1)
            i = 0

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                If card = "intdevice" Then
                    Exit While
                End If


                ' EOR flushes the record. The ? count equals the number of value lines read since
                ' the last EOR.
                schar = InStr(card, "EOR")
                If schar = 1 Then
                    writestr = Strings.Left(writestr, Len(writestr) - 1)

                    cmd1 = New OleDbCommand("insert into " & frmaptble & "(" & fieldstr & ") values(" & writestr & ")", con)
                    For Each fvalue As Object In fieldvalues
                        cmd1.Parameters.AddWithValue("@p" & cmd1.Parameters.Count, fvalue)
                    Next
                    cmd1.ExecuteNonQuery()
                    fieldvalues.Clear()
                    writestr = ""
                    i = 0

                Else
                    outstr = "?"
                    ' A value is converted according to its column position i. A type not
                    ' resolvable by Type.GetType is passed through as text.
                    fieldvalues.Add(fieldvalue(card, datatype(i)))

                    writestr = writestr & outstr & ","
                    i = i + 1

                End If
            End While

            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Replaces the contents of int_device with the "EOR"-terminated records between the
    ''' "intdevice" and "intdet" headers. Each record is inserted with schema-derived columns and
    ''' positional parameters.
    ''' </summary>
    Private Sub intdev_fromfile(ByVal fname As String)
        Dim card As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim findex As Integer = 0
        Dim i As Integer

        Dim fieldstr As String = ""
        Dim datatype(), writestr, outstr As String
        Dim schar As Integer
        Dim schstr As String = ""

        ' The table is emptied before the file check, so a missing file leaves int_device empty
        ' rather than unchanged.
        cmd1 = New OleDbCommand("delete * from int_device", con)
        cmd1.ExecuteNonQuery()
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                If card = "intdevice" Then
                    Exit While
                End If


            End While

            Dim fieldvalues As New List(Of Object)
            cmd1 = New OleDbCommand("select * from int_device", con)
            dr = cmd1.ExecuteReader
            ' Because the table was just emptied, Read finds no row, but the column names and
            ' types are still available from the schema.
            dr.Read()
            findex = dr.FieldCount - 1
            ReDim datatype(findex)

            For i = 0 To findex
                schstr = dr.GetName(i)

                fieldstr = fieldstr & schstr & ","
                datatype(i) = dr.GetFieldType(i).ToString

            Next
            dr.Close()


            fieldstr = Strings.Left(fieldstr, Len(fieldstr) - 1)
            i = 0

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                ' Stops at the next section's header. Values read after the final EOR are dropped.
                If card = "intdet" Then

                    Exit While
                End If


                schar = InStr(card, "EOR")
                If schar = 1 Then
                    writestr = Strings.Left(writestr, Len(writestr) - 1)

                    ' One INSERT per record, with one ? per collected value in column order.
                    cmd1 = New OleDbCommand("insert into int_device(" & fieldstr & ") values(" & writestr & ")", con)
                    For Each fvalue As Object In fieldvalues
                        cmd1.Parameters.AddWithValue("@p" & cmd1.Parameters.Count, fvalue)
                    Next
                    cmd1.ExecuteNonQuery()
                    fieldvalues.Clear()
                    writestr = ""
                    i = 0

                Else

                    outstr = "?"
                    fieldvalues.Add(fieldvalue(card, datatype(i)))

                    writestr = writestr & outstr & ","
                    i = i + 1

                End If
            End While


            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Replaces the contents of int_det with the records between the "intdet" and "STP-Switchmac"
    ''' headers. It uses the same EOR-delimited, schema-driven INSERT as the other table loaders.
    ''' </summary>
    Private Sub intdet_fromfile(ByVal fname As String)
        Dim readline As String = ""
        Dim fs As FileStream
        Dim mytext As StreamReader
        Dim cmd1 As OleDbCommand
        Dim dr As OleDbDataReader
        Dim findex As Integer = 0
        Dim i As Integer

        Dim fieldstr As String = ""
        Dim datatype(), writestr, outstr As String
        Dim schar As Integer
        Dim schstr As String = ""
        ' Clearing happens even when the file is missing, leaving int_det empty.
        cmd1 = New OleDbCommand("delete * from int_det", con)
        cmd1.ExecuteNonQuery()
        If System.IO.File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1


                readline = mytext.ReadLine()
                readline = Trim(readline)
                If readline = "intdet" Then
                    Exit While
                End If
            End While

            Dim fieldvalues As New List(Of Object)
            cmd1 = New OleDbCommand("select * from int_det", con)
            dr = cmd1.ExecuteReader
            ' Only the schema is needed here, because the table was emptied just before.
            dr.Read()
            findex = dr.FieldCount - 1
            ReDim datatype(findex)

            For i = 0 To findex
                schstr = dr.GetName(i)

                fieldstr = fieldstr & schstr & ","
                datatype(i) = dr.GetFieldType(i).ToString

            Next
            dr.Close()


            fieldstr = Strings.Left(fieldstr, Len(fieldstr) - 1)
            i = 0

            While mytext.Peek <> -1


                readline = mytext.ReadLine()
                readline = Trim(readline)
                If readline = "STP-Switchmac" Then

                    Exit While
                End If


                ' A line whose first three characters are "EOR" ends the record, and the collected
                ' values are inserted as one row.
                schar = InStr(readline, "EOR")
                If schar = 1 Then
                    writestr = Strings.Left(writestr, Len(writestr) - 1)

                    cmd1 = New OleDbCommand("insert into int_det(" & fieldstr & ") values(" & writestr & ")", con)
                    For Each fvalue As Object In fieldvalues
                        cmd1.Parameters.AddWithValue("@p" & cmd1.Parameters.Count, fvalue)
                    Next
                    cmd1.ExecuteNonQuery()
                    fieldvalues.Clear()
                    writestr = ""
                    i = 0

                Else

                    outstr = "?"
                    ' Each line is typed by the column at position i, and i is reset to 0 after
                    ' each EOR.
                    fieldvalues.Add(fieldvalue(readline, datatype(i)))

                    writestr = writestr & outstr & ","
                    i = i + 1

                End If
            End While


            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Updates existing rows of the table named by osdevtble from the "virtual link" section, which
    ''' ends at "nat device". Each record starts with a numeric line and a device-name line. The
    ''' following value lines are written into the table's columns from index 2 onward, in rows
    ''' whose dev_name equals that name. No rows are inserted, so records naming unknown devices
    ''' change nothing.
    ''' </summary>
    Private Sub vlink_fromfile(ByVal fname As String)

        If System.IO.File.Exists(fname) Then

            Dim fs As FileStream
            Dim mytext As StreamReader
            Dim cmd1 As OleDbCommand
            Dim dr As OleDbDataReader
            Dim i, fcount, schar As Integer
            Dim vdevno As Integer

            Dim vsrcdevno As String
            Dim gitem As String = ""
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1


                gitem = mytext.ReadLine()
                gitem = Trim(gitem)
                If gitem = "virtual link" Then
                    Exit While
                End If

            End While

            ' The first line after the header starts the first record. Finding "nat device" here
            ' means the section holds no records.
            gitem = mytext.ReadLine
            gitem = Trim(gitem)
            If gitem = "nat device" Then          'no vlink information
                ' Exit Sub inside Try still runs the Finally block, which closes the reader again.
                mytext.Close()
                Exit Sub
            End If
            ' CInt requires this line to be numeric. Other text raises an exception that
            ' propagates after Finally closes the file.
            vdevno = CInt(gitem)
            gitem = mytext.ReadLine                     ' device number of the physical device
            gitem = Trim(gitem)
            If gitem = "nat device" Then          'no vlink information
                mytext.Close()
                Exit Sub
            End If
            ' This name is the match key for every UPDATE in the record.
            vsrcdevno = gitem
            ' Value lines fill columns starting at index 2, so columns 0 and 1 of osdevtble are
            ' never written from the value lines.
            i = 2                               ' assign index here
            cmd1 = New OleDbCommand("select * from " & osdevtble & " ", con)
            dr = cmd1.ExecuteReader
            dr.Read()
            ' dr stays open so that GetName can give the column name for each position. fcount is
            ' the upper bound of that position.
            fcount = dr.FieldCount
            While mytext.Peek <> -1

                gitem = mytext.ReadLine()
                gitem = Trim(gitem)
                If gitem = "nat device" Then
                    Exit While
                End If

                schar = InStr(gitem, "EOR")
                ' After EOR, the next two lines are the next record's number and name. Either can
                ' be the "nat device" header, which ends the section.
                If schar = 1 Then       ' end of records
                    schar = 0
                    i = 2      ' assign index here
                    gitem = mytext.ReadLine
                    gitem = Trim(gitem)
                    If gitem = "nat device" Then          'no more records
                        Exit While
                    End If
                    vdevno = CInt(gitem)                  ' initialise new record
                    gitem = mytext.ReadLine
                    gitem = Trim(gitem)
                    If gitem = "nat device" Then          'no vlink information
                        Exit While
                    End If

                    vsrcdevno = gitem

                Else

                    ' Lines beyond the last column are skipped until the next EOR.
                    If i < fcount Then
                        Dim field As String = dr.GetName(i)
                        If gitem = "True" Or gitem = "False" Then        ' dealing with boolean 
                            ' Booleans are spliced into the SQL as literals. The name is still
                            ' bound through the single ? parameter.
                            cmd1 = New OleDbCommand("UPDATE " & osdevtble & " SET " & field & "  = " & gitem & " WHERE dev_name = ? ", con)
                            cmd1.Parameters.AddWithValue("@dev_name", vsrcdevno)
                            cmd1.ExecuteNonQuery()
                        Else

                            ' Two positional parameters are used, so the value must be added
                            ' before the name, matching the order of the ? marks.
                            cmd1 = New OleDbCommand("UPDATE " & osdevtble & " SET " & field & "  = ? WHERE dev_name = ? ", con)
                            cmd1.Parameters.AddWithValue("@value", gitem)
                            cmd1.Parameters.AddWithValue("@dev_name", vsrcdevno)
                            cmd1.ExecuteNonQuery()

                        End If

                        i = i + 1     ' getting ready for the next field
                    End If

                End If


            End While


            dr.Close()

            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Updates existing rows of the table named by tbl_nat_dev from the "nat device" section, which
    ''' ends at "nat mapping". It follows the same record layout as vlink_fromfile: a numeric line,
    ''' a name line matched against dev_name, then values for columns 2 onward.
    ''' </summary>
    Private Sub nat_device_fromfile(ByVal fname As String)

        If System.IO.File.Exists(fname) Then
            Dim card, natstr As String
            Dim fs As FileStream
            Dim mytext As StreamReader
            Dim cmd1 As OleDbCommand
            Dim dr As OleDbDataReader
            Dim i, fcount, schar As Integer
            Dim vdevno As Integer

            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                If card = "nat device" Then
                    Exit While
                End If

            End While
            card = mytext.ReadLine

            card = Trim(card)
            ' The "nat mapping" header found in place of a record means there are no NAT devices
            ' to load.
            If card = "nat mapping" Then
                mytext.Close()
                Exit Sub
            End If
            ' The number must parse as an integer, or CInt throws.
            vdevno = CInt(card)
            card = mytext.ReadLine                     ' device number of the physical device
            card = Trim(card)
            If card = "nat mapping" Then
                mytext.Close()
                Exit Sub
            End If
            natstr = card
            ' Value lines start at column index 2, leaving the first two columns untouched.
            i = 2                               ' assign index here
            cmd1 = New OleDbCommand("select * from " & tbl_nat_dev & " ", con)
            dr = cmd1.ExecuteReader
            dr.Read()
            fcount = dr.FieldCount
            While mytext.Peek <> -1

                card = mytext.ReadLine()
                card = Trim(card)
                If card = "nat mapping" Then
                    Exit While
                End If

                schar = InStr(card, "EOR")
                ' EOR resets the column position to 2 and reads the next record's two header
                ' lines, either of which may end the section.
                If schar = 1 Then       ' end of records
                    schar = 0
                    i = 2      ' assign index here
                    card = mytext.ReadLine
                    card = Trim(card)
                    If card = "nat mapping" Then          'no more records
                        Exit While
                    End If
                    vdevno = CInt(card)                  ' initialise new record
                    card = mytext.ReadLine
                    card = Trim(card)
                    If card = "nat mapping" Then
                        Exit While
                    End If

                    natstr = card

                Else

                    ' Extra value lines beyond the table's column count are ignored.
                    If i < fcount Then
                        Dim field As String = dr.GetName(i)
                        ' Boolean text goes into the SQL as a literal. dev_name is bound as the
                        ' only parameter.
                        If card = "True" Or card = "False" Then        ' dealing with boolean 
                            cmd1 = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET " & field & "  = " & card & " WHERE dev_name = ? ", con)
                            cmd1.Parameters.AddWithValue("@dev_name", natstr)
                            cmd1.ExecuteNonQuery()
                        Else

                            ' Parameter order (value, then name) matches the order of the two ?
                            ' marks.
                            cmd1 = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET " & field & "  = ? WHERE dev_name = ? ", con)
                            cmd1.Parameters.AddWithValue("@value", card)
                            cmd1.Parameters.AddWithValue("@dev_name", natstr)
                            cmd1.ExecuteNonQuery()

                        End If

                        i = i + 1     ' getting ready for the next field
                    End If

                End If


            End While


            dr.Close()

            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads the "nat mapping" section, which ends at "Access list", into the table named by
    ''' tbl_nat_inout. It uses the temporary rec_index technique from port_security_fromfile: one
    ''' placeholder row per record, filled column by column, with the trailing empty row and the
    ''' column removed inside the Try.
    ''' </summary>
    Private Sub natmap_fromfile(ByVal fname As String)

        If System.IO.File.Exists(fname) Then
            Dim card, natstrname As String
            Dim fs As FileStream
            Dim mytext As StreamReader
            Dim cmd1 As OleDbCommand
            Dim dr As OleDbDataReader
            Dim findex As Integer = 0
            Dim fcount, schar As Integer

            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            mytext = New StreamReader(fs)
            Try

            While mytext.Peek <> -1


                card = mytext.ReadLine()
                card = Trim(card)
                If card = "nat mapping" Then
                    Exit While
                End If

            End While
            findex = 0
            Dim rec_index As Integer = 0
            ' The added column keys each record's UPDATEs, and the ALTER fails if the column
            ' already exists.
            cmd1 = New OleDbCommand("ALTER TABLE " & tbl_nat_inout & " ADD COLUMN rec_index NUMBER ", con)
            cmd1.ExecuteNonQuery()
            rec_index = rec_index + 1
            ' The row for the first record exists before any value line is read.
            cmd1 = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (rec_index) VALUES (" & rec_index & ")", con)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("select * from " & tbl_nat_inout & " ", con)
            dr = cmd1.ExecuteReader
            dr.Read()
            ' fcount counts the temporary column as well. dr stays open so that column names can
            ' be looked up by position.
            fcount = dr.FieldCount
            While mytext.Peek <> -1

                card = mytext.ReadLine()
                card = Trim(card)
                If card = "Access list" Then
                    Exit While
                End If

                schar = InStr(card, "EOR")
                ' EOR creates the next placeholder row with the next rec_index and restarts at
                ' column 0.
                If schar = 1 Then       ' end of records
                    schar = 0
                    findex = 0
                    rec_index = rec_index + 1
                    cmd1 = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (rec_index) VALUES (" & rec_index & ")", con)
                    cmd1.ExecuteNonQuery()

                Else

                    If findex < fcount Then
                        natstrname = dr.GetName(findex)
                        ' The literal True/False goes straight into the SQL. Other text is bound
                        ' as a string parameter.
                        If card = "True" Or card = "False" Then        ' dealing with boolean 
                            cmd1 = New OleDbCommand("UPDATE " & tbl_nat_inout & " SET " & natstrname & "  = " & card & " WHERE rec_index = " & rec_index, con)
                            cmd1.ExecuteNonQuery()
                        Else

                            cmd1 = New OleDbCommand("UPDATE " & tbl_nat_inout & " SET " & natstrname & "  = ? WHERE rec_index = " & rec_index, con)
                            cmd1.Parameters.AddWithValue("@value", card)
                            cmd1.ExecuteNonQuery()

                        End If

                        ' Lines beyond fcount are ignored until the next EOR.
                        findex = findex + 1     ' getting ready for the next field
                    End If

                End If


            End While


            dr.Close()

            ' Deletes the highest-numbered row, which is empty when the section ends right after
            ' an EOR. A final record without EOR is removed here.
            cmd1 = New OleDbCommand("DELETE * from " & tbl_nat_inout & " where rec_index = " & rec_index, con)
            cmd1.ExecuteNonQuery()
            cmd1 = New OleDbCommand("ALTER TABLE " & tbl_nat_inout & " DROP COLUMN rec_index ", con)
            cmd1.ExecuteNonQuery()
            Finally
            mytext.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Turns one line of text into a value for a column whose type is given by its full name. Text
    ''' is returned unchanged for String columns or for a type name Type.GetType cannot resolve. An
    ''' empty line gives DBNull for any other type. Otherwise the text is converted with
    ''' Convert.ChangeType using the current culture: "42" with "System.Int32" gives 42, and "abc"
    ''' with "System.Int32" throws FormatException.
    ''' </summary>
    Private Function fieldvalue(ByVal card As String, ByVal datatype As String) As Object
        Dim ftype As Type = Type.GetType(datatype)
        If ftype Is Nothing OrElse ftype Is GetType(String) Then Return card
        If card = "" Then Return DBNull.Value
        Return Convert.ChangeType(card, ftype)
    End Function

End Class
