' Checks one typed command argument against a grammar placeholder (such as "<VLAN_NUM>" or
' "<A.B.C.D>") listed in the syntax table tblevalsyntax, and reports whether the argument fits
' that placeholder's format and range. syntaxtblecheck finds the table row whose second column
' equals the placeholder and passes the argument to the matching checker, most of which are
' private helpers here. Many branches append the accepted argument to the shared routvalues array
' at index rval and then increment rval, so rval must always point at the next free slot. Several
' branches never touch routvalues. The port and interface checkers also read and rewrite the
' shared CommandWords array, read deviceused, set interface_type, query the shared Connection, and
' one of them inserts rows into stp_portinfo.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' value is the placeholder token from the command grammar and cmndvalue is the word the user
    ''' typed in that position. The result starts as False, so it stays False when no table row
    ''' carries the token. Most branches close the reader and return as soon as their check ends.
    ''' </summary>
    Public Function syntaxtblecheck(ByVal value As String, ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        ' The query reads the whole table. The token only picks a branch once a row whose second
        ' column (index 1) equals it is read.
        Dim command1 As New OleDbCommand("select * from tblevalsyntax", Connection)
        Dim dr As OleDbDataReader
        dr = command1.ExecuteReader
        Do While dr.Read = True
            If dr(1) = value Then
                Select Case value
                    ' Accepts a dotted IPv4 address with four parts, each 0–255. On success the
                    ' address is stored in routvalues.
                    Case "<A.B.C.D>"
                        If validateipaddandmask(value, cmndvalue) = True Then
                            result = True
                        Else
                            result = False
                            dr.Close()
                            Return result
                        End If
                        ' Execution gets here only after a successful validation, because the
                        ' failure path has already returned.
                        If result = True Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                        End If
                        dr.Close()
                        Return result
                    Case "<VLAN_NUM>"
                        result = False

                        ' The digits-only check runs first, so the range comparison below converts
                        ' a string of plain digits. An empty word fails it. For example, "1005" is
                        ' accepted, "1006" is rejected, and "01" is read as 1 and accepted.
                        If condtocheck_numeric(cmndvalue) = True Then
                            'check the numeric value is in given range

                            If cmndvalue >= 1 And cmndvalue <= 1005 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                result = True
                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<vlan-id>"
                        result = False
                        ' The "vlanid" selector makes condfor_vlanid apply the range 2–4094. That
                        ' helper records the value in routvalues itself.
                        If condfor_vlanid("vlanid", cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        End If

                    Case "<vlan-range>"
                        result = False
                        ' Expects a range such as "10-20". The range is checked but not stored in
                        ' routvalues.
                        If condfor_vlanrangechecking(cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        End If

                    Case "<PNUM>"
                        result = False
                        ' Expects "0/n" with n from 1 to 12. On success validate_portnum also sets
                        ' interface_type and may insert an stp_portinfo row.
                        If validate_portnum(value, cmndvalue) = True Then
                            result = True
                        Else
                            result = False
                            dr.Close()
                            Return result
                        End If
                        dr.Close()
                        Return result
                    Case "<PORT_NUMBER>"
                        result = False

                        ' Accepts a bare port number with no slash, and only if the built
                        ' interface name exists for the current device.
                        If validate_portnumforrouter(value, cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        Else
                            result = False
                            dr.Close()
                            Return result
                        End If

                    Case "<SLOT_NUMBER>/<PORT_NUMBER>"
                        result = False
                        ' This branch closes the reader before it calls the checker, so no reader
                        ' stays open on any return path below.
                        dr.Close()
                        If slotnumportnumchecking(cmndvalue) = True Then
                            result = True
                        Else
                            Return result
                        End If
                        Return result
                    Case "<PORT_NUMBER>.<SUBINT_NUM>"
                        result = False
                        If validate_portandsubint(value, cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        Else
                            Return result
                        End If

                    Case "<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>"
                        result = False
                        If slotnumslashportnumdotsubintnum(cmndvalue) = True Then
                            result = True
                        Else
                            Return result
                        End If
                        Return result
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>"
                        result = False
                        If validate_slot1byport1(value, cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        Else
                            Return result
                        End If
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>"
                        result = False
                        If condfor_slotnumslashportnumdotsubintnum(cmndvalue) = True Then
                            result = True
                        Else
                            Return result
                        End If
                        Return result
                    Case "<WORD>"
                        result = False
                        If validate_alphanumericchar(value, cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        Else
                            Return result
                        End If
                    ' Accepts digits only, with no lower bound, so "0" passes and "3600" fails.
                    Case "<SECONDS>"
                        result = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue < 3600 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                result = True
                            End If
                        End If
                        dr.Close()
                        Return result

                    Case "<LINE>"
                        dr.Close()
                        ' The reader is closed first. The outcome comes entirely from
                        ' condfor_LINEcommand.
                        If condfor_LINEcommand(cmndvalue) = True Then
                            result = True
                        Else
                            result = False
                            Return result
                        End If
                        Return result
                    Case "<BANNER>"
                        If condfor_bannercommand(cmndvalue) = True Then
                            result = True
                        Else
                            result = False
                        End If
                        dr.Close()
                        Return result
                    ' The alphanumeric filter runs before the exact-value test. Only "10", "100"
                    ' or "auto" are accepted, and "auto" in any letter case.
                    Case "<SPEED>"
                        result = False
                        If condtocheck_alphabetic(cmndvalue) = True Then
                            If cmndvalue = "10" Or cmndvalue = "100" Or StrComp(cmndvalue, "auto", CompareMethod.Text) = 0 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                result = True
                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<MAC_ADDR>"
                        result = False
                        If condfor_macaddr(cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        End If
                    Case "<MAX_MACADD>"
                        result = False
                        ' Accepts a maximum MAC count from 1 to 132. The count is recorded in
                        ' routvalues.
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 1 And cmndvalue <= 132 Then
                                routvalues(rval) = cmndvalue
                                rval = rval + 1
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<DUPLEX_TYPE>"
                        result = False
                        ' Text-mode StrComp ignores case, so "FULL" and "Half" are accepted and
                        ' stored exactly as typed.
                        If StrComp(cmndvalue, "auto", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "full", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "half", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            result = True
                        End If
                        dr.Close()
                        Return result
                    Case "<mode>"
                        result = False
                        ' Accepts the spanning-tree modes pvst, mst and rapid-pvst in any case. No
                        ' character filter runs, so the hyphen in "rapid-pvst" is fine. The mode
                        ' is not stored in routvalues.
                        If StrComp(UCase(cmndvalue), UCase("pvst"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("mst"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("rapid-pvst"), CompareMethod.Text) = 0 Then
                            result = True
                        End If
                        dr.Close()
                        Return result
                    Case "<Cost>"
                        result = False
                        ' The spanning-tree numeric branches from here to "<Diameter>" only check
                        ' a digits-only value against their range and never store it. Cost is
                        ' 1–65535, hello time 1–10, port priority 0–255, forward time 10–200, max
                        ' age 6–200 and diameter 2–7.
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 1 And cmndvalue <= 65535 Then
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<HELLO_TIME>"
                        result = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 1 And cmndvalue <= 10 Then
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<Port_Priority>"
                        result = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 0 And cmndvalue <= 255 Then
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<Forward_Time>"
                        result = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 10 And cmndvalue <= 200 Then
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<Max_Age>"
                        result = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 6 And cmndvalue <= 200 Then
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<Diameter>"
                        result = False
                        If condtocheck_numeric(cmndvalue) = True Then
                            If cmndvalue >= 2 And cmndvalue <= 7 Then
                                result = True

                            End If
                        End If
                        dr.Close()
                        Return result
                    Case "<Switch_Priority>"
                        result = False
                        ' Switch priority rules live entirely in condfor_switchpriority. This
                        ' branch only closes the reader and returns its answer.
                        If condfor_switchpriority(cmndvalue) = True Then
                            result = True
                        End If
                        dr.Close()
                        Return result
                    Case "<PNUM1>"
                        result = False
                        If condfor_portnumcheck1(cmndvalue) = True Then
                            result = True
                            dr.Close()
                            Return result
                        End If
                    Case "<dotlq>"
                        result = False
                        ' Accepts "dot1q" or "802.1Q" through condfor_dot1q, which also records
                        ' the word.
                        If condfor_dot1q(cmndvalue) = True Then
                            result = True
                        End If
                        dr.Close()
                        Return result
                    Case "<VIOLAT_MODE>"
                        result = False
                        ' Accepts shutdown, restrict or protect in any case and records the word.
                        ' This branch does not return, so reading goes on and the result is
                        ' returned after the loop.
                        If StrComp(cmndvalue, "shutdown", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "restrict", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "protect", CompareMethod.Text) = 0 Then
                            routvalues(rval) = cmndvalue
                            rval = rval + 1
                            result = True
                        End If


                End Select


            End If
        Loop
        ' Reached when no row matched the token, or when a branch finished without returning. In
        ' that case the last result set is returned.
        dr.Close()

        Return result
    End Function
    ''' <summary>
    ''' strtmpval selects the allowed range: "vlannum" allows 1–1005 and "vlanid" allows 2–4094. Any
    ''' other selector, or a value that is not all digits, gives False. For example, ("vlanid", "1")
    ''' is False and ("vlanid", "4094") is True, and only the True case appends the value to
    ''' routvalues.
    ''' </summary>
    Private Function condfor_vlanid(ByVal strtmpval As String, ByVal cmndvalue As String) As Boolean
        Dim res1 As Boolean

        res1 = False
        If condtocheck_numeric(cmndvalue) = True Then
            If strtmpval = "vlannum" Then
                If cmndvalue >= 1 And cmndvalue <= 1005 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    res1 = True
                End If
            ElseIf strtmpval = "vlanid" Then
                If cmndvalue >= 2 And cmndvalue <= 4094 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    res1 = True
                End If

            End If
        End If
        Return res1
    End Function
    Private Function condfor_vlanrangechecking(ByVal cmdvalue As String) As Boolean
        Dim result As Boolean
        Dim scmdval() As String
        Dim vlan_id1, vlan_id2 As Integer

        'To check hyphen
        scmdval = Split(cmdvalue, "-")
        ' UBound above 0 means at least one hyphen was present. Only the first two pieces are
        ' used, so "10-20-30" is judged as 10–20.
        If UBound(scmdval) > 0 Then

            ' When either side of the hyphen is empty, as in "-5" or "5-", result keeps its
            ' default False.
            If scmdval(0) <> "" And scmdval(1) <> "" Then

                ' The parts are converted with TryParse. Text such as "a-5" returns False.
                If Not Integer.TryParse(scmdval(0), vlan_id1) OrElse Not Integer.TryParse(scmdval(1), vlan_id2) Then Return False

                ' The start must be 2–4094 and the end must be above the start but no more than
                ' 4094. For example, "10-20" gives True, while "20-10", "5-5" and "1-10" give
                ' False.
                If vlan_id1 >= 2 And vlan_id1 <= 4094 Then
                    If vlan_id1 < vlan_id2 Then
                        If vlan_id2 > vlan_id1 And vlan_id2 <= 4094 Then
                            result = True
                        Else
                            result = False
                        End If

                    Else
                        result = False
                    End If
                Else
                    result = False
                End If
            End If
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Both spellings are compared case-insensitively. A match is appended to routvalues before the
    ''' function returns True.
    ''' </summary>
    Private Function condfor_dot1q(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        If StrComp(cmndvalue, "dot1q", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "802.1Q", CompareMethod.Text) = 0 Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            result = True
        Else
            result = False
        End If


        Return result

    End Function
    Private Function validateipaddandmask(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim result As Boolean
        Dim sipaddr() As String
        Dim j, larr As Integer
        If InStr(cmdval, "/") > 0 Then Return False
        If condto_check_aplphanumeric(cmdval) = True Then
        Else
            Return False
        End If

        sipaddr = Split(cmdval, ".")
        larr = UBound(sipaddr)
        If larr = 3 Then
            For j = 0 To larr
                ' result is reset on each part, so it ends True only when all four parts pass. An
                ' empty part leaves the loop with False.
                result = False
                If sipaddr(j) <> "" Then
                    ' The earlier digits-and-dots check ensures each part is a plain number, so
                    ' this comparison converts cleanly.
                    If sipaddr(j) >= 0 And sipaddr(j) <= 255 Then
                        result = True
                    Else
                        result = False
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
        End If

        Return result
    End Function
    ''' <summary>
    ''' Returns True only for a non-empty string made entirely of the characters 0–9. An empty
    ''' string skips the loop and returns False, and the first other character stops the scan.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim tmpstr As String
        Dim arr As Integer
        Dim result As Boolean

        result = False
        'give the condition to check the number contain only numeric value


        tmpstr = cmdval
        For val1 = 1 To Len(cmdval)
            ' The loop always looks at the first character of tmpstr. The trim at the end of each
            ' pass moves the next character to the front.
            arr = Asc(Left(tmpstr, 1))
            'valid only (48-57..48 means..0.. and 57 means..9)
            If arr >= 48 And arr <= 57 Then
                result = True
            Else
                result = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next

        condtocheck_numeric = result
    End Function
    Private Function condtocheck_alphabetic(ByVal cmdval As String) As Boolean
        Dim tmpstr As String
        Dim arr As Integer
        Dim result As Boolean

        result = False
        'valid only digits and letters

        tmpstr = cmdval
        For val1 = 1 To Len(cmdval)
            arr = Asc(Left(tmpstr, 1))
            ' And binds tighter than Or, so this tests three ranges: digits, upper-case letters
            ' (65–90) and lower-case letters (97–122). Anything else, including "-", fails, and an
            ' empty string returns False.
            If arr >= 48 And arr <= 57 Or arr >= 65 And arr <= 90 Or arr >= 97 And arr <= 122 Then
                result = True
            Else
                result = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next

        condtocheck_alphabetic = result
    End Function

    ''' <summary>
    ''' Allows only digits and the dot (code 46), which fits dotted addresses. An empty string
    ''' returns False.
    ''' </summary>
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        Dim tmpstr As String
        Dim arr As Integer
        Dim result As Boolean

        result = False
        'valid only digits and dots

        tmpstr = cmdval
        For val1 = 1 To Len(cmdval)
            arr = Asc(Left(tmpstr, 1))
            If arr >= 48 And arr <= 57 Or arr = 46 Then
                result = True
            Else
                result = False
                Exit For
            End If
            tmpstr = Right(tmpstr, Len(tmpstr) - 1)
        Next

        condto_check_aplphanumeric = result
    End Function
    Private Function validate_portnum(ByVal v As String, ByVal cmdval As Object) As Boolean
        Dim result As Boolean
        Dim sipaddr() As String
        Dim j, larr As Integer
        result = True
        sipaddr = Split(cmdval, "/")
        larr = UBound(sipaddr)
        ' Requires exactly one slash with something after it. Then both sides must be digits only,
        ' so "/5" fails because its empty slot is not numeric.
        If larr = 1 AndAlso sipaddr(1) <> "" Then
            For j = 0 To larr
                result = condtocheck_numeric(sipaddr(j))
                If result = False Then Exit For
            Next
            If result = True Then
                ' The slot must be 0 and the port must be 1–12. For example, "0/5" passes, while
                ' "1/5" and "0/13" fail.
                If sipaddr(0) = 0 And (sipaddr(1) >= 1 And sipaddr(1) <= 12) Then

                    ' The interface name is the second command word joined to the port text. For
                    ' example, "fa" with "0/5" gives "fa0/5".
                    interface_type = CommandWords(1) & cmdval
                    ' Except for show commands, every successful validation inserts a new
                    ' stp_portinfo row for this device and port.
                    If CommandWords(0) <> "show" Then update_inttypeinstptbl()
                    result = True

                Else
                    result = False
                End If
            End If
        Else
            result = False
        End If

        validate_portnum = result
    End Function

    ''' <summary>
    ''' Finds the current device's number in DeviceTable by name. If that finds nothing, it tries
    ''' the device table's Device_Name column. It then inserts the device number, the device name
    ''' and interface_type into stp_portinfo. If neither lookup finds the device, devno keeps its
    ''' default of 0.
    ''' </summary>
    Private Sub update_inttypeinstptbl()
        Dim devno As Integer
        Dim strqry As String
        strqry = "SELECT [" & DeviceTable & "].[dev_no]  FROM " & DeviceTable & " where [" & DeviceTable & "].[dev_name] = ? "
        Dim command1 As New OleDbCommand(strqry, Connection)
        ' OleDb binds "?" placeholders by position, so the order of the AddWithValue calls must
        ' match the order of the placeholders. A null deviceused is sent as an empty string.
        command1.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader
        dr = command1.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            devno = dr.Item(0)
        Else
            dr.Close()
            Dim command As New OleDbCommand("select * from device where Device_Name = ?", Connection)
            command.Parameters.AddWithValue("?", If(deviceused, ""))
            dr = command.ExecuteReader
            If dr.HasRows = True Then
                dr.Read()
                devno = dr.Item(0)
            End If
            dr.Close()

        End If
        dr.Close()
        ' The device number goes into the SQL text directly, while the name and port are bound as
        ' parameters in that order.
        Dim command2 As New OleDbCommand("insert into stp_portinfo(devnum,devname,ports) values(" & devno & ",?,?)", Connection)
        command2.Parameters.AddWithValue("?", If(deviceused, ""))
        command2.Parameters.AddWithValue("?", If(interface_type, ""))
        command2.ExecuteNonQuery()

    End Sub

    Private Function validate_portnumforrouter(ByVal v As String, ByVal cmdval As Object) As Boolean
        Dim result As Boolean
        result = False

        ' subint_num is cleared first, so no sub-interface number from an earlier command stays
        ' set.
        subint_num = ""

        ' Only bare numbers are accepted here. Any slash-separated value is rejected before the
        ' database is queried.
        If InStr(cmdval, "/") <> 0 Then
            Return False
        End If
        ' "bri" is rewritten to "IsdnBri" inside the shared CommandWords array, so the caller sees
        ' the changed words too.
        If CommandWords(1) = "bri" Then
            CommandWords(1) = "IsdnBri"
        End If
        If CommandWords(2) = "bri" Then
            CommandWords(2) = "IsdnBri"
        End If
        ' For "show interfaces <type> <n>" the interface type is the third word; otherwise it is
        ' the second. For example, "serial" with "0" gives "serial0".
        If CommandWords(0) = "show" And CommandWords(1) = "interfaces" Then
            interface_type = CommandWords(2) & cmdval
        Else
            interface_type = CommandWords(1) & cmdval
        End If
        Dim command2 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
        command2.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader
        dr = command2.ExecuteReader
        Do While dr.Read = True
            ' The built name is compared case-insensitively with every interface listed for
            ' deviceused. The first match gives True.
            If StrComp(dr(1), interface_type, CompareMethod.Text) = 0 Then
                result = True
                Exit Do
            End If
        Loop
        dr.Close()

        Return result
    End Function
    ''' <summary>
    ''' Expects "slot/port" and builds a name such as "WAN Slot 1/serial0" from "1/0" and the
    ''' interface keyword "serial". It returns True only if that name is one of the current device's
    ''' interfaces. A value with no slash returns False without querying.
    ''' </summary>
    Private Function validate_slotbyportforrouter(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim result As Boolean
        Dim scmdval
        result = False

        If InStr(cmdval, "/") <> 0 Then
            ' Only the first two pieces of the split are used: the slot goes into the "WAN Slot"
            ' prefix, and the port is attached to the interface keyword.
            scmdval = Split(cmdval, "/")
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If
            If CommandWords(0) = "show" And CommandWords(1) = "interfaces" Then
                int_port = CommandWords(2) & scmdval(1)
            Else
                int_port = CommandWords(1) & scmdval(1)
            End If

            ' int_port and interface_type are shared state. Both keep their new values whether or
            ' not the lookup below succeeds.
            interface_type = "WAN Slot " & scmdval(0) & "/" & int_port
            Dim command2 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            command2.Parameters.AddWithValue("?", If(deviceused, ""))
            Dim dr As OleDbDataReader
            dr = command2.ExecuteReader
            Do While dr.Read = True
                If StrComp(dr(1), interface_type, CompareMethod.Text) = 0 Then
                    result = True
                    Exit Do
                End If
            Loop
            dr.Close()
        End If

        Return result
    End Function
End Module
