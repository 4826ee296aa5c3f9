' Simulates NAT lookups, access-list filtering and the traceroute command by querying the shared
' OLE DB Connection. Numbered standard lists (1 to 99), extended lists (100 to 199) and named
' lists are found from an interface address and evaluated first-match against the module-level
' source_ip. ip_wildmask_check and ip_wildmask_check1 do the bitwise wildcard comparison for them.
' The NAT helpers map inside-local addresses to pools and collect outside interface addresses into
' a growable array whose last slot is kept empty for the next append. Several helpers open a
' second command and reader while an outer reader on the same Connection is still open.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports System.Math
Partial Module modswitchsim

    ''' <summary>
    ''' Finds the first NAT pool on the device whose permit entries cover inside_local. It returns
    ''' that pool's global address, mask, protocol, a True/False match flag and group, joined with
    ''' '#'.
    ''' </summary>
    Private Function in_local_check(ByVal dev_id As Integer, ByVal inside_local As String) As String
        Dim command As OleDbCommand
        Dim reader, readerE As OleDbDataReader
        Dim acl_num As Integer
        Dim insideglobal As String = ""
        Dim inlocalrprot As String = ""
        Dim innetworkmask As String = ""
        Dim group As String = ""
        Dim ipmatch As Boolean
        Dim aclip As String
        Dim aclmask As String
        Dim ip_arr() As String
        Dim mask_arr() As String
        Dim octet0 As Boolean
        Dim octet1 As Boolean
        Dim octet2 As Boolean
        Dim octet3 As Boolean
        Dim acl_entry_arr() As String
        Dim accessentryfound As Boolean = False

        ' inside_local must split into four parts, or the octet comparisons below index past the
        ' array.
        acl_entry_arr = Split(inside_local, ".")

        ' Pools whose beginning global address is 'UA' are skipped. Columns are read by position:
        ' 1 is the global address, 2 the mask, 3 the group, 4 the list number and 5 the protocol.
        command = New OleDbCommand("SELECT * FROM nat_pool where dev_ref = " & dev_id & " and beg_in_global <> 'UA' ", Connection)
        reader = command.ExecuteReader
        While reader.Read
            acl_num = reader.Item(4)
            insideglobal = reader.Item(1)
            inlocalrprot = reader.Item(5)
            innetworkmask = reader.Item(2)
            group = reader.Item(3)

            ' Only permit entries (deny = 0) with the pool's list number on the same device are
            ' tested.
            command = New OleDbCommand("SELECT ip,wildcard_mask FROM access_list where ref_devce = " & dev_id & " and deny = 0 and accesslist_num = " & acl_num & " ", Connection)
            readerE = command.ExecuteReader
            While readerE.Read
                aclip = readerE.Item(0)
                aclmask = readerE.Item(1)
                ip_arr = Split(aclip, ".")
                mask_arr = Split(aclmask, ".")
                ' With Option Strict Off the octet text is converted to a number, so "0" and "00"
                ' both mark an octet that must match exactly. An octet with any nonzero wildcard
                ' is not compared at all.
                If mask_arr(0) = 0.0# Then
                    octet0 = True
                End If
                If mask_arr(1) = 0.0# Then
                    octet1 = True
                End If
                If mask_arr(2) = 0.0# Then
                    octet2 = True
                End If
                If mask_arr(3) = 0.0# Then
                    octet3 = True
                End If

                ipmatch = True
                For loo As Integer = 0 To 3
                    If octet0 Then
                        If acl_entry_arr(0) <> ip_arr(0) Then
                            ipmatch = False
                        End If
                    End If
                    If octet1 Then
                        If acl_entry_arr(1) <> ip_arr(1) Then
                            ipmatch = False
                        End If
                    End If
                    If octet2 Then
                        If acl_entry_arr(2) <> ip_arr(2) Then
                            ipmatch = False
                        End If
                    End If
                    If octet3 Then
                        If acl_entry_arr(3) <> ip_arr(3) Then
                            ipmatch = False
                        End If
                    End If
                Next

                If ipmatch Then
                    accessentryfound = True
                    Exit While
                End If
            End While
            readerE.Close()
            ' Leaving both loops on the first match keeps the pool fields from the matching row.
            ' Without a match they hold the values of the last pool row read.
            If accessentryfound Then
                Exit While
            End If
        End While
        reader.Close()
        ' The Boolean is concatenated as "True" or "False". With no pool rows, every text field is
        ' left at its initial value and the flag is False.
        Return insideglobal & "#" & innetworkmask & "#" & inlocalrprot & "#" & accessentryfound & "#" & group
    End Function
    ''' <summary>
    ''' Returns the dev_no of the first device row whose dev_name equals nat_device, or 0 when there
    ''' is none, because naddi is never assigned otherwise.
    ''' </summary>
    Private Function functoret_devidfrom_routerdevtable(ByVal nat_device As String) As Integer
        Dim naddi As Integer
        Dim command = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_no]  FROM " & SwitchDeviceTable & " where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        ' A Nothing name is replaced with an empty string so the positional parameter always has a
        ' value.
        command.Parameters.AddWithValue("?", If(nat_device, ""))
        Dim reader As OleDbDataReader
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            naddi = reader.Item(0)
        End If
        reader.Close()
        Return naddi
    End Function
    ''' <summary>
    ''' Reports whether any eth_iplist row for inside_local, through its first column, names an
    ''' interface address that nat_device marks as NAT inside. It stops at the first such interface
    ''' and returns False when there are no rows.
    ''' </summary>
    Private Function IsNatInsideInterface(ByVal inside_local As String, ByVal nat_device As String) As Boolean
        Dim command = New OleDbCommand("SELECT * FROM eth_iplist where eth_iplist.sub_ip = ? ", Connection)
        command.Parameters.AddWithValue("?", If(inside_local, ""))
        Dim reader, readerE As OleDbDataReader
        Dim intip As String

        Dim fet As Boolean = False

        reader = command.ExecuteReader
        fet = False
        While reader.Read
            intip = reader.Item(0)
            ' OLE DB binds '?' markers by position, so the parameters must be added in this order:
            ' device name first, then address.
            command = New OleDbCommand("SELECT [" & swiptbl & "].[ip]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[ip] = ? and [" & swiptbl & "].[nat_inside_int] =yes ", Connection)
            command.Parameters.AddWithValue("?", If(nat_device, ""))
            command.Parameters.AddWithValue("?", If(intip, ""))
            readerE = command.ExecuteReader
            If readerE.HasRows Then
                readerE.Read()
                fet = True
                ' The inner reader is closed before Exit While, because the Close after the If is
                ' skipped on this path.
                readerE.Close()
                Exit While
            End If
            readerE.Close()
        End While
        reader.Close()
        Return fet
    End Function
    ''' <summary>
    ''' Walks every interface address of the device named by the module-level deviceused, not
    ''' nat_device. For each address that appears as an inside-local entry in nat_device's
    ''' translation table, it passes the first matching eth_iplist sub-address, with the mapping's
    ''' global address and protocol, to master_ipcheckfor_natdevice. The returned array replaces
    ''' source_dev_int1, so callers must use the return value.
    ''' </summary>
    Private Function fetch_interface_iponnatdev(ByVal nat_device As String, ByVal source_dev_int1() As String) As String()
        Dim command = New OleDbCommand("SELECT [" & swiptbl & "].[ip]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? ", Connection)
        command.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim reader, readerE As OleDbDataReader
        Dim master_ip As String
        reader = command.ExecuteReader
        Dim inside_global, in_gl_prot As String
        While reader.Read
            master_ip = reader.Item(0)
            command = New OleDbCommand("SELECT [" & tbl_nat_inout & "].[inside_global],[" & tbl_nat_inout & "].[in_gl_rprot] FROM " & tbl_nat_dev & " INNER JOIN " & tbl_nat_inout & " ON [" & tbl_nat_dev & "].[dev_no]=[" & tbl_nat_inout & "].[ref] where [" & tbl_nat_dev & "].[dev_name] = ? and [" & tbl_nat_inout & "].[inside_local] = ?  ", Connection)
            command.Parameters.AddWithValue("?", If(nat_device, ""))
            command.Parameters.AddWithValue("?", If(master_ip, ""))
            readerE = command.ExecuteReader
            If readerE.HasRows Then
                ' Only the first translation row for the address is used.
                readerE.Read()
                inside_global = readerE.Item(0)
                in_gl_prot = readerE.Item(1)
                ' readerE is closed here so the variable can hold the eth_iplist reader next.
                readerE.Close()


                command = New OleDbCommand("SELECT * FROM eth_iplist where eth_iplist.sub_ip = ? ", Connection)
                command.Parameters.AddWithValue("?", If(master_ip, ""))
                readerE = command.ExecuteReader
                While readerE.Read
                    Dim master_subip As String
                    master_subip = readerE.Item(0)
                    source_dev_int1 = master_ipcheckfor_natdevice(master_subip, nat_device, inside_global, in_gl_prot, source_dev_int1)
                    ' Exit While limits the work to the first eth_iplist match for each address.
                    Exit While
                End While
                readerE.Close()
            Else
                readerE.Close()
            End If
        End While
        reader.Close()
        Return source_dev_int1
    End Function
    ''' <summary>
    ''' Only when master_ip is one of nat_device's NAT inside interfaces does this add outside
    ''' interface addresses that can carry inside_global to source_dev_int1. Otherwise the array
    ''' comes back unchanged.
    ''' </summary>
    Private Function master_ipcheckfor_natdevice(ByVal master_ip As String, ByVal nat_device As String, ByVal inside_global As String, ByVal in_gl_prot As String, ByVal source_dev_int1() As String) As String()
        Dim intip, intmask As String
        Dim command = New OleDbCommand("SELECT [" & swiptbl & "].[ip]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[ip] = ? and [" & swiptbl & "].[nat_inside_int] = yes ", Connection)
        command.Parameters.AddWithValue("?", If(nat_device, ""))
        command.Parameters.AddWithValue("?", If(master_ip, ""))
        Dim reader As OleDbDataReader
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Close()

            command = New OleDbCommand("SELECT [" & swiptbl & "].[ip],[" & swiptbl & "].[mask],[" & swiptbl & "].[nw_protocol] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where [" & SwitchDeviceTable & "].[dev_name] = ? and [" & swiptbl & "].[nat_outside_int] = yes ", Connection)
            command.Parameters.AddWithValue("?", If(nat_device, ""))
            reader = command.ExecuteReader
            While reader.Read
                ' Outside interfaces with no address or the placeholder 'UA' are skipped. VB's And
                ' evaluates both comparisons.
                If reader.Item(0) <> "UA" And reader.Item(0) <> "" Then
                    intip = reader.Item(0)
                    intmask = reader.Item(1)
                    Dim ip_arr() As String = Split(intip, ".")
                    Dim mask_arr() As String = Split(intmask, ".")

                    Dim nt_startip As String = CStr(CLng(ip_arr(0)) And CLng(mask_arr(0)))
                    For oct As Integer = 1 To 3
                        nt_startip = nt_startip & "." & (CLng(ip_arr(oct)) And CLng(mask_arr(oct)))
                    Next

                    Dim snippet_ipadd() As String = Split(inside_global, ".")
                    Dim snip_startip As String = CStr(CLng(snippet_ipadd(0)) And CLng(mask_arr(0)))
                    For oct As Integer = 1 To 3
                        snip_startip = snip_startip & "." & (CLng(snippet_ipadd(oct)) And CLng(mask_arr(oct)))
                    Next

                    If StrComp(snip_startip, nt_startip, CompareMethod.Text) = 0 Then
                        ' The last element is the empty slot: it is filled first, then ReDim
                        ' Preserve adds a new empty one. For example, a one-element array becomes
                        ' {ip, empty} after one append.
                        source_dev_int1(UBound(source_dev_int1)) = intip
                        ReDim Preserve source_dev_int1(UBound(source_dev_int1) + 1)
                    Else
                        ' Outside the matching subnet, the interface still qualifies when its
                        ' nw_protocol equals the mapping's protocol, unless that protocol is "d".
                        If reader.Item(2) = in_gl_prot And in_gl_prot <> "d" Then
                            source_dev_int1(UBound(source_dev_int1)) = intip
                            ReDim Preserve source_dev_int1(UBound(source_dev_int1) + 1)
                        End If
                    End If
                End If
            End While
            reader.Close()
        Else
            reader.Close()
        End If
        Return source_dev_int1
    End Function
    ''' <summary>
    ''' Standard-list check for the interface at ip_add. It returns True unless the interface has an
    ''' inbound or outbound list numbered 1 to 99; then the first entry of that list covering
    ''' source_ip decides, and no covering entry gives False.
    ''' </summary>
    Private Function in_out_bound_check(ByVal ip_add As String, ByVal bound_type As String) As Boolean
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim int_acl_num As Integer
        Dim acl_str As String = ""
        Dim passed As Boolean = True

        ' bound_type must be "inbound_check" or "outbound_check"; any other value leaves the
        ' command text empty.
        If bound_type = "inbound_check" Then
            acl_str = "SELECT in_acl_num  FROM " & swiptbl & " where [" & swiptbl & "].[ip] = ? "
        ElseIf bound_type = "outbound_check" Then
            acl_str = "SELECT out_acl_num  FROM " & swiptbl & " where [" & swiptbl & "].[ip] = ? "
        End If

        command = New OleDbCommand(acl_str, Connection)
        command.Parameters.AddWithValue("?", If(ip_add, ""))
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()

            ' A missing interface row, -1, or any number outside 1 to 99 leaves passed True and
            ' skips list evaluation.
            If reader.Item(0) <> -1 And (reader.Item(0) >= 1 And reader.Item(0) <= 99) Then
                passed = False
                int_acl_num = reader.Item(0)
            End If
        End If
        reader.Close()

        If Not passed And (int_acl_num >= 1 And int_acl_num <= 99) Then
            ' Entries are selected by list number only, with no device filter, and are scanned in
            ' the order the provider returns them.
            command = New OleDbCommand("SELECT * FROM access_list where accesslist_num = " + CStr(int_acl_num) + " ", Connection)
            reader = command.ExecuteReader
            ' An interface that refers to a list with no entries passes.
            If Not reader.HasRows Then
                passed = True
            Else
                While reader.Read
                    ' The address tested is the module-level source_ip, not ip_add. Columns 1 and
                    ' 2 hold the entry's address and wildcard.
                    If ip_wildmask_check(source_ip, reader.Item(1), reader.Item(2)) = True Then
                        ' A False fourth column lets the traffic pass. Either way, the first
                        ' covering entry ends the search, so entry order decides the result.
                        If reader.Item(3) = False Then
                            passed = True
                        End If
                        Exit While
                    End If
                End While
            End If
            reader.Close()
        End If

        Return passed
    End Function
    ''' <summary>
    ''' Reports whether src_ip is covered by ip_wild under wild_mask. Every bit where the mask is 0
    ''' must be equal in both addresses, and bits where the mask is 1 are ignored.
    ''' </summary>
    Private Function ip_wildmask_check(ByVal src_ip As String, ByVal ip_wild As String, ByVal wild_mask As String) As Boolean
        Dim resi As Integer
        Dim temp As Integer
        Dim bin_src(31) As Byte, bin_dst(31) As Byte, bin_msk(31) As Byte

        Dim src_ip_arr() As String = Split(src_ip, ".")
        Dim wild_ip_arr() As String = Split(ip_wild, ".")
        Dim wild_mask_arr() As String = Split(wild_mask, ".")
        Dim start_point As Integer = 31
        ' Each address becomes 32 bits, with index 0 as the most significant bit. Octet j is
        ' written from its low bit at start_point downward. When the quotient drops to 0 or 1 it
        ' is stored, and start_point jumps to j*8-1, the low bit of the octet to the left. For
        ' example, octet 3 = 5 writes 1 at 31, 0 at 30 and 1 at 29, and bits 24 to 28 keep their
        ' default 0.
        For j As Integer = 3 To 0 Step -1

            temp = CInt(src_ip_arr(j))
            Do
                bin_src(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_src(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next


        ' start_point must be reset to 31 before converting each further address.
        start_point = 31
        For j As Integer = 3 To 0 Step -1
            temp = CInt(wild_ip_arr(j))
            Do
                bin_dst(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_dst(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next

        start_point = 31
        For j As Integer = 3 To 0 Step -1

            temp = CInt(wild_mask_arr(j))
            Do
                bin_msk(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_msk(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next


        Dim pass_match As Boolean = True
        For i As Integer = 0 To 31
            If bin_msk(i) = 0 Then
                If bin_src(i) <> bin_dst(i) Then
                    pass_match = False
                    Exit For
                End If
            End If
        Next
        Return pass_match

    End Function
    ''' <summary>
    ''' Extended-list counterpart of in_out_bound_check for numbers 100 to 199. The first Ext_Aclist
    ''' entry whose source and destination patterns cover source_ip and ipadd1 decides the result,
    ''' and its protocol is also checked. An interface without such a list, or with an empty list,
    ''' passes.
    ''' </summary>
    Private Function in_out_bound_check1(ByVal ipadd As String, ByVal ipadd1 As String, ByVal boundtype As String) As Boolean
        Dim command As OleDbCommand
        Dim reader, readerE As OleDbDataReader
        Dim int_acl_num As Integer
        Dim acl_str As String = ""
        Dim passed As Boolean = True

        If boundtype = "inbound_check" Then
            acl_str = "SELECT in_acl_num  FROM " & swiptbl & " where [" & swiptbl & "].[ip] = ? "
        ElseIf boundtype = "outbound_check" Then
            acl_str = "SELECT out_acl_num  FROM " & swiptbl & " where [" & swiptbl & "].[ip] = ? "
        End If

        command = New OleDbCommand(acl_str, Connection)
        command.Parameters.AddWithValue("?", If(ipadd, ""))
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ' Numbers outside 100 to 199, including -1, leave passed True.
            If reader.Item(0) <> -1 And (reader.Item(0) >= 100 And reader.Item(0) <= 199) Then
                passed = False
                int_acl_num = reader.Item(0)
            End If
        End If
        reader.Close()
        If passed = False And (int_acl_num >= 100 And int_acl_num <= 199) Then
            Dim transprot As String
            Dim procp As Boolean
            command = New OleDbCommand("SELECT * FROM Ext_Aclist where acl_num = " + CStr(int_acl_num) + " ", Connection)
            reader = command.ExecuteReader
            If Not reader.HasRows Then
                ' Read on an empty reader only returns False; the empty list passes.
                reader.Read()
                passed = True
            Else
                While reader.Read
                    ' By position, columns 4 and 5 are the source address and wildcard, 8 and 9
                    ' the destination address and wildcard, and 3 the protocol.
                    If ip_wildmask_check1(source_ip, ipadd1, reader.Item(4), reader.Item(8), reader.Item(5), reader.Item(9)) = True Then
                        transprot = reader.Item(3)
                        ' The protocol matches when the first element of CommandWords equals the
                        ' third column of a Protocol_match row for it, or when the protocol is
                        ' "ip" and has no rows at all.
                        command = New OleDbCommand("select * from Protocol_match where trans_prot=?", Connection)
                        command.Parameters.AddWithValue("?", If(transprot, ""))
                        readerE = command.ExecuteReader
                        If readerE.HasRows = False And transprot = "ip" Then
                            procp = True
                        End If
                        While readerE.Read
                            If CommandWords(0) = readerE.Item(2) Then
                                procp = True
                                Exit While
                            End If
                        End While
                        readerE.Close()
                        ' passed becomes True only when column 1 is set and the protocol matched;
                        ' otherwise it stays False, so a permit for another protocol still blocks.
                        ' Any covering entry ends the search.
                        If reader.Item(1) = True And procp Then
                            passed = True
                        ElseIf reader.Item(2) = True Then
                            passed = False
                        End If
                        Exit While
                    End If
                End While
            End If
            reader.Close()
        End If

        Return passed

    End Function

    Private Function ip_wildmask_check1(ByVal sip As String, ByVal dip As String, ByVal ip_swild As String, ByVal ip_dwild As String, ByVal swildmask As String, ByVal dwildmask As String) As Boolean
        Dim resi As Integer
        Dim temp As Integer
        Dim bin_srcip(31) As Byte, bin_destip(31) As Byte, bin_swildip(31) As Byte, bin_dwildip(31) As Byte, bin_swildmask(31) As Byte, bin_dwildmask(31) As Byte
        Dim sourceip_arr() As String = Split(sip, ".")
        Dim destip_arr() As String = Split(dip, ".")
        Dim swildip_arr() As String = Split(ip_swild, ".")
        Dim dwildip_arr() As String = Split(ip_dwild, ".")
        Dim swildmask_arr() As String = Split(swildmask, ".")
        Dim dwildmask_arr() As String = Split(dwildmask, ".")
        Dim start_point As Integer = 31
        For j As Integer = 3 To 0 Step -1

            temp = CInt(sourceip_arr(j))
            Do
                bin_srcip(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_srcip(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next
        start_point = 31
        For j As Integer = 3 To 0 Step -1

            temp = CInt(destip_arr(j))
            Do
                bin_destip(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_destip(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next
        start_point = 31
        For j As Integer = 3 To 0 Step -1

            temp = CInt(swildip_arr(j))
            Do
                bin_swildip(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_swildip(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next
        start_point = 31
        For j As Integer = 3 To 0 Step -1

            temp = CInt(dwildip_arr(j))
            Do
                bin_dwildip(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_dwildip(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next
        start_point = 31
        For j As Integer = 3 To 0 Step -1

            temp = CInt(swildmask_arr(j))
            Do
                bin_swildmask(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_swildmask(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next
        start_point = 31

        For j As Integer = 3 To 0 Step -1

            temp = CInt(dwildmask_arr(j))
            Do
                bin_dwildmask(start_point) = temp Mod 2
                start_point = start_point - 1
                resi = temp \ 2
                If resi = 0 Or resi = 1 Then
                    bin_dwildmask(start_point) = resi
                    start_point = j * 8 - 1
                    Exit Do
                End If
                temp = resi
            Loop
        Next

        ' Each bit position checks the source pair first, then the destination pair, and the first
        ' mismatch ends the loop.
        Dim pass_match As Boolean = True
        For i As Integer = 0 To 31
            If bin_swildmask(i) = 0 Then
                If bin_srcip(i) <> bin_swildip(i) Then
                    pass_match = False
                    Exit For
                End If
            End If
            If bin_dwildmask(i) = 0 Then
                If bin_destip(i) <> bin_dwildip(i) Then
                    pass_match = False
                    Exit For
                End If
            End If
        Next
        Return pass_match
    End Function
    ''' <summary>
    ''' Named-list check: when the first Namd_Aclist row binds its list to the requested direction,
    ''' Namd_Aclist_Det rows are scanned with the same first-match, protocol-aware rule as
    ''' in_out_bound_check1. ipadd is not used; source_ip is the source and ipadd1 the destination.
    ''' </summary>
    Private Function inoutboundcheckfornamedaclist(ByVal ipadd As String, ByVal ipadd1 As String, ByVal boundtype As String) As Boolean
        Dim command As OleDbCommand
        Dim reader, readerE As OleDbDataReader
        Dim accessname, inaccessname, outaccessname As String
        Dim passed As Boolean = True
        command = New OleDbCommand("SELECT acl_name,in_acl_name,out_acl_name  FROM Namd_Aclist", Connection)
        reader = command.ExecuteReader
        ' Only the first Namd_Aclist row is read. For an outbound check the list is enforced only
        ' when its acl_name equals out_acl_name, otherwise only when it equals in_acl_name.
        If reader.HasRows Then
            reader.Read()
            accessname = reader.Item(0)
            inaccessname = reader.Item(1)
            outaccessname = reader.Item(2)
            If boundtype = "outbound_check" Then
                If accessname = outaccessname Then
                    passed = False
                End If
            ElseIf accessname = inaccessname Then
                passed = False
            End If
        End If
        reader.Close()
        If Not passed Then
            Dim transprot As String
            Dim procp As Boolean
            command = New OleDbCommand("SELECT * FROM Namd_Aclist_Det", Connection)
            reader = command.ExecuteReader
            ' Unlike the numbered checks, an enforced named list with no detail rows fails.
            If Not reader.HasRows Then
                passed = False
            Else
                While reader.Read
                    ' Detail rows are read without filtering by list name. By position, 3 and 4
                    ' are the source address and wildcard, 7 and 8 the destination, 2 the
                    ' protocol, and 0 and 1 the flags tested below.
                    If ip_wildmask_check1(source_ip, ipadd1, reader.Item(3), reader.Item(7), reader.Item(4), reader.Item(8)) = True Then
                        transprot = reader.Item(2)
                        command = New OleDbCommand("select * from Protocol_match where trans_prot=?", Connection)
                        command.Parameters.AddWithValue("?", If(transprot, ""))
                        readerE = command.ExecuteReader
                        If readerE.HasRows = False And transprot = "ip" Then
                            procp = True
                        End If
                        While readerE.Read
                            If CommandWords(0) = readerE.Item(2) Then
                                procp = True
                                Exit While
                            End If
                        End While
                        readerE.Close()
                        ' As with extended lists, passed becomes True only when column 0 is set
                        ' and the protocol matched, and the first covering row ends the scan.
                        If reader.Item(0) = True And procp Then
                            passed = True
                        ElseIf reader.Item(1) = True Then
                            passed = False
                        End If
                        Exit While
                    End If
                End While
            End If
            reader.Close()
        End If
        Return passed
    End Function
    ''' <summary>
    ''' Handles a traceroute request held in query_rec, whose second space-separated word is the
    ''' target. query_rec must contain at least two words, or comp(1) throws.
    ''' </summary>
    Private Sub procfortracerout()
        Dim dest_ip As String
        Dim dest_dns As String
        Dim pos As Integer
        Dim dev_id As Integer
        Dim comp() As String = Split(query_rec, " ")
        dest_ip = comp(1)
        dest_dns = comp(1)
        ' A target with no dot is treated as a host name. It is resolved with hostname_resolve,
        ' and the device id of the result picks one of two handlers; each receives the resolved
        ' name and the text as typed.
        pos = InStr(dest_ip, ".")
        If pos = 0 Then
            dest_dns = hostname_resolve(dest_dns)
            ping_success = False
            dev_id = 0
            dev_id = fetch_deviceid(dest_dns)
            If dev_id = 2 Then
                condfor_tracerout_when_devind_istwo(dest_dns, comp(1))
            Else
                condfor_tracerout_when_devind_isnot_two(dest_dns, comp(1))
            End If
        Else
            ' A target containing a dot is handled as an address.
            procfor_tracerout_whenipaddresstyped(dest_ip)
        End If
    End Sub
    ''' <summary>
    ''' When dev_used_ind is not 1, each device from mast_rout_lookup becomes src_dev and start_dev.
    ''' route_trace is then tried on the addresses mast_lookup gives for the target, or on the typed
    ''' address when it gives none. When dev_used_ind is 1, the router variant handles the whole
    ''' request.
    ''' </summary>
    Private Sub procfor_tracerout_whenipaddresstyped(ByVal ip_add As String)
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim mast_rout_oct(0) As String
        Dim mast_ip(0) As String

        If dev_used_ind <> 1 Then
            ping_same = False
            mast_rout_oct = mast_rout_lookup()
            ' The lookup arrays are used from index 1, so UBound 0 means there are no results.
            If UBound(mast_rout_oct) > 0 Then
                Dim inter_dev_null As Integer
                Dim lipadd As String
                lipadd = ip_add
                For inter_dev_null = 1 To UBound(mast_rout_oct)
                    src_dev = mast_rout_oct(inter_dev_null)
                    start_dev = mast_rout_oct(inter_dev_null)
                    ' lipadd keeps the typed address, and ip_add is reset to it here because the
                    ' inner loop replaces ip_add with each candidate.
                    ip_add = lipadd
                    mast_ip = mast_lookup(ip_add)
                    If UBound(mast_ip) > 0 Then
                        Dim inter_primary_null As Integer
                        For inter_primary_null = 1 To UBound(mast_ip)
                            ip_add = mast_ip(inter_primary_null)
                            ' Candidates are tried in order until route_trace reports success;
                            ' lipadd always passes the typed address.
                            ping_success = route_trace(ip_add, lipadd)
                            If ping_success Then
                                Exit For
                            End If
                        Next
                    Else
                        ping_success = route_trace(ip_add, lipadd)
                    End If
                    ' After a success from a device other than deviceused, with ping_same not
                    ' True, a fixed five-of-five reply block naming the device's sw_riplist
                    ' mast_ip is prepended to response. The outer loop keeps going, so several
                    ' blocks can be prepended, and ping_success ends as the last device's result.
                    If ping_success Then
                        If src_dev <> deviceused And ping_same <> True Then
                            Dim rip_mast_ip As String = ""
                            command = New OleDbCommand("select mast_ip from sw_riplist where mast_dev = ?", Connection)
                            command.Parameters.AddWithValue("?", If(src_dev, ""))
                            reader = command.ExecuteReader
                            If reader.HasRows Then
                                reader.Read()
                                ' Only the first sw_riplist row for the device is used. Without
                                ' one, rip_mast_ip stays as initialised.
                                rip_mast_ip = reader.Item(0)
                            End If
                            reader.Close()
                            response = vbCrLf & "Type escape sequence to abort." & vbCrLf & "Sending 5,100-byte ICMP Echos to  " & rip_mast_ip & " ," & vbCrLf & "Timeout is 2 seconds:" & vbCrLf & " !!!!! " & vbCrLf & "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" & vbCrLf & vbCrLf & response & vbCrLf
                        End If
                    End If
                Next
            End If
        Else
            procfor_traceroute_whenipaddresstyped_forrouter(ip_add)
        End If
    End Sub
End Module
