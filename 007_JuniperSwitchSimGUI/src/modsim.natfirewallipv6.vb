' Generates Junos-style configuration text for the simulated device from working tables in the
' OleDb database. Each writer routine writes its result into config_stmt.txt under the application
' path. Each routine first gets the current device's number from system_device through
' function_toretdevicenumber and filters rows by it. The number is concatenated into the SQL as an
' integer, while string values go through positional ? parameters. A column value of "UA" marks an
' unset field, and its clause is left out. Every writer opens the file in Output mode, so the file
' holds only the block from the most recent call, while two helpers return text without writing
' anything.
Imports System.Data.OleDb

Partial Module modsim
    ''' <summary>
    ''' Builds a source { } block with one pool entry per sourcenatpool_temp row and one rule-set
    ''' per distinct set name in sourcenat_temp, then overwrites config_stmt.txt with it.
    ''' Indentation grows by five spaces per nesting level, from 5 for source to 10 for pools and
    ''' rule-sets.
    ''' </summary>
    Private Sub save_sourcenatdet_file()
        Dim skt As Integer
        Dim pool_term As String
        Dim rule_set_term As String
        Dim strconfterm As String
        Dim devnumret As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        skt = FreeFile()
        pool_term = ""
        strconfterm = ""
        rule_set_term = ""
        Dim rulename As String
        Dim port_noTsl As Boolean
        Dim port_noTsl_str As String = ""
        devnumret = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from sourcenatpool_temp where ref=" & devnumret, Connection)
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            ' Column 4 holds the port no-translation flag; when it is false the pool still gets a
            ' line, indented but otherwise empty, where that statement would go.
            port_noTsl = CBool(rdr(4))
            If port_noTsl Then
                port_noTsl_str = "port no-translation;"
            Else
                port_noTsl_str = ""
            End If
            pool_term = pool_term & vbCrLf & Space(10) & "pool " & rdr(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & rdr(1) & " to " & rdr(2) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & port_noTsl_str & vbCrLf & Space(10) & "}"
        Loop
        rdr.Close()
        cmd = New OleDbCommand("select * from sourcenat_temp where ref=" & devnumret, Connection)
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            rulename = rdr(0)
            Dim srcznval As String = rdr(1)
            Dim srcifn As String = rdr(2)
            Dim dstzn As String = rdr(3)
            ' port_noTsl_str is reused here for the rule-set's from/to match lines and reset per
            ' row, so clauses from a previous set don't carry over. Columns 1 to 3 are source
            ' zone, source interface and destination zone.
            port_noTsl_str = ""
            If srcznval <> "UA" Then
                port_noTsl_str = "from zone " & srcznval & ";"
            End If
            If srcifn <> "UA" Then
                ' Later clauses go on a new line indented 15 spaces; the first clause relies on
                ' the indent already written before it in the rule-set text.
                If port_noTsl_str <> "" Then
                    port_noTsl_str = port_noTsl_str & vbCrLf & Space(15) & "from interface " & srcifn & ";"
                Else
                    port_noTsl_str = "from interface " & srcifn & ";"
                End If
            End If
            If dstzn <> "UA" Then
                If port_noTsl_str <> "" Then
                    port_noTsl_str = port_noTsl_str & vbCrLf & Space(15) & "to zone " & dstzn & ";"
                Else
                    port_noTsl_str = "to zone " & dstzn & ";"
                End If
            End If
            ' Column 0 is the rule-set name, and rulename (also column 0) selects this set's rules
            ' in function_toretruledetails. A set has one row per rule, so it is written once.
            If InStr(rule_set_term, "rule-set " & rdr(0) & "{") = 0 Then
                ' Only the first row of a set reaches this point, so the zone and interface lines
                ' come from that row; later rows of the same set contribute only through the rule
                ' lookup.
                rule_set_term = rule_set_term & If(rule_set_term <> "", vbCrLf, "") & Space(10) & "rule-set " & rdr(0) & "{" & vbCrLf & Space(15) & port_noTsl_str & vbCrLf & function_toretruledetails(rulename, devnumret) & vbCrLf & Space(10) & "}"
            End If
        Loop
        rdr.Close()
        ' With no pool rows the pool section is left out entirely, and the output is just the
        ' rule-sets wrapped in source { }.
        If pool_term <> "" Then
            strconfterm = Space(5) & "source {" & vbCrLf & pool_term & vbCrLf & rule_set_term & vbCrLf & Space(5) & "}"
        Else
            strconfterm = Space(5) & "source {" & vbCrLf & rule_set_term & vbCrLf & Space(5) & "}"
        End If
        ' OpenMode.Output truncates the file, replacing whatever block an earlier save wrote
        ' there.
        FileOpen(skt, (App_path() & "\config_stmt.txt"), OpenMode.Output)
        PrintLine(skt, strconfterm)
        FileClose(skt)
    End Sub
    ''' <summary>
    ''' Returns the rule blocks of one rule-set, each starting with a line break and indented 15
    ''' spaces, for splicing into the rule-set text. Rows whose rule_name is 'UA' are excluded, so a
    ''' set with only such rows yields an empty string.
    ''' </summary>
    Private Function function_toretruledetails(ByVal strrulesetname As String, ByVal intdevnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim src_addr As String
        Dim dst_addr As String
        Dim src_nat As String

        Dim ruleset_match_term As String = ""
        Dim ruleset_then_term As String = ""
        Dim strruleset_det As String = ""

        ' The single ? binds to the rule-set name; a Nothing name is sent as an empty string.
        cmd = New OleDbCommand("select * from sourcenat_temp where ref=" & intdevnum & " and ruleset_name=? and rule_name<>'UA'", Connection)
        cmd.Parameters.AddWithValue("?", If(strrulesetname, ""))
        rdr = cmd.ExecuteReader
        Do While rdr.Read
            ruleset_match_term = ""
            ruleset_then_term = ""
            ' Columns 5 to 7 hold source address, destination address and the NAT action; column
            ' 4, used below, is the rule name.
            src_addr = rdr(5)
            dst_addr = rdr(6)
            src_nat = rdr(7)
            If src_addr <> "UA" Then
                ruleset_match_term = "source-address " & src_addr & ";"
            End If
            If dst_addr <> "UA" Then
                If ruleset_match_term <> "" Then
                    ruleset_match_term = ruleset_match_term & vbCrLf & Space(25) & "destination-address " & dst_addr & ";"
                Else
                    ruleset_match_term = "destination-address " & dst_addr & ";"
                End If
            End If
            ' The words interface and off become bare statements, and any other value is taken as
            ' a pool name. For src_nat = p1 the then block holds source-nat { pool { p1; } }. For
            ' UA it stays empty, leaving a then { } block with a blank line.
            If src_nat <> "UA" Then
                If src_nat = "interface" Then
                    ruleset_then_term = "source-nat {" & vbCrLf & Space(30) & "interface;" & vbCrLf & Space(25) & "}"
                ElseIf src_nat = "off" Then
                    ruleset_then_term = "source-nat {" & vbCrLf & Space(30) & "off;" & vbCrLf & Space(25) & "}"
                Else
                    ruleset_then_term = "source-nat {" & vbCrLf & Space(30) & "pool {" & vbCrLf & Space(35) & src_nat & ";" & vbCrLf & Space(30) & "}" & vbCrLf & Space(25) & "}"
                End If
            End If
            strruleset_det = strruleset_det & vbCrLf & Space(15) & "rule " & rdr(4) & "{" & vbCrLf & Space(20) & "match {" & vbCrLf & Space(25) & ruleset_match_term & vbCrLf & Space(20) & "}" & vbCrLf & Space(20) & "then {" & vbCrLf & Space(25) & ruleset_then_term & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}"

        Loop
        rdr.Close()
        Return strruleset_det
    End Function
    ''' <summary>
    ''' Records which firewall filter is applied to an interface in one direction, then rewrites
    ''' config_stmt.txt with that interface's block. commands(1) is the interface name, commands(7)
    ''' the direction and commands(8) the filter name.
    ''' </summary>
    Private Sub procto_update_firewallinterfacedet()
        Dim devnumret As Integer
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim ifacename As String
        ifacename = commands(1)
        devnumret = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from ACLfilterinout_temp where ref=" & devnumret & " and int_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(ifacename, ""))
        rdr = cmd.ExecuteReader
        ' An existing row for this interface and device has only one column updated, so the other
        ' direction's filter is kept; otherwise a new row is inserted with just that direction
        ' filled.
        If rdr.HasRows Then
            'the below condition part is required
            If commands(7) = "input" Then
                ' The filter value is added before the interface name because OleDb binds ?
                ' parameters in the order they appear in the SQL text.
                cmd = New OleDbCommand("update ACLfilterinout_temp set filter_input=? where ref=" & devnumret & " and int_name=?", Connection)
                cmd.Parameters.AddWithValue("?", If(commands(8), ""))
                cmd.Parameters.AddWithValue("?", If(ifacename, ""))
                cmd.ExecuteNonQuery()
            ElseIf commands(7) = "output" Then
                cmd = New OleDbCommand("update ACLfilterinout_temp set filter_output=? where ref=" & devnumret & " and int_name=?", Connection)
                cmd.Parameters.AddWithValue("?", If(commands(8), ""))
                cmd.Parameters.AddWithValue("?", If(ifacename, ""))
                cmd.ExecuteNonQuery()
            End If
        Else
            ' A direction other than input or output changes nothing in the table, but the file is
            ' still rewritten below.
            If commands(7) = "input" Then
                cmd = New OleDbCommand("insert into ACLfilterinout_temp(int_name,filter_input,ref) values(?,?," & devnumret & ")", Connection)
                cmd.Parameters.AddWithValue("?", If(ifacename, ""))
                cmd.Parameters.AddWithValue("?", If(commands(8), ""))
                cmd.ExecuteNonQuery()
            ElseIf commands(7) = "output" Then
                cmd = New OleDbCommand("insert into ACLfilterinout_temp(int_name,filter_output,ref) values(?,?," & devnumret & ")", Connection)
                cmd.Parameters.AddWithValue("?", If(ifacename, ""))
                cmd.Parameters.AddWithValue("?", If(commands(8), ""))
                cmd.ExecuteNonQuery()
            End If

        End If
        rdr.Close()
        ' Called after the table change, so the file shows the row just written.
        save_aclappliedinterface_tofile(ifacename)
    End Sub
    ''' <summary>
    ''' Writes an interfaces block for one interface showing its input and output filters and IPv4
    ''' address under family inet, replacing the file's contents.
    ''' </summary>
    Private Sub save_aclappliedinterface_tofile(ByVal tmpintname As String)
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim skt As Integer
        Dim ip_addr As String = ""
        Dim ifaceterm As String = ""
        Dim filter_in As String = ""
        Dim filter_out As String = ""
        skt = FreeFile()
        Dim devnumret As Integer
        devnumret = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select interface_ip from interface_details_temp where interface_name=? and dev_num=" & devnumret, Connection)
        cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            ip_addr = rdr(0)
        End If
        rdr.Close()
        ' An interface with no details row, an empty address or the UA marker is shown as
        ' unassigned.
        If ip_addr = "" Or ip_addr = "UA" Then ip_addr = "unassigned"
        cmd = New OleDbCommand("select * from ACLfilterinout_temp where ref=" & devnumret & " and int_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            ' Columns 1 and 2 are the input and output filter names; DBNull and empty both print
            ' as unassigned.
            filter_in = IIf(IsDBNull(rdr(1)) = True, "", rdr(1))
            If filter_in = "" Then filter_in = "unassigned"
            filter_out = IIf(IsDBNull(rdr(2)) = True, "", rdr(2))
            If filter_out = "" Then filter_out = "unassigned"
            ' If several rows match, the last one wins; if none match, ifaceterm stays empty and
            ' the file ends up holding just a line break.
            ifaceterm = Space(5) & "interfaces {" & vbCrLf & Space(10) & tmpintname & " {" & vbCrLf & Space(15) & "unit 0 {" & vbCrLf & Space(20) & "family inet {" & vbCrLf & Space(25) & "filter {" & vbCrLf & Space(30) & "input " & filter_in & ";" & vbCrLf & Space(30) & "output " & filter_out & ";" & vbCrLf & Space(25) & "}" & vbCrLf & Space(25) & "address " & ip_addr & ";" & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        Loop
        rdr.Close()
        FileOpen(skt, (App_path() & "\config_stmt.txt"), OpenMode.Output)
        PrintLine(skt, ifaceterm)
        FileClose(skt)
    End Sub
    ''' <summary>
    ''' Returns only the filter { input ...; output ...; } fragment for an interface, indented 25
    ''' spaces to sit inside a family inet block, or an empty string when the interface has no row
    ''' for this device. Nothing is written to the file.
    ''' </summary>
    Private Function fetch_firewalllfilter_interfacedet(ByVal tmpintname As String) As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim inpfilt As String = ""
        Dim outfilt As String = ""
        Dim interface_filterterm As String = ""
        Dim devnumret As Integer
        devnumret = function_toretdevicenumber(system_device)
        cmd = New OleDbCommand("select * from ACLfilterinout_temp where ref=" & devnumret & " and int_name=?", Connection)
        cmd.Parameters.AddWithValue("?", If(tmpintname, ""))
        rdr = cmd.ExecuteReader
        Do While rdr.Read = True
            inpfilt = IIf(IsDBNull(rdr(1)) = True, "", rdr(1))
            If inpfilt = "" Then inpfilt = "unassigned"
            outfilt = IIf(IsDBNull(rdr(2)) = True, "", rdr(2))
            If outfilt = "" Then outfilt = "unassigned"
            interface_filterterm = Space(25) & "filter {" & vbCrLf & Space(30) & "input " & inpfilt & ";" & vbCrLf & Space(30) & "output " & outfilt & ";" & vbCrLf & Space(25) & "}"
        Loop
        rdr.Close()
        Return interface_filterterm
    End Function
    ''' <summary>
    ''' Builds one firewall filter term: a from block listing only the non-empty match arguments,
    ''' followed by a then block. Each address is joined to its mask with a slash.
    ''' </summary>
    Private Function functoret_termdetails(ByVal ter_name As String, ByVal sadr As String, ByVal smask As String, ByVal dadr As String, ByVal dmask As String, ByVal prot As String, ByVal porttype As String, ByVal thenaction As String) As String
        Dim termblk, fromterm, thenterm As String
        termblk = ""
        fromterm = ""
        thenterm = ""
        If sadr <> "" Then fromterm = "source-address " & sadr & "/" & smask & ";"
        If dadr <> "" Then
            If fromterm <> "" Then
                fromterm = fromterm & vbCrLf & Space(30) & "destination-address " & dadr & "/" & dmask & ";"
            Else
                fromterm = "destination-address " & dadr & "/" & dmask & ";"
            End If
        End If
        If prot <> "" Then
            If fromterm <> "" Then
                fromterm = fromterm & vbCrLf & Space(30) & "Protocol " & prot & ";"
            Else
                fromterm = "Protocol " & prot & ";"
            End If
        End If
        If porttype <> "" Then
            If fromterm <> "" Then
                fromterm = fromterm & vbCrLf & Space(30) & "Port " & porttype & ";"
            Else
                fromterm = "Port " & porttype & ";"
            End If
        End If
        ' ac maps to accept and rej to reject, and an empty action defaults to accept. Any other
        ' value leaves the then block holding a blank line.
        If thenaction <> "" Then
            If thenaction = "ac" Then
                thenterm = "accept;"
            ElseIf thenaction = "rej" Then
                thenterm = "reject;"
            End If
        Else
            thenterm = "accept;"
        End If
        ' When every match argument is empty the from block is omitted, giving a term with only
        ' its then action.
        If fromterm <> "" Then
            termblk = Space(20) & "term " & ter_name & " {" & vbCrLf & Space(25) & "from {" & vbCrLf & Space(30) & fromterm & vbCrLf & Space(25) & "}" & vbCrLf & Space(25) & "then {" & vbCrLf & Space(30) & thenterm & vbCrLf & Space(25) & "}" & vbCrLf & Space(20) & "}"
        Else
            termblk = Space(20) & "term " & ter_name & " {" & vbCrLf & Space(25) & "then {" & vbCrLf & Space(30) & thenterm & vbCrLf & Space(25) & "}" & vbCrLf & Space(20) & "}"
        End If
        Return termblk
    End Function
    ''' <summary>
    ''' Writes an interfaces block giving the interface an inet6 address built from stripvaddr and
    ''' prflen, replacing the file's contents. With blneui set, the address takes a nested { eui-64;
    ''' } block; otherwise it ends with a semicolon.
    ''' </summary>
    Private Sub saveipv6det_toconffile(ByVal interf_name As String, ByVal blneui As Boolean)
        Dim skt As Integer
        Dim iface_statement As String = ""
        skt = FreeFile()
        Dim euiterm As String
        If blneui Then
            euiterm = "eui-64;"
        Else
            euiterm = ""
        End If
        If euiterm <> "" Then
            iface_statement = Space(5) & "interfaces {" & vbCrLf & Space(10) & interf_name & " {" & vbCrLf & Space(15) & "unit 0 {" & vbCrLf & Space(20) & "family inet6 {" & vbCrLf & Space(25) & "address  " & stripvaddr & "/" & prflen & " {" & vbCrLf & Space(30) & euiterm & vbCrLf & Space(25) & "}" & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ElseIf euiterm = "" Then
            iface_statement = Space(5) & "interfaces {" & vbCrLf & Space(10) & interf_name & " {" & vbCrLf & Space(15) & "unit 0 {" & vbCrLf & Space(20) & "family inet6 {" & vbCrLf & Space(25) & "address  " & stripvaddr & "/" & prflen & ";" & vbCrLf & Space(20) & "}" & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        End If
        FileOpen(skt, (App_path() & "\config_stmt.txt"), OpenMode.Output)
        PrintLine(skt, iface_statement)
        FileClose(skt)
    End Sub
    ''' <summary>
    ''' Marks an interface as IPv6-enabled and assigns it a generated link-local address whose last
    ''' group comes from how many link-local addresses are already set.
    ''' </summary>
    Private Sub updateipv6_linklocaladdr(ByVal interf_name As String)
        Dim devno, intcnt As Integer
        Dim linkaddr As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        ' The device number is looked up with LIKE, so wildcard characters in system_device are
        ' honoured. With no match devno stays 0, and the update below then targets rows whose ref
        ' is 0.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        cmd.Parameters.AddWithValue("?", If(system_device, ""))
        rdr = cmd.ExecuteReader

        If rdr.HasRows = True Then
            rdr.Read()
            devno = rdr(0)
        End If
        rdr.Close()
        ' The count spans every device in IPV6_Info_temp, not just this one, so generated
        ' addresses are numbered across all devices.
        cmd = New OleDbCommand("select count(link_localaddr) from IPV6_Info_temp where link_localaddr<>'UA'", Connection)
        rdr = cmd.ExecuteReader
        rdr.Read()
        intcnt = rdr(0)
        rdr.Close()
        ' Both branches add one, so the result is the count plus one in every case.
        If intcnt <> 0 Then
            intcnt = intcnt + 1
        Else
            intcnt = intcnt + 1
        End If
        ' The last group is the count plus one as four digits. With 2 assigned addresses this
        ' gives FE80:0000:0000:0000:0000:FEFF:FE00:0003, and with none it gives ...:FE00:0001.
        linkaddr = "FE80:0000:0000:0000:0000:FEFF:FE00:" & intcnt.ToString("0000")
        ' If no row exists for this interface and device, nothing is updated and no address is
        ' stored.
        cmd = New OleDbCommand("update IPV6_Info_temp set ipv6_enable=1 , link_localaddr=? where int_name=? and ref=" & devno, Connection)
        cmd.Parameters.AddWithValue("?", linkaddr)
        cmd.Parameters.AddWithValue("?", If(interf_name, ""))
        cmd.ExecuteNonQuery()

    End Sub
End Module
