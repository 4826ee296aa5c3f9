' Checks one argument of a simulated switch or router command against the placeholder token its
' syntax expects. syntaxtblecheck looks the token up in the tblevalsyntax table and then applies a
' rule for that token: a numeric range, a fixed keyword set, an IP address shape, or a lookup of
' the current device's interfaces in the database. Many accepted values are written into the
' shared routvalues array at index rval, and rval is then advanced, so stored values keep the
' order in which arguments are checked. The port validators also set the shared interface_type,
' may rewrite CommandWords in place, and may insert rows, all through the shared open Connection.
Imports System.Data.OleDb

Partial Module modswitchsim

    ''' <summary>
    ''' Returns True only when value is a token found in tblevalsyntax and cmndvalue meets that
    ''' token's rule. value is the placeholder, such as "&lt;VLAN_NUM&gt;", and cmndvalue is the
    ''' text the user typed in its place.
    ''' </summary>
    Public Function syntaxtblecheck(ByVal value As String, ByVal cmndvalue As String) As Boolean
        Dim status As Boolean
        ' Every row is read, and column 1 is compared with the token. The table only decides
        ' whether a token is recognised, because each rule below depends on value alone and not on
        ' the row.
        Dim syntaxtblecon As New OleDbCommand("select * from tblevalsyntax", Connection)
        Dim syntax_get As OleDbDataReader = syntaxtblecon.ExecuteReader
        Dim boolstat As Boolean
        ' The Finally block closes the reader on every Return, including the branches that never
        ' call Close themselves.
        Try
        While syntax_get.Read
            ' If no row matches, no case runs, status keeps its default of False, and the function
            ' returns False.
            If syntax_get.Item(1) = value Then
                Select Case value
                    Case "<A.B.C.D>"
                        boolstat = validateipaddandmask(value, cmndvalue)
                        If boolstat Then
                            status = True
                        Else
                            status = False
                            syntax_get.Close()
                            Return status
                        End If
                        ' status is always True here, because the failing branch has already
                        ' returned.
                        If status Then
                            routvalues.SetValue(cmndvalue, rval)
                            rval = rval + 1
                        End If
                        Return status
                    Case "<VLAN_NUM>"
                        status = False
                        ' The digits-only check runs before the range test, so an empty or
                        ' non-numeric value is rejected before the string is converted for the
                        ' numeric comparison. Example: "10" is stored, while "0" and "1006" return
                        ' False.
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 1 And cmndvalue <= 1005 Then
                                routvalues.SetValue(cmndvalue, rval)
                                rval = rval + 1
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<PNUM>"
                        ' Both flags are reset before the call, so a result left from an earlier
                        ' row cannot leak into this return.
                        boolstat = False
                        status = False
                        boolstat = validate_portnum(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    Case "<PORT_NUMBER>"
                        boolstat = False
                        status = False
                        boolstat = validate_portnumforrouter(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>"
                        boolstat = False
                        status = False
                        boolstat = validate_slotbyportforrouter(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    Case "<PORT_NUMBER>.<SUBINT_NUM>"
                        boolstat = False
                        status = False
                        boolstat = validate_portandsubint(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    Case "<SLOT_NUMBER>/<PORT_NUMBER>.<SUBINT_NUM>"
                        boolstat = False
                        status = False
                        boolstat = validate_slotbyportandsubint(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>"
                        boolstat = False
                        status = False
                        boolstat = validate_slot1byport1(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    Case "<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1>"
                        ' Unlike most cases here, this one does not store the value in routvalues.
                        ' It leaves the reader for the Finally block to close.
                        status = False
                        If condfor_slotnumslashportnumdotsubintnum(cmndvalue) Then
                            status = True
                            Return status
                        End If
                        Return status
                    Case "<WORD>"
                        boolstat = False
                        status = False
                        boolstat = validate_alphanumericchar(value, cmndvalue)
                        If boolstat Then
                            status = True
                            syntax_get.Close()
                        End If
                        Return status
                    ' Any all-digit value below 3600 is accepted, so "0" through "3599" are
                    ' stored.
                    Case "<SECONDS>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue < 3600 Then
                                routvalues.SetValue(cmndvalue, rval)
                                rval = rval + 1
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    ' Accepts or rejects using condfor_LINEcommand alone, with no store here. The
                    ' reader is closed by the Finally block.
                    Case "<LINE>"
                        If condfor_LINEcommand(cmndvalue) Then
                            status = True
                        Else
                            status = False
                        End If
                        Return status
                    Case "<BANNER>"
                        If condfor_bannercommand(cmndvalue) Then
                            status = True
                        Else
                            status = False
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<SPEED>"
                        status = False
                        ' The character check accepts ASCII letters and digits. Only "10", "100"
                        ' or "auto" in any letter case then passes, so "1000" passes the character
                        ' check but returns False.
                        If condtocheck_alphabetic(cmndvalue) Then
                            If cmndvalue = "10" Or cmndvalue = "100" Or StrComp(cmndvalue, "auto", CompareMethod.Text) = 0 Then
                                routvalues.SetValue(cmndvalue, rval)
                                rval = rval + 1
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    ' Only a success returns here. On failure the Select ends, the loop reads on
                    ' through the rest of the rows, and the function ends with status False unless
                    ' a later row for the same token succeeds.
                    Case "<MAC_ADDR>"
                        status = False
                        If condfor_macaddr(cmndvalue) Then
                            status = True
                            syntax_get.Close()
                            Return status
                        End If
                    ' Example: "132" is stored, while "133" and "0" return False.
                    Case "<MAX_MACADD>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 1 And cmndvalue <= 132 Then
                                routvalues.SetValue(cmndvalue, rval)
                                rval = rval + 1
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<DUPLEX_TYPE>"
                        status = False
                        If StrComp(cmndvalue, "auto", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "full", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "half", CompareMethod.Text) = 0 Then
                            routvalues.SetValue(cmndvalue, rval)
                            rval = rval + 1
                            status = True
                        End If
                        syntax_get.Close()
                        Return status
                    ' Accepts pvst, mst or rapid-pvst in any letter case. This value and the
                    ' spanning-tree numbers below are validated only and are not written to
                    ' routvalues.
                    Case "<mode>"
                        status = False
                        If StrComp(UCase(cmndvalue), UCase("pvst"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("mst"), CompareMethod.Text) = 0 Or StrComp(UCase(cmndvalue), UCase("rapid-pvst"), CompareMethod.Text) = 0 Then
                            status = True
                        End If
                        syntax_get.Close()
                        Return status
                    ' The numeric cases from here to "<Diameter>" differ only in their inclusive
                    ' bounds: cost 1 to 65535, hello time 1 to 10, port priority 0 to 255, forward
                    ' time 10 to 200, max age 6 to 200, and diameter 2 to 7.
                    Case "<Cost>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 1 And cmndvalue <= 65535 Then
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<HELLO_TIME>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 1 And cmndvalue <= 10 Then
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<Port_Priority>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 0 And cmndvalue <= 255 Then
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<Forward_Time>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 10 And cmndvalue <= 200 Then
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<Max_Age>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 6 And cmndvalue <= 200 Then
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<Diameter>"
                        status = False
                        If condtocheck_numeric(cmndvalue) Then
                            If cmndvalue >= 2 And cmndvalue <= 7 Then
                                status = True
                            End If
                        End If
                        syntax_get.Close()
                        Return status
                    Case "<Switch_Priority>"
                        status = False
                        If condfor_switchpriority(cmndvalue) Then
                            status = True
                        End If
                        syntax_get.Close()
                        Return status
                    ' Like "<MAC_ADDR>", only success returns. On failure the loop carries on
                    ' scanning the remaining rows.
                    Case "<PNUM1>"
                        status = False
                        If condfor_portnumcheck1(cmndvalue) Then
                            status = True
                            syntax_get.Close()
                            Return status
                        End If
                    Case "<dotlq>"
                        status = False
                        If condfor_dot1q(cmndvalue) Then
                            status = True
                        End If
                        syntax_get.Close()
                        Return status
                    ' This case never returns, so the loop keeps reading after a match and the
                    ' result leaves through the Return after the loop. A duplicate row for this
                    ' token would store the value a second time.
                    Case "<VIOLAT_MODE>"
                        status = False
                        If StrComp(cmndvalue, "shutdown", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "restrict", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "protect", CompareMethod.Text) = 0 Then
                            routvalues.SetValue(cmndvalue, rval)
                            rval = rval + 1
                            status = True
                        End If
                End Select
            End If
        End While
        ' Reached when no matching row returned inside the loop. status then holds False, or the
        ' outcome of the last "<VIOLAT_MODE>", "<MAC_ADDR>" or "<PNUM1>" check.
        syntax_get.Close()
        Return status
        Finally
            syntax_get.Close()
        End Try
    End Function
    ''' <summary>
    ''' Accepts "dot1q" or "802.1Q" in any letter case, records the value in routvalues and advances
    ''' rval.
    ''' </summary>
    Private Function condfor_dot1q(ByVal cmndvalue As String) As Boolean
        Dim statval As Boolean = False
        If StrComp(cmndvalue, "dot1q", CompareMethod.Text) = 0 Or StrComp(cmndvalue, "802.1Q", CompareMethod.Text) = 0 Then
            routvalues.SetValue(cmndvalue, rval)
            rval = rval + 1
            statval = True
        End If
        Return statval
    End Function
    ''' <summary>
    ''' Validates a dotted IPv4 address without a prefix length. Each of the four parts must be
    ''' non-empty and between 0 and 255. v is not used.
    ''' </summary>
    Private Function validateipaddandmask(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim b As Boolean
        Dim ipadd() As String
        Dim ubnum As Int32
        Dim counter As Int32
        If InStr(cmdval, "/") > 0 Then
            b = False
        Else
            ' Only digits and dots may appear, so the numeric comparisons below never see letters.
            If condto_check_aplphanumeric(cmdval) Then
                ipadd = Split(cmdval, ".")
                ubnum = UBound(ipadd)
                ' The address needs exactly four parts. With "10.0.0" UBound is 2, b keeps its
                ' default of False, and the address is rejected.
                If ubnum = 3 Then
                    For counter = 0 To ubnum
                        b = False
                        ' An empty part, as in "10..0.1", fails here and stops the loop.
                        If ipadd(counter) <> "" Then
                            ' Each part is compared as a number. "256" sets b to False and ends
                            ' the loop, so the final b is True only if every part passed.
                            If ipadd(counter) >= 0 And ipadd(counter) <= 255 Then
                                b = True
                            Else
                                b = False
                                Exit For
                            End If
                        Else
                            b = False
                            Exit For
                        End If
                    Next
                End If
            Else
                b = False
            End If
        End If
        Return b
    End Function
    ''' <summary>
    ''' Returns True only when cmdval is non-empty and every character is an ASCII digit (codes 48
    ''' to 57). An empty string never enters the loop and returns False.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim point, first As String
        Dim ascv As Int32
        Dim count As Int32
        Dim statval As Boolean = False
        point = cmdval
        ' The loop runs Len(cmdval) times while point loses its first character on each pass, so
        ' Left$ always reads the next character in turn.
        For count = 1 To Len(cmdval)
            first = Left$(point, 1)
            ascv = Asc(first)
            If ascv >= 48 And ascv <= 57 Then
                statval = True
            Else
                statval = False
                Exit For
            End If
            point = Right$(point, (Len(point) - 1))
        Next
        Return statval
    End Function
    ''' <summary>
    ''' Accepts ASCII digits and letters in either case. Any other character, and an empty string,
    ''' gives False.
    ''' </summary>
    Private Function condtocheck_alphabetic(ByVal cmdval As String) As Boolean
        Dim point, first As String
        Dim ascv As Int32
        Dim count As Int32
        Dim statval As Boolean = False
        point = cmdval
        For count = 1 To Len(cmdval)
            first = Left$(point, 1)
            ascv = Asc(first)
            ' And binds tighter than Or, so each pair forms one range: digits, A to Z, or a to z.
            If ascv >= 48 And ascv <= 57 Or ascv >= 65 And ascv <= 90 Or ascv >= 97 And ascv <= 122 Then
                statval = True
            Else
                statval = False
                Exit For
            End If
            point = Right$(point, (Len(point) - 1))
        Next
        Return statval
    End Function
    ''' <summary>
    ''' Returns True only for a non-empty string made of ASCII digits and dots (code 46).
    ''' validateipaddandmask uses it to screen addresses.
    ''' </summary>
    Private Function condto_check_aplphanumeric(ByVal cmdval As String) As Boolean
        Dim point, first As String
        Dim ascv As Int32
        Dim count As Int32
        Dim statval As Boolean = False
        point = cmdval
        For count = 1 To Len(cmdval)
            first = Left$(point, 1)
            ascv = Asc(first)
            If ascv >= 48 And ascv <= 57 Or ascv = 46 Then
                statval = True
            Else
                statval = False
                Exit For
            End If
            point = Right$(point, (Len(point) - 1))
        Next
        Return statval
    End Function
    ''' <summary>
    ''' Accepts a switch port written as "0/N" with N from 1 to 12. On success it builds
    ''' interface_type and, unless the command is a show command, records the port through
    ''' update_inttypeinstptbl. v is not used.
    ''' </summary>
    Private Function validate_portnum(ByVal v As String, ByVal cmdval As Object) As Boolean
        Dim portnum() As String
        Dim counter1 As Int32
        Dim status As Boolean = True
        Dim validatestatus As Boolean
        portnum = Split(cmdval, "/")
        ' Exactly one "/" must appear, and the part after it must not be empty.
        If UBound(portnum) = 1 Then
            If portnum(1) <> "" Then
                For counter1 = 0 To UBound(portnum)
                    ' Both parts must be all digits. An empty slot part, as in "/5", fails here
                    ' because condtocheck_numeric returns False for an empty string.
                    If condtocheck_numeric(portnum(counter1)) Then
                    Else
                        status = False
                        Exit For
                    End If
                Next
                If status = True Then
                    ' Example: with CommandWords(1) set to "fastethernet", "0/5" sets
                    ' interface_type to "fastethernet0/5". "1/3" and "0/13" fail the range test,
                    ' and validatestatus stays False.
                    If portnum(0) = 0 And portnum(1) >= 1 And portnum(1) <= 12 Then
                        interface_type = CommandWords(1) & cmdval
                        If CommandWords(0) <> "show" Then
                            Call update_inttypeinstptbl()
                        End If
                        validatestatus = True
                    End If
                End If
            End If
        End If
        Return validatestatus
    End Function
    ''' <summary>
    ''' Inserts a stp_portinfo row for the current device with interface_type as the port. The
    ''' device number is looked up in the table named by SwitchDeviceTable first, then in the device
    ''' table.
    ''' </summary>
    Private Sub update_inttypeinstptbl()
        Dim deviceint, command As OleDbCommand
        Dim devno_read As OleDbDataReader
        Dim devno As Int32
        ' The table name is joined into the SQL text because identifiers cannot be passed as
        ' parameters. The device name itself is passed as a parameter.
        deviceint = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        deviceint.Parameters.AddWithValue("?", If(deviceused, ""))
        devno_read = deviceint.ExecuteReader
        If devno_read.HasRows = True Then
            devno_read.Read()
            devno = devno_read(0)
        Else
            devno_read.Close()
            deviceint = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            deviceint.Parameters.AddWithValue("?", If(deviceused, ""))
            devno_read = deviceint.ExecuteReader
            If devno_read.HasRows = True Then
                devno_read.Read()
                devno = devno_read(0)
            End If
            devno_read.Close()
        End If
        devno_read.Close()
        ' If neither lookup finds the device, devno is still 0, and that 0 goes into devnum.
        command = New OleDbCommand("insert into stp_portinfo(devnum,devname,ports) values(" & devno & ",?,?)", Connection)
        command.Parameters.AddWithValue("?", If(deviceused, ""))
        command.Parameters.AddWithValue("?", If(interface_type, ""))
        command.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Accepts a router port number written without a slot, such as "0", when the device has an
    ''' interface whose name equals the built interface_type, ignoring letter case. v is not used.
    ''' </summary>
    Private Function validate_portnumforrouter(ByVal v As String, ByVal cmdval As Object) As Boolean
        Dim v_portnum As Boolean = False
        Dim cidx As Int32
        Dim reader As OleDbDataReader
        Dim intcommand As OleDbCommand
        ' subint_num is cleared first, so a subinterface from an earlier command is not carried
        ' over into this one.
        subint_num = ""
        cidx = InStr(cmdval, "/")
        ' A value containing "/" is left to the slot/port validators, and this function returns
        ' False for it.
        If cidx = 0 Then
            ' The shared CommandWords array is rewritten in place, so "bri" becomes "IsdnBri", and
            ' the built name matches how these interfaces are named in the table.
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If
            ' For "show interfaces serial 0" the interface type is the third word, while for
            ' "interface serial 0" it is the second. Both give "serial0".
            If CommandWords(0) = "show" And CommandWords(1) = "interfaces" Then
                interface_type = CommandWords(2) & cmdval
            Else
                interface_type = CommandWords(1) & cmdval
            End If
            intcommand = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            intcommand.Parameters.AddWithValue("?", If(deviceused, ""))
            reader = intcommand.ExecuteReader
            While reader.Read
                ' The device's interface list is scanned until the first case-insensitive match
                ' with interface_type.
                If StrComp(reader.Item(1), interface_type, CompareMethod.Text) = 0 Then
                    v_portnum = True
                    Exit While
                End If
            End While
            reader.Close()
        End If
        Return v_portnum
    End Function
    ''' <summary>
    ''' Accepts a slot/port pair such as "1/0" when the device has an interface named "WAN Slot 1/"
    ''' followed by the type and port, ignoring letter case. v is not used.
    ''' </summary>
    Private Function validate_slotbyportforrouter(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim vbyport As Boolean = False
        Dim cindex As Int32
        Dim reader As OleDbDataReader
        Dim intcommand As OleDbCommand
        Dim spval As Object
        cindex = InStr(cmdval, "/")

        ' Without a "/" the value is rejected at once. With more than one "/", only the first two
        ' parts are used.
        If cindex <> 0 Then
            spval = Split(cmdval, "/")
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If
            If CommandWords(0) = "show" And CommandWords(1) = "interfaces" Then
                ' int_port joins the interface type with the port part. "show interfaces" takes
                ' the type from the third word, as in the port-only validator.
                int_port = CommandWords(2) & spval(1)
            Else
                int_port = CommandWords(1) & spval(1)
            End If
            Dim int_slot As String
            ' Example: "interface serial 1/0" gives int_port "serial0" and interface_type "WAN
            ' Slot 1/serial0".
            int_slot = "WAN Slot " & spval(0)
            interface_type = int_slot & "/" & int_port
            intcommand = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            intcommand.Parameters.AddWithValue("?", If(deviceused, ""))
            reader = intcommand.ExecuteReader
            While reader.Read
                If StrComp(reader.Item(1), interface_type, CompareMethod.Text) = 0 Then
                    vbyport = True
                    Exit While
                End If
            End While
            reader.Close()
        End If
        Return vbyport
    End Function
    ''' <summary>
    ''' Accepts port.subinterface such as "0.10" when the device has the named port interface. On a
    ''' match it records the port part in int_num and the subinterface number in subint_num. v is
    ''' not used.
    ''' </summary>
    Private Function validate_portandsubint(ByVal v As String, ByVal cmdval As Object) As Boolean
        Dim validate_portsubint As Boolean = False
        Dim cidx As Int32
        Dim reader As OleDbDataReader
        Dim intcommand As OleDbCommand
        Dim portandsubint As Object
        portandsubint = Split(cmdval, ".")
        ' Exactly one "." is allowed, and the port part must have no "/", so slot forms fall to
        ' validate_slotbyportandsubint instead.
        If UBound(portandsubint) = 1 Then
            cidx = InStr(portandsubint(0), "/")
            If cidx = 0 Then
                ' Any show command takes the type from the third word, whatever the second word
                ' is.
                If CommandWords(0) = "show" Then
                    interface_type = CommandWords(2) & portandsubint(0)
                Else
                    interface_type = CommandWords(1) & portandsubint(0)
                End If
                intcommand = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
                intcommand.Parameters.AddWithValue("?", If(deviceused, ""))
                reader = intcommand.ExecuteReader
                While reader.Read
                    ' The subinterface part must be all digits before the range test (1 through
                    ' 429497293) runs. An empty or non-numeric subinterface part is rejected
                    ' without any string-to-number conversion.
                    If condtocheck_numeric(portandsubint(1)) AndAlso (StrComp(reader.Item(1), interface_type, CompareMethod.Text) = 0 And (portandsubint(1) >= 1 And portandsubint(1) <= 429497293)) Then
                        validate_portsubint = True
                        ' Example: "interface serial 0.10" sets interface_type to "serial0",
                        ' int_num to "0" and subint_num to "10".
                        int_num = portandsubint(0)
                        subint_num = portandsubint(1)
                        Exit While
                    End If
                End While
                reader.Close()
            End If
        End If
        Return validate_portsubint
    End Function
End Module
