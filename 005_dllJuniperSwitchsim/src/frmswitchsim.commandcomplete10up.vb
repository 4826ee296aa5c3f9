' Resolves the tenth word of a typed command against the levelled command tables, resolves
' first-level words, commits the candidate configuration, converts a prefix length to a dotted
' mask, and reads device hostnames from the committed configuration file. Word lookups first count
' prefix matches with a forward-only reader and then re-run the same query to read a single match,
' so each lookup may execute its SQL twice. The tenth-level queries rely on cmdindex(0) through
' cmdindex(8) and cmd_typed_split(9) being filled for the earlier words. Several methods report
' through the shared cmd_status field rather than only through their return value. Commit rotates
' each temp/pmt/roll set of tables and the jconfig files, and when config_load is set it calls
' user_devicenames_find to rebuild the prompt from the new file.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

#Region "Member Data"
#End Region
#Region "Methods"
    ''' <summary>
    ''' Resolves the tenth typed word for next-word lookup. For example, if the tenth word is "desc"
    ''' and exactly one eligible commands10 row starts with it, say "description", that full word is
    ''' returned. Two such rows give "Ambigiuos Command", and none falls back to placeholder rows.
    ''' It uses a local cmd_status, so the shared field is not touched.
    ''' </summary>
    Private Function check_nextcommandin_tenthlevel() As String
        Dim cmd_status As String
        Dim strast, strcommand As String
        Dim cmd_typed As String
        Dim dataread As OleDbDataReader
        Dim commandread As OleDbCommand
        Dim qrystring, storecommandleaf As String
        Dim storetill_level10 As Integer
        strast = "<%"
        cmd_typed = cmd_typed_split(9) & "%"
        ' The nested IN chain keeps only commands10 rows whose ref leads back, level by level,
        ' through commands9 to commands1 using cmdindex(8) down to cmdindex(0). Those nine indexes
        ' are spliced into the SQL text, while the typed prefix is bound to the single ?
        ' placeholder.
        qrystring = "SELECT * From commands10 WHERE commands10.command like ? and ref in" & "(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in" & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))"
        storetill_level10 = 0
        commandread = New OleDbCommand(qrystring, con)
        ' OleDb binds ? placeholders by position, so the name "@command" plays no part in
        ' matching. The "%" appended above makes this a prefix match.
        commandread.Parameters.AddWithValue("@command", cmd_typed)
        dataread = commandread.ExecuteReader
        ' This only counts matches. The reader is forward-only, so the single-match branch below
        ' re-executes the query to read the row.
        Do While dataread.Read
            storetill_level10 += 1
        Loop
        dataread.Close()
        If (storetill_level10 = 0) Then
            cmd_status = "Command Not Found"
            ' With no prefix match, the typed word may still be a value. Rows under the same path
            ' whose command starts with "<" are tried, and the first one that
            ' identfier_syntax_validate accepts turns the status into "Identifier".
            commandread = New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & strast & "' and ref in" & "(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in" & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))", con)
            dataread = commandread.ExecuteReader
            Do While dataread.Read
                storecommandleaf = dataread.Item("command")
                strcommand = cmd_typed_split(9)
                If identfier_syntax_validate(storecommandleaf, strcommand) = True Then
                    cmd_status = "Identifier"
                    Exit Do
                End If
            Loop
            dataread.Close()
        ElseIf (storetill_level10 >= 2) Then
            cmd_status = "Ambigiuos Command"
        ElseIf (storetill_level10 = 1) Then
            commandread = New OleDbCommand(qrystring, con)
            commandread.Parameters.AddWithValue("@command", cmd_typed)
            dataread = commandread.ExecuteReader
            dataread.Read()
            cmd_status = "Command Not Found"
            ' In edit mode (cmd_edit = "edit") a match that is a leaf statement stays "Command Not
            ' Found". Otherwise the table's full command word is returned.
            If (dataread.Item("leaf_stmt") = False Or cmd_edit <> "edit") Then
                cmd_status = dataread.Item("command")
            End If
            dataread.Close()
        End If
        Return cmd_status
    End Function
    ''' <summary>
    ''' Resolves the tenth word and records it. On a unique prefix match, the full word goes into
    ''' commands(9) and the shared cmd_status is cleared. With no match, the placeholder check
    ''' supplies the returned status. Ambiguity is signalled only through the shared cmd_status, and
    ''' the returned check_status keeps its initial value outside the no-match case.
    ''' </summary>
    Private Function check_commandin_tenthlevel() As String
        Dim check_status As String
        Dim cmd_typed As String
        Dim dataread As OleDbDataReader
        Dim commandread As OleDbCommand
        Dim qrystring As String
        Dim storetill_level10 As Integer

        cmd_typed = cmd_typed_split(9) & "%"
        check_status = "Command Not Found"
        qrystring = "SELECT * From commands10 WHERE commands10.command like ? and ref in" & "(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in" & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))"
        commandread = New OleDbCommand(qrystring, con)
        commandread.Parameters.AddWithValue("@command", cmd_typed)
        dataread = commandread.ExecuteReader
        storetill_level10 = 0
        Do While dataread.Read
            storetill_level10 += 1
        Loop
        dataread.Close()
        If (storetill_level10 = 0) Then
            cmd_status = "Command Not Found"
            ' The placeholder check may also set cmdindex(8), and its return value is the shared
            ' cmd_status as it stands after the check.
            check_status = anglebrac_checkfor_tenthlevel()
        ElseIf (storetill_level10 >= 2) Then
            cmd_status = "Ambigiuos Command"
        ElseIf (storetill_level10 = 1) Then
            commandread = New OleDbCommand(qrystring, con)
            commandread.Parameters.AddWithValue("@command", cmd_typed)
            dataread = commandread.ExecuteReader
            dataread.Read()
            cmd_status = ""
            ' The table's spelling of the word, not the typed prefix, is kept in commands(9).
            commands(9) = dataread.Item("command")
            dataread.Close()
        End If
        Return check_status
    End Function
    ''' <summary>
    ''' Scans rows under the current cmdindex path whose command starts with "&lt;", and stops at
    ''' the first one that identfier_syntax_validate accepts for the tenth typed word. The result is
    ''' whatever the shared cmd_status holds afterwards.
    ''' </summary>
    Private Function anglebrac_checkfor_tenthlevel() As String
        Dim strresult As String
        Dim commandread As OleDbCommand
        Dim dataread As OleDbDataReader
        Dim strast, strcommand As String
        Dim storecommandleaf As String
        strast = "<%"
        commandread = New OleDbCommand("SELECT * From commands10 WHERE commands10.command like '" & strast & "' and ref in" & "(SELECT commands9.cmd_index From commands9 WHERE commands9.cmd_index like '" & cmdindex(8) & "' and ref in" & "(SELECT commands8.cmd_index From commands8 WHERE commands8.cmd_index like '" & cmdindex(7) & "' and ref in" & "(SELECT commands7.cmd_index From commands7 WHERE commands7.cmd_index like '" & cmdindex(6) & "' and ref in" & "(SELECT commands6.cmd_index From commands6 WHERE commands6.cmd_index like '" & cmdindex(5) & "' and ref in" & "(SELECT commands5.cmd_index From commands5 WHERE commands5.cmd_index like '" & cmdindex(4) & "'  and ref in" & "(SELECT commands4.cmd_index From commands4 WHERE commands4.cmd_index like '" & cmdindex(3) & "' and ref in" & "(SELECT commands3.cmd_index From commands3 WHERE commands3.cmd_index  like '" & cmdindex(2) & "' and ref in" & "(SELECT commands2.cmd_index  From commands2 WHERE commands2.cmd_index like '" & cmdindex(1) & "' and ref in" & "(select commands1.cmd_index from commands1 where commands1.cmd_index like '" & cmdindex(0) & "')))))))))", con)
        dataread = commandread.ExecuteReader
        Do While dataread.Read
            storecommandleaf = dataread.Item("command")
            strcommand = cmd_typed_split(9)
            If identfier_syntax_validate(storecommandleaf, strcommand) = True Then
                ' The outcome depends on the accepted row's nextlevel and on cmd_typed_words.
                ' nextlevel True with ten or more words sets "Command Not Found". nextlevel False
                ' with nine or more words leaves at once. nextlevel True with exactly eight words
                ' stores the row's first column in cmdindex(8).
                If (dataread.Item("nextlevel") = True And cmd_typed_words >= 10) Then
                    cmd_status = "Command Not Found"
                End If
                If (dataread.Item("nextlevel") = False And cmd_typed_words >= 9) Then
                    Exit Do
                ElseIf (dataread.Item("nextlevel") = True And cmd_typed_words = 8) Then
                    cmdindex(8) = dataread.Item(0)
                End If
                ' Only the first accepted placeholder row is used, whichever branch ran.
                Exit Do
            End If
        Loop
        dataread.Close()
        strresult = cmd_status
        Return strresult
    End Function
    ''' <summary>
    ''' Returns True only when every character is an ASCII digit or letter (codes 48–57, 65–90,
    ''' 97–122). For example, "show" gives True, while "sh-w" stops at "-" and gives False. An empty
    ''' string skips the loop and gives False.
    ''' </summary>
    Private Function procto_fillfirstlevelcommand(ByVal cmd_typed As String) As Boolean
        Dim even_odd_char As Integer
        Dim blnfirstlevelflag As Boolean
        blnfirstlevelflag = False
        Dim strinput As String = cmd_typed
        For iterate As Integer = 1 To Len(cmd_typed)
            even_odd_char = Asc(Microsoft.VisualBasic.Left(strinput, 1))
            If ((((even_odd_char >= 48) And (even_odd_char <= 57)) Or ((even_odd_char >= 65) And (even_odd_char <= 90)) Or ((even_odd_char >= 97) And (even_odd_char <= 122)))) Then
                blnfirstlevelflag = True
            Else
                blnfirstlevelflag = False
                Exit For
            End If
            ' Drops the character just tested, so Left(strinput, 1) sees the next one.
            strinput = Microsoft.VisualBasic.Right(strinput, Len(strinput) - 1)
        Next
        Return blnfirstlevelflag
    End Function
    ''' <summary>
    ''' Resolves the first typed word by prefix. In "om" mode it searches commands1, limited to 'om'
    ''' entries for the device ref dev_used_ind; otherwise it searches configmode_cmds1. Exactly one
    ''' match returns the full command. An exact word that is also a prefix of another entry, such
    ''' as "set" with "set" and "setup" both present, counts two rows and is ambiguous.
    ''' </summary>
    Private Function Cmd_Fill_Level1(ByVal level1_cmd As String) As String
        Dim cmd_status As String
        Dim dataread As OleDbDataReader
        Dim currcmdcon As OleDbCommand
        Dim check_command As Integer
        Dim strsql As String
        level1_cmd &= "%"
        If (mode = "om") Then
            ' dev_used_ind is concatenated into the SQL text, while the typed word goes through
            ' the positional parameter.
            strsql = "SELECT * from commands1 where command like ? and commandmode = 'om' and ref=" & dev_used_ind
        Else
            strsql = "SELECT * from configmode_cmds1 where command like ? "
        End If
        currcmdcon = New OleDbCommand(strsql, con)
        currcmdcon.Parameters.AddWithValue("@command", level1_cmd)
        dataread = currcmdcon.ExecuteReader
        check_command = 0
        Do While dataread.Read
            check_command += 1
        Loop
        dataread.Close()
        If (check_command = 0) Then
            cmd_status = "Command Not Found"
        ElseIf (check_command >= 2) Then
            cmd_status = "Ambigiuos Command"
        ElseIf (check_command = 1) Then
            ' Re-executes the query because the counting pass has consumed the forward-only
            ' reader.
            currcmdcon = New OleDbCommand(strsql, con)
            currcmdcon.Parameters.AddWithValue("@command", level1_cmd)
            dataread = currcmdcon.ExecuteReader
            dataread.Read()
            cmd_status = dataread.Item("command")
            dataread.Close()
        End If
        Return cmd_status
    End Function
    ''' <summary>
    ''' Commits the candidate configuration, but only for a one-word command at the "[edit]" banner.
    ''' config_modified is cleared before that check, so even a rejected commit clears it. The
    ''' committed file then becomes the rollback file, each table family rotates pmt into roll and
    ''' temp into pmt, and jconfig_tmp.jcf replaces jconfig_pmt.jcf.
    ''' </summary>
    Public Sub commit_check(ByVal cmd_typed As String)
        Dim commmand_broken() As String
        Dim outfile_change_tofile, outfhandlec_roolback_tofile As Integer
        Dim strReadline As String
        commmand_broken = Split(cmd_typed, " ")
        config_modified = False
        ' The split is on single spaces, so "commit check", or even "commit " with a trailing
        ' space, gives UBound 1 and is rejected.
        If ((cmd_banner <> "[edit]") Or UBound(commmand_broken) > 0) Then
            cmd_status = "Command not found"
            Return
        End If
        ' Copies jconfig_pmt.jcf line by line over jconfig_roolback.jcf before jconfig_pmt.jcf is
        ' overwritten further down.
        outfile_change_tofile = FreeFile()
        FileOpen(outfile_change_tofile, gstrpath & "\" & "jconfig_pmt.jcf", OpenMode.Input)
        outfhandlec_roolback_tofile = FreeFile()
        FileOpen(outfhandlec_roolback_tofile, gstrpath & "\" & "jconfig_roolback.jcf", OpenMode.Output)
        While Not (EOF(outfile_change_tofile))
            strReadline = LineInput(outfile_change_tofile)
            PrintLine(outfhandlec_roolback_tofile, strReadline)
        End While
        FileClose(outfile_change_tofile)
        FileClose(outfhandlec_roolback_tofile)
        ' Each family follows a fixed order: empty _roll, copy _pmt into _roll, empty _pmt, copy
        ' _temp into _pmt. Emptying _pmt before copying it would lose the previously committed
        ' rows. The statements run one by one without a transaction, so an exception partway
        ' leaves earlier families rotated and later ones not. The _temp tables are only read.
        Dim currcmdcon As New OleDbCommand("DELETE * from interface_details_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("DELETE * from interface_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vlan_details_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vlan_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vlan_interfacedet_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vlan_interfacedet_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from poe_details_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from poe_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from poe_intdetails_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from poe_intdetails_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from stp_details_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from stp_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from stp_interfacedet_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from stp_interfacedet_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vstp_details_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vstp_details_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vstp_interfacedet_roll", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("delete * from vstp_interfacedet_pmt", con)
        currcmdcon.ExecuteNonQuery()
        currcmdcon = New OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", con)
        currcmdcon.ExecuteNonQuery()
        ' The candidate file is copied over the committed file only after the tables, and the
        ' rollback copy made earlier already holds the previous committed text.
        outfile_change_tofile = FreeFile()
        FileOpen(outfile_change_tofile, gstrpath & "\" & "jconfig_tmp.jcf", OpenMode.Input)
        outfhandlec_roolback_tofile = FreeFile()
        FileOpen(outfhandlec_roolback_tofile, gstrpath & "\" & "jconfig_pmt.jcf", OpenMode.Output)
        While Not (EOF(outfile_change_tofile))
            strReadline = LineInput(outfile_change_tofile)
            PrintLine(outfhandlec_roolback_tofile, strReadline)
        End While
        cmd_status = "commit complete"
        FileClose(outfile_change_tofile)
        FileClose(outfhandlec_roolback_tofile)
        ' When config_load is set, hostnames are re-read from the new jconfig_pmt.jcf and the
        ' prompt becomes "user@" plus row 0 column 1 plus prompt. This step must follow the file
        ' copy above.
        If config_load = True Then
            user_devicenames_find()
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            user_host = "user" & "@" & user_device
            cli_prompt = user_host & prompt
            config_load = False
        End If
        blnCommited = True
    End Sub
    ''' <summary>
    ''' Converts a prefix length to a dotted-decimal mask. For example, "20" builds twenty "1"s and
    ''' twelve "0"s, split as 11111111, 11111111, 11110000, 00000000, giving 255.255.240.0.
    ''' current_mask is converted to a number implicitly. A value above 32 or below 0 gives PadRight
    ''' a negative width, which throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function con_bits_toipadd_format(ByVal current_mask As String) As String
        Dim bitstoipadd As String
        Dim strbitsprefix As String = ""
        Dim strbitspostfix As String = ""
        Dim netbitstoidentifystartendip(3) As String
        Dim netbitsbeforfirst As String
        strbitsprefix = strbitsprefix.PadRight(current_mask, "1")
        strbitspostfix = strbitspostfix.PadRight(32 - current_mask, "0")
        strbitsprefix &= strbitspostfix
        bitstoipadd = strbitsprefix
        netbitstoidentifystartendip(0) = Microsoft.VisualBasic.Left(strbitsprefix, 8)
        netbitstoidentifystartendip(3) = Microsoft.VisualBasic.Right(strbitsprefix, 8)
        ' The two middle octets come from dropping the last 8 bits and then the first 8, which
        ' leaves 16 bits to split in half.
        netbitsbeforfirst = Microsoft.VisualBasic.Left(strbitsprefix, Len(strbitsprefix) - 8)
        netbitsbeforfirst = Microsoft.VisualBasic.Right(netbitsbeforfirst, Len(netbitsbeforfirst) - 8)
        netbitstoidentifystartendip(1) = Microsoft.VisualBasic.Left(netbitsbeforfirst, 8)
        netbitstoidentifystartendip(2) = Microsoft.VisualBasic.Right(netbitsbeforfirst, 8)
        For iterate_net As Integer = 0 To 3
            Dim strnetbitstoip As String = netbitstoidentifystartendip(iterate_net)
            ' strbitsprefix is reused as a numeric accumulator, and late binding makes adding a
            ' power of two to it numeric addition. Each "1" at position i of the octet adds
            ' 2^(8-i), so "11110000" gives 128+64+32+16 = 240.
            strbitsprefix = 0
            For iterate_char As Integer = 1 To Len(netbitstoidentifystartendip(iterate_net))
                If (Microsoft.VisualBasic.Left(strnetbitstoip, 1) = 1) Then
                    strbitsprefix += 2 ^ (Len(netbitstoidentifystartendip(iterate_net)) - iterate_char)
                End If
                strnetbitstoip = Microsoft.VisualBasic.Right(strnetbitstoip, (Len(strnetbitstoip) - 1))
            Next
            netbitstoidentifystartendip(iterate_net) = strbitsprefix
        Next
        bitstoipadd = netbitstoidentifystartendip(0)
        For iteate_count As Integer = 1 To 3
            bitstoipadd &= "." & netbitstoidentifystartendip(iteate_count)
        Next
        Return bitstoipadd
    End Function
    ''' <summary>
    ''' For each row of user_System_devices_map, finds the line "Begin " plus column 0 in
    ''' jconfig_pmt.jcf and stores the hostname from its system sub-block into column 1. If that
    ''' sub-block reaches another Begin or End line before a hostname, column 0 itself is stored.
    ''' For example, "Begin system" followed by "hostname = core1" stores "core1". Rows whose block
    ''' or system sub-block is absent keep column 1 unchanged, and the file is reopened for each
    ''' row.
    ''' </summary>
    Public Sub user_devicenames_find()
        Dim infhandle, counts, condisplay_tabbraces As Integer
        Dim strReadLine, readline_strcmp, storeidentifydevicename, strstoredevicename, strcurredevicename As String
        Dim stoern_brac_spc() As String
        Dim iterates As Integer
        infhandle = FreeFile()
        For iterates = 0 To UBound(user_System_devices_map, 1)
            strcurredevicename = "system"
            storeidentifydevicename = ""
            strReadLine = ""
            strstoredevicename = ""
            counts = 0
            condisplay_tabbraces = 0
            readline_strcmp = "Begin " & user_System_devices_map(iterates, 0)
            FileOpen(infhandle, gstrpath & "\" & "jconfig_pmt.jcf", OpenMode.Input)
            While Not (EOF(infhandle))
                strReadLine = LineInput(infhandle)
                ' Only an exact line match opens the device block, so extra spaces or different
                ' case do not match.
                If (strReadLine = readline_strcmp) Then
                    While Not EOF(infhandle)
                        strReadLine = LineInput(infhandle)
                        ' Any line containing "Begin" or "End" anywhere counts as a block marker.
                        ' The first nested Begin sets the path to its words after "Begin", and
                        ' later ones append their words to the path adopted so far.
                        If (InStr(strReadLine, "Begin") <> 0) Then
                            stoern_brac_spc = Split(Trim(strReadLine), " ")
                            If (strstoredevicename = "") Then
                                storeidentifydevicename = stoern_brac_spc(1)
                                For counts = 2 To UBound(stoern_brac_spc)
                                    storeidentifydevicename &= " " & stoern_brac_spc(counts)
                                Next
                            Else
                                storeidentifydevicename = strstoredevicename
                                For counts = 1 To UBound(stoern_brac_spc)
                                    storeidentifydevicename &= " " & stoern_brac_spc(counts)
                                Next
                            End If
                            ' A block is entered only at depth zero and only when its path is
                            ' contained in "system". Any other Begin raises the depth counter, so
                            ' its contents and its matching End are skipped.
                            If (InStr(strcurredevicename, storeidentifydevicename) <> 0 And condisplay_tabbraces = 0) Then
                                strstoredevicename = storeidentifydevicename
                                If (StrComp(strcurredevicename, storeidentifydevicename, CompareMethod.Text) = 0) Then
                                    Do
                                        strReadLine = LineInput(infhandle)
                                        ' Draining the file to EOF after storing a value ends both
                                        ' enclosing While loops as well as this Do.
                                        If Not (InStr(strReadLine, "Begin") = 0 And InStr(strReadLine, "End") = 0) Then
                                            user_System_devices_map(iterates, 1) = user_System_devices_map(iterates, 0)
                                            While Not (EOF(infhandle))
                                                strReadLine = LineInput(infhandle)
                                            End While
                                            Exit Do
                                        End If
                                        ' Every line in the system block before the hostname line
                                        ' must contain "=", otherwise index 1 is out of range and
                                        ' an exception is thrown.
                                        stoern_brac_spc = Split(strReadLine, "=")
                                        stoern_brac_spc(0) = Trim(stoern_brac_spc(0))
                                        stoern_brac_spc(1) = Trim(stoern_brac_spc(1))
                                        If (stoern_brac_spc(0) = "hostname") Then
                                            user_System_devices_map(iterates, 1) = stoern_brac_spc(1)
                                            While Not (EOF(infhandle))
                                                strReadLine = LineInput(infhandle)
                                            End While
                                            Exit Do
                                        End If
                                    Loop
                                End If
                            Else
                                condisplay_tabbraces += 1
                            End If
                        ElseIf (InStr(strReadLine, "End") <> 0) Then
                            condisplay_tabbraces -= 1
                            ' Depth below zero means the End of the device block itself was
                            ' reached. The outer loop then keeps reading to EOF, still looking for
                            ' a line equal to the header.
                            If (condisplay_tabbraces < 0) Then
                                Exit While
                            End If
                        End If
                    End While
                End If
            End While
            FileClose(infhandle)
        Next
    End Sub
#End Region
End Class
