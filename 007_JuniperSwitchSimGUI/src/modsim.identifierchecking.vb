' Loads a sectioned text dump into database tables over the shared Connection, then provides the
' argument checks used when a simulated switch command is parsed. load_tables empties each table
' named in a header line and fills it row by row, using a temporary NewCol column to number the
' rows. For every table except dev_names, it then copies the rows into a table whose name ends in
' "temp"; routerid_checking_forhost reads one of those copies. Every checker takes an identifier
' and its value and returns True when the value is acceptable. Several also write shared state:
' cmd_status carries the failure message, and ipaddress_format_checking_forhost sets ping_host and
' ipv6ping for whatever runs the command afterwards.
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' A line containing "&lt;" is a section header; every other line is either "[EOR]" or "column:
    ''' value". Each header clears its table and seeds row 1. Each "[EOR]" inserts the next numbered
    ''' row. Data lines UPDATE the row whose NewCol equals rowcounter. When a section ends, the
    ''' empty row that the last "[EOR]" created is deleted. Each record therefore needs a closing
    ''' "[EOR]"; if one is missing, the last filled row is the one removed.
    ''' </summary>
    Public Sub load_tables(ByVal strFileName As String)
        Dim strLine As String


        Dim strTable As String = ""
        Dim str_tempTable As String
        Dim strTempRows() As String
        ' FreeFile hands out an unused file number, and the Finally block closes it, so the file
        ' is released even when a SQL statement throws part-way through.
        Dim iFF As Integer = FreeFile()
        FileOpen(iFF, strFileName, OpenMode.Input)
        Try
        Dim rowcounter As Integer = 1
        Dim first As Boolean = True
        Dim sqlcmd As OleDbCommand
        Do Until EOF(iFF)
            strLine = LineInput(iFF)

            ' InStr returns 0 when "<" is absent, which marks a data or end-of-record line rather
            ' than a header.
            If InStr(strLine, "<") = 0 Then
                ' StrComp with default binary compare, so only the exact upper-case "[EOR]" ends a
                ' record.
                If StrComp(strLine, "[EOR]") = 0 Then
                    rowcounter += 1
                    ' The placeholder row must exist before the next record's data lines arrive,
                    ' because those lines only UPDATE by NewCol and never insert.
                    sqlcmd = New OleDbCommand("INSERT INTO " & QuoteDbName(strTable) & " (NewCol) VALUES (" & rowcounter & ")", Connection)
                    sqlcmd.ExecuteNonQuery()
                Else
                    ' Process Normal Data
                    strTempRows = Split(strLine, ":", 2)
                    strTempRows(0) = Trim(strTempRows(0))
                    strTempRows(1) = Trim(strTempRows(1))

                    ' The literal True or False is spliced into the SQL as a boolean. Every other
                    ' value goes through an OleDb parameter, which binds by position to the "?",
                    ' so the "@value" name is only a label.
                    If strTempRows(1) = "True" Or strTempRows(1) = "False" Then
                        sqlcmd = New OleDbCommand("UPDATE " & QuoteDbName(strTable) & " SET " _
                                            & QuoteDbName(strTempRows(0)) & "   = " & strTempRows(1) & " where NewCol = " & rowcounter, Connection)
                        sqlcmd.ExecuteNonQuery()
                    Else
                        sqlcmd = New OleDbCommand("UPDATE " & QuoteDbName(strTable) & " SET " _
                                             & QuoteDbName(strTempRows(0)) & "   = ? where NewCol = " & rowcounter, Connection)
                        sqlcmd.Parameters.AddWithValue("@value", strTempRows(1))
                        sqlcmd.ExecuteNonQuery()
                    End If


                End If
            Else
                ' On the first header there is no previous section to finish, so the store steps
                ' run only from the second header onward.
                If first = False Then
                    ' Store 
                    sqlcmd = New OleDbCommand("DELETE * from " & QuoteDbName(strTable) & " where NewCol = " & rowcounter, Connection)
                    sqlcmd.ExecuteNonQuery()
                    ' NewCol is dropped before the copy so that the loaded table again has its own
                    ' column layout for the INSERT ... SELECT * into the temp table.
                    sqlcmd = New OleDbCommand("ALTER TABLE " & QuoteDbName(strTable) & " DROP COLUMN NewCol", Connection)
                    sqlcmd.ExecuteNonQuery()
                    If strTable <> "dev_names" Then
                        ' The temp table name comes from cutting the last three characters and
                        ' appending "temp". For example, the header "<ports_dev>" gives table
                        ' "ports_dev", and the copy goes to "ports_temp".
                        str_tempTable = Left(strTable, Len(strTable) - 3)
                        str_tempTable = str_tempTable & "temp"
                        sqlcmd = New OleDbCommand("DELETE * from " & QuoteDbName(str_tempTable), Connection)
                        sqlcmd.ExecuteNonQuery()
                        sqlcmd = New OleDbCommand("INSERT INTO " & QuoteDbName(str_tempTable) & " SELECT * FROM " & QuoteDbName(strTable), Connection)
                        sqlcmd.ExecuteNonQuery()
                    End If

                End If

                ' New
                strTable = Left(strLine, Len(strLine) - 1)
                strTable = Right(strTable, Len(strTable) - 1)
                ' NewCol is added before the DELETE, so the table starts empty and has only the
                ' loader's row numbering.
                sqlcmd = New OleDbCommand("ALTER TABLE " & QuoteDbName(strTable) & " ADD COLUMN NewCol Number", Connection)
                sqlcmd.ExecuteNonQuery()
                sqlcmd = New OleDbCommand("DELETE * from " & QuoteDbName(strTable), Connection)
                sqlcmd.ExecuteNonQuery()

                first = False
                ' Row numbering restarts at 1 for every section, and the seed row is inserted
                ' immediately so the first data lines have a target.
                rowcounter = 1
                sqlcmd = New OleDbCommand("INSERT INTO " & QuoteDbName(strTable) & " (NewCol) VALUES (" & rowcounter & ")", Connection)
                sqlcmd.ExecuteNonQuery()

            End If

        Loop
        ' The final section has no following header to trigger its store step, so the same delete,
        ' drop and copy sequence is repeated here after the loop.
        If first = False Then
            ' Store 
            sqlcmd = New OleDbCommand("DELETE * from " & QuoteDbName(strTable) & " where  NewCol = " & rowcounter, Connection)
            sqlcmd.ExecuteNonQuery()
            sqlcmd = New OleDbCommand("ALTER TABLE " & QuoteDbName(strTable) & " DROP COLUMN NewCol", Connection)
            sqlcmd.ExecuteNonQuery()
            If strTable <> "dev_names" Then
                str_tempTable = Left(strTable, Len(strTable) - 3)
                str_tempTable = str_tempTable & "temp"
                sqlcmd = New OleDbCommand("DELETE * from " & QuoteDbName(str_tempTable), Connection)
                sqlcmd.ExecuteNonQuery()
                sqlcmd = New OleDbCommand("INSERT INTO " & QuoteDbName(str_tempTable) & " SELECT * FROM " & QuoteDbName(strTable), Connection)
                sqlcmd.ExecuteNonQuery()
            End If


        End If
        Finally
        FileClose(iFF)
        End Try
    End Sub
    ''' <summary>
    ''' Wraps a table or column name in brackets and doubles any closing bracket, e.g. "a]b" becomes
    ''' "[a]]b]". This lets names from the file be used as identifiers in the SQL text.
    ''' </summary>
    Private Function QuoteDbName(ByVal name As String) As String
        Return "[" & Replace(name, "]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Parses the group as hexadecimal without a "0x" prefix and compares it with num. For example,
    ''' "0001" equals 1, while "00g1" fails to parse and gives False.
    ''' </summary>
    Private Function hexgroup_equals(ByVal grp As String, ByVal num As Integer) As Boolean
        Dim v As Integer
        Return Integer.TryParse(grp, System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, v) AndAlso v = num
    End Function
    ''' <summary>
    ''' Finds the other interface addresses on the device that owns identifier_value, excluding rows
    ''' marked 'UA' and the device named system_device. It picks the numerically lowest four-part
    ''' address among them and succeeds only when that lowest address is identifier_value itself.
    ''' </summary>
    Private Function routerid_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        Dim sqlcmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim tmp_ip As String = ""

        ' The first run of the query only seeds tmp_ip with whichever row comes first, which gives
        ' the comparison loop below a starting candidate.
        sqlcmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", Connection)
        ' If() with two arguments substitutes an empty string when system_device or
        ' identifier_value is Nothing, so a parameter always receives a value.
        sqlcmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        sqlcmd.Parameters.AddWithValue("@interface_ip", If(identifier_value, ""))

        rs = sqlcmd.ExecuteReader
        If rs.HasRows Then
            rs.Read()
            ' With no matching rows, tmp_ip stays empty and the final comparison fails, so the
            ' message is appended.
            tmp_ip = rs("interface_ip")
        End If
        rs.Close()
        sqlcmd = New OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name <> ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", Connection)
        sqlcmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        sqlcmd.Parameters.AddWithValue("@interface_ip", If(identifier_value, ""))
        rs = sqlcmd.ExecuteReader
        Do While rs.Read()
            Dim tmp_str() As String = Split(tmp_ip, ".")
            Dim tmp_dbip() As String = Split(rs("interface_ip"), ".")
            ' Only addresses with exactly four dot-separated parts take part in the comparison;
            ' any other row is skipped.
            If UBound(tmp_str) = 3 And UBound(tmp_dbip) = 3 Then
                Dim strtmp As String = tmp_str(0).PadLeft(3, "0"c)
                Dim strdb_ip As String = tmp_dbip(0).PadLeft(3, "0"c)
                For i = 1 To 3
                    strtmp += tmp_str(i).PadLeft(3, "0"c)
                    strdb_ip += tmp_dbip(i).PadLeft(3, "0"c)
                Next


                If strtmp < strdb_ip Then
                    tmp_ip = rs("interface_ip")
                End If
            End If
        Loop
        rs.Close()
        If StrComp(tmp_ip, identifier_value) = 0 Then
            brtn = True
        Else
            ' Appends to cmd_status rather than replacing it, so earlier messages stay in place.
            cmd_status += "/router-id is not found"
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' The value is split on the literal "SPACE", and each non-empty word must be 1 to 255 letters,
    ''' digits or hyphens. The loop stops at the first bad word. An empty value splits into two
    ''' empty strings, checks nothing and returns False.
    ''' </summary>
    Private Function policyname_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        ' Appending the separator guarantees a trailing empty element, and the loop stops before
        ' it. For example, "ab-1SPACEx_y" gives "ab-1", "x_y" and "", and the "_" in the second
        ' word makes the result False.
        identifier_value = identifier_value & "SPACE"
        Dim strtmp() As String = Split(identifier_value, "SPACE")
        Dim ichar As Integer
        Dim t_val As String
        Dim str_len As Integer
        Dim char_val As String
        Dim ascvalue As Integer
        Dim valid_char As Boolean
        For i = 0 To UBound(strtmp) - 1
            t_val = strtmp(i)
            If StrComp(strtmp(i), "") <> 0 Then
                str_len = Len(strtmp(i))
                For ichar = 1 To str_len
                    char_val = Left(t_val, 1)
                    ascvalue = Asc(char_val)
                    ' ASCII codes 48 to 57 are digits, 65 to 90 upper-case letters, 97 to 122
                    ' lower-case letters, and 45 is the hyphen.
                    If (ascvalue >= 48 And ascvalue <= 57) Or (ascvalue >= 65 And ascvalue <= 90) Or (ascvalue >= 97 And ascvalue <= 122) Or ascvalue = 45 Then
                        valid_char = True
                    Else
                        valid_char = False
                        Exit For

                    End If
                    ' Each pass drops the character just tested, so Left(t_val, 1) always reads
                    ' the next one.
                    t_val = Right(t_val, Len(t_val) - 1)
                Next
                brtn = False
                If Len(strtmp(i)) <= 255 And valid_char = True Then
                    brtn = True
                Else
                    Exit For
                End If
            End If
        Next
        Return brtn
    End Function
    ''' <summary>
    ''' Tries three forms in order, each only if the previous one failed: a dotted four-part IPv4
    ''' address, then a host name of 1 to 10 letters or digits (sets ping_host), then an IPv6
    ''' address (sets ipv6ping). Both flags are cleared first, so at most one of them ends up True.
    ''' </summary>
    Private Function ipaddress_format_checking_forhost(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        Dim strtmp() As String = Split(identifier_value, ".")
        Dim ichar As Integer
        Dim t_val As String
        Dim str_len As Integer
        Dim char_val As String
        Dim ascvalue As Integer
        Dim valid_char As Boolean
        ping_host = False
        ipv6ping = False
        ' UBound of 3 means exactly four dot-separated parts; three or five parts skip straight to
        ' the host-name test.
        If UBound(strtmp) = 3 Then

            For i = 0 To UBound(strtmp)
                brtn = False
                ' valid_char is reset for each part, so an empty part never enters the character
                ' loop and stops the check as invalid.
                valid_char = False
                t_val = strtmp(i)
                str_len = Len(strtmp(i))
                For ichar = 1 To str_len
                    char_val = Left(t_val, 1)
                    ascvalue = Asc(char_val)
                    If ascvalue >= 48 And ascvalue <= 57 Then
                        valid_char = True
                    Else
                        valid_char = False
                        Exit For

                    End If
                    t_val = Right(t_val, Len(t_val) - 1)
                Next

                If valid_char = True Then

                    If StrComp(strtmp(i), "") <> 0 Then

                        If strtmp(i) >= 0 And strtmp(i) <= 255 Then
                            brtn = True
                        Else
                            Exit For
                        End If

                    End If
                Else
                    Exit For
                End If

            Next
        End If
        If brtn = False Then
            ping_host = False
            ' THIS IS FOR HOST NAME
            t_val = identifier_value
            str_len = Len(identifier_value)
            For ichar = 1 To str_len
                char_val = Left(t_val, 1)
                ascvalue = Asc(char_val)
                If (ascvalue >= 48 And ascvalue <= 57) Or (ascvalue >= 65 And ascvalue <= 90) Or (ascvalue >= 97 And ascvalue <= 122) Then
                    valid_char = True
                Else
                    valid_char = False
                    Exit For
                End If
                t_val = Right(t_val, Len(t_val) - 1)
            Next
            brtn = False
            ' The host-name length limit is 1 to 10 characters, and only this path sets ping_host
            ' to True.
            If Len(identifier_value) > 0 And Len(identifier_value) <= 10 And valid_char = True Then
                brtn = True
                ping_host = True
            End If
        End If
        If brtn = False Then
            ping_host = False
            ipv6ping = False
            ' This is reached only when both the IPv4 and host-name tests failed; ipv6ping records
            ' which form was accepted.
            Dim isvalid As Boolean = validate_ipv6add_forpingcommand(identifier_value)
            If isvalid = True Then
                ipv6ping = True
                brtn = True
            Else
                brtn = False
            End If
        End If


        Return brtn
    End Function

    ''' <summary>
    ''' Tries the general IPv6 check first and falls back to the loopback-specific check only when
    ''' that fails.
    ''' </summary>
    Private Function validate_ipv6add_forpingcommand(ByVal cmndvalue As String) As Boolean
        Dim brtnvalue As Boolean = False
        brtnvalue = validateipv6forpingcmd(cmndvalue)
        If brtnvalue = False Then
            brtnvalue = checkforloopbackaddr(cmndvalue)
        End If
        Return brtnvalue
    End Function
    ''' <summary>
    ''' Accepts "::1" (nothing before a single "::", and "1" after it). With no "::", it takes eight
    ''' colon groups of 1 to 4 characters, such as "0:0:0:0:0:0:0:1", where the groups read as 0 and
    ''' the last as 1. Otherwise it hands addresses whose first character is 2 to 9 or a to e to
    ''' checkforipv6_hexenry.
    ''' </summary>
    Private Function checkforloopbackaddr(ByVal straddr) As Boolean
        Dim booltmp As Boolean
        Dim strtmp() As String
        Dim strtmpaddr As String = straddr
        Dim istart, ipos As Integer
        ' Counts the occurrences of "::" by cutting the text after each match. istart ends as the
        ' count, and ipos is non-zero whenever at least one was found.
        Do While InStr(1, strtmpaddr, "::") <> 0
            ipos = InStr(1, strtmpaddr, "::", vbTextCompare)
            strtmpaddr = Mid(strtmpaddr, ipos + 2)
            istart += 1
        Loop
        If ipos > 0 Then
            strtmp = Split(straddr, "::")
            ' Two or more "::" make istart greater than 1, which is rejected here.
            If strtmp(0) = "" And strtmp(1) = "1" And istart = 1 Then
                booltmp = True
            Else
                booltmp = False
            End If
        ElseIf istart = 0 Then
            strtmp = Split(straddr, ":")
            ' Exactly eight groups are required; the loop checks the first seven for length and
            ' compares group 7 only through hexgroup_equals.
            If UBound(strtmp) > 0 And UBound(strtmp) = 7 Then
                Dim strch As String
                For i = 0 To UBound(strtmp) - 1
                    If Len(strtmp(i)) > 0 And Len(strtmp(i)) <= 4 Then
                        strch = Left(strtmp(0), 1)
                        If hexgroup_equals(strtmp(i), 0) And hexgroup_equals(strtmp(7), 1) Then
                            booltmp = True
                        Else
                            ' A group that is not 0 makes the result depend on the first character
                            ' of the first group: a match delegates the whole address to
                            ' checkforipv6_hexenry, and anything else is rejected.
                            If strch Like "[2-9 a-e A-E]" Then
                                booltmp = checkforipv6_hexenry(straddr)
                                Exit For
                            Else
                                booltmp = False
                                Exit For
                            End If
                        End If
                    Else
                        booltmp = False
                        Exit For
                    End If
                Next
            Else
                booltmp = False
            End If
        End If
        Return booltmp

    End Function
    ''' <summary>
    ''' Handles two shapes. The compressed form has exactly one "::" with more than four characters
    ''' before it; it is rejoined with a single colon, must have 2 to 7 groups, and is validated by
    ''' checkforipv6_hexenry. The full form has eight groups, a first group of exactly four
    ''' characters starting with 2 to 9 or a to e, and 1 to 4 hex characters in every group.
    ''' </summary>
    Private Function validateipv6forpingcmd(ByVal strv As String) As Boolean
        Dim booltmp As Boolean
        Dim strtmp() As String
        Dim strtmpaddr As String = strv
        Dim ipos, istart As Integer
        Do While InStr(1, strtmpaddr, "::") <> 0
            ipos = InStr(1, strtmpaddr, "::", vbTextCompare)
            strtmpaddr = Mid(strtmpaddr, ipos + 2)
            istart += 1
        Loop
        ' With one "::", ipos is its position in the original text. For example, "2001:db8::1" has
        ' ipos 9 and length 11, so it goes on to be rejoined as "2001:db8:1".
        If ipos > 4 And Len(strv) > 6 And istart = 1 Then
            Dim str2 As String
            Dim tmp() As String = Split(strv, "::")
            ' A trailing "::" leaves an empty right side, so only the left side is kept, which
            ' avoids an empty final group.
            If tmp(1) <> "" Then
                str2 = tmp(0) & ":" & tmp(1)
            Else
                str2 = tmp(0)
            End If
            strtmp = Split(str2, ":")
            If UBound(strtmp) > 0 And UBound(strtmp) <= 6 Then
                booltmp = checkforipv6_hexenry(str2)
            Else
                booltmp = False
            End If
        Else
            strtmp = Split(strv, ":")
            If UBound(strtmp) > 0 And UBound(strtmp) = 7 Then
                Dim numentry, i, j As Integer
                Dim strtempip As String
                Dim strch As String
                numentry = Len(strtmp(0))
                strch = Left(strtmp(0), 1)
                booltmp = strch Like "[2-9 a-e A-E]"
                ' For example, "2001:0db8:0:0:0:0:0:1" passes: "2001" has four characters starting
                ' with 2, and every group is 1 to 4 hex characters. A leading "0000" or "fe80"
                ' group is rejected here, though the loopback check may still accept the first.
                If booltmp = True And numentry = 4 Then
                    Dim iscount As Integer
                    For i = 0 To UBound(strtmp)
                        strtempip = strtmp(i)
                        iscount = Len(strtempip)
                        If iscount > 0 And iscount <= 4 Then
                            For j = 1 To iscount
                                strch = Left(strtempip, 1)
                                booltmp = strch Like "[a-f 0-9 A-F]"
                                If booltmp = False Then
                                    Exit For
                                End If
                                strtempip = Right(strtempip, Len(strtempip) - 1)
                            Next
                            If booltmp = False Then
                                Exit For
                            End If
                        Else
                            booltmp = False
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        If booltmp = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Accepts 1 to 255 for every identifier except "&lt;deadinterval_sec&gt;", which is allowed 1
    ''' to 65535. Comparing the string with numbers converts it numerically, so number_check must
    ''' pass first.
    ''' </summary>
    Private Function downupsecdeadinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 255 And StrComp(identifier, "<deadinterval_sec>") <> 0 Then
                brtn = True
            ElseIf identifier_value >= 1 And identifier_value <= 65535 And StrComp(identifier, "<deadinterval_sec>") = 0 Then
                brtn = True
            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 16 from 16 to 240. For example, "32" matches at i = 2, and "8"
    ''' matches nothing and returns False.
    ''' </summary>
    Private Function stpinterface_priority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value = 0 Then
                brtn = True
            ElseIf identifier_value > 0 Then
                Dim tmpnum As Long
                For i = 1 To 15
                    tmpnum = 16 * i
                    tmpnum = CStr(tmpnum)
                    If identifier_value = tmpnum Then
                        brtn = True
                        Exit For
                    End If
                Next

            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 4096 up to 61440 (15 × 4096). For example, 8192 matches at i = 2,
    ''' and 5000 lies in range but matches no multiple.
    ''' </summary>
    Private Function bridgepriority_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        Dim tmpnum As Long
        Dim tmpbasenum As Long = 4096
        If number_check(identifier_value) = True Then
            If identifier_value >= 0 And identifier_value <= 61440 Then
                If identifier_value = 0 Or identifier_value = 4096 Then
                    brtn = True
                ElseIf identifier_value > 4096 Then
                    For i = 2 To 15
                        tmpnum = 0
                        tmpnum = tmpbasenum * i
                        tmpnum = CStr(tmpnum)

                        If identifier_value = tmpnum Then
                            brtn = True
                            Exit For
                        End If
                    Next

                End If
            End If

        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Port numbers must be whole numbers from 1 to 65535; brtn starts as False by default, so any
    ''' other value fails.
    ''' </summary>
    Private Function portnumber_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 65535 Then
                brtn = True
            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Accepts whole numbers from 6 to 40 inclusive.
    ''' </summary>
    Private Function maxage_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 6 And identifier_value <= 40 Then
                brtn = True
            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Accepts whole numbers from 1 to 10 inclusive.
    ''' </summary>
    Private Function hellotime_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 10 Then
                brtn = True
            End If
        End If
        Return brtn
    End Function
    Private Function maxpowerwatt_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        ' The limit depends on device_cat, and a category not listed rejects every value. Unlike
        ' the other range checks, number_check is not called first, so a decimal value passes;
        ' IsNumeric refuses text that is not a number.
        If device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Then
            ' AndAlso stops at IsNumeric, so non-numeric text never reaches the numeric
            ' comparison, where converting it would throw.
            If IsNumeric(identifier_value) AndAlso (identifier_value >= 0 And identifier_value <= 18.6) Then
                brtn = True
            End If
        ElseIf device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
            If IsNumeric(identifier_value) AndAlso (identifier_value >= 0 And identifier_value <= 30) Then
                brtn = True
            End If
        End If


        Return brtn
    End Function
    ''' <summary>
    ''' Expects "low-high" with both ends numeric, from 0 to 4096, and high not below low. For
    ''' example, "10-20" passes, "20-10" fails, and "10" has no hyphen and fails. Parts after a
    ''' second hyphen are ignored.
    ''' </summary>
    Private Function vlanidlowhigh_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        Dim strvlan() As String
        strvlan = Split(identifier_value, "-")
        If UBound(strvlan) > 0 Then
            If IsNumeric(strvlan(0)) = True Then
                If strvlan(0) >= 0 And strvlan(0) <= 4096 Then
                    If IsNumeric(strvlan(1)) = True Then
                        If strvlan(1) >= 0 And strvlan(1) <= 4096 Then

                            If CDbl(strvlan(1)) < CDbl(strvlan(0)) Then
                                brtn = False
                            Else
                                brtn = True
                            End If

                        End If
                    End If
                End If
            End If
        Else
            brtn = False
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Expects "vlan.N", where checkforlogicaintnumber must accept N; a rejected N overwrites
    ''' cmd_status with the message. The first part is trimmed and compared case-sensitively with
    ''' "vlan".
    ''' </summary>
    Private Function vlanlogicalinterface_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        Dim strvlan() As String
        strvlan = Split(identifier_value, ".")
        If UBound(strvlan) > 0 Then
            If checkforlogicaintnumber(strvlan(1)) = False Then
                brtn = False
                cmd_status = "This logical interface number doesnt exist, first configure it"
            Else
                If StrComp(Trim(strvlan(0)), "vlan") = 0 Then
                    brtn = True
                End If
            End If
        End If

        Return brtn
    End Function
    ''' <summary>
    ''' A name must be 1 to 255 characters, each a letter, digit, hyphen (45) or dot (46). An empty
    ''' value never enters the loop and fails the length test.
    ''' </summary>
    Private Function vlanname_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean

        Dim brtn As Boolean = False
        Dim t_val As String = identifier_value
        Dim str_len As Integer
        Dim char_val As String
        Dim ascvalue As Integer
        Dim valid_char As Boolean
        str_len = Len(identifier_value)
        For ichar = 1 To str_len
            char_val = Left(t_val, 1)
            ascvalue = Asc(char_val)
            If (ascvalue >= 48 And ascvalue <= 57) Or (ascvalue >= 65 And ascvalue <= 90) Or (ascvalue >= 97 And ascvalue <= 122) Then
                valid_char = True
            ElseIf ascvalue = 45 Or ascvalue = 46 Then
                valid_char = True
            Else
                valid_char = False
                Exit For
            End If
            t_val = Right(t_val, Len(t_val) - 1)
        Next
        brtn = False
        If Len(identifier_value) > 0 And Len(identifier_value) <= 255 And valid_char = True Then
            brtn = True
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' "all", in any case, needs checkforvlanentry to succeed. A number must be an existing VLAN
    ''' id, and any other text must be an existing VLAN name. Only a failure on the name path sets
    ''' cmd_status.
    ''' </summary>
    Private Function vlanidnameall_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If StrComp(identifier_value, "all", vbTextCompare) = 0 Then
            If checkforvlanentry() = True Then
                brtn = True
            End If
        ElseIf number_check(identifier_value) = True Then
            If checkforvlanexists(identifier_value) = True Then
                brtn = True
            End If
        Else
            If check_vlanname_exists(identifier_value) = True Then
                brtn = True
            Else
                cmd_status = "vlan name or vlan id doesn't exist or there is no entry in the vlan database"
                brtn = False
            End If
        End If
        Return brtn
    End Function

    ''' <summary>
    ''' The value must be a number and an existing VLAN id; a non-number fails without changing
    ''' cmd_status.
    ''' </summary>
    Private Function vlanidnumber_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If number_check(identifier_value) = True Then
            If checkforvlanexists(identifier_value) = True Then
                brtn = True
            Else
                cmd_status = "Vlan number doesn't exist"
                brtn = False

            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Behaves differently for "show" commands and for creation. Lookups accept 0 to 4095 and must
    ''' exist, except VLAN 1, which needs no lookup; creation refuses existing ids instead.
    ''' </summary>
    Private Function vlanid_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        ' commands(0) is the first word of the command being parsed, and "show" selects the lookup
        ' rules.
        If commands(0) = "show" Then

            If number_check(identifier_value) = True Then
                If identifier_value >= 0 And identifier_value <= 4095 Then
                    If identifier_value = 1 Then
                        brtn = True
                    Else
                        If checkforvlanexists(identifier_value) = False Then
                            brtn = False
                            cmd_status = "This vlan number doesn't exist in vlan database"
                        Else
                            brtn = True
                        End If
                    End If
                End If
            End If
        Else
            ' For creation, the upper limit depends on device_cat: 1024 for the first pair and
            ' 4094 for the longer list. VLAN 1 and existing ids are refused with a message, and
            ' any other category fails without one.
            If number_check(identifier_value) = True Then

                If device_cat = "EX2200-24T-4G" Or device_cat = "EX2200-24P-4G" Then
                    If identifier_value >= 1 And identifier_value <= 1024 Then
                        brtn = True
                        If identifier_value = 1 Then
                            cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                            brtn = False
                        ElseIf checkforvlanexists(identifier_value) = True Then
                            cmd_status = "This Vlan number already exists,give a different number"
                            brtn = False
                        End If
                    End If


                ElseIf device_cat = "EX3200-24T" Or device_cat = "EX3200-24P" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                    If identifier_value >= 1 And identifier_value <= 4094 Then
                        brtn = True
                        If identifier_value = 1 Then
                            cmd_status = "VLAN " & identifier_value & "is the default vlan give a different number"
                            brtn = False
                        ElseIf checkforvlanexists(identifier_value) = True Then
                            cmd_status = "This Vlan number already exists,give a different number"
                            brtn = False
                        End If
                    End If

                End If
            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Accepts whole numbers from 1 to 32767 inclusive.
    ''' </summary>
    Private Function interface_keepaliveinterval_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        If number_check(identifier_value) = True Then
            If identifier_value >= 1 And identifier_value <= 32767 Then
                brtn = True
            End If
        End If
        Return brtn
    End Function
    ''' <summary>
    ''' Removes one trailing lower-case k, m or g and requires the rest to pass number_check. For
    ''' example, "100m" is checked as "100", and "100M" fails because InStrRev compares
    ''' case-sensitively by default.
    ''' </summary>
    Private Function interface_bandwidth_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim brtn As Boolean = False
        Dim tmpval As String
        If InStrRev(identifier_value, "k") = Len(identifier_value) Or _
            InStrRev(identifier_value, "m") = Len(identifier_value) Or _
            InStrRev(identifier_value, "g") = Len(identifier_value) Then
            tmpval = Left(identifier_value, Len(identifier_value) - 1)
        Else
            tmpval = identifier_value
        End If
        If number_check(tmpval) = True Then
            brtn = True
        End If

        Return brtn
    End Function

End Module
