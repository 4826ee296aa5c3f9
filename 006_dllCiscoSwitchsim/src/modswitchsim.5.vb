Partial Module modswitchsim


    Private Sub spanningtreeswmacaddr_fromfile(fname As String)
        Dim data As OleDb.OleDbDataReader
        Dim strVal, strEntry, strLine As String
        Dim intCnt, intNum As Integer
        Dim ftype() As String
        Dim fstr As String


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
        ' ftype keeps each column's .NET type name in reader order, so configstr can format each
        ' file value to suit its column.
        ReDim ftype(data.FieldCount - 1)
        For intCnt = 0 To data.FieldCount - 1
            strVal = strVal & data.GetName(intCnt) & ","
            ftype(intCnt) = data.GetFieldType(intCnt).ToString
        Next
        ' This drops the trailing comma, so columns a, b, c give "a,b,c".
        strVal = Left(strVal, Len(strVal) - 1)
        intNum = 0
        ' The table is emptied before the reload so it ends up holding only the file's records. If
        ' the "<switchmacaddress>" marker was never found, the file is already at its end, so the
        ' table is still cleared and nothing is inserted.
        Dim delquery As New OleDb.OleDbCommand("delete * from switch_macaddr", Connection)
        delquery.ExecuteNonQuery()
        ' Each record is one value per line and ends with a line that begins with "[EOR]". Reading
        ' stops at the next section marker, "<subint information>" or "<dev_coordinates>", or at
        ' the end of the file.
        Do While Not EOF(FNum)
            strLine = LineInput(FNum)
            If strLine = "<subint information>" Or strLine = "<dev_coordinates>" Then Exit Do
            If InStr(strLine, "[EOR]") = 1 Then
                ' This drops the trailing comma left after the record's last value.
                strEntry = Left(strEntry, Len(strEntry) - 1)
                Dim spancmd2 As New OleDb.OleDbCommand("insert into switch_macaddr(" & strVal & ") values(" & strEntry & ")", Connection)
                spancmd2.ExecuteNonQuery()
                strEntry = ""
                ' intNum goes back to 0 so the next record starts again at the first column.
                intNum = 0
            Else
                ' Each value line maps to the column at the same position, so a record's lines
                ' must follow the table's column order. A record must not have more value lines
                ' than the table has columns, because intNum indexes ftype.
                fstr = configstr(strLine, ftype(intNum))
                strEntry = strEntry + fstr + ","
                intNum = intNum + 1
            End If
        Loop
        FileClose(FNum)
    End Sub
    Function configstr(ByVal fldval As String, ByVal fldtype As String) As String
        Select Case fldtype
            Case "System.String"
                ' Single quotes are doubled so the value stays inside the SQL literal. For
                ' example, O'Neil becomes 'O''Neil'.
                configstr = "'" & Replace(fldval, "'", "''") & "'"
            Case "System.Int32"
                ' Val reads leading digits and stops at the first other character, so "12ab" gives
                ' 12 and "" gives 0.
                configstr = Val(fldval)
            Case "System.Boolean"
                ' CBool throws on text it cannot read as a boolean, such as "yes".
                configstr = CBool(fldval)
            Case "System.Decimal"
                configstr = CDec(fldval)
        End Select
    End Function
    Sub rempcswitchfrom_inttbl()
        Dim sqlstr As String
        Dim strintnum, intindex As Integer
        Dim int_device, devtype As OleDb.OleDbDataReader
        Dim val1 As New OleDb.OleDbCommand("select * from int_device", Connection)
        int_device = val1.ExecuteReader
        While int_device.Read
            ' Column 1 of int_device holds the device name that is looked up in the device table.
            sqlstr = int_device(1)
            Dim val4 As New OleDb.OleDbCommand("select * from device where Device_Name = ?", Connection)
            val4.Parameters.AddWithValue("@Device_Name", sqlstr)
            devtype = val4.ExecuteReader
            If devtype.HasRows Then
                devtype.Read()
                strintnum = devtype(0)
                ' Devices whose type code in the first column is 2 or 3 lose their int_device row
                ' and the int_det rows that point to it through ref.
                If strintnum = 2 Or strintnum = 3 Then
                    intindex = int_device(0)
                    Dim val5 As New OleDb.OleDbCommand("DELETE * from int_device where int_index = " & intindex, Connection)
                    val5.ExecuteNonQuery()
                    Dim val6 As New OleDb.OleDbCommand("DELETE * from int_det where ref = " & intindex, Connection)
                    val6.ExecuteNonQuery()
                End If
            End If
            ' The lookup reader is closed on every pass, whether or not a device row was found.
            devtype.Close()
        End While
        int_device.Close()
    End Sub
    Public Function syntaxtblecheck(ByVal value As String, ByVal cmndvalue As String) As Boolean
        Dim validate As Boolean
        Dim val1 As New OleDb.OleDbCommand("select * from tblevalsyntax", Connection)
        Dim commandval As OleDb.OleDbDataReader
        commandval = val1.ExecuteReader
        While commandval.Read
            ' Validation runs only when the placeholder exists in tblevalsyntax. An unknown
            ' placeholder scans every row and returns False. The cases that do not jump out on
            ' failure keep scanning, so a repeated row would be checked again.
            If commandval(1) = value Then
                Select Case value
                    Case "<A.B.C.D>"
                        validate = validateipaddandmask(value, cmndvalue)
                        If validate = False Then
                            commandval.Close()
                            ' The jump skips the Close at the end of the loop, which is why the
                            ' branches that close the reader do so before jumping.
                            GoTo errorcheck
                        Else
                            ' Accepted values are stored at routvalues(rval) and rval moves on by
                            ' one. routvalues must already be sized to hold them. Some cases, such
                            ' as Cost and HELLO_TIME, only validate and store nothing.
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            GoTo errorcheck
                        End If
                    Case "<VLAN_NUM>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' After the digit check, CDbl cannot fail. The range 1 to 1005 is
                            ' inclusive.
                            If (CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 1005) Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<vlan-id>"
                        validate = False
                        If condfor_vlanid("vlanid", cmndvalue) = True Then
                            validate = True
                            GoTo errorcheck
                        End If
                    Case "<vlan-range>"
                        validate = False
                        If condfor_vlanrangechecking(cmndvalue) = True Then
                            validate = True
                            GoTo errorcheck
                        End If
                    Case "<PNUM>"
                        validate = False
                        If validate_portnum(value, cmndvalue) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If

                    Case "<PORT_NUMBER>"
                        validate = False
                        If validate_portnumforrouter(value, cmndvalue) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If

                    Case "<SLOT_NUMBER>/<PORT_NUMBER>"
                        validate = False
                        If (validate_slotbyportforrouter(value, cmndvalue)) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If

                    Case "<PORT_NUMBER>.<SUBINT_NUM>"
                        validate = False
                        If validate_portandsubint(value, cmndvalue) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>"
                        validate = False
                        If validate_slotbyportandsubint(value, cmndvalue) = True Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>"
                        validate = False
                        If validate_slot1byport1(value, cmndvalue) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>"
                        validate = False
                        If condfor_slotnumslashportnumdotsubintnum(cmndvalue) Then
                            validate = True
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If

                    Case "<WORD>"
                        validate = False
                        If validate_alphanumericchar(value, cmndvalue) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        Else
                            GoTo errorcheck
                        End If
                    Case "<SECONDS>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Zero is accepted, and only values below 3600 pass.
                            If (CDbl(cmndvalue) < 3600) Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<LINE>"
                        If condfor_LINEcommand(cmndvalue) = True Then
                            validate = True
                            GoTo errorcheck
                        Else
                            validate = False
                            GoTo errorcheck
                        End If
                    Case "<BANNER>"
                        If condfor_bannercommand(cmndvalue) = True Then
                            validate = True
                        Else
                            validate = False
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<SPEED>"
                        validate = False
                        If condtocheck_alphabetic(cmndvalue) = True Then
                            ' The letter-and-digit check rules out punctuation first. Only "10",
                            ' "100" or "auto" in any case are then accepted.
                            If cmndvalue = "10" Or cmndvalue = "100" Or StrComp(cmndvalue, "auto", vbTextCompare) = 0 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<MAC_ADDR>"
                        validate = False
                        If condfor_macaddr(cmndvalue) = True Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        End If
                    Case "<MAX_MACADD>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' Accepts 1 to 132 inclusive and stores the value as typed.
                            If (CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 132) Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<DUPLEX_TYPE>"
                        validate = False
                        If StrComp(cmndvalue, "auto", vbTextCompare) = 0 Or StrComp(cmndvalue, "full", vbTextCompare) = 0 Or StrComp(cmndvalue, "half", vbTextCompare) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            validate = True
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<mode>"
                        validate = False
                        ' Accepts pvst, mst or rapid-pvst in any case. The hyphen is allowed
                        ' because no character check runs here.
                        If StrComp(UCase(cmndvalue), UCase("pvst"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("mst"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("rapid-pvst"), vbTextCompare) = 0 Then
                            validate = True
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<Cost>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            ' The inclusive ranges are Cost 1 to 65535, hello time 1 to 10, port
                            ' priority 0 to 255, forward time 10 to 200, max age 6 to 200 and
                            ' diameter 2 to 7.
                            If (CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 65535) Then
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<HELLO_TIME>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If (CDbl(cmndvalue) >= 1 And CDbl(cmndvalue) <= 10) Then
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<Port_Priority>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If (CDbl(cmndvalue) >= 0 And CDbl(cmndvalue) <= 255) Then
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<Forward_Time>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If (CDbl(cmndvalue) >= 10 And CDbl(cmndvalue) <= 200) Then
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<Max_Age>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If (CDbl(cmndvalue) >= 6 And CDbl(cmndvalue) <= 200) Then
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<Diameter>"
                        validate = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If (CDbl(cmndvalue) >= 2 And CDbl(cmndvalue) <= 7) Then
                                validate = True
                            End If
                        End If
                        commandval.Close()
                        GoTo errorcheck

                    Case "<Switch_Priority>"
                        validate = False
                        If condfor_switchpriority(cmndvalue) Then
                            validate = True
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<PNUM1>"
                        validate = False
                        If condfor_portnumcheck1(cmndvalue) Then
                            validate = True
                            commandval.Close()
                            GoTo errorcheck
                        End If
                    Case "<dotlq>"
                        validate = False
                        If condfor_dot1q(cmndvalue) Then
                            validate = True
                        End If
                        commandval.Close()
                        GoTo errorcheck
                    Case "<VIOLAT_MODE>"
                        validate = False
                        ' Accepts shutdown, restrict or protect in any case. On a match the value
                        ' is stored but the row scan goes on.
                        If StrComp(cmndvalue, "shutdown", vbTextCompare) = 0 Or StrComp(cmndvalue, "restrict", vbTextCompare) = 0 Or StrComp(cmndvalue, "protect", vbTextCompare) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            validate = True
                        End If
                End Select
            End If
        End While
        commandval.Close()
errorcheck:
        Return (validate)
    End Function
    Private Function condfor_vlanid(strtmpval As String, cmndvalue As String) As Boolean
        condfor_vlanid = False
        If condtocheck_numeric(cmndvalue) Then
            ' "vlannum" allows 1 to 1005 and "vlanid" allows 2 to 4094. Any other mode string
            ' returns False without storing a value.
            If strtmpval = "vlannum" Then
                If ((CDbl(cmndvalue) >= 1) And (CDbl(cmndvalue) <= 1005)) Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    condfor_vlanid = True
                End If
            ElseIf strtmpval = "vlanid" Then
                If (CDbl(cmndvalue) >= 2) And (CDbl(cmndvalue) <= 4094) Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    condfor_vlanid = True
                End If
            End If
        End If
    End Function
    Private Function condfor_vlanrangechecking(cmdvalue As String) As Boolean
        Dim newarrary() As String
        Dim vlanid1, vlanid2 As Integer
        ' Router(config-if)# switchport trunk allowed vlan [[add] [all] [remove] [except] vlanid1-vlanid2]
        newarrary = Split(cmdvalue, "-")
        ' A value such as "10-20" passes. "20-10" and "10-10" fail because the lower bound must be
        ' strictly smaller. Both ends must lie in 2 to 4094. Only the first two parts are checked,
        ' and CInt throws on parts that are not numbers.
        If UBound(newarrary) > 0 Then
            ' If either side of the dash is empty, no result is assigned and the function returns
            ' False.
            If newarrary(0) <> "" And newarrary(1) <> "" Then
                vlanid1 = CInt(newarrary(0))
                vlanid2 = CInt(newarrary(1))
                If ((vlanid1 >= 2) And (vlanid1 <= 4094)) Then
                    If (vlanid1 < vlanid2) Then
                        If (vlanid2 > vlanid1) And (vlanid2 <= 4094) Then
                            condfor_vlanrangechecking = True
                        Else
                            condfor_vlanrangechecking = False
                        End If
                    Else
                        condfor_vlanrangechecking = False
                    End If
                Else
                    condfor_vlanrangechecking = False
                End If
            End If
        Else
            condfor_vlanrangechecking = False
        End If

    End Function

    Private Function condfor_dot1q(cmndvalue As String) As Boolean
        condfor_dot1q = False
        ' Accepts "dot1q" or "802.1Q" in any case and stores the text as typed.
        If StrComp(cmndvalue, "dot1q", vbTextCompare) = 0 Or StrComp(cmndvalue, "802.1Q", vbTextCompare) = 0 Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            condfor_dot1q = True
        End If
    End Function
    Private Function validateipaddandmask(v As String, cmdval As String) As Boolean
        If InStr(cmdval, "/") > 0 Then
            validateipaddandmask = False 'for checking ipadd
        Else
            ' Only digits and dots get past this point, so CDbl below never sees letters or signs.
            If condto_check_aplphanumeric(cmdval) Then
                Dim newArray() As String
                newArray = Split(cmdval, ".")
                Dim eal, cntl As Integer
                eal = UBound(newArray)
                If eal = 3 Then
                    For cntl = 0 To eal
                        validateipaddandmask = False
                        If newArray(cntl) <> "" Then
                            If (CDbl(newArray(cntl)) >= 0 And CDbl(newArray(cntl)) <= 255) Then
                                validateipaddandmask = True
                            Else
                                validateipaddandmask = False
                                Exit For
                            End If
                        End If
                    Next
                End If
            Else
                validateipaddandmask = False
            End If
        End If
    End Function
    Private Function condtocheck_numeric(cmdval As String) As Boolean
        Dim asc1, intcnt As Integer
        Dim tmpval As String
        Dim boolval As Boolean
        boolval = False
        tmpval = cmdval
        ' An empty string never enters the loop and returns False. Only the ASCII digits 48 to 57
        ' count, so signs, spaces and decimal points are rejected.
        For intcnt = 1 To Len(cmdval)
            asc1 = Asc(Left(tmpval, 1))
            If asc1 >= 48 And asc1 <= 57 Then
                boolval = True
            Else
                boolval = False
                Exit For
            End If
            tmpval = Right(tmpval, Len(tmpval) - 1)
        Next
        condtocheck_numeric = boolval
    End Function
    Private Function condtocheck_alphabetic(cmdval As String) As Boolean
        Dim asc1, intcnt As Integer
        Dim tmpval As String
        Dim boolval As Boolean
        boolval = False
        tmpval = cmdval
        For intcnt = 1 To Len(cmdval)
            asc1 = Asc(Left(tmpval, 1))
            ' Accepts only ASCII digits and letters, and an empty string gives False.
            If ((asc1 >= 48 And asc1 <= 57) Or (asc1 >= 65 And asc1 <= 90) Or (asc1 >= 97 And asc1 <= 122)) Then
                boolval = True
            Else
                boolval = False
                Exit For
            End If
            tmpval = Right(tmpval, Len(tmpval) - 1)
        Next
        condtocheck_alphabetic = boolval
    End Function
    Private Function condto_check_aplphanumeric(cmdval As String) As Boolean
        Dim asc1, intcnt As Integer
        Dim tmpval As String
        Dim boolval As Boolean
        boolval = False
        tmpval = cmdval
        For intcnt = 1 To Len(cmdval)
            asc1 = Asc(Left(tmpval, 1))
            ' Accepts only digits and the dot (ASCII 46), and an empty string gives False.
            If ((asc1 >= 48 And asc1 <= 57) Or (asc1 = 46)) Then
                boolval = True
            Else
                boolval = False
                Exit For
            End If
            tmpval = Right(tmpval, Len(tmpval) - 1)
        Next
        condto_check_aplphanumeric = boolval
    End Function
    Private Function validate_portnum(v As String, cmdval As Object) As Boolean
        Dim datchk As Boolean
        Dim newarray() As String
        Dim ialbd As Integer
        datchk = True
        ' A value needs exactly one "/" and digits on both sides. An empty slot such as "/4" fails
        ' because the numeric check rejects empty text.
        newarray = Split(cmdval, "/")
        If UBound(newarray) = 1 Then
            If (newarray(1) <> "") Then
                For ialbd = 0 To UBound(newarray)
                    If condtocheck_numeric(newarray(ialbd)) = False Then
                        datchk = False
                        Exit For
                    End If
                Next
                If datchk Then
                    'conditions for checking the slotnumber
                    If CDbl(newarray(0)) = 0 And (CDbl(newarray(1)) >= 1 And CDbl(newarray(1)) <= 12) Then
                        ' This side effect happens only on success. The second command word is
                        ' joined with the port text, for example a word plus "0/5". The interface
                        ' table is updated except for "show" commands.
                        interface_type = CommandWords(1) & cmdval
                        If CommandWords(0) <> "show" Then
                            Call update_inttypeinstptbl()
                        End If
                        validate_portnum = True
                    End If
                End If
            End If
        End If
    End Function
End Module
