' Validates the argument of a parsed command line. Interface references of the forms slot/port,
' port.subinterface and slot/port.subinterface are checked against the interface names stored for
' the device in deviceused; plain values such as names, banner text, MAC addresses, priorities and
' port-range ends are checked by format and range. Each interface check takes the interface-type
' word from CommandWords (index 2 after "show", otherwise index 1), builds a candidate name, then
' scans the int_device/int_det join row by row with a case-insensitive compare. Successful checks
' leave their results in shared module state: interface_type, int_port, int_num and subint_num for
' interfaces, and routvalues(rval) with rval advanced for stored values. The queries run on the
' shared Connection, which must already be open.
Imports System.Data.OleDb

Partial Module modswitchsim

#Region "GLOBALVARIABLES"
Private CurrentCommandValue As String
#End Region

#Region "Condition Checking for Given Values"

    ''' <summary>
    ''' Accepts slot/port text such as "0/1". Before matching, it rewrites "bri" to "IsdnBri" in
    ''' CommandWords(1) and CommandWords(2), and that change persists for any later code reading
    ''' those words. Each stored name is compared with a candidate built for its style. For
    ''' "interface serial 0/1", a row containing "WAN Slot" is compared with "WAN Slot 0/serial1",
    ''' and any other row with "serial0/1".
    ''' </summary>
    Private Function slotnumportnumchecking(ByVal cmndvalue As String) As Boolean
        Dim sqrec As Boolean = False
        If InStr(cmndvalue, "/") <> 0 Then
            Dim cmdval As String() = Split(cmndvalue, "/")
            If CommandWords(1) = "bri" Then CommandWords(1) = "IsdnBri"
            If CommandWords(2) = "bri" Then CommandWords(2) = "IsdnBri"
            ' Only "show interfaces" and "show controller" take the type word from index 2 here.
            ' int_port joins that word with the text after the first slash.
            If (CommandWords(0) = "show") And (CommandWords(1) = "interfaces") Then
                int_port = CommandWords(2) & cmdval(1)
            ElseIf (CommandWords(0) = "show") And (CommandWords(1) = "controller") Then
                int_port = CommandWords(2) & cmdval(1)
            Else
                int_port = CommandWords(1) & cmdval(1)
            End If
            Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            ' A Nothing device name is sent as an empty string, so the parameter always carries a
            ' String value.
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim rec2 As OleDbDataReader = cmd.ExecuteReader()
            Do While rec2.Read()
                If InStr(rec2(1), "WAN Slot") > 0 Then
                    interface_type = "WAN Slot " & cmdval(0) & "/" & int_port
                ElseIf InStr(rec2(1), "/") > 0 Then
                    interface_type = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) & cmndvalue
                Else
                    interface_type = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) & cmndvalue
                End If
                ' CompareMethod.Text makes the match case-insensitive, so a typed "serial0/1"
                ' matches a stored "Serial0/1". interface_type keeps the last candidate built even
                ' when no row matches.
                If StrComp(rec2(1), interface_type, CompareMethod.Text) = 0 Then
                    sqrec = True
                    Exit Do
                End If
            Loop
            rec2.Close()
        End If
        ' Text without a slash returns False without querying. The slot and port are never checked
        ' as numbers, only through the name match.
        Return sqrec
    End Function

    ''' <summary>
    ''' Accepts port.subinterface with no slash. For example, "0.10" after the type word
    ''' "fastethernet" builds the candidate "fastethernet0", which must match a stored name, and 10
    ''' must be numeric and within 1 to 429497293. On success int_num gets "0" and subint_num gets
    ''' "10".
    ''' </summary>
    Private Function validate_portandsubint(ByVal v As String, ByVal cmdval As Object) As Boolean
        Dim resadd As Boolean = False
        Dim cmdv As Object = Split(cmdval, ".")
        ' Exactly one dot is required; "0.1.2" splits into three parts and fails.
        If UBound(cmdv) = 1 Then
            If InStr(cmdv(0), "/") = 0 Then
                If CommandWords(0) = "show" Then
                    interface_type = CommandWords(2) & cmdv(0)
                Else
                    interface_type = CommandWords(1) & cmdv(0)
                End If
                Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
                cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                Dim rec2 As OleDbDataReader = cmd.ExecuteReader()
                Do While rec2.Read()
                    ' AndAlso stops before the late-bound range comparison when the subinterface
                    ' text is not numeric, so "0.x" simply fails instead of attempting a number
                    ' conversion.
                    If (StrComp(rec2(1), interface_type, CompareMethod.Text) = 0) AndAlso IsNumeric(cmdv(1)) AndAlso
                            ((cmdv(1) >= 1) And (cmdv(1) <= 429497293)) Then
                        resadd = True
                        int_num = cmdv(0)
                        subint_num = cmdv(1)
                        Exit Do
                    End If
                Loop
                rec2.Close()
            End If
        End If
        Return resadd
    End Function

    ''' <summary>
    ''' Accepts slot/port.subinterface against WAN slot names. "1/0.5" with type word "serial" gives
    ''' int_port "serial0", the candidate "WAN Slot 1/serial0" and subinterface 5.
    ''' </summary>
    Private Function slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
        Dim sqrec As Boolean = False
        Dim slash_position As Integer
        Dim int_cmd_dot As String()
        ' Keeps int_cmd_dot non-empty when the text has no dot. slash_position then stays 0 and
        ' the function returns False without querying.
        ReDim int_cmd_dot(0)
        slash_position = 0
        If InStr(cmndvalue, ".") <> 0 Then
            int_cmd_dot = Split(cmndvalue, ".")
            slash_position = InStr(int_cmd_dot(0), "/")
        End If
        If slash_position <> 0 Then
            Dim int_ele_slash As String() = Split(int_cmd_dot(0), "/")
            Dim slotnum As String = "WAN Slot " & int_ele_slash(0)
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) & int_ele_slash(1)
            Else
                int_port = CommandWords(1) & int_ele_slash(1)
            End If
            interface_type = slotnum & "/" & int_port
            ' The query and the string-to-number range comparison below only run for subinterface
            ' text that condtocheck_numeric accepts.
            If condtocheck_numeric(int_cmd_dot(1)) Then
                Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
                cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                Dim rec2 As OleDbDataReader = cmd.ExecuteReader()
                Do While rec2.Read()
                    ' And evaluates both sides, so the range is rechecked on every row until a
                    ' name matches.
                    If (StrComp(rec2(1), interface_type, CompareMethod.Text) = 0) And ((int_cmd_dot(1) >= 1) And (int_cmd_dot(1) <= 429497293)) Then
                        sqrec = True
                        int_num = int_ele_slash(1)
                        subint_num = int_cmd_dot(1)
                        Exit Do
                    End If
                Loop
                rec2.Close()
            End If
        End If
        Return sqrec
    End Function

    ''' <summary>
    ''' Performs the same slot/port.subinterface check against "WAN Slot" names as
    ''' slotnumslashportnumdotsubintnum. Here the numeric test sits inside the row condition, and
    ''' the reader and command are released in Finally.
    ''' </summary>
    Private Function validate_slotbyportandsubint(ByVal v As String, ByVal cmdval As String) As Boolean

        Dim res_add As Boolean
        Dim slash_position As Integer
        Dim int_cmd_dot As String()
        ReDim int_cmd_dot(0)
        res_add = False
        If InStr(cmdval, ".") <> 0 Then
            int_cmd_dot = Split(cmdval, ".")
            slash_position = InStr(int_cmd_dot(0), "/")
        End If
        If slash_position <> 0 Then
            Dim int_ele_slash As String() = Split(int_cmd_dot(0), "/")
            Dim slotnum As String = "WAN Slot " & int_ele_slash(0)
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) & int_ele_slash(1)
            Else
                int_port = CommandWords(1) & int_ele_slash(1)
            End If
            interface_type = slotnum & "/" & int_port
            Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim rec2 As OleDbDataReader = cmd.ExecuteReader()
            ' Finally closes the reader and disposes the command even if a comparison throws, so
            ' the reader is not left open on the shared Connection.
            Try
                Do While rec2.Read()
                    If (StrComp(rec2(1), interface_type, CompareMethod.Text) = 0) AndAlso IsNumeric(int_cmd_dot(1)) AndAlso ((int_cmd_dot(1) >= 1) And (int_cmd_dot(1) <= 429497293)) Then
                        res_add = True
                        int_num = int_ele_slash(1)
                        subint_num = int_cmd_dot(1)
                        Exit Do
                    End If
                Loop
            Finally
                rec2.Close()
                cmd.Dispose()
            End Try
        End If
        Return res_add

    End Function

    ''' <summary>
    ''' Accepts slot/port with no dot, such as "serial 0/1". int_port becomes "serial0", and rows
    ''' are matched as "WAN Slot 0/serial1", "serial0/1" or plain "serial0", depending on whether
    ''' the stored name contains "WAN Slot" or a slash. subint_num is cleared first; int_num is not
    ''' set here.
    ''' </summary>
    Private Function validate_slot1byport1(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim resadd As Boolean
        resadd = False
        Dim dot_position As Integer
        Dim inr_port1 As String
        subint_num = ""
        dot_position = InStr(cmdval, ".")
        If (InStr(cmdval, "/") <> 0) And (dot_position = 0) Then
            Dim cmdv As Object = Split(cmdval, "/")
            If CommandWords(1) = "bri" Then
                CommandWords(1) = "IsdnBri"
            End If
            If CommandWords(2) = "bri" Then
                CommandWords(2) = "IsdnBri"
            End If
            ' In this check only "show interfaces" reads the type word from index 2; "show
            ' controller" uses CommandWords(1).
            If CommandWords(0) = "show" And CommandWords(1) = "interfaces" Then
                int_port = CommandWords(2) & cmdv(0)
                inr_port1 = CommandWords(2)
            Else
                int_port = CommandWords(1) & cmdv(0)
                inr_port1 = CommandWords(1)
            End If
            Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim rec2 As OleDbDataReader = cmd.ExecuteReader()

            Do While rec2.Read()
                If InStr(rec2(1), "WAN Slot") > 0 Then
                    interface_type = "WAN Slot " & cmdv(0) & "/" & inr_port1 & cmdv(1)
                ElseIf InStr(rec2(1), "/") > 0 Then
                    interface_type = int_port & "/" & cmdv(1)
                Else
                    interface_type = int_port
                End If
                If StrComp(rec2(1), interface_type, CompareMethod.Text) = 0 Then
                    resadd = True
                    Exit Do
                End If
            Loop
            rec2.Close()
        End If
        Return resadd
    End Function

    ''' <summary>
    ''' Accepts slot/port.subinterface against plain interface names. For "fastethernet 0/0.5" only
    ''' "fastethernet0" (type word plus slot) is compared; the port after the slash feeds only
    ''' int_port and int_num.
    ''' </summary>
    Private Function condfor_slotnumslashportnumdotsubintnum(ByVal cmndvalue As String) As Boolean
        Dim int_cmd_dot As String()
        Dim slash_position As Integer
        Dim old_int_type As String
        Dim resadd As Boolean
        ReDim int_cmd_dot(0)
        resadd = False
        slash_position = 0
        If InStr(cmndvalue, ".") <> 0 Then
            int_cmd_dot = Split(cmndvalue, ".")
            slash_position = InStr(int_cmd_dot(0), "/")
        End If
        If slash_position <> 0 Then

            Dim int_ele_slash As String() = Split(int_cmd_dot(0), "/")
            Dim slotnum As String = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) & int_ele_slash(0)
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) & int_ele_slash(1)
            Else
                int_port = CommandWords(1) & int_ele_slash(1)
            End If
            interface_type = slotnum
            Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim rec_dev As OleDbDataReader = cmd.ExecuteReader()
            Do While rec_dev.Read()
                old_int_type = rec_dev(1)
                ' A stored "FastEthernet0/0" is compared as "FastEthernet0", so the slot-only
                ' candidate can match it. On success interface_type is replaced by the stored
                ' spelling, here "FastEthernet0/0".
                If old_int_type = "FastEthernet0/0" Then old_int_type = "FastEthernet0"
                If (StrComp(old_int_type, interface_type, CompareMethod.Text) = 0) AndAlso IsNumeric(int_cmd_dot(1)) AndAlso ((int_cmd_dot(1) >= 1) And (int_cmd_dot(1) <= 429497293)) Then
                    resadd = True
                    int_num = int_ele_slash(1)
                    subint_num = int_cmd_dot(1)
                    interface_type = rec_dev(1)
                    Exit Do
                End If
            Loop
            rec_dev.Close()
        End If

        Return resadd

    End Function

    ''' <summary>
    ''' Checks slot/port.subinterface such as "1/2.7" by comparing the type word plus slot
    ''' ("serial1") with stored names. On a match interface_type keeps the typed spelling, and
    ''' int_num and subint_num get "2" and "7".
    ''' </summary>
    Private Function validate_slot1byport1andsubint(ByVal v As String, ByVal cmdval As String) As Boolean

        Dim resadd As Boolean
        Dim slash_position As Integer
        Dim int_cmd_dot As Object = New Object(0) {}
        resadd = False
        slash_position = 0
        If InStr(cmdval, ".") <> 0 Then
            int_cmd_dot = Split(cmdval, ".")
            slash_position = InStr(int_cmd_dot(0), "/")
        End If
        If slash_position <> 0 Then
            Dim int_ele_slash As Object = Split(int_cmd_dot(0), "/")
            ' As in condfor_slotnumslashportnumdotsubintnum, the name is the interface type word
            ' plus the slot, but without the FastEthernet0/0 alias.
            Dim slotnum As String = If(CommandWords(0) = "show", CommandWords(2), CommandWords(1)) & int_ele_slash(0)
            If CommandWords(0) = "show" Then
                int_port = CommandWords(2) & int_ele_slash(1)
            Else
                int_port = CommandWords(1) & int_ele_slash(1)
            End If
            interface_type = slotnum
            Dim cmd As New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", Connection)
            cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            Dim rec2 As OleDbDataReader = cmd.ExecuteReader()
            Do While rec2.Read()
                If (StrComp(rec2(1), interface_type, CompareMethod.Text) = 0) AndAlso IsNumeric(int_cmd_dot(1)) AndAlso ((int_cmd_dot(1) >= 1) And (int_cmd_dot(1) <= 429497293)) Then
                    resadd = True
                    int_num = int_ele_slash(1)
                    subint_num = int_cmd_dot(1)
                    Exit Do
                End If
            Loop
            rec2.Close()
        End If
        Return resadd

    End Function

    ''' <summary>
    ''' Accepts a value of 1 to 40 characters made only of ASCII digits and letters. The loop
    ''' removes one leading character per pass and stops at the first other character. An empty
    ''' value never enters the loop, so rescon stays False and the value is rejected. Accepted text
    ''' is stored at routvalues(rval) and rval advances.
    ''' </summary>
    Private Function validate_alphanumericchar(ByVal v As String, ByVal cmdval As String) As Boolean
        Dim numch As Integer
        Dim resadd As Boolean
        Dim rescon As Boolean
        Dim lencmd As Integer
        lencmd = Len(cmdval)
        Dim cmdstr As String = cmdval
        For z = 1 To Len(cmdval)
            numch = Asc(Left(cmdstr, 1))
            ' 48-57, 65-90 and 97-122 are the ASCII codes of 0-9, A-Z and a-z.
            If ((numch >= 48) And (numch <= 57)) Or ((numch >= 65) And (numch <= 90)) Or ((numch >= 97) And (numch <= 122)) Then
                rescon = True
            Else
                rescon = False
                Exit For
            End If
            cmdstr = Right(cmdstr, Len(cmdstr) - 1)
        Next
        resadd = False
        If lencmd <= 40 And rescon Then
            resadd = True
            routvalues(rval) = cmdval
            rval = rval + 1
        End If
        Return resadd
    End Function

    ''' <summary>
    ''' Ignores its argument and uses the second space-separated word of query_rec instead, so
    ''' query_rec must hold at least two words. A value of up to 255 characters is stored in
    ''' routvalues(rval).
    ''' </summary>
    Private Function condfor_LINEcommand(ByVal cmndvalue As String) As Boolean
        Dim cnstr As String
        Dim resadd As Boolean
        cnstr = Split(query_rec, " ")(1)
        Dim cnstrlen As Integer
        cnstrlen = Len(cnstr)
        resadd = False
        If cnstrlen <= 255 Then
            resadd = True
            routvalues(rval) = cnstr
            rval = rval + 1
        End If
        Return resadd
    End Function

    ''' <summary>
    ''' Extracts delimited banner text from query_rec, starting at its third word, whose first
    ''' character is the delimiter. For "banner motd #Hello world#", the later words rejoin as
    ''' "#Hello world#" and the delimiter is "#". The text up to the next "#" is "Hello world",
    ''' which is trimmed and stored if it is at most 255 characters.
    ''' </summary>
    Private Function condfor_bannercommand(ByVal cmndvalue As String) As Boolean
        Dim delimstr As String
        Dim index As Integer
        Dim cnstr As String()
        Dim cmdval As String
        Dim postdelim As String
        Dim cnstrlen As Integer
        Dim resadd As Boolean
        cmdval = ""
        postdelim = ""
        cnstr = Split(query_rec, " ")
        If UBound(cnstr) > 0 Then
            If UBound(cnstr) > 1 Then
                cmdval = cnstr(2)
            End If
        End If
        delimstr = Left(cmdval, 1)
        ' Rejoining with single spaces puts back the spaces that Split removed between banner
        ' words.
        For z = 3 To UBound(cnstr)
            cmdval = cmdval & " " & cnstr(z)
        Next
        If cmdval <> "" Then
            postdelim = Right(cmdval, Len(cmdval) - 1)
            index = InStr(postdelim, delimstr)
        End If

        resadd = False
        ' index stays 0 when there are fewer than three words or no closing delimiter, and the
        ' command is then rejected.
        If index <> 0 Then
            postdelim = Left(postdelim, index - 1)
            postdelim = LTrim(postdelim)
            postdelim = RTrim(postdelim)
            cnstrlen = Len(postdelim)
            If cnstrlen <= 255 Then
                resadd = True
                routvalues(rval) = postdelim
                rval = rval + 1
            End If
        End If

        Return resadd
    End Function

    ''' <summary>
    ''' Accepts a MAC address written as three dot-separated groups of exactly four characters, each
    ''' in the class [a-f 0-9], such as "0011.22aa.bbcc". Two or four groups fail before any
    ''' character is checked. Only an accepted value is stored in routvalues.
    ''' </summary>
    Private Function condfor_macaddr(ByVal cmndvalue As String) As Boolean
        Dim i As Integer
        Dim v_macaddrvalue As String()
        Dim resadd As Boolean
        v_macaddrvalue = Split(cmndvalue, ".")
        resadd = False
        If UBound(v_macaddrvalue) = 2 Then
            resadd = True
            For i = 0 To UBound(v_macaddrvalue)
                If Len(v_macaddrvalue(i)) = 4 Then
                    If Not (v_macaddrvalue(i) Like "[a-f 0-9][a-f 0-9][a-f 0-9][a-f 0-9]") Then
                        resadd = False
                        Exit For
                    End If
                Else
                    resadd = False
                    Exit For
                End If
            Next
        End If
        If resadd Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If
        Return resadd
    End Function

    ''' <summary>
    ''' Accepts a priority from 0 to 61440 that is 0 or a multiple of 4096. 0 and 4096 pass
    ''' directly; larger values are compared with 4096 times 2 through 15. So 8192 matches at i = 2,
    ''' 61440 matches at i = 15, and 5000 matches none. Nothing is stored in routvalues.
    ''' </summary>
    Private Function condfor_switchpriority(ByVal cmndvalue As String) As Boolean
        Dim resadd As Boolean
        resadd = False
        Dim updval As Object
        Dim leading_val As Object
        leading_val = 4096
        If condtocheck_numeric(cmndvalue) AndAlso ((cmndvalue >= 0) And (cmndvalue <= 61440)) Then
            If ((cmndvalue = 0) Or (cmndvalue = 4096)) Then
                resadd = True
            ElseIf cmndvalue > 4096 Then
                For i = 2 To 15
                    updval = leading_val * i
                    ' The product is converted to text, so the comparison with cmndvalue is a
                    ' string comparison.
                    updval = CStr(updval)
                    If cmndvalue = updval Then
                        resadd = True
                        Exit For
                    End If
                Next
            End If
        End If
        Return resadd
    End Function

    ''' <summary>
    ''' Checks the end of a port range. The start port is read from the three characters beginning
    ''' at the first "0" in query_rec. With "0/3" there and cmndvalue "7", 3 is at least 1 and 7 is
    ''' between 3 and 12, so interface_type becomes the type word plus "0/3-7".
    ''' </summary>
    Private Function condfor_portnumcheck1(ByVal cmndvalue As String) As Boolean
        Dim int_cmd_dot As Object
        Dim slot_position As Integer
        Dim resadd As Boolean
        resadd = False
        If condtocheck_numeric(cmndvalue) Then
            Dim rec4 As String
            rec4 = query_rec
            slot_position = InStr(1, rec4, "0")
            int_cmd_dot = Split(Mid(rec4, slot_position, 3), "/")
            int_cmd_dot(0) = Trim(int_cmd_dot(0))
            int_cmd_dot(1) = Trim(int_cmd_dot(1))
            Dim firstintnum As Integer
            Dim secondintnum As Integer
            firstintnum = int_cmd_dot(1)
            secondintnum = cmndvalue
            If (Val(secondintnum) >= firstintnum) AndAlso (((Val(firstintnum) >= 1) And (Val(secondintnum) <= 12))) Then
                Dim range_val As String
                range_val = "0/" & int_cmd_dot(1) & "-"
                interface_type = CommandWords(2) & range_val & cmndvalue
                resadd = True
            End If
        End If
        Return resadd
    End Function

#End Region

    ''' <summary>
    ''' Collapses runs of spaces into one by rejoining only the non-empty words, so "show   ip
    ''' route" becomes "show ip route". A leading run leaves one leading space, because the first
    ''' word is kept even when empty; trailing spaces are dropped. Empty input returns vbNullString.
    ''' </summary>
    Public Function Trim_spaces(ByVal query As String) As String
        If query = "" Then
            Return vbNullString
        End If
        Dim cnstr As String
        cnstr = Split(query, " ")(0)
        For rni = 1 To UBound(Split(query, " "))
            If Split(query, " ")(rni) <> "" Then cnstr = cnstr & " " & Split(query, " ")(rni)
        Next
        Return cnstr
    End Function
End Module
