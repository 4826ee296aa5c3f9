' Validates the arguments of a simulated network device's command line and builds "Possible
' completions" help text. Interface checks split the typed value on "." and "/", rebuild an
' interface name from the keyword held in CommandWords, and compare it case-insensitively with the
' int_det names joined to the current device (deviceused) over the shared Connection. A successful
' check reports through module state: int_port, interface_type, int_num and subint_num, or
' routvalues(rval), with rval then advanced. Help lookup runs as a chain of levels. Each level
' prefix-matches one CommandTokens entry, saves a row index in the next tblind slot and may call
' the next level, whose query is filtered by every index saved before it, so tblind(0) and
' dev_used_ind must already be set.
Partial Module modswitchsim

    ''' <summary>
    ''' Accepts "slot/port.sub" for slot-style interfaces. Example, not a show command,
    ''' CommandWords(1) = "serial", cmdval "1/0.5": st = {"1/0","5"}, stsub = {"1","0"}, int_port =
    ''' "serial0", interface_type = "WAN Slot 1/serial0". It succeeds when the device has an
    ''' interface of that name, ignoring case, and the subinterface is numeric and within range.
    ''' </summary>
    Private Function validate_slotbyportandsubint(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim ind_slsub_ind As Integer
        Dim ind_slsub_ind1 As Integer
        Dim cmd_interface As String
        Dim st() As String
        Dim valueInIntf As OleDb.OleDbDataReader
        Dim connectvalue As OleDb.OleDbCommand
        ReDim st(0)
        validate_slotbyportandsubint = False
        ind_slsub_ind = InStr(cmdval, ".")
        ' Without a dot ind_slsub_ind1 stays 0, so no query runs and the result stays False.
        If ind_slsub_ind Then
            st = Split(cmdval, ".")
            ind_slsub_ind1 = InStr(st(0), "/")
        End If
        If ind_slsub_ind1 Then
            Dim stsub() As String
            stsub = Split(st(0), "/")
            cmd_interface = "WAN Slot " + stsub(0)
            ' In a show command the interface keyword is the third word rather than the second.
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) + stsub(1)
            Else
                int_port = CommandWords(1) + stsub(1)
            End If
            interface_type = cmd_interface + "/" + int_port
            connectvalue = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            ' If deviceused is Nothing, an empty device name is passed, which selects only rows
            ' whose dev_name is empty.
            connectvalue.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            valueInIntf = connectvalue.ExecuteReader
            Do While valueInIntf.Read()
                ' AndAlso keeps CDbl from running unless IsNumeric passed. With input such as
                ' "1/0.5.6", only the second piece, "5", is checked.
                If StrComp(valueInIntf(1), interface_type, CompareMethod.Text) = 0 AndAlso IsNumeric(st(1)) AndAlso (CDbl(st(1)) >= 1 And CDbl(st(1)) <= 4.29497293E+08) Then
                    validate_slotbyportandsubint = True
                    int_num = stsub(1)
                    subint_num = st(1)
                    Exit Do
                End If
            Loop
            valueInIntf.Close()
        End If
    End Function
    ''' <summary>
    ''' Accepts "slot/port" with no dot. The candidate name is rebuilt for each row to fit the shape
    ''' of the stored name. A "WAN Slot" name gives "WAN Slot
    ''' &lt;slot&gt;/&lt;keyword&gt;&lt;port&gt;", a name with "/" gives
    ''' "&lt;keyword&gt;&lt;slot&gt;/&lt;port&gt;", and any other name gives
    ''' "&lt;keyword&gt;&lt;slot&gt;". Example: "serial 0/1" against a stored "Serial0/1" yields
    ''' "serial0/1", which matches.
    ''' </summary>
    Private Function validate_slot1byport1(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim ind_sl_ind As Integer
        Dim ind_subnt_ind As Integer
        Dim cmd_interface As String
        Dim cmdstr, st2() As String, valueInIntf As OleDb.OleDbDataReader, connectvalue As OleDb.OleDbCommand
        validate_slot1byport1 = False
        ' subint_num is cleared up front so a value left from an earlier subinterface check does
        ' not carry over to a plain port.
        subint_num = ""
        ind_subnt_ind = InStr(cmdval, ".")
        ind_sl_ind = InStr(cmdval, "/")

        ' Not applies to the first comparison only, so this reads as: there is a slash and there
        ' is no dot.
        If Not ind_sl_ind = 0 And ind_subnt_ind = 0 Then
            Dim st1 As Object
            st1 = Split(cmdval, "/")
            ' The shared CommandWords array itself is rewritten, so code that reads it after this
            ' call sees "IsdnBri" rather than "bri".
            If CommandWords(1) = "bri" Then CommandWords(1) = "IsdnBri"
            If CommandWords(2) = "bri" Then CommandWords(2) = "IsdnBri"
            ' Unlike the sibling checks, the show form applies only when the second word is
            ' "interfaces".
            If CommandWords(0) = "show" And CommandWords(1) = "interfaces" Then
                int_port = CommandWords(2) & st1(0)
                cmdstr = CommandWords(2)
            Else
                int_port = CommandWords(1) & st1(0)
                cmdstr = CommandWords(1)
            End If
            connectvalue = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            connectvalue.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            valueInIntf = connectvalue.ExecuteReader
            Dim w As Integer
            Dim x As Integer
            Dim slot_fpe As String
            While valueInIntf.Read
                ' interface_type is overwritten for every row, so after a failed search it holds
                ' the candidate built for the last row read.
                w = InStr(valueInIntf(1), "WAN Slot")
                If w > 0 Then
                    slot_fpe = "WAN Slot " & st1(0)
                    interface_type = slot_fpe & "/" & cmdstr & st1(1)
                Else
                    x = InStr(valueInIntf(1), "/")
                    If x > 0 Then
                        slot_fpe = int_port & "/" & st1(1)
                        interface_type = slot_fpe
                    Else
                        slot_fpe = int_port
                        interface_type = slot_fpe
                    End If
                End If
                If StrComp(valueInIntf(1), interface_type, CompareMethod.Text) = 0 Then
                    validate_slot1byport1 = True
                    Exit While
                End If
            End While
            valueInIntf.Close()
        End If
    End Function
    ''' <summary>
    ''' Handles "slot/port.sub" where the stored name is just keyword plus slot. Example:
    ''' "fastethernet 0/1.10" compares "fastethernet0" and sets int_port to "fastethernet1". On a
    ''' match, int_num = "1" and subint_num = "10".
    ''' </summary>
    Private Function validate_slot1byport1andsubint(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim ind_slsub_ind As Integer
        Dim ind_slsub_ind1 As Integer
        Dim cmd_interface As String
        Dim st As Object = New Object(0) {}
        Dim valueInIntf As OleDb.OleDbDataReader
        Dim connectvalue As OleDb.OleDbCommand
        validate_slot1byport1andsubint = False
        ind_slsub_ind1 = 0
        ind_slsub_ind = InStr(cmdval, ".")
        If ind_slsub_ind Then
            st = Split(cmdval, ".")
            ind_slsub_ind1 = InStr(st(0), "/")
        End If
        If ind_slsub_ind1 Then
            Dim stsub As Object = Split(st(0), "/")
            cmd_interface = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) & stsub(0)
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) & stsub(1)
            Else
                int_port = CommandWords(1) & stsub(1)
            End If
            interface_type = cmd_interface
            connectvalue = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            connectvalue.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            valueInIntf = connectvalue.ExecuteReader
            Do While valueInIntf.Read()
                ' st is an Object array, so st(1) is compared late-bound. This runs only after
                ' IsNumeric confirms it is a number.
                If StrComp(valueInIntf(1), interface_type, CompareMethod.Text) = 0 AndAlso IsNumeric(st(1)) AndAlso (st(1) >= 1 And st(1) <= 429497293) Then
                    validate_slot1byport1andsubint = True
                    int_num = stsub(1)
                    subint_num = st(1)
                    Exit Do
                End If
            Loop
            valueInIntf.Close()
        End If
    End Function
    ''' <summary>
    ''' Same parsing as validate_slot1byport1andsubint. A stored "FastEthernet0/0" is compared as
    ''' "FastEthernet0", so input "0/n.sub" can match a device that lists its port that way.
    ''' </summary>
    Private Function condfor_slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
        Dim cmd_interface As String
        Dim temporary_interface As String
        Dim dummy_device As OleDb.OleDbCommand
        Dim val_intf As OleDb.OleDbDataReader

        Dim ind_slsub_ind As Integer
        Dim ind_slsub_ind_slash As Integer
        Dim st() As String
        ReDim st(0)
        condfor_slotnumslashportnumdotsubintnum = False
        Dim stsub() As String
        ind_slsub_ind_slash = 0
        ind_slsub_ind = InStr(cmndvalue, ".")
        If Not ind_slsub_ind = 0 Then
            st = Split(cmndvalue, ".")
            ind_slsub_ind_slash = InStr(st(0), "/")
        End If
        If Not ind_slsub_ind_slash = 0 Then
            stsub = Split(st(0), "/")
            cmd_interface = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) & stsub(0)
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) & stsub(1)
            Else
                int_port = CommandWords(1) & stsub(1)
            End If
            interface_type = cmd_interface
            dummy_device = New OleDb.OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            dummy_device.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            val_intf = dummy_device.ExecuteReader
            While val_intf.Read
                temporary_interface = val_intf(1)
                ' Only the local copy is changed. The stored name is written to interface_type
                ' after a match.
                If temporary_interface = "FastEthernet0/0" Then temporary_interface = "FastEthernet0"
                If StrComp(temporary_interface, interface_type, CompareMethod.Text) = 0 AndAlso IsNumeric(st(1)) AndAlso (CDbl(st(1)) >= 1 And CDbl(st(1)) <= 429497293) Then
                    condfor_slotnumslashportnumdotsubintnum = True
                    int_num = stsub(1)
                    subint_num = st(1)
                    ' On success interface_type is replaced by the name exactly as stored, rather
                    ' than the name rebuilt from the typed keyword.
                    interface_type = val_intf(1)
                    Exit While
                End If
            End While
            val_intf.Close()

        End If
    End Function
    ''' <summary>
    ''' Accepts a value of at most 40 characters made only of ASCII digits and letters. "Vlan10"
    ''' passes, while "a-b" stops at the "-". An empty value never enters the loop, so done stays
    ''' False and the value is rejected.
    ''' </summary>
    Private Function validate_alphanumericchar(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim pup As Integer
        Dim done As Boolean
        Dim cmdlen As Integer = Len(cmdval)
        Dim d As Integer
        Dim plup As String = cmdval
        Dim pulup As String
        For d = 1 To Len(cmdval)
            pulup = Left(plup, 1)
            pup = Asc(pulup)
            If (pup >= 48 And pup <= 57) Or (pup >= 65 And pup <= 90) Or (pup >= 97 And pup <= 122) Then
                done = True
            Else
                done = False
                Exit For
            End If
            ' Drops the character just checked, so Left(plup, 1) reaches the next one.
            plup = Right(plup, Len(plup) - 1)
        Next

        validate_alphanumericchar = False
        If cmdlen <= 40 And done = True Then
            validate_alphanumericchar = True
            ' Each accepted value is appended to routvalues at rval, and rval moves on to the next
            ' free slot.
            routvalues(rval) = cmdval
            rval = rval + 1
        End If
    End Function


    ''' <summary>
    ''' cmndvalue is not read. The value is the second space-separated word of query_rec, so
    ''' query_rec must contain a space. It is accepted when it is at most 255 characters.
    ''' </summary>
    Private Function condfor_LINEcommand(ByVal cmndvalue As String) As Boolean
        Dim stout() As String
        stout = Split(query_rec, " ")
        Dim temporary As String = stout(1)
        Dim templen As Integer = Len(temporary)
        condfor_LINEcommand = False
        If Not templen > 255 Then
            condfor_LINEcommand = True
            routvalues(rval) = temporary
            rval = rval + 1
        End If
    End Function
    ''' <summary>
    ''' Takes the text from the third word of query_rec onward, treats its first character as the
    ''' delimiter and keeps the text up to the next delimiter, trimmed. Example: "banner motd #Hello
    ''' there# x" gives delimiter "#", t1 "Hello there# x", ind 12 and the result "Hello there".
    ''' </summary>
    Private Function condfor_bannercommand(ByVal cmndvalue As String) As Boolean
        Dim temporary As String = ""
        Dim t1 As String = ""
        Dim sp() As String = Split(query_rec, " ")
        ' With fewer than three words, temporary stays empty, ind stays 0 and the banner is
        ' rejected.
        If UBound(sp) > 0 Then
            If UBound(sp) > 1 Then temporary = sp(2)
        End If
        Dim delimitor As String = Left(temporary, 1)
        Dim ind As Integer
        Dim templen As Integer
        Dim k As Integer
        ' Rejoining with single spaces restores the original text, because runs of spaces split
        ' into empty elements that are rejoined too.
        For k = 3 To UBound(sp)
            temporary = temporary & " " & sp(k)
        Next
        If Not temporary = "" Then
            t1 = Right(temporary, Len(temporary) - 1)
            ind = InStr(t1, delimitor)
        End If
        condfor_bannercommand = False
        If Not ind = 0 Then
            t1 = Left(t1, ind - 1)
            t1 = LTrim(t1)
            t1 = RTrim(t1)
            templen = Len(t1)
            If Not templen > 255 Then
                condfor_bannercommand = True
                routvalues(rval) = t1
                rval = rval + 1
            End If
        End If
    End Function

    ''' <summary>
    ''' Requires exactly three dot-separated groups of exactly four characters, each matching the
    ''' Like class. Example: "00a1.b2c3.d4e5" passes, while "00a1.b2c3" fails the group count.
    ''' </summary>
    Private Function condfor_macaddr(ByVal cmndvalue As String) As Boolean
        Dim mac_array() As String
        Dim mval As Boolean
        Dim part_len As Integer
        Dim i As Integer
        mac_array = Split(cmndvalue, ".")
        condfor_macaddr = False
        If UBound(mac_array) = 2 Then
            condfor_macaddr = True
            For i = 0 To UBound(mac_array)
                part_len = Len(mac_array(i))
                If part_len = 4 Then
                    mval = mac_array(i) Like "[a-f 0-9][a-f 0-9][a-f 0-9][a-f 0-9]"
                    If mval = False Then
                        condfor_macaddr = False
                        Exit For
                    End If
                Else
                    condfor_macaddr = False
                    Exit For
                End If

            Next
        End If
        If condfor_macaddr Then
            routvalues(rval) = cmndvalue
            rval = rval + 1

        End If
    End Function

    ''' <summary>
    ''' Accepts 0, or 4096 times any factor from 1 to 15, so 8192 and 61440 pass but 5000 does not.
    ''' Values above 4096 are matched by comparing text, so "08192" passes the range check but fails
    ''' the match.
    ''' </summary>
    Private Function condfor_switchpriority(ByVal cmndvalue As String) As Boolean
        Dim product As Object
        Dim pvalue As Object = 4096
        Dim c_check As Boolean = condtocheck_numeric(cmndvalue) 'check if the number is numeric it should be a positive from 0 to 61440
        condfor_switchpriority = False
        If c_check Then
            If cmndvalue >= 0 And cmndvalue <= 61440 Then
                If cmndvalue = 0 Or cmndvalue = 4096 Then
                    condfor_switchpriority = True
                ElseIf cmndvalue > 4096 Then
                    For i As Integer = 2 To 15
                        product = pvalue * i
                        product = CStr(product)
                        If cmndvalue = product Then
                            condfor_switchpriority = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the start port from query_rec. It finds the first "0" anywhere in query_rec, takes
    ''' three characters such as "0/3" and splits on "/", so a "0/" must follow that first zero, and
    ''' only a one-digit start port is read. Example: start 3 and cmndvalue "8", with
    ''' CommandWords(2) "fastethernet", sets interface_type to "fastethernet0/3-8".
    ''' </summary>
    Private Function condfor_portnumcheck1(ByVal cmndvalue As String) As Boolean
        Dim portdisplaystring, sst As String
        Dim portno As Integer
        Dim editiono As Integer
        Dim unknown As Integer
        Dim ffindstring As String
        Dim sp As Object
        condfor_portnumcheck1 = False
        ffindstring = query_rec
        unknown = InStr(1, ffindstring, "0")
        sst = Mid(ffindstring, unknown, 3)
        sp = Split(sst, "/")
        sp(0) = Trim(sp(0))
        sp(1) = Trim(sp(1))
        portno = (sp(1))
        editiono = CInt(cmndvalue)
        If Val(editiono) >= portno Then
            ' The range must satisfy start ≥ 1, end ≥ start and end ≤ 12.
            If Val(portno) >= 1 And Val(editiono) <= 12 Then
                portdisplaystring = "0/" & sp(1) & "-"
                interface_type = CommandWords(2) & portdisplaystring & cmndvalue
                condfor_portnumcheck1 = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Drops the empty tokens left by runs of spaces, so "show   ip" becomes "show ip". A leading
    ''' space survives as a single space. An empty query returns Nothing, because the function
    ''' result is never assigned.
    ''' </summary>
    Function Trim_spaces(ByVal query As String) As String
        Dim m() As String, tempstr As String
        If query <> "" Then
            m = Split(query, " ")
            tempstr = m(0)
            Dim k As Integer
            For k = 1 To UBound(m)
                If m(k) <> "" Then
                    tempstr = tempstr & " " & m(k)
                End If
            Next
            Trim_spaces = tempstr
        End If
    End Function
    ''' <summary>
    ''' Lists the second-level commands that start with CommandTokens(1), filtered by LIKE
    ''' "&lt;token&gt;%" under tblind(0) and dev_used_ind. Each command name is padded to column 40
    ''' and followed by its help text. Column 0 is read as the row index, column 1 as the command,
    ''' column 7 as the has-subcommands flag and column 9 as the help text.
    ''' </summary>
    Private Sub check_ambigouscommandin_seclevel()
        Dim temporary As String = CommandTokens(1)
        Dim testcmd_temp As String
        Dim str As String = "Possible completions"
        Dim cmdstr As String
        Dim helpstr As String
        Dim sect_exist As Boolean
        testcmd_temp = temporary & "%"
        Dim recval_truecref As OleDb.OleDbDataReader
        Dim checkCMD2 As OleDb.OleDbCommand
        Dim truecref As String = "<%"
        checkCMD2 = New OleDb.OleDbCommand("SELECT * From tblsublabcmds1 WHERE tblsublabcmds1.command like ? and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & ") order by tblsublabcmds1.command ", Connection)
        checkCMD2.Parameters.AddWithValue("@command", testcmd_temp)
        recval_truecref = checkCMD2.ExecuteReader
        Do While recval_truecref.Read()
            cmdstr = recval_truecref(1)
            helpstr = IIf(IsDBNull(recval_truecref(9)), "", recval_truecref(9))
            ' sect_exist and tblind(1) are taken from the last row read. When several commands
            ' match, any descent follows the last one in alphabetical order.
            sect_exist = recval_truecref(7)
            tblind(1) = recval_truecref(0)
            ' The "end_cmd" entry is shown to the user as "carriage return".
            If cmdstr = "end_cmd" Then
                cmdstr = "carriage return"
            End If
            str = str & vbCrLf & cmdstr & Space((40 - Len(cmdstr))) & helpstr
        Loop 'Looping record set
        recval_truecref.Close()
        ' Descends only when the typed command goes deeper (cmdlevel ≥ 1) and the matched entry
        ' has subcommands. Otherwise the list is published through cmd_help with outputdisp and
        ' cont_help1 set. With no rows, only the header is shown.
        If sect_exist = True And cmdlevel >= 1 Then
            checkinlevel3()
        Else
            outputdisp = True
            cmd_help = str
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Third level of the help chain: matches CommandTokens(2) under the saved tblind(0) and
    ''' tblind(1) and records tblind(2). It descends when cmdlevel ≥ 2.
    ''' </summary>
    Private Sub checkinlevel3()
        Dim temporary As String = CommandTokens(2)
        Dim testcmd_temp, cmdstr, helpstr As String
        Dim str As String = "Possible completions"
        Dim recval_truecref As OleDb.OleDbDataReader
        Dim checkCMD2 As OleDb.OleDbCommand
        Dim sect_exist As Boolean
        testcmd_temp = temporary & "%"
        checkCMD2 = New OleDb.OleDbCommand("SELECT * From tblsublabcmds2 WHERE tblsublabcmds2.command like ? and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )) order by tblsublabcmds2.command ", Connection)
        checkCMD2.Parameters.AddWithValue("@command", testcmd_temp)
        recval_truecref = checkCMD2.ExecuteReader
        Do While recval_truecref.Read()
            cmdstr = recval_truecref(1)
            helpstr = IIf(IsDBNull(recval_truecref(9)), "", recval_truecref(9))
            sect_exist = recval_truecref(7)
            tblind(2) = recval_truecref(0)
            If cmdstr = "end_cmd" Then
                cmdstr = "carriage return"
            End If

            str = str & vbCrLf & cmdstr & Space((40 - Len(cmdstr))) & helpstr
        Loop 'Looping record set
        recval_truecref.Close()
        If sect_exist = True And cmdlevel >= 2 Then
            checkinlevel4()
        Else
            outputdisp = True
            cmd_help = str
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Fourth level: matches CommandTokens(3) under tblind(0) to tblind(2) and records tblind(3).
    ''' It descends when cmdlevel ≥ 3.
    ''' </summary>
    Private Sub checkinlevel4()
        Dim temporary As String = CommandTokens(3)
        Dim testcmd_temp, str As String
        Dim cmdstr As String
        Dim helpstr As String
        Dim recval_truecref As OleDb.OleDbDataReader
        Dim checkCMD2 As OleDb.OleDbCommand
        Dim sect_exist As Boolean
        testcmd_temp = temporary & "%"
        str = "Possible completions"
        checkCMD2 = New OleDb.OleDbCommand("SELECT * From tblsublabcmds3 WHERE tblsublabcmds3.command like ? and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & "  ))) order by tblsublabcmds3.command ", Connection)
        checkCMD2.Parameters.AddWithValue("@command", testcmd_temp)
        recval_truecref = checkCMD2.ExecuteReader
        Do While recval_truecref.Read()
            cmdstr = recval_truecref(1)
            helpstr = IIf(IsDBNull(recval_truecref(9)), "", recval_truecref(9))
            sect_exist = recval_truecref(7)
            tblind(3) = recval_truecref(0)
            If cmdstr = "end_cmd" Then
                cmdstr = "carriage return"
            End If
            str = str & vbCrLf & cmdstr & Space((40 - Len(cmdstr))) & helpstr
        Loop 'Looping record set
        recval_truecref.Close()
        If sect_exist = True And cmdlevel >= 3 Then
            checkinlevel5()
        Else
            outputdisp = True
            cmd_help = str
            cont_help1 = True
        End If
    End Sub
    ''' <summary>
    ''' Fifth level: matches CommandTokens(4) under tblind(0) to tblind(3) and records tblind(4).
    ''' When cmdlevel ≥ 4 and the entry has subcommands, it passes on to checkinlevel6.
    ''' </summary>
    Private Sub checkinlevel5()
        Dim temporary As String = CommandTokens(4)
        Dim testcmd_temp As String
        Dim str As String
        Dim cmdstr As String
        Dim helpstr As String
        Dim recval_truecref As OleDb.OleDbDataReader
        Dim checkCMD2 As OleDb.OleDbCommand
        Dim sect_exist As Boolean
        testcmd_temp = temporary & "%"
        str = "Possible completions"
        checkCMD2 = New OleDb.OleDbCommand("SELECT * From tblsublabcmds4 WHERE tblsublabcmds4.command like ? and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) & "' and tblsublabcmds.ref = " & dev_used_ind & " )))) order by tblsublabcmds4.command ", Connection)
        checkCMD2.Parameters.AddWithValue("@command", testcmd_temp)
        recval_truecref = checkCMD2.ExecuteReader
        Do While recval_truecref.Read()
            cmdstr = recval_truecref(1)
            helpstr = IIf(IsDBNull(recval_truecref(9)), "", recval_truecref(9))
            sect_exist = recval_truecref(7)
            tblind(4) = recval_truecref(0)
            If cmdstr = "end_cmd" Then
                cmdstr = "carriage return"
            End If
            str = str & vbCrLf & cmdstr & Space((40 - Len(cmdstr))) & helpstr
        Loop 'Looping record set
        recval_truecref.Close()
        If sect_exist = True And cmdlevel >= 4 Then
            checkinlevel6()
        Else
            outputdisp = True
            cmd_help = str
            cont_help1 = True
        End If
    End Sub

End Module
