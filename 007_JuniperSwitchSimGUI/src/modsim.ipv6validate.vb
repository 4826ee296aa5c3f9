' Validates operands typed into the simulated switch CLI and loads saved configurations. Name, NAT
' pool, BGP neighbour and router-id checks query the OleDb temp tables through the shared
' Connection, and each reader is closed before the next command. IPv6 checks split
' "address/prefix" text, validate the hex groups and expand them to four-digit zero-padded groups.
' The expanded address is left in shared strentaddr or stripvaddr and the prefix length in prflen.
' Failures append text to the shared cmd_status. Option Strict Off allows the untyped parameters
' and the implicit conversions from reader values and strings.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Partial Module modsim
    ''' <summary>
    ''' Returns True when the value is 1 to 255 ASCII letters or digits. For a NAT pool-name operand
    ''' the result is instead decided only by whether the pool exists in the database.
    ''' </summary>
    Private Function check_hostname_format1(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim i As Integer
        Dim strv, strval As String
        Dim ival As Integer
        Dim hexentry As Boolean
        Dim ret_status As Boolean
        hexentry = False
        strv = identifier_value
        ' Consumes a copy of the value one character at a time from the left and stops at the
        ' first character that fails. On an empty value the loop never runs, so hexentry stays
        ' False.
        For i = 1 To Len(identifier_value)
            strval = Microsoft.VisualBasic.Left(strv, 1)
            ival = Asc(strval)
            ' These are the ASCII ranges for 0-9, A-Z and a-z, so "pool-1" stops at the hyphen and
            ' fails.
            If (ival >= 48 And ival <= 57) Or (ival >= 65 And ival <= 90) Or (ival >= 97 And ival <= 122) Then
                hexentry = True
            Else
                hexentry = False
                Exit For
            End If
            strv = Microsoft.VisualBasic.Right(strv, Len(strv) - 1)
        Next
        ret_status = False
        If Len(identifier_value) > 0 And Len(identifier_value) <= 255 And hexentry = True Then
            ret_status = True
        End If
        ' Word index 8 of the module-level commands array selects the NAT kind. This check
        ' replaces the format result, so an existing pool passes whatever its characters, and a
        ' well-formed name with no table row fails.
        If identifier = "<pool_name>" And (commands(8) = "source-nat" Or commands(8) = "destination-nat") Then
            If check_poolnameexists(identifier_value) = True Then
                ret_status = True
            Else
                ret_status = False
                ' Appends, so this text follows whatever cmd_status already holds.
                cmd_status = cmd_status + " Nat pool is not configured"
            End If
        End If
        check_hostname_format1 = ret_status
    End Function
    ''' <summary>
    ''' Looks the pool up in the source or destination NAT temp table chosen by word 8 of commands.
    ''' Returns True on the first row whose first column equals the value exactly.
    ''' </summary>
    Private Function check_poolnameexists(ByVal identifier_value As String) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim int_name As String
        Dim ret_status As Boolean
        Dim table_name As String = ""
        If commands(8) = "source-nat" Then
            table_name = "sourcenatpool_temp"
        ElseIf commands(8) = "destination-nat" Then
            table_name = "destnatpool_temp"
        End If
        ' The table name is concatenated because it cannot be a parameter. The pool name goes in
        ' as a positional ? parameter, so quotes in it do not alter the SQL.
        cmd = New OleDb.OleDbCommand("select * from " + table_name + " where pool_name=?", Connection)
        cmd.Parameters.AddWithValue("@pool_name", If(identifier_value, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            ' Rows are checked again in code with VB string equality, and the loop ends at the
            ' first match.
            Do While dr.Read
                int_name = dr(0)
                If int_name = identifier_value Then
                    ret_status = True
                    Exit Do
                End If
            Loop
        End If
        ' Closing the reader frees the shared Connection for the next command issued on it.
        dr.Close()
        check_poolnameexists = ret_status
    End Function
    ''' <summary>
    ''' Returns True when the current device has an IPV6_Info_temp row whose next_hopip equals the
    ''' peer address after formatipv6add. Otherwise it appends a message to cmd_status.
    ''' </summary>
    Private Function condfor_bgpipaddressexists(ByVal peer_ip As String) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim ref_val As Integer
        Dim ret_status As Boolean
        '*********** find ref ************
        cmd = New OleDb.OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader
        ' Requires a dev_names row matching system_device, because dr(0) is read without checking
        ' what Read returned.
        dr.Read()
        ref_val = dr(0)
        dr.Close()
        ' The typed peer address is passed through formatipv6add before the lookup, so the stored
        ' next_hopip must be in the form it produces.
        peer_ip = formatipv6add(peer_ip)
        ' The device number is an Integer and is concatenated as text, while the address is a
        ' parameter. Any returned row counts as a match.
        cmd = New OleDb.OleDbCommand("SELECT int_name from IPV6_Info_temp where ref=" + CStr(ref_val) + " and next_hopip=?", Connection)
        cmd.Parameters.AddWithValue("@next_hopip", If(peer_ip, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            ret_status = True
        Else
            ret_status = False
            cmd_status = cmd_status + " or neighbor ip address is not configured"
        End If
        dr.Close()
        condfor_bgpipaddressexists = ret_status
    End Function
    ''' <summary>
    ''' Accepts only "address/length" with no trailing word. For example, "2001:db8::1/64" splits
    ''' into "2001:db8::1" and "64", validateipv6address1 expands it to eight groups, and the result
    ''' is True. "…/64 eui-64" and text without "/" both give False.
    ''' </summary>
    Private Function validate_ipv6_destinationprefix(ByVal strv As String) As Boolean
        Dim retstatus As Boolean
        Dim stem_values(), stem_values1() As String
        retstatus = False
        stem_values = Split(strv, "/")
        If UBound(stem_values) > 0 Then
            stem_values1 = Split(stem_values(1), " ")
            If UBound(stem_values1) > 0 Then
                retstatus = False
            Else
                ' The expanded address is also kept in the shared stripvaddr, which each call
                ' overwrites.
                stripvaddr = validateipv6address1(stem_values(0), stem_values(1))
                If stripvaddr <> "" Then
                    retstatus = True
                End If
            End If
        End If
        validate_ipv6_destinationprefix = retstatus
    End Function
    ''' <summary>
    ''' Delegates the next-hop check to validateipv6forpingcmd and returns its result unchanged.
    ''' </summary>
    Private Function validate_ipv6_nexthopaddress(ByVal cmndvalue As String) As Boolean
        Dim retstatus As Boolean
        retstatus = validateipv6forpingcmd(cmndvalue)
        validate_ipv6_nexthopaddress = retstatus
    End Function
    ''' <summary>
    ''' Routes "address/length word" (the EUI-64 form) to validateipv6address and plain
    ''' "address/length" to validateipv6address1, leaving the result in stripvaddr. Text without "/"
    ''' leaves stripvaddr unchanged.
    ''' </summary>
    Private Sub validate_ipv6addresses(ByVal cmndvalue As String)
        Dim stem_values(), stem_values1() As String
        stem_values = Split(cmndvalue, "/")
        If UBound(stem_values) > 0 Then
            stem_values1 = Split(stem_values(1), " ")
            If UBound(stem_values1) > 0 Then
                stripvaddr = validateipv6address(stem_values(0), stem_values(1))
            Else
                stripvaddr = validateipv6address1(stem_values(0), stem_values(1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like validate_ipv6addresses but skips the EUI-64 form, so stripvaddr only changes for plain
    ''' "address/length" input.
    ''' </summary>
    Private Sub validate_prefixlength(ByVal cmndvalue As String)
        Dim stem_values(), stem_values1() As String
        stem_values = Split(cmndvalue, "/")
        If UBound(stem_values) > 0 Then
            stem_values1 = Split(stem_values(1), " ")
            If UBound(stem_values1) > 0 Then
                Exit Sub
            Else
                stripvaddr = validateipv6address1(stem_values(0), stem_values(1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates an EUI-64 prefix such as "2001:db8::" with "64 eui-64" and returns its first 64
    ''' bits as four zero-padded groups. Returns "" when the groups fail the checks.
    ''' </summary>
    Private Function validateipv6address(ByVal strvalue, ByVal strvalue1) As String
        Dim seg_pos As Integer
        Dim slen As String
        Dim stem_values() As String
        Dim i, j, ivalues As Integer
        Dim segvalue As String
        Dim combineHexvalue As String = ""
        Dim retvlaue As Boolean
        Dim stem_values1() As String
        Dim firstdigit As String = ""
        retvlaue = False
        stem_values1 = Split(strvalue1, " ")
        ' Without two words, a numeric first word, the word EUI-64 in any case, a length of
        ' exactly 64 and a "::" in the address, nothing is assigned and the function returns
        ' Nothing. VB's = and <> treat Nothing like "".
        If UBound(stem_values1) > 0 Then
            If IsNumeric(stem_values1(0)) Then
                prflen = stem_values1(0)
                If UCase(stem_values1(1)) = "EUI-64" And prflen = 64 Then
                    ' InStrRev only confirms that "::" is present. The next line always drops the
                    ' last two characters, so the check assumes the "::" ends the address, as in
                    ' "2001:db8::" becoming "2001:db8".
                    seg_pos = InStrRev(strvalue, "::")
                    If seg_pos > 0 Then
                        slen = Mid(strvalue, 1, Len(strvalue) - 2)
                        stem_values = Split(slen, ":")
                        ' Two to four groups are handled here, and a single group is handled in
                        ' the ElseIf.
                        If UBound(stem_values) > 0 And UBound(stem_values) < 4 Then
                            ivalues = Len(stem_values(0))
                            firstdigit = Microsoft.VisualBasic.Left(stem_values(0), 1)
                            ' The first group must be exactly four characters and start with 2-9
                            ' or a-e in either case.
                            retvlaue = firstdigit Like "[2-9 a-e A-E]"
                            If retvlaue = True And ivalues = 4 Then
                                For j = 0 To UBound(stem_values)
                                    segvalue = stem_values(j)
                                    seg_pos = Len(segvalue)
                                    If seg_pos > 0 And seg_pos <= 4 Then
                                        ' Peels characters from the left and stops at the first
                                        ' non-hex one. The False left in retvlaue then makes the
                                        ' Else below leave the group loop.
                                        For i = 1 To seg_pos
                                            firstdigit = Microsoft.VisualBasic.Left(segvalue, 1)
                                            retvlaue = firstdigit Like "[a-f 0-9 A-F]"
                                            If retvlaue = True Then
                                                segvalue = Microsoft.VisualBasic.Right(segvalue, Len(segvalue) - 1)
                                            Else
                                                Exit For
                                            End If
                                        Next i
                                    Else
                                        retvlaue = False
                                        Exit For
                                    End If
                                    If retvlaue = True Then
                                        segvalue = stem_values(j)
                                        ' Each group is left-padded to four digits, so "db8"
                                        ' becomes "0db8", followed by a colon.
                                        If Len(segvalue) > 0 And Len(segvalue) = 3 Then
                                            segvalue = "0" & segvalue
                                            combineHexvalue = combineHexvalue & segvalue & ":"
                                        ElseIf Len(segvalue) > 0 And Len(segvalue) = 2 Then
                                            segvalue = "00" & segvalue
                                            combineHexvalue = combineHexvalue & segvalue & ":"
                                        ElseIf Len(segvalue) > 0 And Len(segvalue) = 1 Then
                                            segvalue = "000" & segvalue
                                            combineHexvalue = combineHexvalue & segvalue & ":"
                                        ElseIf Len(segvalue) > 0 And Len(segvalue) = 4 Then
                                            combineHexvalue = combineHexvalue & segvalue & ":"
                                        End If
                                    Else
                                        Exit For
                                    End If
                                Next j
                            End If
                        ElseIf UBound(stem_values) = 0 Then
                            ivalues = Len(slen)
                            firstdigit = Microsoft.VisualBasic.Left(slen, 1)
                            retvlaue = firstdigit Like "[2-9 a-e A-E]"
                            If retvlaue = True And ivalues = 4 Then
                                segvalue = slen
                                seg_pos = Len(segvalue)
                                If seg_pos > 0 And seg_pos <= 4 Then
                                    For i = 1 To seg_pos
                                        firstdigit = Microsoft.VisualBasic.Left(segvalue, 1)
                                        retvlaue = firstdigit Like "[a-f 0-9 A-F]"
                                        If retvlaue = True Then
                                            segvalue = Microsoft.VisualBasic.Right(segvalue, Len(segvalue) - 1)
                                        Else
                                            Exit For
                                        End If
                                    Next i
                                Else
                                    retvlaue = False
                                End If
                                If Len(slen) > 0 And Len(slen) = 3 Then
                                    slen = "0" & slen
                                    combineHexvalue = combineHexvalue & slen & ":"""
                                ElseIf Len(slen) > 0 And Len(slen) = 2 Then
                                    slen = "00" & slen
                                    combineHexvalue = combineHexvalue & slen & ":"
                                ElseIf Len(slen) > 0 And Len(slen) = 1 Then
                                    slen = "000" & slen
                                    combineHexvalue = combineHexvalue & slen & ":"
                                ElseIf Len(slen) > 0 And Len(slen) = 4 Then
                                    combineHexvalue = combineHexvalue & slen & ":"
                                End If
                            Else
                                retvlaue = False
                            End If
                        Else
                            retvlaue = False
                        End If
                        ' Drops the trailing colon and pads with zero groups by length. Length 4
                        ' is one group, 9 is two and 14 is three, so "2001:0db8" becomes
                        ' "2001:0db8:0000:0000". Four groups (length 19) are left as they are.
                        If retvlaue = True And combineHexvalue <> "" Then
                            combineHexvalue = VB.Left(combineHexvalue, Len(combineHexvalue) - 1)
                            If Len(combineHexvalue) > 0 And Len(combineHexvalue) = 9 Then
                                combineHexvalue = combineHexvalue & ":0000:0000"
                            ElseIf Len(combineHexvalue) > 0 And Len(combineHexvalue) = 4 Then
                                combineHexvalue = combineHexvalue & ":0000:0000:0000"
                            ElseIf Len(combineHexvalue) > 0 And Len(combineHexvalue) = 14 Then
                                combineHexvalue = combineHexvalue & ":0000"
                            End If
                            validateipv6address = combineHexvalue
                            ' On success the result is also stored in the shared strentaddr. On
                            ' failure strentaddr keeps its previous value.
                            strentaddr = combineHexvalue
                        Else
                            combineHexvalue = ""
                            validateipv6address = combineHexvalue
                        End If
                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Validates an IPv6 address with a prefix length from 64 to 127 and returns it as eight
    ''' zero-padded groups. Returns "" when it fails, and always copies the result to strentaddr.
    ''' </summary>
    Private Function validateipv6address1(ByVal strv As String, ByVal strv1 As String) As String
        Dim seg_pos As Integer
        Dim stem_values() As String
        Dim i, j, ivalues As Integer
        Dim segvalue, firstdigit, pass As String
        Dim combineHexvalue As String = ""
        Dim retvlaue As Boolean
        Dim count As Integer
        Dim combineHexvalue1 As String = ""
        Dim combinestr As String = ""
        Dim combinestr1 As String = ""
        Dim steminput() As String
        Dim cnt1 As Integer
        pass = strv
        ' Counts "::" occurrences in cnt1. Each pass searches only the text after the previous
        ' match, so with exactly one "::" count is its position in strv; "2001:db8::1" gives count
        ' 9 and cnt1 1.
        Do While InStr(1, pass, "::") <> 0
            count = InStr(1, pass, "::", CompareMethod.Text)
            pass = Mid(pass, count + 2)
            cnt1 = cnt1 + 1
        Loop
        ' A non-numeric length or one outside 64..127 leaves combineHexvalue empty, so the
        ' function returns "".
        If IsNumeric(strv1) Then
            prflen = strv1
            If prflen >= 64 And prflen < 128 Then
                ' The compressed path needs exactly one "::" with at least four characters before
                ' it and total length over 6. Anything else must be the full eight-group form, so
                ' "db8::1" ends up rejected.
                If count > 4 And Len(strv) > 6 And cnt1 = 1 Then
                    steminput = Split(strv, "::")
                    If steminput(1) <> "" Then
                        ' The halves are rejoined with a single colon so the hex check sees every
                        ' written group. The right half is empty when "::" ends the text.
                        strv = steminput(0) & ":" & steminput(1)
                    Else
                        strv = steminput(0)
                    End If
                    stem_values = Split(strv, ":")
                    ' Between two and seven written groups are allowed, leaving at least one group
                    ' for the "::" to stand for.
                    If UBound(stem_values) > 0 And UBound(stem_values) <= 6 Then
                        retvlaue = checkforipv6_hexenry(strv)
                        If retvlaue = True Then
                            ' Each half is padded separately. A padded string of n groups is 5n-1
                            ' characters long, which is how the filler below is chosen.
                            combinestr = insertzeros(steminput(0))
                            If steminput(1) <> "" Then
                                combinestr1 = insertzeros(steminput(1))
                            End If
                            If combinestr1 <> "" Then
                                strv = combinestr & ":" & combinestr1
                            Else
                                strv = combinestr
                            End If
                            ' The filler supplies 8-n zero groups. For example, "2001:0db8:0001"
                            ' is 14 characters, which is three groups, so five zero groups are
                            ' inserted.
                            If Len(strv) = 9 Then
                                combineHexvalue1 = ":0000:0000:0000:0000:0000:0000:"
                            ElseIf Len(strv) = 14 Then
                                combineHexvalue1 = ":0000:0000:0000:0000:0000:"
                            ElseIf Len(strv) = 19 Then
                                combineHexvalue1 = ":0000:0000:0000:0000:"
                            ElseIf Len(strv) = 24 Then
                                combineHexvalue1 = ":0000:0000:0000:"
                            ElseIf Len(strv) = 34 Then
                                combineHexvalue1 = ":0000:"
                            ElseIf Len(strv) = 29 Then
                                combineHexvalue1 = ":0000:0000:"
                            End If
                            ' "2001:db8::1" becomes "2001:0db8:0000:0000:0000:0000:0000:0001".
                            ' With no right half, the filler's trailing colon is cut off instead.
                            If combinestr1 <> "" Then
                                combineHexvalue = combinestr & combineHexvalue1 & combinestr1
                            Else
                                combineHexvalue = combinestr & combineHexvalue1
                                combineHexvalue = VB.Left(combineHexvalue, Len(combineHexvalue) - 1)
                            End If
                        Else
                            retvlaue = False
                            combineHexvalue = ""
                        End If
                    Else
                        combineHexvalue = ""
                        retvlaue = False
                    End If
                Else
                    ' The full form needs exactly eight groups, and the first must be four
                    ' characters starting with 2-9 or a-e.
                    stem_values = Split(strv, ":")
                    If UBound(stem_values) > 0 And UBound(stem_values) = 7 Then
                        ivalues = Len(stem_values(0))
                        firstdigit = Microsoft.VisualBasic.Left(stem_values(0), 1)
                        retvlaue = firstdigit Like "[2-9 a-e A-E]"
                        If retvlaue = True And ivalues = 4 Then
                            For j = 0 To UBound(stem_values)
                                segvalue = stem_values(j)
                                seg_pos = Len(segvalue)
                                If seg_pos > 0 And seg_pos <= 4 Then
                                    For i = 1 To seg_pos
                                        firstdigit = Microsoft.VisualBasic.Left(segvalue, 1)
                                        retvlaue = firstdigit Like "[a-f 0-9 A-F]"
                                        If retvlaue = True Then
                                            segvalue = Microsoft.VisualBasic.Right(segvalue, Len(segvalue) - 1)
                                        Else
                                            Exit For
                                        End If
                                    Next i
                                Else
                                    retvlaue = False
                                    ' An empty or over-long group clears the result so that the
                                    ' function returns "".
                                    combineHexvalue = ""
                                    Exit For
                                End If
                                If retvlaue = True Then
                                    segvalue = stem_values(j)
                                    If Len(segvalue) > 0 And Len(segvalue) = 3 Then
                                        segvalue = "0" & segvalue
                                        combineHexvalue = combineHexvalue & segvalue & ":"
                                    ElseIf Len(segvalue) > 0 And Len(segvalue) = 2 Then
                                        segvalue = "00" & segvalue
                                        combineHexvalue = combineHexvalue & segvalue & ":"
                                    ElseIf Len(segvalue) > 0 And Len(segvalue) = 1 Then
                                        segvalue = "000" & segvalue
                                        combineHexvalue = combineHexvalue & segvalue & ":"
                                    ElseIf Len(segvalue) > 0 And Len(segvalue) = 4 Then
                                        combineHexvalue = combineHexvalue & segvalue & ":"
                                    End If
                                Else
                                    combineHexvalue = ""
                                    Exit For
                                End If
                            Next j
                            If combineHexvalue <> "" Then
                                combineHexvalue = Microsoft.VisualBasic.Left(combineHexvalue, Len(combineHexvalue) - 1)
                            End If
                        End If
                    Else
                        retvlaue = False
                        combineHexvalue = ""
                    End If
                End If
            End If
        End If
        ' strentaddr is overwritten even with "", unlike validateipv6address, which sets it only
        ' on success.
        strentaddr = combineHexvalue
        validateipv6address1 = combineHexvalue
    End Function
    ''' <summary>
    ''' Returns True when the text has at least two colon-separated groups, starts with 2-9 or a-e
    ''' in either case, and every group is 1 to 4 hex digits. A single group returns False because
    ''' retvalue keeps its default. The first group's length is not fixed here.
    ''' </summary>
    Private Function checkforipv6_hexenry(ByVal stripv) As Boolean
        Dim firstdigit, segvalue As String
        Dim stem_values() As String
        Dim j, i, seg_pos As Integer
        Dim retvalue As Boolean
        stem_values = Split(stripv, ":")
        If UBound(stem_values) > 0 Then
            firstdigit = Microsoft.VisualBasic.Left(stem_values(0), 1)
            retvalue = firstdigit Like "[2-9 a-e A-E]"
            If retvalue = True Then
                For j = 0 To UBound(stem_values)
                    segvalue = stem_values(j)
                    seg_pos = Len(segvalue)
                    If seg_pos > 0 And seg_pos <= 4 Then
                        For i = 1 To seg_pos
                            firstdigit = Microsoft.VisualBasic.Left(segvalue, 1)
                            retvalue = firstdigit Like "[0-9 a-f A-F]"
                            If retvalue = True Then
                                segvalue = Microsoft.VisualBasic.Right(segvalue, Len(segvalue) - 1)
                            Else
                                Exit For
                            End If
                        Next i
                    Else
                        retvalue = False
                        Exit For
                    End If
                    ' Stops at the first failing group so that its False is what the function
                    ' returns.
                    If retvalue = False Then
                        Exit For
                    End If
                Next j
            Else
                retvalue = False
            End If
        End If
        If retvalue = True Then
            checkforipv6_hexenry = True
        Else
            checkforipv6_hexenry = False
        End If
    End Function
    ''' <summary>
    ''' Left-pads each colon-separated group to four digits and rejoins them, so "2001:db8" gives
    ''' "2001:0db8" and "1" gives "0001". Groups that are empty or longer than four are dropped. The
    ''' caller passes only halves that already passed checkforipv6_hexenry.
    ''' </summary>
    Private Function insertzeros(ByVal str1 As String) As String
        Dim steminput() As String
        Dim i As Integer
        Dim strval As String
        Dim valid As String = ""
        steminput = Split(str1, ":")
        If UBound(steminput) > 0 Then
            For i = 0 To UBound(steminput)
                strval = steminput(i)
                If Len(strval) > 0 And Len(strval) = 3 Then
                    strval = "0" & strval
                    valid = valid & strval & ":"
                ElseIf Len(strval) > 0 And Len(strval) = 2 Then
                    strval = "00" & strval
                    valid = valid & strval & ":"
                ElseIf Len(strval) > 0 And Len(strval) = 1 Then
                    strval = "000" & strval
                    valid = valid & strval & ":"
                ElseIf Len(strval) > 0 And Len(strval) = 4 Then
                    valid = valid & strval & ":"
                End If
            Next i
        Else
            strval = str1
            If Len(strval) > 0 And Len(strval) = 3 Then
                strval = "0" & strval
                valid = strval & ":"
            ElseIf Len(strval) > 0 And Len(strval) = 2 Then
                strval = "00" & strval
                valid = strval & ":"
            ElseIf Len(strval) > 0 And Len(strval) = 1 Then
                strval = "000" & strval
                valid = strval & ":"
            ElseIf Len(strval) > 0 And Len(strval) = 4 Then
                valid = strval & ":"
            End If
        End If
        ' Removes the colon left after the last group.
        valid = VB.Left(valid, Len(valid) - 1)
        insertzeros = valid
    End Function
    ''' <summary>
    ''' Accepts the router id only if it equals the numerically lowest IPv4 interface address of the
    ''' current device that holds it. Otherwise it appends "/router-id is not found" to cmd_status.
    ''' </summary>
    Private Function localrouterid_checking(ByVal identifier As String, ByVal identifier_value As String) As Boolean
        Dim ret_status As Boolean = False
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim ipaddress As String = ""
        ' Lists the non-UA interface addresses of system_device whose dev_num is the one owning
        ' the typed address. The first row seeds ipaddress as the starting minimum.
        cmd = New OleDb.OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmd.Parameters.AddWithValue("@interface_ip", If(identifier_value, ""))
        dr = cmd.ExecuteReader
        If dr.HasRows = True Then
            dr.Read()
            ipaddress = dr("interface_ip")
        End If
        dr.Close()
        'retrieve ipaddress from interface_details_temp table
        cmd = New OleDb.OleDbCommand("SELECT interface_details_temp.interface_ip FROM interface_details_temp INNER JOIN dev_names ON interface_details_temp.dev_num = dev_names.dev_num where interface_details_temp.interface_ip <> 'UA' and dev_names.dev_name = ? and interface_details_temp.dev_num = (SELECT dev_num FROM interface_details_temp where interface_ip = ? )", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        cmd.Parameters.AddWithValue("@interface_ip", If(identifier_value, ""))
        dr = cmd.ExecuteReader
        ' The same query is run again and every row is compared with the current minimum.
        While (dr.Read())
            Dim stemvalue1, stemvalue2 As String
            Dim stepipadd1() As String = Split(ipaddress, ".")
            Dim stepipadd2() As String = Split(dr("interface_ip"), ".")
            ' Only addresses with exactly four dotted parts are compared, and other rows are
            ' skipped.
            If (UBound(stepipadd1) = 3 And UBound(stepipadd2) = 3) Then
                stemvalue1 = stepipadd1(0).PadLeft(3, "0"c)
                stemvalue2 = stepipadd2(0).PadLeft(3, "0"c)
                For y As Integer = 1 To 3
                    stemvalue1 = stemvalue1 + stepipadd1(y).PadLeft(3, "0"c)
                    stemvalue2 = stemvalue2 + stepipadd2(y).PadLeft(3, "0"c)
                Next y
                If stemvalue2 < stemvalue1 Then
                    ipaddress = dr("interface_ip")
                End If
            End If
        End While
        dr.Close()
        ' With no rows ipaddress stays "", so any non-empty id fails.
        If ipaddress = identifier_value Then
            ret_status = True
        Else
            cmd_status = cmd_status + "/router-id is not found"
        End If
        localrouterid_checking = ret_status
    End Function
    ''' <summary>
    ''' Handles "load override &lt;name&gt;" at the [edit] level. It copies config\&lt;name&gt;.jcf
    ''' line by line into jconfig_tmp.jcf and jconfig_tmp1.jcf under App_path and sets the
    ''' config_modified and config_load flags.
    ''' </summary>
    Public Sub load_check(ByVal cmd_typed As String)
        Dim Inputline, configfilename As String
        If cmd_banner <> "[edit]" Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        ' This local array hides the module-level commands used by the NAT checks, so splitting
        ' here leaves them unchanged.
        Dim commands() As String
        commands = Split(cmd_typed)
        ' Split with no delimiter breaks on spaces, and exactly three words are required.
        If UBound(commands) <> 2 Then
            cmd_status = "Command not found"
            Exit Sub
        End If
        ' The second word passes when it is a substring of "override", so "over" and "ride" are
        ' accepted. The first word is not examined here.
        If InStr("override", commands(1)) = 0 Then
            cmd_status = "Command not found"
            Exit Sub
        Else
            configfilename = commands(2)
        End If
        Try
            ' FreeFile returns the lowest unused number, so it is called right before each
            ' FileOpen. Calling it twice before opening would return the same number twice.
            Dim Filenum As Integer = FreeFile()
            FileOpen(Filenum, App_path() & "\config\" & configfilename & ".jcf", OpenMode.Input)
            Dim Filenum1 As Integer = FreeFile()
            ' OpenMode.Output creates or overwrites the file, so both temp files end up as
            ' identical copies of the source.
            FileOpen(Filenum1, App_path() & "\" & "jconfig_tmp.jcf", OpenMode.Output)
            Dim Filenum11 As Integer = FreeFile()
            FileOpen(Filenum11, App_path() & "\" & "jconfig_tmp1.jcf", OpenMode.Output)
            ' Set once all three files are open, before any line is copied.
            config_modified = True
            Do While Not EOF(Filenum)
                Inputline = LineInput(Filenum)
                PrintLine(Filenum1, Inputline)
                PrintLine(Filenum11, Inputline)
            Loop
            cmd_status = "load complete"
            config_load = True
            FileClose(Filenum)
            FileClose(Filenum1)
            FileClose(Filenum11)
        Catch ex As Exception
            cmd_status = "File not found"
        End Try
    End Sub
End Module
