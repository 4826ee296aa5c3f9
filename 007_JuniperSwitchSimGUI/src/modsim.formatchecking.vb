' Checks typed command arguments against expected formats and against the simulator's
' configuration database, and drives the parse of a whole typed command line. statementpath_check
' snapshots the working config file into a buffer file, resets the shared command arrays, splits
' the input into tokens and hands off to the first-level command check. When that check fails,
' procto_readwrite_totextfile1 copies the buffer back over the working files. The helper functions
' each return a Boolean verdict for one identifier/value pair and report extra detail by appending
' to or replacing the shared cmd_status string. Their database lookups scope results to the
' current device named by system_device.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports System.IO

Partial Module modsim

#Region "Additional helper routines"

    '** links routine
    Private Function interface_speed_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        ' Decides whether identifier_value is an allowed speed for the interface type in
        ' commands(1), using the text before its first hyphen. For "so" only OC3, OC12 or OC48
        ' pass, compared case-insensitively. For fe, ge, se or fxp0 the value must be 10 or 100
        ' followed by a lowercase m, so "100m" passes while "1000m" and "100M" fail. Any other
        ' prefix returns False.
        Dim interfacespeed As Boolean = False
        Dim strporttype() As String
        strporttype = Split(commands(1), "-")
        If UBound(strporttype) > 0 Then
            strporttype(0) = strporttype(0)
        End If
        ' Drops the final character, which is the unit suffix. An empty identifier_value gives
        ' Left a negative length, which raises an error.
        Dim intf_spd As String = Left(identifier_value, Len(identifier_value) - 1)
        If strporttype(0) = "so" Then
            If StrComp(identifier_value, "OC3", 1) = 0 Or StrComp(identifier_value, "OC12", 1) = 0 Or StrComp(identifier_value, "OC48", 1) = 0 Then
                interfacespeed = True
            End If
        ElseIf strporttype(0) = "fe" Or strporttype(0) = "ge" Or strporttype(0) = "se" Or strporttype(0) = "fxp0" Then
            ' number_check returns False for an empty string, so a bare "m" is rejected here.
            If number_check(intf_spd) Then

                interfacespeed = False
                ' Under Option Strict Off the digit string is compared as a number, so "010m" also
                ' passes because "010" equals 10.
                If Left(identifier_value, Len(identifier_value) - 1) = 10 Or Left(identifier_value, Len(identifier_value) - 1) = 100 Then
                    If Right(identifier_value, 1) = "m" Then
                        interfacespeed = True
                    End If
                End If
            End If
        End If
        Return interfacespeed
    End Function
    Private Function checkfor_ipaddress_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim ipaddress As Boolean
        Dim iptokens() As String
        Dim identify_value As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        If identifier = "<nexthop_address>" Or identifier = "<name-server-address>" Or identifier = "<area-id>" Or identifier = "<neighbor_addr>" Or identifier = "<lowhigh_address>" Or identifier = "<router_address>" Then
            identify_value = identifier_value
            identifier_value = identifier_value & "/" & 5
        End If
        ' Single quotes are doubled before splitting. Any token containing a quote then fails
        ' number_check.
        identifier_value = Replace(identifier_value, "'", "''")
        iptokens = Split(identifier_value, "/")
        If UBound(iptokens) = 1 Then
            Dim iptokens0Array() As String
            If number_check(iptokens(1)) Then
                ' The prefix string is compared numerically because Option Strict is off.
                If iptokens(1) >= 0 And iptokens(1) <= 24 Then
                    iptokens0Array = Split(iptokens(0), ".")
                    If UBound(iptokens0Array) = 3 Then
                        Dim intCount As Integer
                        For intCount = 0 To UBound(iptokens0Array)
                            ' The flag is reset for each octet, so the result reflects the last
                            ' octet checked. The loop stops at the first octet that is non-numeric
                            ' or out of range, leaving False.
                            ipaddress = False
                            If number_check(iptokens0Array(intCount)) = False Then Exit For
                            If iptokens0Array(intCount) <> "" Then
                                ' For ordinary addresses, each of the four octets must be 0 to
                                ' 255.
                                If iptokens0Array(intCount) >= 0 And iptokens0Array(intCount) <= 255 And identifier <> "<area-id>" Then
                                    ipaddress = True
                                ElseIf identifier = "<area-id>" Then
                                    If (iptokens0Array(intCount) = 0 And intCount <> 3) Or (iptokens0Array(intCount) >= 0 And iptokens0Array(intCount) <= 255 And intCount = 3) Then
                                        ipaddress = True

                                    Else
                                        Exit For
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                        Next
                    ElseIf identifier = "<area-id>" Then
                        ' An area id may also be a single number from 0 to 255. For example, "7"
                        ' becomes "7/5" and passes here.
                        If number_check(iptokens(0)) Then
                            If iptokens(0) >= 0 And iptokens(0) <= 255 Then
                                ipaddress = True
                            End If
                        End If
                    End If
                End If
            End If

            ' For a BGP next hop, the format verdict is replaced by whether the bare address
            ' equals the next_interface_ip of some interface on the current device.
            If identifier = "<nexthop_address>" And commands(1) = "bgp" Then
                cmd = New OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[next_interface_ip] = ?", Connection)
                cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
                cmd.Parameters.AddWithValue("@next_interface_ip", If(identify_value, ""))
                dr = cmd.ExecuteReader()
                If dr.HasRows Then
                    ipaddress = True
                Else
                    ipaddress = False
                    'or neighbor ip address is not configured for this interface
                    cmd_status = cmd_status & " or neighbor ip address is not configured"
                End If
                dr.Close()
            End If
        End If
        ' Input without exactly one slash after the suffix step returns the default False.
        Return ipaddress
    End Function
    ''' <summary>
    ''' Accepts letters and digits of 1 to 10 characters. Hyphens are also allowed for policy and
    ''' group names, and dots for domain names, with longer limits of 255, 16 and 15 characters. For
    ''' example, "core-pol" passes as a policy name but fails as a plain name.
    ''' </summary>
    Private Function check_hostname_format(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim hostname As Boolean
        Dim valid_chars As Boolean
        Dim i As Integer
        Dim len_cmp As String
        Dim remaining_value As String
        Dim ascii_val As Integer
        Dim first_char As Boolean = False
        remaining_value = identifier_value
        ' Walks the value one character at a time by trimming remaining_value from the left. It
        ' stops at the first disallowed character with valid_chars False. An empty value never
        ' enters the loop and so fails.
        For i = 1 To Len(identifier_value)
            len_cmp = Left(remaining_value, 1)
            ascii_val = Asc(len_cmp)
            If (ascii_val >= 48 And ascii_val <= 57) Or (ascii_val >= 65 And ascii_val <= 90) Or (ascii_val >= 97 And ascii_val <= 122) Then
                valid_chars = True
            ElseIf identifier = "<policy-name>" And ascii_val = 45 Then
                valid_chars = True
            ElseIf identifier = "<domain-name>" And ascii_val = 46 Then
                valid_chars = True
            ElseIf identifier = "<group-name>" And ascii_val = 45 Then
                valid_chars = True
            Else
                valid_chars = False
                Exit For
            End If
            remaining_value = Right(remaining_value, Len(remaining_value) - 1)
        Next i
        hostname = False
        ' The 10-character limit applies to every identifier, so the larger limits only matter for
        ' values longer than 10 characters.
        If Len(identifier_value) > 0 And (Len(identifier_value) <= 10 Or (Len(identifier_value) <= 255 And identifier = "<policy-name>") Or (Len(identifier_value) <= 15 And identifier = "<domain-name>") Or (Len(identifier_value) <= 16 And identifier = "<group-name>")) And valid_chars Then
            hostname = True
        End If
        ' For filter names in interfaces commands or clear firewall commands, the format verdict
        ' is replaced by an existence check in ACL_temp. A missing filter appends a message.
        If identifier = "<filter-name>" And commands(0) = "interfaces" Then
            If check_filternameexists(identifier_value) Then
                hostname = True
            Else
                hostname = False
                cmd_status = cmd_status & " firewall filter is not configured"
            End If
        ElseIf identifier = "<filter-name>" And commands(0) = "clear" And commands(1) = "firewall" Then
            If check_filternameexists(identifier_value) Then
                hostname = True
            Else
                hostname = False
                cmd_status = cmd_status & " firewall filter is not configured"
            End If
        End If
        Return hostname
    End Function
    ''' <summary>
    ''' Returns True once any returned row's first column exactly equals the value. The string
    ''' comparison in code is applied on top of the database's own match.
    ''' </summary>
    Private Function check_filternameexists(ByVal identifier_value As String) As Boolean
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand
        Dim filtername As String
        Dim chk_filtername As Boolean
        cmd = New OleDbCommand("select * from ACL_temp where filter_name=?", Connection)
        cmd.Parameters.AddWithValue("@filter_name", If(identifier_value, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            While dr.Read()
                filtername = dr(0)
                If filtername = identifier_value Then
                    chk_filtername = True
                    Exit While
                End If
            End While
        End If
        dr.Close()
        Return chk_filtername
    End Function
    ''' <summary>
    ''' The interface must exist for the current device in interface_details_temp. Otherwise a
    ''' message is appended and False is returned. Existing names must then also fit one of three
    ''' shapes: prefix-fpc/pic/port, "lo" followed by digits equal to 0, or a name starting with e0
    ''' or Ethernet0.
    ''' </summary>
    Private Function check_intandneighname(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim int_availability As Boolean
        Dim cmd As OleDbCommand, dr As OleDbDataReader
        Dim remain_val As String, asc_val As Integer, validval As Boolean
        Dim quadsval() As String
        ' Starts with one empty element so that the UBound check in the PoE branch is safe when no
        ' slash split happened.
        Dim int_val() As String = New String() {""}
        cmd = New OleDbCommand("SELECT [interface_details_temp].[interface_name] FROM interface_details_temp INNER JOIN dev_names ON [interface_details_temp].[dev_num]=[dev_names].[dev_num] where dev_names.dev_name = ? and [interface_details_temp].[interface_name] = ?", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmd.Parameters.AddWithValue("@interface_name", If(identifier_value, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            quadsval = Split(identifier_value, "-")
            If UBound(quadsval) = 1 And (StrComp(quadsval(0), "so", 1) = 0 Or StrComp(quadsval(0), "fe", 1) = 0 Or StrComp(quadsval(0), "ge", 1) = 0 Or StrComp(quadsval(0), "se", 1) = 0 _
                            Or StrComp(quadsval(0), "e1", 1) = 0 Or StrComp(quadsval(0), "t1", 1) = 0 Or StrComp(quadsval(0), "t3", 1) = 0) Then
                int_val = Split(quadsval(1), "/")
                If UBound(int_val) = 2 Then
                    Dim i As Integer
                    For i = 0 To 2
                        validval = False
                        remain_val = int_val(i)
                        ' Each of the three parts must be digits only. An empty part, as in
                        ' "ge-0//1", never sets validval and is rejected.
                        For y As Integer = 1 To Len(int_val(i))
                            asc_val = Asc(Left(remain_val, 1))
                            If asc_val >= 48 And asc_val <= 57 Then
                                validval = True
                            Else
                                validval = False
                                Exit For
                            End If
                            remain_val = Right(remain_val, Len(remain_val) - 1)
                        Next
                        If Not validval Then
                            Exit For
                        End If
                    Next i
                    ' With dev_used_ind 1, each part must be 0 to 3, so "ge-0/1/3" passes and
                    ' "ge-0/0/4" fails. With dev_used_ind 2, any digits pass.
                    If validval And dev_used_ind = 1 Then
                        int_availability = True
                        For x As Integer = 0 To 2
                            If int_val(0) < 0 Or int_val(0) > 3 Or int_val(1) < 0 Or int_val(1) > 3 Or int_val(2) < 0 Or int_val(2) > 3 Then
                                int_availability = False
                                Exit For
                            End If
                        Next
                    ElseIf validval And dev_used_ind = 2 Then
                        int_availability = True
                    End If
                End If
            ElseIf InStr(identifier_value, "lo") = 1 Then
                Dim remain As String
                Dim log_val As String
                ' Takes everything after the first two characters. "lo0" passes, and "lo00" also
                ' passes because "00" compares equal to 0. "lo1" fails, and a bare "lo" leaves
                ' validval False.
                remain = Right(identifier_value, Len(identifier_value) - 2)
                log_val = remain
                validval = False
                remain_val = remain
                For y As Integer = 1 To Len(remain)
                    asc_val = Asc(Left(remain_val, 1))
                    If asc_val >= 48 And asc_val <= 57 Then
                        validval = True
                    Else
                        validval = False
                        Exit For
                    End If
                    remain_val = Right(remain_val, Len(remain_val) - 1)
                Next
                If validval Then
                    If log_val = 0 Then
                        int_availability = True
                    End If
                End If
            ElseIf InStr(identifier_value, "e0") = 1 Or InStr(identifier_value, "Ethernet0") = 1 Or InStr(identifier_value, "ethernet0") = 1 Then
                int_availability = True
            End If
            ' For PoE commands on this device category, only ge-0/0/0 through ge-0/0/7 are
            ' accepted. On failure the earlier verdict and cmd_status are overwritten.
            If device_cat = "EX3200-24T" And commands(0) = "poe" Then
                Dim j As Integer
                For j = 0 To 7
                    If Not identifier_value = "ge-0/0/" & j Then
                        int_availability = False
                    Else
                        int_availability = True
                        Exit For
                    End If
                Next
                If Not int_availability Then cmd_status = "This command is supported only for first 8 ports"
            ElseIf device_cat = "EX2200-24P-4G" And commands(0) = "poe" Then
                ' For PoE on this other category, a nonzero middle part such as in "ge-0/1/0"
                ' marks an uplink port and is rejected. AndAlso keeps the index access from
                ' running when no slash split happened.
                If UBound(int_val) >= 1 AndAlso int_val(1) > 0 Then
                    int_availability = False
                    cmd_status = "This command is not supported for uplink ports"
                End If
            End If
        Else
            cmd_status = cmd_status & "or particular interface not found for this router/switch"
        End If
        dr.Close()
        Return int_availability
    End Function
    ''' <summary>
    ''' Returns True only for a non-empty string made entirely of the digits 0 to 9. Signs, spaces
    ''' and decimal points fail, so "12a" and "-1" return False.
    ''' </summary>
    Public Function number_check(ByVal identifier_value As String) As Boolean
        Dim validval As Boolean
        Dim remain_val As String, asc_val As String
        Dim act_val As String
        Dim i As Integer
        remain_val = identifier_value
        For i = 1 To Len(identifier_value)
            act_val = Left(remain_val, 1)
            asc_val = Asc(act_val)
            If asc_val >= 48 And asc_val <= 57 Then
                validval = True
            Else
                validval = False
                Exit For
            End If
            remain_val = Right(remain_val, Len(remain_val) - 1)
        Next
        Return validval
    End Function
    ''' <summary>
    ''' First resolves the device number from dev_names with a LIKE match on system_device. A device
    ''' row must exist, because the first row is read without checking Read's result. idvalue is
    ''' concatenated into the SQL, so it must be numeric.
    ''' </summary>
    Private Function checkforvlanexists(ByVal idvalue) As Boolean
        Dim devnumber As Integer
        Dim vlanexist As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        devnumber = reader(0)
        reader.Close()
        vlanexist = False
        ' Any row with this VLAN id on the device makes the VLAN count as existing.
        cmd = New OleDbCommand("select * from vlan_details_temp where vlan_id=" & idvalue & " and dev_ref=" & devnumber, Connection)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            vlanexist = True
        Else
            vlanexist = False
        End If
        reader.Close()
        Return vlanexist
    End Function
    ''' <summary>
    ''' Returns True when the current device has at least one VLAN row of any kind.
    ''' </summary>
    Private Function checkforvlanentry() As Boolean
        Dim devnumber As Integer
        Dim vlanconfig As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        devnumber = reader("dev_num")
        reader.Close()
        vlanconfig = False
        cmd = New OleDbCommand("select * from vlan_details_temp where dev_ref=" & devnumber, Connection)
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            vlanconfig = True
        Else
            vlanconfig = False
        End If
        reader.Close()
        Return vlanconfig
    End Function
    ''' <summary>
    ''' Same device lookup as above, but the VLAN name is passed as a parameter rather than
    ''' concatenated.
    ''' </summary>
    Private Function check_vlanname_exists(ByVal idvalue) As Boolean
        Dim devnumber As Integer
        Dim vlannameexist As Boolean
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        reader = cmd.ExecuteReader()
        reader.Read()
        devnumber = reader("dev_num")
        reader.Close()
        vlannameexist = False
        cmd = New OleDbCommand("select * from vlan_details_temp where vlan_name=? and dev_ref=" & devnumber, Connection)
        cmd.Parameters.AddWithValue("@vlan_name", If(CStr(idvalue), ""))
        reader = cmd.ExecuteReader()
        If reader.HasRows Then
            vlannameexist = True
        Else
            vlannameexist = False
        End If
        reader.Close()
        Return vlannameexist
    End Function
    ''' <summary>
    ''' Checks whether any VLAN row on the current device uses this logical interface number.
    ''' idvalue is concatenated into the SQL as a number.
    ''' </summary>
    Private Function checkforlogicaintnumber(ByVal idvalue) As Boolean
        Dim logicalintnumberexist As Boolean
        Dim devnumber As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader()
        dr.Read()
        devnumber = dr("dev_num")
        dr.Close()
        cmd = New OleDbCommand("select * from vlan_details_temp where logical_interface_number=" & idvalue & " and dev_ref=" & devnumber, Connection)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            logicalintnumberexist = True
        Else
            logicalintnumberexist = False
        End If
        dr.Close()
        Return logicalintnumberexist
    End Function
#End Region
    ''' <summary>
    ''' In mode "cm", input with more than two space-separated tokens shows a message and returns
    ''' False before any file is touched.
    ''' </summary>
    Public Function statementpath_check(ByVal cmd_typed As String) As Boolean
        Dim cmd_match As Boolean
        Dim cmd_replaced As String
        Dim cmd_tokens() As String, typed_split() As String
        Dim replaced_cmd As String
        Dim typed_split1() As String
        Dim identify_value As String = ""
        Dim last_element As String
        Dim cmd_typedObfus As String
        Dim file_number_r, file_number_w As Integer
        file_number_w = FreeFile()
        Dim bufferfilecontent As String = ""
        If mode = "cm" Then
            Dim cmd_typed_tokens() As String
            cmd_typed_tokens = Split(cmd_typed, " ")
            If UBound(cmd_typed_tokens) > 1 Then
                MsgBox("You must have full version to run this Command")
                Exit Function
            End If
        End If
        ' Opening config_stmt.txt for output and closing it at once leaves it empty for this
        ' command.
        FileOpen(file_number_w, App_path() & "\config_stmt.txt", OpenMode.Output)
        FileClose(file_number_w)
        ReDim cmds_show(0)
        cmds_show(0) = ""
        file_number_r = FreeFile()
        ' Copies jconfig_tmp.jcf line by line into jconfig_buf.jcf. That snapshot is what
        ' procto_readwrite_totextfile1 restores when the command is rejected.
        FileOpen(file_number_r, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        file_number_w = FreeFile()
        FileOpen(file_number_w, App_path() & "\jconfig_buf.jcf", OpenMode.Output)
        Do While Not EOF(file_number_r)
            bufferfilecontent = LineInput(file_number_r)
            PrintLine(file_number_w, bufferfilecontent)
        Loop

        FileClose(file_number_r)
        FileClose(file_number_w)
        cmd_response = ""
        Dim interator As Integer
        ' Clears the ten-slot shared parse arrays so nothing from the previous command leaks into
        ' this parse.
        For interator = 0 To 9
            commands(interator) = ""
        Next
        For interator = 0 To 9
            cmdindex(interator) = 0
        Next
        For interator = 0 To 9
            cmd_smae_hier(interator) = False
        Next
        For interator = 0 To 9
            blnLeafStmt(interator) = False
        Next
        cmd_typed = Replace(cmd_typed, "'", "''")

        ' In mode "om" the command is prefixed with "omcmd ", so its first token selects the
        ' operational command set.
        If mode = "om" Then
            cmd_typed = "omcmd " & cmd_typed
        End If
        cmd_replaced = cmd_typed
        cmd_typedObfus = cmd_typed

        ' PoE commands on the listed device categories are rejected with a message, and the
        ' function returns False before tokenizing.
        If InStr(cmd_typedObfus, "poe") > 0 Then
            If device_cat = "EX2200-24T-4G" Or device_cat = "EX8200-48T" Or device_cat = "EX8200-48T-ES" Or device_cat = "EX8200-48F" Or device_cat = "EX8200-48F-ES" Or device_cat = "EX8200-48PL" Or device_cat = "EX8200-48TL" Then
                cmd_status = "POE command is not supported for this device"
                Exit Function
            End If
        End If

        ' Spaces inside the first bracketed list become "SPACE" so the list stays one token. For
        ' example, "set a [x y]" becomes "set a xSPACEy". If there is no closing bracket, both
        ' bracket characters are simply removed.
        If InStr(cmd_replaced, "[") Then
            typed_split = Split(cmd_typed, "[")
            If InStr(cmd_replaced, "]") Then
                typed_split1 = Split(typed_split(1), "]")
                replaced_cmd = Replace(typed_split1(0), " ", "SPACE")
                cmd_replaced = typed_split(0) & replaced_cmd & " " & typed_split1(1)
                cmd_replaced = RTrim(cmd_replaced)
            Else
                cmd_replaced = Replace(cmd_replaced, "[", "")
                cmd_replaced = Replace(cmd_replaced, "]", "")
            End If
            cmd_tokens = Split(cmd_replaced, " ")
            ' The shared cmd_typed_split receives the same tokens for use by other routines.
            cmd_typed_split = Split(cmd_replaced, " ")
        Else
            cmd_tokens = Split(cmd_typed, " ")
            cmd_typed_split = Split(cmd_typed, " ")
        End If

        ' An empty cmd_status afterwards signals success. The last token then goes to
        ' procto_checkthecomandtyped, and any other outcome restores the working config from the
        ' buffer.
        statementpathcheck = check_commandinfirstlevel()
        If cmd_status = "" Then
            cmd_match = True
            statementpathcheck = True
            last_element = cmd_tokens(UBound(cmd_tokens))
            procto_checkthecomandtyped(last_element)
        ElseIf cmd_status <> "Incomplete Command" Then
            procto_readwrite_totextfile1()
        Else
            procto_readwrite_totextfile1()
        End If
        ' A successful show command is rebuilt from commands() up to the first empty slot, for
        ' example "show vlans", and passed to show_cmd.
        If commands(0) = "show" And cmd_status = "" Then
            Dim z As Integer
            identify_value = commands(0)
            For z = 1 To 9
                If commands(z) = "" Then
                    Exit For
                Else
                    identify_value = identify_value & " " & commands(z)
                End If
            Next
            show_cmd(identify_value)
        End If
        ' When the shared configured flag is set, the current config is regenerated and the flag
        ' is cleared so this happens only once.
        If cmd_match = True And configured = True Then
            create_current_config()
            configured = False
        End If
        ' Only the success branch sets cmd_match, so every rejected or early-exited command
        ' returns False.
        Return cmd_match
    End Function
    ''' <summary>
    ''' Restores the working config after a rejected command. It reads jconfig_buf.jcf and
    ''' overwrites jconfig_tmp.jcf and jconfig_tmp1.jcf, but only files that already exist.
    ''' </summary>
    Private Sub procto_readwrite_totextfile1()
        Dim asd As String
        Dim strcontent As String = ""
        asd = App_path() & "\jconfig_buf.jcf"
        If File.Exists(asd) Then
            Dim numbuff As New StreamReader(asd)
            ' Each line is re-terminated with CRLF. If the buffer file is missing, strcontent
            ' stays empty and the targets are overwritten with nothing.
            Do While Not numbuff.Peek = -1
                strcontent = strcontent & numbuff.ReadLine & vbCrLf
            Loop
            numbuff.Close()
        End If
        Dim filename As String = App_path() & "\jconfig_tmp.jcf"
        If File.Exists(filename) Then
            Dim objWriter As New System.IO.StreamWriter(filename)
            objWriter.Write(strcontent)
            objWriter.Close()
        End If
        Dim filename1 As String = App_path() & "\jconfig_tmp1.jcf"
        If File.Exists(filename1) Then
            Dim objWriter As New System.IO.StreamWriter(filename1)
            objWriter.Write(strcontent)
            objWriter.Close()
        End If
    End Sub
End Module
