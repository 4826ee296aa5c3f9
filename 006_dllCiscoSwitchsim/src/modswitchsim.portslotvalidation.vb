' Checks the interface, slot and subinterface arguments of simulated router and switch CLI
' commands against the interfaces stored for the current device, and also checks free-text,
' banner, MAC address, bridge-priority and port-range arguments. Each interface check builds a
' candidate name from the interface word and the typed numbers, then compares it without regard to
' case against the int_det names joined through int_device for deviceused. The results are left in
' the shared module fields interface_type, int_port, int_num and subint_num. The text checks
' append accepted values to routvalues at index rval. update_inttypeinstptbl writes interface_type
' into stp_portinfo, so it depends on a check having set that field first, and every query needs
' Connection to be open.
Imports System.Data.OleDb
Imports System.Windows.Forms


Partial Module modswitchsim


    ''' <summary>
    ''' Finds the device number for deviceused, first in the table named by SwitchDeviceTable and
    ''' then in the device table's first column. It then inserts one stp_portinfo row that pairs the
    ''' number and name with the current interface_type. If neither lookup finds a row, devid keeps
    ''' its default of 0 and the insert still runs.
    ''' </summary>
    Private Sub update_inttypeinstptbl()
        Dim devid As Integer
        Dim cmd5, cmd6 As New OleDbCommand
        cmd5.CommandText = "SELECT [" + SwitchDeviceTable + "].[dev_no]  FROM " + SwitchDeviceTable + " where [" + SwitchDeviceTable + "].[dev_name] = ? "
        cmd5.Connection = Connection
        cmd5.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        Dim reader5 As OleDbDataReader = cmd5.ExecuteReader()
        If reader5.HasRows = True Then
            reader5.Read()
            devid = reader5.Item(0)
        Else
            reader5.Close()
            ' This is the fallback lookup for a name that is absent from the switch table.
            cmd6.CommandText = "select * from device where Device_Name = ?"
            cmd6.Connection = Connection
            cmd6.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
            reader5 = cmd6.ExecuteReader()
            If reader5.HasRows = True Then
                reader5.Read()
                devid = reader5.Item(0)
            End If
            reader5.Close()
        End If
        reader5.Close()
        Dim devinstrcmd As New OleDbCommand("insert into stp_portinfo(devnum,devname,ports) values(?,?,?)", Connection)
        devinstrcmd.Parameters.AddWithValue("@devnum", devid)
        devinstrcmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        devinstrcmd.Parameters.AddWithValue("@ports", If(interface_type, ""))
        Dim recinserted As Integer
        recinserted = devinstrcmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Accepts a bare port number with no slash, such as "serial 0". It returns False straight away
    ''' for any value that contains "/", and it clears subint_num on every call.
    ''' </summary>
    Private Function validate_portnumforrouter(v As String, cmdval As Object) As Boolean
        validate_portnumforrouter = False
        subint_num = ""
        If (InStr(cmdval, "/") = 0) Then
            ' The rewrite is made in the shared CommandWords array itself, so later code sees
            ' "IsdnBri" rather than "bri".
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If
            ' For "show interfaces serial 0" the type word is CommandWords(2), so interface_type
            ' becomes "serial0". For "interface serial 0" it is CommandWords(1).
            If (CommandWords(0) = "show") And (CommandWords(1) = "interfaces") Then
                interface_type = CommandWords(2) & cmdval
            Else
                interface_type = CommandWords(1) & cmdval
            End If
            Dim cmd5 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd5.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim reader5 As OleDbDataReader = cmd5.ExecuteReader()
            While reader5.Read()
                ' StrComp with CompareMethod.Text ignores case, so "serial0" matches a stored
                ' "Serial0". The loop stops at the first match.
                If (StrComp(reader5.Item(1), interface_type, CompareMethod.Text) = 0) Then
                    validate_portnumforrouter = True
                    Exit While
                End If
            End While
            reader5.Close()

        End If


    End Function

    ''' <summary>
    ''' Handles the slot/port form on slotted routers. For example, "serial 1/0" gives tmpport
    ''' ("1","0") and int_port "serial0", so the name searched for is "WAN Slot 1/serial0".
    ''' </summary>
    Private Function validate_slotbyportforrouter(v As String, cmdval As String) As Boolean
        validate_slotbyportforrouter = False
        If (InStr(cmdval, "/") <> 0) Then
            ' Only the first two parts of the split are used, so any text after a second slash is
            ' ignored.
            Dim tmpport As Object = Split(cmdval, "/")
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If

            If (CommandWords(0) = "show") And (CommandWords(1) = "interfaces") Then
                int_port = CommandWords(2) & tmpport(1)
            Else
                int_port = CommandWords(1) & tmpport(1)
            End If

            interface_type = "WAN Slot " & tmpport(0) & "/" & int_port

            Dim cmd5 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd5.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim reader5 As OleDbDataReader = cmd5.ExecuteReader()
            While reader5.Read()
                If (StrComp(reader5.Item(1), interface_type, CompareMethod.Text) = 0) Then
                    validate_slotbyportforrouter = True
                    Exit While
                End If
            End While
            reader5.Close()
        End If

    End Function

    ''' <summary>
    ''' Handles port.subinterface with no slot, such as "serial 0.5". The split on "." must give
    ''' exactly two parts, and the port part must contain no slash.
    ''' </summary>
    Private Function validate_portandsubint(v As String, cmdval As Object) As Boolean
        validate_portandsubint = False
        Dim tmpport As Object = Split(cmdval, ".")
        If (UBound(tmpport) = 1) Then
            If InStr(tmpport(0), "/") = 0 Then
                ' Unlike the other checks, this one tests only CommandWords(0) = "show" when
                ' choosing the type word.
                If (CommandWords(0) = "show") Then
                    interface_type = CommandWords(2) & tmpport(0)
                Else
                    interface_type = CommandWords(1) & tmpport(0)
                End If

                Dim cmd5 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
                cmd5.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                Dim reader5 As OleDbDataReader = cmd5.ExecuteReader()
                While reader5.Read()
                    ' IsNumeric is checked before the range test, so text such as "0.x" is
                    ' rejected rather than compared as a number. On a match, "serial 0.5" leaves
                    ' int_num "0" and subint_num "5".
                    If (StrComp(reader5.Item(1), interface_type, CompareMethod.Text) = 0) AndAlso IsNumeric(tmpport(1)) AndAlso (tmpport(1) >= 1 And tmpport(1) <= 429497293) Then
                        validate_portandsubint = True
                        int_num = tmpport(0)
                        subint_num = tmpport(1)
                        Exit While
                    End If
                End While
                reader5.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Handles slot/port.subinterface on slotted routers. For example, "serial 1/0.5" splits into
    ''' ("1/0","5") and then ("1","0"), and the name searched for is "WAN Slot 1/serial0".
    ''' </summary>
    Private Function validate_slotbyportandsubint(v As String, cmdval As String) As Boolean
        Dim Cloc As Integer
        Dim slotbyportandsub(0) As String
        Dim result As Boolean
        result = False
        Cloc = 0
        ' Cloc stays 0 when there is no dot or no slash before the dot, so the whole check is
        ' skipped and the result is False.
        If (InStr(cmdval, ".") <> 0) Then
            slotbyportandsub = Split(cmdval, ".")
            Cloc = InStr(slotbyportandsub(0), "/")

        End If

        If (Cloc <> 0) Then
            Dim routerportnum() As String
            Dim slotnum As String
            Dim printinterface As String
            routerportnum = Split(slotbyportandsub(0), "/")
            slotnum = "WAN Slot " + routerportnum(0)
            If (CommandWords(0) = "show") Then
                int_port = CommandWords(2) + routerportnum(1)

            Else
                int_port = CommandWords(1) + routerportnum(1)
            End If
            printinterface = slotnum + "/" + int_port
            interface_type = printinterface
            Dim slotcmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            slotcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim slotreader As OleDbDataReader = slotcmd.ExecuteReader()
            While slotreader.Read()
                ' The subinterface string is converted to a number for the range test of 1 to
                ' 429497293. Because And evaluates both sides, the test runs on every row read.
                If (StrComp(slotreader.Item(1), interface_type, CompareMethod.Text) = 0) And (slotbyportandsub(1) >= 1 And slotbyportandsub(1) <= 429497293) Then
                    result = True
                    int_num = routerportnum(1)
                    subint_num = slotbyportandsub(1)
                    Exit While
                End If

            End While
            slotreader.Close()
        End If
        Return result

    End Function


    ''' <summary>
    ''' Accepts slot/port with no subinterface, such as "fastethernet 0/1". It returns False when a
    ''' dot is present. The name it compares is rebuilt for each row to match that row's stored
    ''' format.
    ''' </summary>
    Private Function validate_slot1byport1(v As String, cmdval As String) As Boolean
        validate_slot1byport1 = False
        subint_num = ""
        Dim scmdval As String
        Dim Cloc As Integer = InStr(cmdval, ".")
        If ((InStr(cmdval, "/") <> 0) And (Cloc = 0)) Then
            Dim tmpport As Object = Split(cmdval, "/")
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If
            If (CommandWords(0) = "show") And (CommandWords(1) = "interfaces") Then
                ' int_port takes the first number, so "fastethernet 0/1" gives int_port
                ' "fastethernet0".
                int_port = CommandWords(2) & tmpport(0)
                scmdval = CommandWords(2)
            Else
                int_port = CommandWords(1) & tmpport(0)
                scmdval = CommandWords(1)
            End If


            Dim cmd5 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd5.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim reader5 As OleDbDataReader = cmd5.ExecuteReader()
            While reader5.Read()
                ' For a row named in "WAN Slot" form the candidate becomes "WAN Slot
                ' 0/fastethernet1". For a row containing a slash it becomes "fastethernet0/1".
                ' Otherwise only "fastethernet0" is compared, and the second number is not
                ' checked. interface_type keeps the last candidate built, even when nothing
                ' matches.
                If (InStr(reader5.Item(1), "WAN Slot") > 0) Then
                    interface_type = "WAN Slot " & tmpport(0) & "/" & scmdval & tmpport(1)
                ElseIf (InStr(reader5.Item(1), "/") > 0) Then
                    interface_type = int_port + "/" & tmpport(1)
                Else
                    interface_type = int_port
                End If

                If (StrComp(reader5.Item(1), interface_type, CompareMethod.Text) = 0) Then
                    validate_slot1byport1 = True
                    Exit While
                End If
            End While
            reader5.Close()

        End If

    End Function
    ''' <summary>
    ''' Resolves slot/port.subinterface on devices that name interfaces like "FastEthernet0/0". For
    ''' example, "0/0.10" gives slotnum "FastEthernet0", int_num "0" and subint_num "10".
    ''' </summary>
    Private Function condfor_slotnumslashportnumdotsubintnum(cmndvalue As String) As Boolean
        condfor_slotnumslashportnumdotsubintnum = False
        Dim swdevice As String
        Dim reader5 As OleDbDataReader
        Dim cmdval(0) As String
        Dim slotnum_portnum() As String
        Dim slotnum As String
        Dim cloc As Integer = 0
        If (InStr(cmndvalue, ".") <> 0) Then
            cmdval = Split(cmndvalue, ".")
            cloc = InStr(cmdval(0), "/")
        End If

        If (cloc <> 0) Then
            slotnum_portnum = Split(cmdval(0), "/")
            ' Only the type word and the first number go into interface_type. The port after the
            ' slash is stored in int_port and int_num but is not part of the name comparison.
            slotnum = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) + slotnum_portnum(0)

            If (CommandWords(0) = "show") Then
                int_port = CommandWords(2) + slotnum_portnum(1)

            Else
                int_port = CommandWords(1) + slotnum_portnum(1)
            End If

            interface_type = slotnum


            Dim cmd5 As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd5.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            reader5 = cmd5.ExecuteReader()
            While reader5.Read()
                swdevice = reader5.Item(1)
                ' A stored "FastEthernet0/0" is shortened to "FastEthernet0" so that it can equal
                ' slotnum.
                If (swdevice = "FastEthernet0/0") Then
                    swdevice = "FastEthernet0"
                End If
                If (StrComp(swdevice, interface_type, CompareMethod.Text) = 0) And ((cmdval(1) >= 1 And cmdval(1) <= 429497293)) Then
                    condfor_slotnumslashportnumdotsubintnum = True
                    int_num = slotnum_portnum(1)
                    subint_num = cmdval(1)
                    ' On a match, interface_type is replaced by the name exactly as stored, for
                    ' example "FastEthernet0/0" rather than the typed form.
                    interface_type = reader5.Item(1)
                    Exit While
                End If
            End While
            reader5.Close()

        End If
        Return condfor_slotnumslashportnumdotsubintnum
    End Function


    ''' <summary>
    ''' Same slot/port.subinterface split as above. The name compared is CommandWords(1) followed by
    ''' the slot number, and the subinterface must be from 1 to 429497293.
    ''' </summary>
    Private Function validate_slot1byport1andsubint(v As String, cmdval As String) As Boolean
        Dim Cloc As Integer
        Dim slot1byport1andsub As Object = New Object(0) {}
        validate_slot1byport1andsubint = False
        Cloc = 0
        If (InStr(cmdval, ".") <> 0) Then
            slot1byport1andsub = Split(cmdval, ".")
            Cloc = InStr(slot1byport1andsub(0), "/")
        End If
        If (Cloc <> 0) Then
            Dim routerportnum As Object
            Dim slotnum As String
            routerportnum = Split(slot1byport1andsub(0), "/")
            ' For "serial 0/1.2" slotnum is "serial0", int_num is "1" and subint_num is "2".
            slotnum = CommandWords(1) & routerportnum(0)

            If (CommandWords(0) = "show") Then
                int_port = CommandWords(2) & routerportnum(1)

            Else
                int_port = CommandWords(1) & routerportnum(1)
            End If

            interface_type = slotnum
            Dim slotcmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            slotcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim slotreader As OleDbDataReader = slotcmd.ExecuteReader()
            While slotreader.Read()
                If (StrComp(slotreader.Item(1), interface_type, CompareMethod.Text) = 0) And (slot1byport1andsub(1) >= 1 And slot1byport1andsub(1) <= 429497293) Then
                    validate_slot1byport1andsubint = True
                    int_num = routerportnum(1)
                    subint_num = slot1byport1andsub(1)
                    Exit While
                End If
            End While
            slotreader.Close()
        End If

    End Function
    ''' <summary>
    ''' Accepts a value of up to 40 characters made only of ASCII digits and letters. An empty value
    ''' leaves ValidCharFn False and is rejected. An accepted value is appended to routvalues at
    ''' rval.
    ''' </summary>
    Private Function validate_alphanumericchar(v As String, cmdval As String) As Boolean
        Dim ch1, len1 As Integer
        Dim ValidCharFn As Boolean
        len1 = Len(cmdval)
        Dim chkval As String = cmdval
        For Mycount As Integer = 1 To Len(cmdval)

            ' Each pass tests the first character of chkval and then removes it, so the loop walks
            ' the string from left to right.
            ch1 = Asc(Left(chkval, 1))
            If ((ch1 >= 48 And ch1 <= 57) Or (ch1 >= 65 And ch1 <= 90) Or (ch1 >= 97 And ch1 <= 122)) Then
                ValidCharFn = True
            Else
                ValidCharFn = False
                Exit For
            End If
            chkval = Right(chkval, Len(chkval) - 1)
        Next
        validate_alphanumericchar = False
        If len1 <= 40 And ValidCharFn = True Then
            validate_alphanumericchar = True
            routvalues(rval) = cmdval
            rval = rval + 1

        End If
    End Function

    ''' <summary>
    ''' Reads the argument from the second space-separated word of query_rec rather than from
    ''' cmndvalue. It accepts the word when it is at most 255 characters and appends it to
    ''' routvalues.
    ''' </summary>
    Private Function condfor_LINEcommand(cmndvalue As String) As Boolean
        Dim qstr1 As String
        Dim qstr2() As String
        Dim strlen As Integer
        qstr1 = query_rec
        qstr2 = Split(qstr1, " ")
        qstr1 = qstr2(1)
        strlen = Len(qstr1)
        condfor_LINEcommand = False
        If (strlen <= 255) Then
            condfor_LINEcommand = True
            routvalues(rval) = qstr1
            rval = rval + 1

        End If
    End Function
    ''' <summary>
    ''' Takes the message from the third word onward of query_rec. The first character is the
    ''' delimiter and the text runs up to the next occurrence of that delimiter.
    ''' </summary>
    Private Function condfor_bannercommand(cmndvalue As String) As Boolean
        Dim str100(), str101 As String
        Dim msg_banner As String = ""
        Dim msgdel As String = ""
        Dim nextdelimit As Integer
        Dim msglen As Integer
        str100 = Split(query_rec, " ")
        If UBound(str100) > 0 Then
            If UBound(str100) > 1 Then
                msg_banner = str100(2)
            End If
        End If
        msgdel = Left(msg_banner, 1)
        ' The words are rejoined with single spaces. For "banner motd #Hi all#" this gives
        ' msg_banner "#Hi all#" and msgdel "#".
        For p As Integer = 3 To UBound(str100)
            msg_banner = msg_banner + " " + str100(p)
        Next
        If msg_banner <> "" Then
            str101 = Right(msg_banner, Len(msg_banner) - 1)
            ' Searching after the opening delimiter gives str101 "Hi all#" and nextdelimit 7. If
            ' there is no closing delimiter, nextdelimit is 0 and the banner is rejected.
            nextdelimit = InStr(str101, msgdel)
        End If
        condfor_bannercommand = False
        If nextdelimit Then
            ' Left keeps the 6 characters before the delimiter, "Hi all". After trimming, a
            ' message of at most 255 characters is stored.
            str101 = Left(str101, nextdelimit - 1)
            str101 = LTrim(str101)
            str101 = RTrim(str101)
            msglen = Len(str101)
            If msglen <= 255 Then
                condfor_bannercommand = True
                routvalues(rval) = str101
                rval = rval + 1

            End If
        End If
    End Function
    ''' <summary>
    ''' Expects three dot-separated groups of exactly four characters, as in "00a0.c9ff.1234". The
    ''' first group that fails the length or pattern test rejects the whole value.
    ''' </summary>
    Private Function condfor_macaddr(cmndvalue As String) As Boolean
        Dim molen() As String
        molen = Split(cmndvalue, ".")
        condfor_macaddr = False

        If UBound(molen) = 2 Then
            condfor_macaddr = True
            For count1 As Integer = 0 To UBound(molen)
                If Len(molen(count1)) = 4 Then

                    ' The bracket class lists a-f, 0-9 and a space character, and each of the four
                    ' positions must match it.
                    If molen(count1) Like "[a-f 0-9][a-f 0-9][a-f 0-9][a-f 0-9]" Then
                    Else
                        condfor_macaddr = False
                        Exit For
                    End If
                Else
                    condfor_macaddr = False
                    Exit For
                End If
            Next
        End If
        If condfor_macaddr = True Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If
    End Function
    ''' <summary>
    ''' Accepts bridge priorities that are multiples of 4096 from 0 to 61440. 0 and 4096 are
    ''' accepted directly, and the loop tests 4096 × 2 through 4096 × 15. For example, 12288 (3 ×
    ''' 4096) is accepted and 5000 is rejected. Unlike the text checks, it stores nothing in
    ''' routvalues.
    ''' </summary>
    Private Function condfor_switchpriority(cmndvalue As String) As Boolean
        Dim lastobtainedval As Object
        Dim prioritystr As Object
        Dim totalval As Object
        condfor_switchpriority = False
        totalval = 4096
        If condtocheck_numeric(cmndvalue) AndAlso (cmndvalue >= 0 And cmndvalue <= 61440) Then
            If (cmndvalue = 0 Or cmndvalue = 4096) Then
                condfor_switchpriority = True
            ElseIf cmndvalue > 4096 Then

                For prioritycount As Integer = 2 To 15
                    lastobtainedval = totalval * prioritycount
                    prioritystr = CStr(lastobtainedval)
                    ' The comparison is against the decimal text of the multiple, so "8192"
                    ' matches, but a padded form such as "08192" can pass the range test and still
                    ' fail here.
                    If cmndvalue = prioritystr Then
                        condfor_switchpriority = True
                        Exit For
                    End If
                Next
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks the end of an interface range against its start. Three characters are read from the
    ''' first "0" in query_rec, so "... 0/3 - 8" gives a start of 3 and an end of 8 from cmndvalue.
    ''' </summary>
    Private Function condfor_portnumcheck1(cmndvalue As String) As Boolean
        Dim qstr2, portstr, mdstr As String
        Dim commaloc, portnum, maxvlan As Integer
        Dim portparts As Object
        condfor_portnumcheck1 = False
        qstr2 = query_rec
        commaloc = InStr(1, qstr2, "0")
        portstr = Mid(qstr2, commaloc, 3)
        portparts = Split(portstr, "/")
        portparts(0) = Trim(portparts(0))
        portparts(1) = Trim(portparts(1))
        maxvlan = CInt(portparts(1))
        portnum = CInt(cmndvalue)
        ' The start must be at least 1 and no greater than the end, and the end must be at most
        ' 12. For "fastethernet" with 0/3 and 8, interface_type becomes "fastethernet0/3-8".
        If ((Val(portnum) >= maxvlan) AndAlso (Val(maxvlan) >= 1 And Val(portnum) <= 12)) Then
            mdstr = "0/" & portparts(1) & "-"
            interface_type = CommandWords(2) + mdstr + cmndvalue
            condfor_portnumcheck1 = True
        End If
    End Function

    ''' <summary>
    ''' Collapses runs of spaces to single spaces and removes trailing spaces. For example, "show
    ''' ip   route " becomes "show ip route". A leading run of spaces leaves one space, and an empty
    ''' query returns Nothing.
    ''' </summary>
    Public Function Trim_spaces(query As String) As String
        Dim command1() As String
        Dim tempstr As String
        Dim j As Integer
        If query <> "" Then
            command1 = Split(query, " ")
            tempstr = command1(0)
            For j = 1 To UBound(command1)
                ' Split on a single space turns each extra space into an empty token, and skipping
                ' those tokens does the collapsing.
                If (command1(j) <> "") Then
                    tempstr = tempstr & " " & command1(j)
                End If
            Next
            Return tempstr
        End If
        Return Nothing
    End Function

End Module
