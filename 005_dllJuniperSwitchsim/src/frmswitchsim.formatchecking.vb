' Validates the arguments of a simulated switch command line and drives each typed command through
' parsing. Format checks cover dotted addresses with mask lengths, names and interface names.
' Lookups go through the shared OleDb connection con against device, interface and VLAN tables for
' the device named in system_device. statementpath_check first snapshots jconfig_tmp.jcf into
' jconfig_buf.jcf, resets the per-command arrays, normalizes the typed text, then hands it to
' check_commandinfirstlevel. When cmd_status comes back non-empty, procto_readwrite_totextfile1
' copies the snapshot back, so the configuration files return to their state before the command.
' Failure reasons reach the caller through cmd_status, which several checks append to or
' overwrite.
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmswitchsim
    Inherits Form

    ''' <summary>
    ''' Appended as "/5" to values that are bare addresses, so that they pass the mask-length test
    ''' below, which accepts only 0 to 24.
    ''' </summary>
    Const neigh_hierarchy As Integer = 5
    Private Function checkfor_ipaddress_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        'This function checks for the ip address value entered is within the range of ip address limit
        Dim checkipaddress As Boolean
        Dim strsplip() As String
        Dim strtempipaddress As String = ""
        If identifier = "<nexthop_address>" Or identifier = "<name-server-address>" Or identifier = "<area-id>" Or identifier = "<neighbor_addr>" Then
            strtempipaddress = identifier_value
            identifier_value = identifier_value + "/" & neigh_hierarchy
        End If
        identifier_value = Replace(identifier_value, "'", "''")
        strsplip = Split(identifier_value, "/")
        If UBound(strsplip) = 1 Then
            If number_check(strsplip(1)) = True Then
                ' The strings are compared with numbers through numeric conversion. number_check
                ' has already ruled out signs, spaces and an empty mask.
                If strsplip(1) >= 0 And strsplip(1) <= 24 Then
                    Dim Strarrayip() As String
                    Strarrayip = Split(strsplip(0), ".")
                    If UBound(Strarrayip) = 3 Then
                        For i As Integer = 0 To UBound(Strarrayip)
                            ' The flag is reset for every octet, so it ends True only when the
                            ' last octet is reached and passes. An empty or non-numeric octet
                            ' leaves the loop with False.
                            checkipaddress = False
                            If number_check(Strarrayip(i)) = False Then Exit For
                            If Strarrayip(i) <> "" Then
                                If Strarrayip(i) >= 0 And Strarrayip(i) <= 255 And identifier <> "<area-id>" Then
                                    checkipaddress = True
                                ElseIf identifier = "<area-id>" And (Strarrayip(i) = 0 And i <> 3 Or Strarrayip(i) >= 0 And Strarrayip(i) <= 255 And i = 3) Then
                                    checkipaddress = True
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                    ElseIf identifier = "<area-id>" Then
                        ' Single-number area id: "7" arrives as "7/5" and passes, while "300"
                        ' fails.
                        If number_check(strsplip(0)) = True Then
                            If strsplip(0) >= 0 And strsplip(0) <= 255 Then
                                checkipaddress = True
                            End If
                        End If
                    End If
                End If
            End If
            ' For a bgp next hop, the result of this lookup replaces the format result. The
            ' address must equal next_interface_ip on an interface of the current device,
            ' otherwise text is appended to cmd_status.
            If identifier = "<nexthop_address>" And commands(1) = "bgp" Then
                Dim cmdcheck As OleDbCommand
                cmdcheck = New OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[next_interface_ip] = ?", con)
                cmdcheck.Parameters.AddWithValue("@dev_name", system_device & "")
                cmdcheck.Parameters.AddWithValue("@next_interface_ip", strtempipaddress & "")
                Dim drcheck As OleDbDataReader
                drcheck = cmdcheck.ExecuteReader
                If drcheck.HasRows = True Then
                    checkipaddress = True
                Else
                    checkipaddress = False
                    cmd_status = cmd_status + " or neighbor ip address is not configured"
                End If
                drcheck.Close()
            End If
        End If
        Return checkipaddress
    End Function
    ''' <summary>
    ''' Every character must be a letter or digit, with '-' also allowed for &lt;policy-name&gt; and
    ''' &lt;group-name&gt;, and '.' also allowed for &lt;domain-name&gt;. Any identifier accepts 1
    ''' to 10 characters. &lt;policy-name&gt; accepts up to 255, &lt;domain-name&gt; up to 15 and
    ''' &lt;group-name&gt; up to 16, so "core-1" passes as a policy name but fails as any other
    ''' identifier.
    ''' </summary>
    Private Function check_hostname_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        'This function checks for the hostname value entered is within the range of hostname characters limit
        Dim checkhostname As Boolean
        Dim cntxcount As Integer
        Dim tmp As String = identifier_value
        Dim cntasc As Integer
        Dim cntvalude As Boolean
        ' tmp is consumed one character from the left per pass. The first disallowed character
        ' stops the loop with cntvalude False.
        For cntxcount = 1 To Len(identifier_value)
            cntasc = Asc(Strings.Left(tmp, 1))
            If cntasc >= 48 And cntasc <= 57 Or cntasc >= 65 And cntasc <= 90 Or cntasc >= 97 And cntasc <= 122 Then
                cntvalude = True
            ElseIf (identifier = "<policy-name>" And cntasc = 45) Then
                cntvalude = True
            ElseIf identifier = "<domain-name>" And cntasc = 46 Then
                cntvalude = True
            ElseIf identifier = "<group-name>" And cntasc = 45 Then
                cntvalude = True
            Else
                cntvalude = False
                Exit For
            End If
            tmp = Strings.Right(tmp, Len(tmp) - 1)
        Next
        checkhostname = False
        ' An empty value never passes, because the loop does not run, cntvalude stays False and
        ' the length test fails.
        If Len(identifier_value) > 0 And (Len(identifier_value) <= 10 Or (Len(identifier_value) <= 255 And identifier = "<policy-name>") Or (Len(identifier_value) <= 15 And identifier = "<domain-name>") Or (Len(identifier_value) <= 16 And identifier = "<group-name>")) And cntvalude = True Then
            checkhostname = True
        End If
        Return checkhostname
    End Function
   
    ''' <summary>
    ''' The value must first match an interface_name row for the current device; otherwise only a
    ''' message is appended and False is returned. Recognized shapes are "prefix-a/b/c", "lo"
    ''' followed by digits equal to zero, and names beginning "e0", "Ethernet0" or "ethernet0".
    ''' Power-over-Ethernet commands then get device-category port limits.
    ''' </summary>
    Private Function check_intandneighname(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim checkipaddress As Boolean
        Dim cntvdude As Boolean
        Dim tmp As String
        Dim cntasc As Integer
        Dim strsplit() As String
        Dim checkintname() As String
        ' With one element, the uplink check further down can test UBound safely when the name
        ' never went through the slash split.
        ReDim checkintname(0)
        Dim readcntcheck As OleDbCommand
        readcntcheck = New OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[interface_name] = ?", con)
        readcntcheck.Parameters.AddWithValue("@dev_name", system_device & "")
        readcntcheck.Parameters.AddWithValue("@interface_name", identifier_value & "")
        Dim cntread As OleDbDataReader
        cntread = readcntcheck.ExecuteReader
        If cntread.HasRows = True Then
            cntread.Read()
            strsplit = Split(identifier_value, "-")
            Dim ostring As String
            ' StrComp with vbTextCompare ignores case, so "GE-0/0/1" is treated like "ge-0/0/1".
            ' The name must contain exactly one '-'.
            If (UBound(strsplit) = 1 And (StrComp(strsplit(0), "so", vbTextCompare) = 0 Or StrComp(strsplit(0), "fe", vbTextCompare) = 0 Or StrComp(strsplit(0), "ge", vbTextCompare) = 0 Or StrComp(strsplit(0), "se", vbTextCompare) = 0 Or StrComp(strsplit(0), "e1", vbTextCompare) = 0 Or StrComp(strsplit(0), "t1", vbTextCompare) = 0 Or StrComp(strsplit(0), "t3", vbTextCompare) = 0)) Then
                checkintname = Split(strsplit(1), "/")
                If UBound(checkintname) = 2 Then
                    ' Each of the three slash parts must be non-empty and all digits. An empty
                    ' part such as in "ge-0//1" leaves cntvdude False because the inner loop never
                    ' runs.
                    For i As Integer = 0 To 2
                        cntvdude = False
                        tmp = checkintname(i)
                        For j As Integer = 1 To Len(checkintname(i))
                            cntasc = Asc(Strings.Left(tmp, 1))
                            If cntasc >= 48 And cntasc <= 57 Then
                                cntvdude = True
                            Else
                                cntvdude = False
                                Exit For
                            End If
                            tmp = Strings.Right(tmp, Len(tmp) - 1)
                        Next
                        If cntvdude = False Then
                            Exit For
                        End If
                    Next
                    ' With dev_used_ind 1, every part must be 0 to 3, so "ge-0/4/0" fails. With
                    ' dev_used_ind 2, any digits are accepted, and other values leave the result
                    ' False.
                    If cntvdude = True And dev_used_ind = 1 Then
                        checkipaddress = True
                        For i As Integer = 0 To 2
                            If (checkintname(0) < 0 Or checkintname(0) > 3 Or checkintname(1) < 0 Or checkintname(1) > 3 Or checkintname(2) < 0 Or checkintname(2) > 3) Then
                                checkipaddress = False
                                Exit For
                            End If
                        Next
                    ElseIf cntvdude = True And dev_used_ind = 2 Then
                        checkipaddress = True
                    End If
                End If
            ElseIf InStr(identifier_value, "lo") = 1 Then
                ' Drops the leading "lo"; "lo0" gives "0" and passes, "lo1" fails, and a bare "lo"
                ' leaves an empty string that fails the digit loop.
                ostring = Strings.Right(identifier_value, Len(identifier_value) - 2)
                cntvdude = False
                tmp = ostring
                For i As Integer = 1 To Len(ostring)
                    cntasc = Asc(Strings.Left(tmp, 1))
                    If cntasc >= 48 And cntasc <= 57 Then
                        cntvdude = True
                    Else
                        cntvdude = False
                        Exit For
                    End If
                    tmp = Strings.Right(tmp, Len(tmp) - 1)
                Next
                If cntvdude = True Then
                    ' The comparison is numeric, so "lo00" also passes.
                    If ostring = 0 Then
                        checkipaddress = True
                    End If
                End If
            ElseIf InStr(identifier_value, "e0") = 1 Or InStr(identifier_value, "Ethernet0") = 1 Or InStr(identifier_value, "ethernet0") = 1 Then
                checkipaddress = True
            End If
            ' For this category, poe commands accept only ge-0/0/0 through ge-0/0/7. The earlier
            ' result is overwritten, and "ge-0/0/8" fails with cmd_status replaced rather than
            ' appended.
            If device_cat = "EX3200-24T" And commands(0) = "poe" Then
                For intcnt As Integer = 0 To 7
                    If identifier_value = "ge-0/0/" & intcnt Then
                        checkipaddress = True
                        Exit For
                    Else
                        checkipaddress = False
                    End If
                Next
                If checkipaddress = False Then
                    cmd_status = "This command is supported only for first 8 ports"
                End If
            ElseIf device_cat = "EX2200-24P-4G" And commands(0) = "poe" Then
                ' For this category, a non-zero middle number such as in "ge-0/1/0" marks an
                ' uplink and is rejected. When the name was not split, UBound is 0 and AndAlso
                ' skips the comparison.
                If UBound(checkintname) >= 1 AndAlso checkintname(1) > 0 Then
                    checkipaddress = False
                    cmd_status = "This command is not supported for uplink ports"
                End If
            End If
        Else
            cmd_status = cmd_status + "or particular interface not found for this router/switch"
        End If
        cntread.Close()
        Return checkipaddress
    End Function
    ''' <summary>
    ''' Returns True only when the value has at least one character and all of them are '0' to '9'.
    ''' An empty string returns False because the loop never assigns the result, and "-1" or "2a"
    ''' also return False.
    ''' </summary>
    Public Function number_check(ByVal identifier_value As String) As Boolean
        'This function checks that the value entered contains only digits
        Dim intcharcnt As Integer
        Dim tmpid As String
        tmpid = identifier_value
        Dim strascval As String
        For intcharcnt = 1 To Len(identifier_value)
            ' Asc gives the character code, which is stored as text and converted back for the
            ' numeric range test.
            strascval = Asc(Strings.Left(tmpid, 1))
            If strascval >= 48 And strascval <= 57 Then
                number_check = True
            Else
                number_check = False
                Exit For
            End If
            tmpid = Strings.Right(tmpid, Len(tmpid) - 1)
        Next
    End Function
   
    ''' <summary>
    ''' Looks up dev_num for the current device and then tests for a VLAN row with this id on that
    ''' device. CDbl raises an exception for non-numeric input, and reading column 0 raises one if
    ''' no device row matched.
    ''' </summary>
    Private Function checkforvlanexists(ByVal idvalue) As Boolean
        checkforvlanexists = False
        Dim cmdck As OleDbCommand
        Dim drchk As OleDbDataReader
        ' LIKE with a parameter behaves as equality unless the device name holds wildcard
        ' characters.
        cmdck = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdck.Parameters.AddWithValue("@dev_name", system_device & "")
        drchk = cmdck.ExecuteReader
        drchk.Read()
        Dim int_dev_ref As Integer
        int_dev_ref = drchk(0)
        drchk.Close()
        Dim cmdexcheck As OleDbCommand
        Dim drexcheck As OleDbDataReader
        ' dev_ref is an Integer read from the table and is concatenated into the text; only the
        ' VLAN id travels as a parameter.
        cmdexcheck = New OleDbCommand("select * from vlan_details_temp where vlan_id=? and dev_ref=" & int_dev_ref, con)
        cmdexcheck.Parameters.AddWithValue("@vlan_id", CDbl(idvalue))
        drexcheck = cmdexcheck.ExecuteReader
        If drexcheck.HasRows = True Then
            checkforvlanexists = True
        Else
            checkforvlanexists = False
        End If
        drexcheck.Close()
    End Function
    ''' <summary>
    ''' True when the current device has at least one VLAN row of any id or name.
    ''' </summary>
    Private Function checkforvlanentry() As Boolean
        checkforvlanentry = False
        Dim cmdck As OleDbCommand
        Dim drchk As OleDbDataReader
        cmdck = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdck.Parameters.AddWithValue("@dev_name", system_device & "")
        drchk = cmdck.ExecuteReader
        drchk.Read()
        Dim int_dev_ref As Integer
        int_dev_ref = drchk("dev_num")
        drchk.Close()
        Dim cmdexcheck As OleDbCommand
        Dim drexcheck As OleDbDataReader
        cmdexcheck = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & int_dev_ref, con)
        drexcheck = cmdexcheck.ExecuteReader
        If drexcheck.HasRows = True Then
            checkforvlanentry = True
        Else
            checkforvlanentry = False
        End If
        drexcheck.Close()
    End Function
    ''' <summary>
    ''' Same device lookup as above, but the match is on vlan_name, passed as text so a Nothing
    ''' value becomes an empty string.
    ''' </summary>
    Private Function check_vlanname_exists(ByVal idvalue) As Boolean
        check_vlanname_exists = False
        Dim cmdck As OleDbCommand
        Dim drchk As OleDbDataReader
        cmdck = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdck.Parameters.AddWithValue("@dev_name", system_device & "")
        drchk = cmdck.ExecuteReader
        drchk.Read()
        Dim int_dev_ref As Integer
        int_dev_ref = drchk("dev_num")
        drchk.Close()
        Dim cmdexcheck As OleDbCommand
        Dim drexcheck As OleDbDataReader
        cmdexcheck = New OleDbCommand("select * from vlan_details_temp where vlan_name=? and dev_ref=" & int_dev_ref, con)
        cmdexcheck.Parameters.AddWithValue("@vlan_name", idvalue & "")
        drexcheck = cmdexcheck.ExecuteReader
        If drexcheck.HasRows = True Then
            check_vlanname_exists = True
        Else
            check_vlanname_exists = False
        End If
        drexcheck.Close()
    End Function
    ''' <summary>
    ''' Tests whether the given logical interface number is already used by a VLAN row of the
    ''' current device. The value is converted with CDbl, as for VLAN ids.
    ''' </summary>
    Private Function checkforlogicaintnumber(ByVal idvalue) As Boolean
        checkforlogicaintnumber = False
        Dim cmdck As OleDbCommand
        Dim drchk As OleDbDataReader
        cmdck = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmdck.Parameters.AddWithValue("@dev_name", system_device & "")
        drchk = cmdck.ExecuteReader
        drchk.Read()
        Dim int_dev_ref As Integer
        int_dev_ref = drchk("dev_num")
        drchk.Close()
        Dim cmdexcheck As OleDbCommand
        Dim drexcheck As OleDbDataReader
        cmdexcheck = New OleDbCommand("select * from vlan_details_temp where logical_interface_number=? and dev_ref=" & int_dev_ref, con)
        cmdexcheck.Parameters.AddWithValue("@logical_interface_number", CDbl(idvalue))
        drexcheck = cmdexcheck.ExecuteReader
        If drexcheck.HasRows = True Then
            checkforlogicaintnumber = True
        Else
            checkforlogicaintnumber = False
        End If
        drexcheck.Close()
    End Function
    ''' <summary>
    ''' Returns True only when check_commandinfirstlevel leaves cmd_status empty. On success the
    ''' last token goes to procto_checkthecomandtyped; on failure the buffer snapshot is restored.
    ''' </summary>
    Private Function statementpath_check(ByVal cmd_typed As String) As Boolean
        statementpath_check = False
        Dim findid, indicator_string, iostring, readstring As String
        Dim split_in_string() As String
        findid = ""
        readstring = ""
        If mode = "cm" Then
            ' In "cm" mode, more than two words are refused: "set vlans x" splits to UBound 2 and
            ' is stopped before any file is touched.
            If UBound(Split(cmd_typed, " ")) > 1 Then
                MsgBox("You must have full version to run this Command", , "JuniperSwitchSimulator")
                Exit Function
            End If
        End If
        ReDim cmds_show(0)
        cmds_show(0) = ""
        Dim filetoread, filetowrite As Integer
        ' FreeFile is called again after the first FileOpen so the output file receives a
        ' different number from the input file.
        filetoread = FreeFile()
        FileOpen(filetoread, gstrpath + "\jconfig_tmp.jcf", OpenMode.Input)
        filetowrite = FreeFile()
        FileOpen(filetowrite, gstrpath + "\jconfig_buf.jcf", OpenMode.Output)
        ' Line-by-line copy of the working configuration into the buffer. The copy is the snapshot
        ' that a failed command is rolled back to.
        While Not EOF(filetoread)
            readstring = LineInput(filetoread)
            PrintLine(filetowrite, readstring)
        End While
        FileClose(filetoread)
        FileClose(filetowrite)
        cmd_response = ""
        ' The four per-command arrays have ten slots each, 0 to 9, and start empty for every
        ' command.
        For i As Integer = 0 To 9
            commands(i) = ""
        Next
        For i As Integer = 0 To 9
            cmdindex(i) = 0
        Next
        For i As Integer = 0 To 9
            cmd_smae_hier(i) = False
        Next
        For i As Integer = 0 To 9
            blnLeafStmt(i) = False
        Next
        cmd_typed = Replace(cmd_typed, "'", "''")
        If mode = "om" Then
            ' Operational-mode commands get a leading "omcmd" token so they are matched through
            ' the same command tree.
            cmd_typed = "omcmd " + cmd_typed
        End If
        indicator_string = cmd_typed
        ' InStr finds "poe" anywhere in the text, and the rejection happens after the snapshot and
        ' reset but before parsing.
        If InStr(cmd_typed, "poe") > 0 AndAlso (device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL") Then             'POE is not supported for this device
            cmd_status = "POE command is not supported for this device"
            Exit Function
        End If
        ' Spaces inside the first bracket pair become "SPACE" so the bracketed text stays one
        ' token: "set x [a b]" becomes "set x aSPACEb". An unmatched '[' just has the brackets
        ' removed.
        If InStr(indicator_string, "[") <> 0 Then
            Dim out_string() As String
            out_string = Split(cmd_typed, "[")
            If InStr(indicator_string, "]") <> 0 Then
                Dim other_string() As String
                Dim varchar As String
                other_string = Split(out_string(1), "]")
                varchar = Replace(other_string(0), " ", "SPACE")
                indicator_string = out_string(0) & varchar & " " & other_string(1)
                indicator_string = RTrim(indicator_string)
            Else
                indicator_string = Replace(indicator_string, "[", "")
                indicator_string = Replace(indicator_string, "]", "")
            End If
            split_in_string = Split(indicator_string, " ")
            cmd_typed_split = Split(indicator_string, " ")
        Else
            split_in_string = Split(cmd_typed, " ")
            cmd_typed_split = Split(cmd_typed, " ")
        End If
        ' Success is judged by cmd_status being empty after the call, not only by the returned
        ' value.
        statementpathcheck = check_commandinfirstlevel()
        If cmd_status = "" Then
            statementpath_check = True
            statementpathcheck = True
            ' The last word of the normalized command is the one handed on for further handling.
            findid = split_in_string(UBound(split_in_string))
            procto_checkthecomandtyped(findid)
        ElseIf cmd_status = "Incomplete Command" Then
            procto_readwrite_totextfile1()
        Else
            procto_readwrite_totextfile1()
        End If
        ' Rebuilds the show command from the commands array, stopping at the first empty slot; for
        ' example, "show", "vlans" and "" gives "show vlans".
        If commands(0) = "show" And cmd_status = "" Then
            iostring = commands(0)
            For i As Integer = 1 To 9
                If commands(i) = "" Then
                    Exit For
                End If
                iostring = iostring & " " & commands(i)
            Next
            Call show_cmd(iostring)
        End If
        ' configured is cleared right after the configuration is regenerated, so it is regenerated
        ' once per successful change.
        If statementpath_check = True And configured = True Then
            Call create_current_config()
            configured = False
        End If
    End Function
   
    ''' <summary>
    ''' Each line is rebuilt with a CRLF ending. The text is written over jconfig_tmp.jcf and
    ''' jconfig_tmp1.jcf only when those files already exist, and a missing buffer leaves them
    ''' emptied.
    ''' </summary>
    Private Sub procto_readwrite_totextfile1()
        '////////////////This procedure will read from the configuration buffer file and write the records to the temp files
        Dim strpath As String
        Dim str As String
        strpath = gstrpath & "\jconfig_buf.jcf"
        str = ""
        If System.IO.File.Exists(strpath) Then
            Dim objstreamread As New StreamReader(strpath)
            While objstreamread.Peek <> -1
                str = str + objstreamread.ReadLine + vbCrLf
            End While
            objstreamread.Close()
        End If
        Dim strpath1 As String = gstrpath & "\jconfig_tmp.jcf"
        If System.IO.File.Exists(strpath1) Then
            Dim objstreamwrite As New StreamWriter(strpath1)
            objstreamwrite.Write(str)
            objstreamwrite.Close()
        End If
        Dim strpath12 As String = gstrpath & "\jconfig_tmp1.jcf"
        If System.IO.File.Exists(strpath12) Then
            Dim objstreamwrite As New StreamWriter(strpath12)
            objstreamwrite.Write(str)
            objstreamwrite.Close()
        End If
    End Sub

End Class
