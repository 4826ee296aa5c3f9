' Handles interface addressing, firewall filter terms and config text for the simulated device
' named by `system_device`. It works through shared module state: the `Connection`, the parsed
' `commands` array, `cmd_status` and `config_modified`. Most routines first turn the device name
' into its `dev_num` through `dev_names`, then read or update the `*_temp` tables with positional
' OleDb parameters. IPv4 and IPv6 assignment update both the device's own interface row and any
' peer row that names that interface as its next hop. The ACL and source-NAT savers rebuild text
' blocks from those tables and overwrite `config_stmt.txt`.
Imports System.Data.OleDb
Imports System.Math
Partial Module modsim

    ''' <summary>
    ''' OleDb ignores parameter names and binds by position, so `values` must appear in the same
    ''' order as the `?` marks in `sql`. A `Nothing` value is bound as an empty string, so callers
    ''' never pass a null parameter.
    ''' </summary>
    Private Function CreateParamCommand(sql As String, ParamArray values() As Object) As OleDbCommand
        Dim cmd As New OleDbCommand(sql, Connection)
        For Each value As Object In values
            If value Is Nothing Then value = ""
            cmd.Parameters.AddWithValue("?", value)
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Looks up the group type for the group named in `commands(3)` on the given device. Only the
    ''' first matching row is read. Returns "" when no row matches or the column holds DBNull.
    ''' </summary>
    Private Function functo_ret_typename(dev_num As Integer) As String
        Dim cmdgrp As OleDbCommand = CreateParamCommand("select type_name from BGP_negdetails_temp where dev_num=? and group_name=?", dev_num, commands(3))
        Dim rdrgrp As OleDbDataReader = cmdgrp.ExecuteReader
        Dim grptyp As String

        If rdrgrp.HasRows Then
            rdrgrp.Read()
            grptyp = If(IsDBNull(rdrgrp.Item(0)), "", CStr(rdrgrp.Item(0)))
        Else
            grptyp = ""
        End If
        rdrgrp.Close()
        Return grptyp
    End Function

    ''' <summary>
    ''' An address containing ":" is treated as IPv6 and handed to `ipv6add_add`. Note that it
    ''' passes the module-level `stripvaddr` rather than this argument.
    ''' </summary>
    Public Sub ip_add(interf_name As String, ip_add As String)
        Dim found_col As Integer
        found_col = InStr(ip_add, ":")
        If found_col > 0 Then
            '	if ipv6 address is to be given
            ipv6add_add(interf_name, stripvaddr)
        Else


            Dim ipframetocheckip() As String
            Dim ip_addr As String = ""
            Dim mask_addr As String = ""

            ipframetocheckip = Split(ip_add, "/")
            ip_addr = ipframetocheckip(0)
            mask_addr = ipframetocheckip(1)

            Dim dev_num As Integer
            Dim cmd_devnum As OleDbCommand = CreateParamCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
            Dim rdr_devnum As OleDbDataReader = cmd_devnum.ExecuteReader
            ' Read is not checked, so the device name must exist in `dev_names`; the first
            ' matching row supplies the number.
            rdr_devnum.Read()
            dev_num = rdr_devnum.Item(0)
            rdr_devnum.Close()

            ' An address counts as taken when any row using it belongs to another interface or
            ' another device. Re-entering the same address on the same interface passes this
            ' check.
            cmd_devnum = CreateParamCommand("select * from interface_details_temp where interface_ip = ? and (interface_name <> ? or dev_num <> ?) ", ip_addr, interf_name, dev_num)
            rdr_devnum = cmd_devnum.ExecuteReader()
            If rdr_devnum.HasRows Then
                rdr_devnum.Read()
                ' On a conflict only `cmd_status` is set. No table is changed and
                ' `config_modified` stays as it was.
                cmd_status = "This Address has already been assigned,please Choose another address"
                rdr_devnum.Close()
            Else
                rdr_devnum.Close()
                config_modified = True
                cmd_devnum = CreateParamCommand("UPDATE interface_details_temp SET  interface_ip  = ? ,interface_mask  = ? where interface_name = ? and dev_num = ?", ip_addr, mask_addr, interf_name, dev_num)
                cmd_devnum.ExecuteNonQuery()

                ' Peer rows identify this interface by `next_dev` holding the device name, not its
                ' number. This keeps the far end's view of the link in step with the new address.
                cmd_devnum = CreateParamCommand("UPDATE interface_details_temp SET next_interface_ip  = ? ,next_interface_mask  = ? where next_interface_name = ? and next_dev = ? ", ip_addr, mask_addr, interf_name, system_device)
                cmd_devnum.ExecuteNonQuery()

                'update subnet_details whenever create vlan command is given,basically, giving an ip address to vlan addressing directly results in creating a subnet
                If commands(1) = "vlan" Then
                    updatevlan_dettable()
                End If
                ' The loopback gets an extra inserted row whose peer fields hold the 'UA' marker
                ' and whose protocol is 'd'. This happens after the update above, which only
                ' touches rows that already exist.
                If interf_name = "lo0" Then
                    cmd_devnum = CreateParamCommand("insert into interface_details_temp(interface_name,interface_ip,int_status,interface_mask,next_dev,next_interface_name,next_interface_ip,next_interface_mask,interface_group,interface_protocol,dev_num) values (?,?,?,?,'UA','UA','UA','UA','UA','d',?)", interf_name, ip_addr, True, mask_addr, dev_num)
                    cmd_devnum.ExecuteNonQuery()
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Mirrors `ip_add` for `DHCP_Details_temp`: it updates the device's own row by `ref` =
    ''' `dev_num`, and peer rows by `next_hop_dev` = the device name. A fresh random MAC is
    ''' generated on every call, so the stored MAC changes each time an address is set.
    ''' </summary>
    Private Sub update_dhcptable_deviceipaddress(stripadd As String, strmaskadd As String, interf_name As String)
        Dim dev_num As Integer
        Dim macadd As String
        macadd = "00A0.c914." & CreateMacAddr()
        Dim cmd_devnum As OleDbCommand = CreateParamCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        Dim rdr_devnum As OleDbDataReader = cmd_devnum.ExecuteReader
        rdr_devnum.Read()
        dev_num = rdr_devnum.Item(0)
        rdr_devnum.Close()
        'perform all updation of ip details for security device
        cmd_devnum = CreateParamCommand("UPDATE DHCP_Details_temp SET  ip_addr  = ? ,mask_addr  = ?, mac_addr=? where int_name = ? and ref = ?", stripadd, strmaskadd, macadd, interf_name, dev_num)
        cmd_devnum.ExecuteNonQuery()
        cmd_devnum = CreateParamCommand("UPDATE DHCP_Details_temp SET next_hop_ip  = ? where next_hop_intname = ? and next_hop_dev = ? ", stripadd, interf_name, system_device)
        cmd_devnum.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' IPv6 addresses are classified by the number of ":"-separated groups. Four groups are treated
    ''' as a prefix that gets an interface ID appended; eight groups are treated as a full address.
    ''' </summary>
    Private Sub ipv6add_add(interf_name As String, ip_add As String)
        '' assign ipv6 address to the security device
        ''   Basically update the ipv6_details_temp table for security device and other devices for their interface
        Dim Ipsplittedarray() As String
        Dim ipv6intid As String = ""
        Dim int_id As Integer
        Dim next_dev As String = ""
        Dim next_intname As String = ""
        Dim next_hop_ip As String = ""
        Dim next_hop_netmask As String = ""
        Dim indeex As Integer = 0
        Dim eui64format As Boolean

        Dim macadd As String
        macadd = "00A0.c914."
        macadd &= CreateMacAddr()
        'perform all updation of ip details at security device

        'find the dev num of the device for which you are entering ip address
        Dim cmd_devnum As OleDbCommand = CreateParamCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        Dim rdr_devnum As OleDbDataReader = cmd_devnum.ExecuteReader
        rdr_devnum.Read()
        ' `int_id` holds the device number here, but it is reused further down for the next-hop
        ' device's number.
        int_id = rdr_devnum.Item(0)
        rdr_devnum.Close()

        ''Split the ipaddress in order to check whether full ip address or only network part of ip address is given
        Ipsplittedarray = Split(ip_add, ":")
        ' Four groups, such as "2001:db8:1:2", give UBound 3. Any other group count, such as a
        ' compressed "::" form, leaves `ipv6intid` as "", so the table update is skipped. The
        ' link-local and save calls still run, with `eui64format` False.
        If UBound(Ipsplittedarray) > 0 And UBound(Ipsplittedarray) = 3 Then
            cmd_devnum = New OleDbCommand("select count(int_index) from IPV6_Info_temp where ip_fulladd<>'UA'", Connection)
            rdr_devnum = cmd_devnum.ExecuteReader
            rdr_devnum.Read()
            indeex = rdr_devnum.Item(0)
            ' The count looks only at rows that are assigned (`ip_fulladd` <> 'UA'), while the max
            ' covers all rows. With no assigned rows the index starts at 1; otherwise it is the
            ' highest index plus one.
            If Not indeex = 0 Then
                cmd_devnum = New OleDbCommand("select max(int_index) from IPV6_Info_temp", Connection)
                rdr_devnum.Close()
                rdr_devnum = cmd_devnum.ExecuteReader
                rdr_devnum.Read()
                indeex = rdr_devnum.Item(0)
                indeex += 1
            Else
                indeex += 1
            End If

            ' Example: prefix "2001:db8:1:2" with max `int_index` 4 gives index 5. The address
            ' becomes "2001:db8:1:2:0000:FEFF:FE00:0005" and the interface ID becomes
            ' "0000:FEFF:FE00:0005".
            ip_add = ip_add & ":0000:FEFF:FE00:" & indeex.ToString("0000")
            ipv6intid = "0000:FEFF:FE00:" & indeex.ToString("0000")
            rdr_devnum.Close()
            eui64format = True

        ElseIf (UBound(Ipsplittedarray)) > 0 And UBound(Ipsplittedarray) = 7 Then
            ipv6intid = "UA"
            cmd_devnum = CreateParamCommand("select ip_fulladd from IPV6_Info_temp  where ip_fulladd = ? and (int_name <> ? or ref <> ?) ", ip_add, interf_name, int_id)
            rdr_devnum = cmd_devnum.ExecuteReader()
            If rdr_devnum.HasRows Then
                rdr_devnum.Read()
                cmd_status = "This Address has already been assigned,please Choose another address"
                rdr_devnum.Close()
                Exit Sub
            Else
                rdr_devnum.Close()
            End If
            eui64format = False
        End If

        If Not ipv6intid = "" Then
            ' `prflen` and `strentaddr` come from module state set before this call. The stored
            ' row keeps the generated index and MAC together with the EUI-64 flag that
            ' `fetchipv6add` later reads back.
            cmd_devnum = CreateParamCommand("update IPV6_Info_temp set ip_fulladd=?, subnet_mask=?, interface_id=?, int_index=?,mac_addr=?, ip_entadd =?, eui_format=? where ref= ? and int_name = ?", ip_add, CStr(prflen), ipv6intid, indeex, macadd, strentaddr, eui64format, int_id, interf_name)
            cmd_devnum.ExecuteNonQuery()


            ''Now check whether the ip address has leading device and interface defined
            cmd_devnum = CreateParamCommand("SELECT next_hop_dev,next_hop_intname from IPV6_Info_temp  where int_name = ? and ref = ?   ", interf_name, int_id)
            rdr_devnum = cmd_devnum.ExecuteReader()

            If rdr_devnum.HasRows Then
                rdr_devnum.Read()
                next_dev = rdr_devnum.Item(0)
                next_intname = rdr_devnum.Item(1)

            End If
            rdr_devnum.Close()
            ' A peer is only updated when the next-hop device and interface are both set and not
            ' 'UA'. The peer's row then receives this address and prefix length as its next hop.
            If Not next_dev = "" And Not next_dev = "UA" Then

                ' `SELECT *` is read by position, so this assumes `dev_num` is the first column of
                ' `dev_names`. Read is unchecked, so the named device must exist.
                cmd_devnum = CreateParamCommand("SELECT * from dev_names where dev_name = ? ", next_dev)
                rdr_devnum = cmd_devnum.ExecuteReader()
                rdr_devnum.Read()
                int_id = rdr_devnum.Item(0)
                If Not next_intname = "" And Not next_intname = "UA" Then
                    cmd_devnum = CreateParamCommand("update IPV6_Info_temp set next_hopip=?,next_hopmask=? where int_name =? and ref =?", ip_add, CStr(prflen), next_intname, int_id)
                    cmd_devnum.ExecuteNonQuery()
                End If

            End If
            rdr_devnum.Close()
        End If
        ' These two calls run on every path that reaches here, including when no table row was
        ' updated.
        updateipv6_linklocaladdr(interf_name)
        saveipv6det_toconffile(interf_name, eui64format)

    End Sub
    ''' <summary>
    ''' Builds a four-character suffix of two letter+digit pairs, e.g. "b3e7". Callers prefix it
    ''' with "00A0.c914." to form a dotted MAC string. Reseeding from the time of day means calls
    ''' made close together can repeat values.
    ''' </summary>
    Public Function CreateMacAddr() As String
        Dim i As Integer
        Dim dt As DateTime
        dt = TimeOfDay
        Dim macAddress As String = ""
        ' Use the current time of day as seed
        Randomize(dt.ToOADate())
        ' Loop creating each octet with the pattern {Random Alphabet} + {Random Num}
        For i = 0 To 1
            macAddress = macAddress & RandomLetter() & zerotoNine()
        Next
        Return macAddress
    End Function

    Function RandomLetter() As String
        ' Mod binds tighter than +, so the offset added to 97 stays below 6 before `CInt` rounds
        ' it. The result is a code from 97 to 103, a lowercase letter from 'a' to 'g'.
        Return Chr(CInt(97 + Rnd() * 8.6215E+08F Mod 6))
    End Function
    Function zerotoNine() As String
        ' As in `RandomLetter`, the remainder below 10 is added to 48 and then rounded by `CInt`.
        Return Chr(CInt(48 + Rnd() * 8.6215E+08F Mod 10))
    End Function

    ''' <summary>
    ''' Renders one interface's IPv6 setting as an indented "family inet6" block. Rows with the
    ''' EUI-64 flag get a nested "eui-64" line under the address. Returns "" when the interface has
    ''' no row or its address is 'UA'. It reads `IPV6_Info_pmt` rather than the temp table the
    ''' assignment code writes.
    ''' </summary>
    Private Function fetchipv6add(strintname As String) As String
        Dim strdat As String = ""
        Dim dev_num As Integer
        Dim strip As String = ""
        Dim strprflen As String = ""

        Dim cmd_devnum As OleDbCommand = CreateParamCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        Dim rdr_devnum As OleDbDataReader = cmd_devnum.ExecuteReader
        rdr_devnum.Read()
        dev_num = rdr_devnum.Item(0)
        rdr_devnum.Close()
        ' `eui_format` is converted straight to Boolean, so a DBNull in that column would throw.
        cmd_devnum = CreateParamCommand("select ip_fulladd,subnet_mask,eui_format from IPV6_Info_pmt where ref=? and int_name=?", dev_num, strintname)
        rdr_devnum = cmd_devnum.ExecuteReader()
        If rdr_devnum.HasRows Then
            rdr_devnum.Read()
            strip = rdr_devnum.Item(0)
            strprflen = rdr_devnum.Item(1)
            Dim eui64format As Boolean = rdr_devnum.Item(2)
            If eui64format Then
                If Not strip = "UA" Then
                    strdat = Space(20) & "family inet6 {" & vbCrLf & Space(25) & "address = " & strip & "/" & strprflen & " {" & vbCrLf & Space(30) & "eui-64" & vbCrLf & Space(25) & "}" & vbCrLf & Space(20) & "}"
                End If
            Else
                If Not strip = "UA" Then
                    strdat = Space(20) & "family inet6 {" & vbCrLf & Space(25) & "address = " & strip & "/" & strprflen & vbCrLf & Space(20) & "}"

                End If
            End If
        End If
        rdr_devnum.Close()
        Return strdat

    End Function

    ''' <summary>
    ''' The filter name comes from `commands(4)`. Both branches run the same update, and
    ''' `update_ACL_table` creates the term row itself when it is missing.
    ''' </summary>
    Private Sub procto_update_acltable()
        Dim filter_name As String = commands(4)
        Dim dev_num As Integer
        Dim cmd_devnum As OleDbCommand = CreateParamCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        Dim rdr_devnum As OleDbDataReader = cmd_devnum.ExecuteReader
        rdr_devnum.Read()
        dev_num = rdr_devnum.Item(0)
        rdr_devnum.Close()
        cmd_devnum = CreateParamCommand("select * from ACL_temp where filter_name=? and ref=?", filter_name, dev_num)
        rdr_devnum = cmd_devnum.ExecuteReader()
        If Not rdr_devnum.HasRows Then
            'insert data into the table and be done with it,there is no harm
            update_ACL_table(filter_name, dev_num)
        Else
            update_ACL_table(filter_name, dev_num)
        End If

    End Sub


    ''' <summary>
    ''' Expects the term name in `commands(6)`, "from" or "then" in `commands(7)`, the match or
    ''' action keyword in `commands(8)` and its value in `commands(9)`. Nothing happens when
    ''' `commands(5)` is empty.
    ''' </summary>
    Private Sub update_ACL_table(filtname As String, intdevnum As Integer)
        Dim cmd_devnum As OleDbCommand
        Dim termname As String
        Dim Saddr As String
        Dim Smask As String
        Dim Daddr As String
        Dim Dmask As String
        Dim thenact As String = ""

        If Not commands(5) = "" Then
            termname = commands(6)
            ' The term row is ensured first so that each UPDATE below has a row to change.
            check_termnameexists(filtname, intdevnum, termname)
            If commands(7) = "from" Then
                If commands(8) = "source-address" Then
                    Dim ipsplitarr() As String = Split(commands(9), "/")
                    Saddr = ipsplitarr(0)
                    Smask = ipsplitarr(1)
                    cmd_devnum = CreateParamCommand("update ACL_temp set SAddr=?,SMask=? where filter_name=? and ref=? and term_name=?", Saddr, Smask, filtname, intdevnum, termname)
                    cmd_devnum.ExecuteNonQuery()
                ElseIf commands(8) = "destination-address" Then
                    Dim ipsplitarr() As String = Split(commands(9), "/")
                    Daddr = ipsplitarr(0)
                    Dmask = ipsplitarr(1)
                    cmd_devnum = CreateParamCommand("update ACL_temp set DAddr=?,DMask=? where filter_name=? and ref=? and term_name=?", Daddr, Dmask, filtname, intdevnum, termname)
                    cmd_devnum.ExecuteNonQuery()
                ElseIf commands(8) = "protocol" Then
                    cmd_devnum = CreateParamCommand("update ACL_temp set Protocol_type=? where filter_name=? and ref=? and term_name=?", commands(9), filtname, intdevnum, termname)
                    cmd_devnum.ExecuteNonQuery()
                ElseIf commands(8) = "port" Then
                    cmd_devnum = CreateParamCommand("update ACL_temp set port_type=? where filter_name=? and ref=? and term_name=?", commands(9), filtname, intdevnum, termname)
                    cmd_devnum.ExecuteNonQuery()
                End If
            ElseIf commands(7) = "then" Then
                ' Accept is stored as "ac" and reject as "rej". Any other keyword stores "" and
                ' clears an earlier action.
                If commands(8) = "accept" Then
                    thenact = "ac"
                ElseIf commands(8) = "reject" Then
                    thenact = "rej"
                End If
                cmd_devnum = CreateParamCommand("update ACL_temp set then_action=? where filter_name=? and ref=? and term_name=?", thenact, filtname, intdevnum, termname)
                cmd_devnum.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts a (filter, term, device) row into `ACL_temp` unless a row with that term already
    ''' exists for the filter on this device, so repeated term commands do not add duplicates.
    ''' Column 0 is read as the filter name and column 1 as the term name, and DBNull is treated as
    ''' "".
    ''' </summary>
    Private Sub check_termnameexists(filtname As String, intdevnum As Integer, tername As String)
        Dim cmd_devnum As OleDbCommand
        Dim rdr_devnum As OleDbDataReader
        Dim tname As String
        Dim termexists As Boolean = False
        Dim filtname_tocheck As String = ""

        cmd_devnum = CreateParamCommand("select * from ACL_temp where ref=? and filter_name=?", intdevnum, filtname)
        rdr_devnum = cmd_devnum.ExecuteReader()
        If rdr_devnum.HasRows Then
            Do While rdr_devnum.Read()
                filtname_tocheck = IIf(IsDBNull(rdr_devnum(0)) = True, "", rdr_devnum(0))
                tname = IIf(IsDBNull(rdr_devnum(1)) = True, "", rdr_devnum(1))
                If filtname = filtname_tocheck Then
                    If tername = tname Then
                        termexists = True
                        Exit Do
                    End If
                Else
                    ' Only rows of this filter are selected, so this branch is not normally reached.
                    Exit Do
                End If
            Loop
            If termexists = False Then
                'means there is no entry for the term in the acl_temp table.Insert the record
                cmd_devnum = CreateParamCommand("insert into ACL_temp(filter_name,term_name,ref) values(?,?,?)", filtname, tername, intdevnum)
                cmd_devnum.ExecuteNonQuery()
            End If
        Else

            'means there is no entry for the term in the acl_temp table.Insert the record
            cmd_devnum = CreateParamCommand("insert into ACL_temp(filter_name,term_name,ref) values(?,?,?)", filtname, tername, intdevnum)
            cmd_devnum.ExecuteNonQuery()
        End If

        rdr_devnum.Close()
    End Sub
    ''' <summary>
    ''' Writes every ACL row of the current device as one "firewall { family inet { filter ... } }"
    ''' text. The output file is opened with OpenMode.Output, so it replaces whatever
    ''' `config_stmt.txt` held.
    ''' </summary>
    Private Sub save_acldet_tofile()
        Dim cmd_devnum As OleDbCommand
        Dim rdr_devnum As OleDbDataReader
        Dim fileacl As Integer = FreeFile()
        Dim fail_num As Integer
        Dim acl_stmt As String = ""
        Dim filname As String
        Dim tername As String
        Dim protype As String
        Dim aplnval As String
        Dim saddr As String
        Dim smask As String
        Dim daddr As String
        Dim dmask As String
        Dim thenact As String = ""
        Dim concatstr As String = ""
        Dim termstring As String = ""
        Dim prevfil As String = ""
        fail_num = function_toretdevicenumber(system_device)
        ' Columns are read by position 0 to 8, so the `ACL_temp` column order must match the
        ' assignments below. The filter name in column 0 is not checked for DBNull.
        cmd_devnum = New OleDbCommand("select * from ACL_temp where ref=" & fail_num, Connection)
        rdr_devnum = cmd_devnum.ExecuteReader

        Do While rdr_devnum.Read
            filname = rdr_devnum.Item(0)
            tername = IIf(IsDBNull(rdr_devnum.Item(1)) = True, "", rdr_devnum.Item(1))
            protype = IIf(IsDBNull(rdr_devnum.Item(2)) = True, "", rdr_devnum.Item(2))
            aplnval = IIf(IsDBNull(rdr_devnum.Item(3)) = True, "", rdr_devnum.Item(3))
            saddr = IIf(IsDBNull(rdr_devnum.Item(4)) = True, "", rdr_devnum.Item(4))
            smask = IIf(IsDBNull(rdr_devnum.Item(5)) = True, "", rdr_devnum.Item(5))
            daddr = IIf(IsDBNull(rdr_devnum.Item(6)) = True, "", rdr_devnum.Item(6))
            dmask = IIf(IsDBNull(rdr_devnum.Item(7)) = True, "", rdr_devnum.Item(7))
            thenact = IIf(IsDBNull(rdr_devnum.Item(8)) = True, "", rdr_devnum.Item(8))
            ' The firewall header is written once. A filter block is closed and a new one opened
            ' whenever the filter name differs from the previous row.
            If acl_stmt = "" Then
                acl_stmt = Space(5) & "firewall {" & vbCrLf & Space(10) & "family inet {" & vbCrLf & Space(15) & "filter " & filname & " {"
            ElseIf Not filname = prevfil Then
                acl_stmt = acl_stmt & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "filter " & filname & " {"
            End If
            prevfil = filname
            concatstr = functoret_termdetails(tername, protype, aplnval, saddr, smask, daddr, dmask, thenact)
            termstring = vbCrLf & concatstr
            acl_stmt = acl_stmt & termstring
        Loop
        rdr_devnum.Close()

        ' With no ACL rows the statement stays empty.
        If Not acl_stmt = "" Then acl_stmt = acl_stmt & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        ' With no ACL rows, an empty line is still written and replaces the file's earlier
        ' contents.
        FileOpen(fileacl, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(fileacl, acl_stmt)

        FileClose(fileacl)
    End Sub
    ''' <summary>
    ''' Renders every source-NAT pool of the current device as a "pool name { address { start to
    ''' end; } }" entry inside one "source { }" block. It overwrites the same `config_stmt.txt` file
    ''' that `save_acldet_tofile` writes.
    ''' </summary>
    Private Sub save_sourcenatpool_tofile()
        Dim filesrcnat As Integer = FreeFile()
        Dim fail_num As Integer
        Dim srcnatsttmt As String
        Dim concatstr As String = ""
        Dim cmd_devnum As OleDbCommand
        Dim rdr_devnum As OleDbDataReader
        Dim pooladdinterfac As Boolean
        Dim poolstringadd As String = ""
        fail_num = function_toretdevicenumber(system_device)
        cmd_devnum = New OleDbCommand("select * from sourcenatpool_temp where ref=" & fail_num, Connection)
        rdr_devnum = cmd_devnum.ExecuteReader
        Do While rdr_devnum.Read
            ' Column 4 is converted to Boolean, so a DBNull there would throw. When true, the pool
            ' gets a "port no-translation" line; otherwise that line is left blank.
            pooladdinterfac = rdr_devnum.Item(4)
            If pooladdinterfac = True Then
                poolstringadd = "port no-translation"
            Else
                poolstringadd = ""
            End If
            ' Column 0 is used as the pool name, and columns 1 and 2 as the start and end of its
            ' address range.
            concatstr = concatstr & vbCrLf & Space(10) & "pool " & rdr_devnum.Item(0) & " {" & vbCrLf & Space(15) & "address {" & vbCrLf & Space(20) & rdr_devnum.Item(1) & " to " & rdr_devnum.Item(2) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & poolstringadd & vbCrLf & Space(10) & "}"
        Loop
        rdr_devnum.Close()
        ' With no pools the block is still written, as an empty "source { }".
        srcnatsttmt = Space(5) & "source {" & vbCrLf & concatstr & vbCrLf & Space(5) & "}"

        FileOpen(filesrcnat, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(filesrcnat, srcnatsttmt)
        FileClose(filesrcnat)
    End Sub

End Module
