' Rebuilds the switch_macaddr table from a saved text file and trims interface rows tied to
' certain devices, all through the shared Connection. The loader skips lines up to a
' "<switchmacaddress>" marker and reads the table's column names and types from a select. It then
' empties the table and turns each data line into a SQL literal with configstr. An "[EOR]" line
' inserts the collected values as one row.
Partial Module modswitchsim


    Private Sub spanningtreeswmacaddr_fromfile(fname As String)
        Dim data As OleDb.OleDbDataReader
        Dim strVal, strEntry, strLine As String
        Dim intCnt, intNum As Integer
        Dim ftype() As String
        Dim fstr As String


        ' If the marker never appears, the whole file is consumed here, so the table is still
        ' emptied but nothing is inserted.
        Dim FNum = FreeFile()
        FileOpen(FNum, fname, OpenMode.Input)
        Do While Not EOF(FNum)
            strLine = LineInput(FNum)
            If strLine = "<switchmacaddress>" Then
                Exit Do
            End If
        Loop


        Dim spancmd1 As New OleDb.OleDbCommand("select * from switch_macaddr", Connection)
        data = spancmd1.ExecuteReader
        ' The reader's column order fixes how values are placed: the Nth line of a record fills
        ' the Nth column, and ftype says how to format it.
        ReDim ftype(data.FieldCount - 1)
        For intCnt = 0 To data.FieldCount - 1
            strVal = strVal & data.GetName(intCnt) & ","
            ftype(intCnt) = data.GetFieldType(intCnt).ToString
        Next
        ' Drops the trailing comma, so "a,b," becomes "a,b".
        strVal = Left(strVal, Len(strVal) - 1)
        intNum = 0
        Dim delquery As New OleDb.OleDbCommand("delete * from switch_macaddr", Connection)
        delquery.ExecuteNonQuery()
        Do While Not EOF(FNum)
            strLine = LineInput(FNum)
            If strLine = "<subint information>" Or strLine = "<dev_coordinates>" Then Exit Do
            ' The record's values, minus their final comma, form one insert, and intNum restarts
            ' at the first column for the next record.
            If InStr(strLine, "[EOR]") = 1 Then
                strEntry = Left(strEntry, Len(strEntry) - 1)
                Dim spancmd2 As New OleDb.OleDbCommand("insert into switch_macaddr(" & strVal & ") values(" & strEntry & ")", Connection)
                spancmd2.ExecuteNonQuery()
                strEntry = ""
                intNum = 0
            Else
                fstr = configstr(strLine, ftype(intNum))
                strEntry = strEntry + fstr + ","
                intNum = intNum + 1
            End If
        Loop
        FileClose(FNum)
    End Sub
    Function configstr(ByVal fldval As String, ByVal fldtype As String) As String
        ' Strings are quoted with inner quotes doubled, so it's becomes 'it''s'. Val keeps a
        ' leading number, so "12abc" becomes 12.
        Select Case fldtype
            Case "System.String"
                configstr = "'" & Replace(fldval, "'", "''") & "'"
            Case "System.Int32"
                configstr = Val(fldval)
            Case "System.Boolean"
                configstr = CBool(fldval)
            Case "System.Decimal"
                configstr = CDec(fldval)
        End Select
    End Function
    ''' <summary>
    ''' Removes each int_device row whose second column names a device with 2 or 3 in its first
    ''' column, plus int_det rows whose ref matches that row's index.
    ''' </summary>
    Sub rempcswitchfrom_inttbl()
        Dim sqlstr As String
        Dim strintnum, intindex As Integer
        Dim int_device, devtype As OleDb.OleDbDataReader
        Dim val1 As New OleDb.OleDbCommand("select * from int_device", Connection)
        int_device = val1.ExecuteReader
        While int_device.Read
            sqlstr = int_device(1)
            Dim val4 As New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            val4.Parameters.AddWithValue("@Device_Name", sqlstr)
            devtype = val4.ExecuteReader
            If devtype.HasRows Then
                devtype.Read()
                strintnum = devtype(0)
                If strintnum = 2 Or strintnum = 3 Then
                    intindex = int_device(0)
                    Dim val5 As New OleDb.OleDbCommand("DELETE * from int_device where int_index = " & intindex, Connection)
                    val5.ExecuteNonQuery()
                    Dim val6 As New OleDb.OleDbCommand("DELETE * from int_det where ref = " & intindex, Connection)
                    val6.ExecuteNonQuery()
                End If
            End If
            ' The device reader is closed on every pass, before the next interface row is read.
            devtype.Close()
        End While
        int_device.Close()
    End Sub
End Module
