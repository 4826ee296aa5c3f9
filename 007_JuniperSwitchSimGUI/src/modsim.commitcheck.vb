' Carries out the commit step of the simulated switch CLI. commit_check saves the permanent config
' file to a rollback file, rotates each configuration table set from _pmt to _roll and from _temp
' to _pmt, then copies the working config file over the permanent one. Every rotation keeps a
' fixed order (clear roll, copy pmt into roll, clear pmt, copy temp into pmt), so the previous
' commit stays available one step back. The DHCP and NAT helpers repeat that rotation for their
' own tables. con_bits_toipadd_format turns a prefix length into a dotted mask, and
' user_devicenames_find reads the newly committed file to fill hostnames into the shared device
' map.
Imports System.Data.OleDb

Partial Module modsim

    ''' <summary>
    ''' Commits the working configuration. It clears config_modified first, and at the end sets
    ''' cmd_status to "commit complete" and blnCommited to True. When config_load is set, it also
    ''' refreshes the device names and CLI prompt from the new permanent file. A failing file open
    ''' or query raises out of the routine, and the steps already run stay applied.
    ''' </summary>
    Sub commit_check(ByVal cmd_typed As String) ' Sub routine for performing commit checks and part of commit operation
        Dim array_str() As String
        array_str = Split(cmd_typed)

        config_modified = False
        Dim f1 As Integer
        Dim f2 As Integer
        Dim config_line As String
        f1 = FreeFile()
        ' The permanent file is copied first because it is overwritten from jconfig_tmp.jcf near
        ' the end. Opening the rollback file for Output empties it, so it ends up an exact
        ' line-by-line copy of the last commit.
        FileOpen(f1, App_path() & "\jconfig_pmt.jcf", OpenMode.Input) ' open permanent config file - this file contains all permanent configuration done already (also called commit)
        f2 = FreeFile()
        FileOpen(f2, App_path() & "\jconfig_roolback.jcf", OpenMode.Output) ' open previous configuration file
        Do Until EOF(f1)
            config_line = LineInput(f1)
            PrintLine(f2, config_line) ' move last commit to a roll back config file - this is put last commit config to roll back config file which should contain the previous configuration
        Loop
        FileClose(f1)
        FileClose(f2)
        Dim cmd As OleDbCommand

        ' Each table set follows the same four steps. _pmt must be read into _roll before it is
        ' cleared, or the last commit would be lost. The SELECT * copies depend on the _roll, _pmt
        ' and _temp tables of a set having matching column layouts.
        cmd = New OleDbCommand("DELETE * from interface_details_roll", Connection) 'do the similar stuff for interface_details table
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("INSERT INTO interface_details_roll SELECT * FROM interface_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from interface_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vlan_details_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vlan_details_roll select * from vlan_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vlan_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vlan_details_pmt select * from vlan_details_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vlan_interfacedet_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vlan_interfacedet_roll select * from vlan_interfacedet_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vlan_interfacedet_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vlan_interfacedet_pmt select * from vlan_interfacedet_temp", Connection)
        cmd.ExecuteNonQuery()

        ' POE settings use two table sets, per-interface and general, and each is rotated the same
        ' way.
        cmd = New OleDbCommand("delete * from poe_intdetails_roll", Connection) 'do the similar stuff for POE config
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into poe_intdetails_roll select * from poe_intdetails_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from poe_intdetails_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into poe_intdetails_pmt select * from poe_intdetails_temp", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from poe_details_roll", Connection) 'do the similar stuff for POE config
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into poe_details_roll select * from poe_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from poe_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into poe_details_pmt select * from poe_details_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from stp_details_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into stp_details_roll select * from stp_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from stp_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into stp_details_pmt select * from stp_details_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from stp_interfacedet_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into stp_interfacedet_roll select * from stp_interfacedet_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from stp_interfacedet_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into stp_interfacedet_pmt select * from stp_interfacedet_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vstp_details_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vstp_details_roll select * from vstp_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vstp_details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vstp_details_pmt select * from vstp_details_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from vstp_interfacedet_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vstp_interfacedet_roll select * from vstp_interfacedet_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from vstp_interfacedet_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into vstp_interfacedet_pmt select * from vstp_interfacedet_temp", Connection)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from interface_holdtime_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into interface_holdtime_roll select * from interface_holdtime_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from interface_holdtime_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into interface_holdtime_pmt select * from interface_holdtime_temp", Connection)
        cmd.ExecuteNonQuery()

        Dim file1 As Integer 'do it for schedule config
        Dim file2 As Integer
        Dim file As String
        file1 = FreeFile()
        FileOpen(file1, App_path() & "\jconfig_tmp.jcf", OpenMode.Input)
        file2 = FreeFile()
        ' Opening for Output empties jconfig_pmt.jcf, so once this loop starts the rollback file
        ' is the only copy of the previous commit.
        FileOpen(file2, App_path() & "\jconfig_pmt.jcf", OpenMode.Output)
        Do Until EOF(file1)
            file = LineInput(file1)
            PrintLine(file2, file)
        Loop
        cmd_status = "commit complete"
        FileClose(file1)
        FileClose(file2)
        ' This runs after both files are closed, so user_devicenames_find reads the complete new
        ' permanent file. Row 0 of the device map supplies the prompt names. For example, a stored
        ' hostname of sw1 gives user_host "user@sw1", followed by whatever prompt holds.
        If config_load Then
            user_devicenames_find()
            system_device = user_System_devices_map(0, 0)
            user_device = user_System_devices_map(0, 1)
            user_host = "user@" + user_device
            cli_prompt = user_host + prompt
            config_load = False
        End If
        blnCommited = True

    End Sub

    ''' <summary>
    ''' Applies the same roll/pmt/temp rotation to the DHCP tables. commit_check does not call it,
    ''' so these tables rotate only when this routine is called on its own.
    ''' </summary>
    Private Sub insert_update_dhcptable() 'update/insert the dhcp table
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from DHCP_Details_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into DHCP_Details_roll select * from DHCP_Details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from DHCP_Details_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into DHCP_Details_pmt select * from DHCP_Details_temp", Connection)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Rotates five NAT table sets the same way: source NAT rules and pools, destination NAT rules
    ''' and pools, and static NAT. commit_check does not call it.
    ''' </summary>
    Private Sub insert_update_nattables()
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from sourcenat_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into sourcenat_roll select * from sourcenat_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sourcenat_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into sourcenat_pmt select * from sourcenat_temp", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sourcenatpool_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into sourcenatpool_roll select * from sourcenatpool_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sourcenatpool_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into sourcenatpool_pmt select * from sourcenatpool_temp", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from destnat_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into destnat_roll select * from destnat_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from destnat_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into destnat_pmt select * from destnat_temp", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from destnatpool_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into destnatpool_roll select * from destnatpool_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from destnatpool_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into destnatpool_pmt select * from destnatpool_temp", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from staticnat_roll", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into staticnat_roll select * from staticnat_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from staticnat_pmt", Connection)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("insert into staticnat_pmt select * from staticnat_temp", Connection)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Converts a prefix length, given as text from 0 to 32, into a dotted-decimal mask. It builds
    ''' a 32-character string of that many 1s followed by 0s, cuts it into four 8-character octets,
    ''' and converts each octet from binary. For example, "20" gives 11111111 11111111 11110000
    ''' 00000000, which is 255.255.240.0. A value above 32 makes the zero padding width negative,
    ''' and PadRight then throws.
    ''' </summary>
    Function con_bits_toipadd_format(ByVal current_mask As String) As String
        'check each bit and convert to Ipadd format
        Dim newmask, mask_str, ipadd_str As String
        Dim strcount As Integer
        Dim str_bit As String
        Dim array_str(3) As String
        Dim counter As Integer
        mask_str = ""
        ipadd_str = ""
        ' current_mask is converted implicitly to an Integer width here and on the next line. With
        ' "0", the result is all zeros, 0.0.0.0.
        mask_str = mask_str.PadRight(current_mask, "1")
        ipadd_str = ipadd_str.PadRight(32 - current_mask, "0")
        mask_str = mask_str & ipadd_str

        newmask = mask_str
        ' The first and last octets are taken straight from the two ends. The middle 16 bits come
        ' from dropping 8 characters from each side, and that string is then split in half.
        array_str(0) = Left(mask_str, 8)
        array_str(3) = Right(mask_str, 8)
        ipadd_str = Left(mask_str, Len(mask_str) - 8)
        ipadd_str = Right(ipadd_str, Len(ipadd_str) - 8)
        array_str(1) = Left(ipadd_str, 8)
        array_str(2) = Right(ipadd_str, 8)

        For i = 0 To 3
            Dim j As Integer
            Dim val As Integer
            ipadd_str = array_str(i)
            strcount = Len(array_str(i))
            ' mask_str is reused as a running total. Adding numbers to it with + performs
            ' late-bound numeric addition, so it holds the octet's decimal value as text.
            mask_str = 0
            For j = 1 To strcount
                str_bit = Left(ipadd_str, 1)
                ' Bits are read left to right, so the j-th bit is worth 2^(8-j). For 11110000 the
                ' sum is 128+64+32+16 = 240.
                If str_bit = 1 Then mask_str = mask_str + (2 ^ (strcount - j))
                ipadd_str = Right(ipadd_str, Len(ipadd_str) - 1)
            Next
            array_str(i) = mask_str

        Next
        ' The four decimal octets are joined with dots, e.g. "255", "255", "240", "0" gives
        ' 255.255.240.0.
        mask_str = array_str(0)
        For i = 1 To 3
            mask_str = mask_str + "." & array_str(i)
        Next
        con_bits_toipadd_format = mask_str
    End Function
    ''' <summary>
    ''' For each device row in user_System_devices_map, searches jconfig_pmt.jcf for the line "Begin
    ''' " plus that row's column 0 name. It then walks the following lines looking for a block named
    ''' "system" and its hostname entry. The hostname found goes into column 1. If a Begin or End
    ''' line comes before any hostname key, column 1 gets the column 0 name instead. Rows where no
    ''' match is reached keep whatever column 1 already held.
    ''' </summary>
    Sub user_devicenames_find()
        Dim kount As Integer
        Dim lookup_str, file_str, ret_str, case_sen, begin_str As String
        Dim array_str() As String
        Dim i, j, k, configured_dev_count As Integer
        Dim ret_num, f1 As Integer

        f1 = FreeFile()
        For configured_dev_count = 0 To UBound(user_System_devices_map, 1)

            lookup_str = "system"
            ret_str = ""
            file_str = ""
            case_sen = ""
            kount = 0
            ret_num = 0
            ' The match is a whole-line comparison, so indentation or trailing spaces on the Begin
            ' line prevent it.
            begin_str = "Begin" + " " + user_System_devices_map(configured_dev_count, 0)
            FileOpen(f1, App_path() & "\jconfig_pmt.jcf", OpenMode.Input)
            Do Until EOF(f1)
                file_str = LineInput(f1)
                If file_str = begin_str Then
                    Do Until EOF(f1)
                        file_str = LineInput(f1)
                        If InStr(file_str, "Begin") Then
                            ' The block name is rebuilt from the words after "Begin". Once
                            ' case_sen holds a matched name, later names are appended to it, so
                            ' nested names build up a path separated by single spaces.
                            array_str = Split(Trim(file_str))
                            If case_sen = "" Then
                                ret_str = array_str(1)
                                For j = 2 To UBound(array_str, 1)
                                    ret_str = ret_str + " " + array_str(j)
                                Next
                            Else
                                ret_str = case_sen
                                For j = 1 To UBound(array_str, 1)
                                    ret_str = ret_str + " " + array_str(j)

                                Next
                            End If
                            ' InStr(lookup_str, ret_str) tests whether the block name is part of
                            ' "system", not the reverse. ret_num = 0 requires that no non-matching
                            ' block is still open. ret_num goes up for each such Begin and down
                            ' for each End, so entries inside other blocks are skipped.
                            If InStr(lookup_str, ret_str) <> 0 And ret_num = 0 Then
                                case_sen = ret_str
                                ' Entries are read only when the name matches "system" exactly,
                                ' ignoring case. After that, the loop reads on to EOF in every
                                ' case, so both outer loops stop and the first match wins.
                                If StrComp(lookup_str, ret_str, CompareMethod.Text) = 0 Then
                                    While True

                                        file_str = LineInput(f1)
                                        If InStr(file_str, "Begin") = 0 And InStr(file_str, "End") = 0 Then
                                            ' Entries have the form key = value, and both sides
                                            ' are trimmed before the key is compared. For example,
                                            ' "hostname = sw1" stores sw1. Lines with other keys
                                            ' are passed over and the next line is read.
                                            array_str = Split(file_str, "=")
                                            array_str(0) = Trim(array_str(0))
                                            array_str(1) = Trim(array_str(1))
                                            If array_str(0) = "hostname" Then
                                                user_System_devices_map(configured_dev_count, 1) = array_str(1)
                                                While Not EOF(f1)
                                                    file_str = LineInput(f1)
                                                End While
                                                Exit While

                                            End If
                                        Else


                                            ' A Begin or End line here means no hostname entry
                                            ' came first, so the device keeps its own name as its
                                            ' hostname.
                                            user_System_devices_map(configured_dev_count, 1) = user_System_devices_map(configured_dev_count, 0)
                                            While Not EOF(f1)
                                                file_str = LineInput(f1)
                                            End While
                                            Exit While

                                        End If

                                    End While
                                End If
                            Else
                                ret_num = ret_num + 1

                            End If



                        Else

                            ' Any line containing "End" drops one nesting level, closing a block
                            ' that did not match.
                            If InStr(file_str, "End") Then ret_num = ret_num - 1

                        End If ' end begin and end

                    Loop


                End If ' end if config string found closing

            Loop '******* end file given for search

            ' Closing here lets the next row reopen the file from its first line, reusing the same
            ' file number f1.
            FileClose(f1)

        Next
    End Sub


End Module
