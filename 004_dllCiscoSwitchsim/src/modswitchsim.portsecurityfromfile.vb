Imports System.IO
Imports System.Data.OleDb
Partial Module modswitchsim

    ''' <summary>
    ''' Loads port_security rows from a text file. Lines after the "&lt;port security&gt;" marker,
    ''' up to a line reading "intdevice", are values, one per line, and a line starting with "EOR"
    ''' closes a record. A missing file does nothing, and a file without the marker reaches its end
    ''' in the first loop, so nothing is inserted.
    ''' </summary>
    Private Sub port_security_fromfile(ByVal fname As String)
        Dim I As Integer
        Dim strline, fields() As String
        Dim rs As OleDb.OleDbDataReader
        Dim cmd As OleDbCommand
        Dim strfields, values, fieldvalue As String
        strline = ""
        strfields = ""
        values = ""

        If System.IO.File.Exists(fname) = True Then

            Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim sr As New StreamReader(fs)
            Try

            While sr.Peek <> -1
                strline = sr.ReadLine()
                strline = Trim(strline)

                If strline = "<port security>" Then
                    Exit While
                End If
            End While

            ' The table's own columns supply the insert's column list and each value's type, so
            ' each record's lines must follow the table's column order and count.
            cmd = New OleDbCommand("select * from port_security", Connection)
            rs = cmd.ExecuteReader
            rs.Read()
            ReDim fields(rs.FieldCount - 1)

            For I = 0 To rs.FieldCount - 1
                strfields = strfields & rs.GetName(I) & ","
                fields(I) = rs.GetFieldType(I).ToString
            Next
            rs.Close()
            strfields = Left(strfields, Len(strfields) - 1)

            I = 0
            While sr.Peek <> -1
                strline = sr.ReadLine
                strline = Trim(strline)
                If strline = "intdevice" Then Exit While
                If InStr(strline, "EOR") = 1 Then
                    values = Left(values, Len(values) - 1)
                    cmd = New OleDbCommand("insert into port_security(" & strfields & ") values(" & values & ")", Connection)
                    cmd.ExecuteNonQuery()
                    values = ""
                    I = 0
                Else
                    fieldvalue = configstr(strline, fields(I))
                    values = values & fieldvalue & ","
                    I = I + 1
                End If
            End While
            Finally
                ' Closing the reader also closes fs.
                sr.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Input without "WAN Slot" comes back unchanged. Otherwise the word holding the last "/" is
    ''' split into slot and port, and the port's leading text moves in front of the slot. If S is
    ''' "1/Serial0" and funcfirstdigitpos returns 7, the result is "Serial1/0".
    ''' </summary>
    Public Function functocheck_waninterfaces(ByVal strtmpinterfacetype As String) As String
        If InStr(strtmpinterfacetype, "WAN Slot") > 0 Then
            Dim I As Integer
            I = InStrRev(strtmpinterfacetype, "/")
            Dim S As String
            S = Mid(strtmpinterfacetype, InStrRev(strtmpinterfacetype, " ", I) + 1)
            Dim newn() As String
            newn = Split(S, "/")
            Dim slotnumber As String
            slotnumber = newn(0)
            Dim portnumber As String
            portnumber = newn(1)
            Dim port1, port2 As String
            ' Both branches are the same, so a "." in the port number does not change the split.
            If InStr(portnumber, ".") > 0 Then
                port1 = Left(portnumber, funcfirstdigitpos(portnumber) - 1)
                port2 = Mid(portnumber, funcfirstdigitpos(portnumber))
            Else
                port1 = Left(portnumber, funcfirstdigitpos(portnumber) - 1)
                port2 = Mid(portnumber, funcfirstdigitpos(portnumber))
            End If
            strtmpinterfacetype = port1 & slotnumber & "/" & port2
            functocheck_waninterfaces = strtmpinterfacetype
        Else
            functocheck_waninterfaces = strtmpinterfacetype
        End If
    End Function

End Module
