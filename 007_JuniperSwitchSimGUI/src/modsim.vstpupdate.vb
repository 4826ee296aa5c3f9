' Applies parsed switch configuration commands to the temporary tables of an OLE DB database, and
' also writes a few small text files. Every method reads the same shared state: the tokenised
' `commands` array, the current `system_device` name and the open `Connection`. Most methods first
' look up the device's `dev_num` in `dev_names` and then issue parameterised updates or inserts
' that `create_paramcommand` builds. `update_vstptable` dispatches on `commands(4)` and passes
' interface-level settings to the two VSTP interface routines. `insertvlandet_tovstptable` must
' run for a VLAN before `update_vstpinterfacetable` can add interface rows for it, because new
' interface rows are copied from that VLAN's existing rows.
Imports System.IO
Imports System.Data.OleDb
Imports System.Diagnostics.Process
Imports System
Imports System.Threading.Thread

Partial Module modsim

    Private Function create_paramcommand(ByVal sqlstmt As String, ByVal ParamArray values() As Object) As OleDbCommand
        Dim paramcmd As OleDbCommand = New OleDbCommand(sqlstmt, Connection)
        For paramindex As Integer = 0 To values.Length - 1
            ' OLE DB binds parameters by position, not by name, so the order of `values` must
            ' match the order of the `?` marks. A `Nothing` value is bound as an empty string.
            paramcmd.Parameters.AddWithValue("@p" & paramindex, If(values(paramindex), ""))
        Next
        Return paramcmd
    End Function

    ''' <summary>
    ''' Stores one STP interface setting for interface `commands(3)`, choosing the setting by
    ''' `commands(4)`. It updates the interface's existing row, or inserts a new row that holds only
    ''' that setting. `intdevnum` is concatenated into the SQL as a number, while the text values
    ''' stay as parameters.
    ''' </summary>
    Private Sub updateallstp_interfaces(ByVal intdevnum As Integer)
        Dim cmd As OleDbCommand
        ' For "edge" the stored value is `commands(4)` itself, so the `edge` column receives the
        ' word "edge".
        If commands(4) = "edge" Then
            ' `checkfor_intname` does its own lookup of the device number from `system_device`, so
            ' it only agrees with this update when `intdevnum` belongs to that same device.
            If checkfor_intname(commands(3)) = True Then
                cmd = create_paramcommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=" & intdevnum, commands(4), commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & intdevnum & ",?)", commands(3), commands(4), system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "no-root-port" Then
            If checkfor_intname(commands(3)) = True Then
                ' "no-root-port" takes no value token and always stores 1.
                cmd = create_paramcommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=" & intdevnum, commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & "," & intdevnum & ",?)", commands(3), system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "mode" Then
            If checkfor_intname(commands(3)) = True Then
                cmd = create_paramcommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=" & intdevnum, commands(5), commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & intdevnum & ",?)", commands(3), commands(5), system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "priority" Then
            If checkfor_intname(commands(3)) = True Then
                ' `CDbl` throws on a non-numeric priority before any SQL runs, so the table is
                ' left unchanged.
                cmd = create_paramcommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=" & intdevnum, CDbl(commands(5)), commands(3))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & intdevnum & ",?)", commands(3), CDbl(commands(5)), system_device)
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns `True` when `stp_interfacedet_temp` already has a row for this interface name on the
    ''' current device.
    ''' </summary>
    Private Function checkfor_intname(ByVal intname As String) As Boolean
        Dim intdevnum As Integer
        Dim checkcmd As OleDbCommand
        Dim check_reader As OleDbDataReader
        Dim check_boolean As Boolean = False

        ' `LIKE` with a plain name matches like equality, but any `%` or `_` in the device name
        ' would act as a wildcard.
        checkcmd = create_paramcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        check_reader = checkcmd.ExecuteReader
        ' The result of `Read` is not checked. If no device matches, `Item(0)` throws instead of
        ' returning `False`.
        check_reader.Read()
        intdevnum = check_reader.Item(0)
        check_reader.Close()

        checkcmd = create_paramcommand("select * from stp_interfacedet_temp where int_name=? and dev_num=" & intdevnum, intname)
        check_reader = checkcmd.ExecuteReader

        ' `HasRows` only tests existence, so duplicate rows for the interface still give `True`.
        If check_reader.HasRows = False Then
            check_boolean = False
        Else
            check_boolean = True
        End If
        check_reader.Close()
        Return check_boolean

    End Function

    ''' <summary>
    ''' Applies one VSTP bridge timer or priority setting, or passes interface settings to the
    ''' interface routines. `commands(3)` names the VLAN, or "all" for every VLAN of the device,
    ''' `commands(4)` names the setting and `commands(5)` holds its value.
    ''' </summary>
    Private Sub update_vstptable()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intdevnum As Integer

        cmd = create_paramcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        dr = cmd.ExecuteReader
        dr.Read()
        intdevnum = dr.Item(0)
        dr.Close()

        ' A specific VLAN is matched by `vlan_id` when `number_check` accepts `commands(3)`.
        ' Otherwise it is matched by `vlan_name`. For example, "10" updates `vlan_id` 10, while
        ' "sales" updates the row named "sales".
        If commands(4) = "bridge-priority" And commands(3) <> "all" Then
            If number_check(commands(3)) = True Then
                cmd = create_paramcommand("update vstp_details_temp set bridge_priority=? where dev_num=" & intdevnum & " and vlan_id=?", CDbl(commands(5)), CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_details_temp set bridge_priority=? where dev_num=" & intdevnum & " and vlan_name=?", CDbl(commands(5)), commands(3))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "bridge-priority" And commands(3) = "all" Then
            ' With "all", only the device filter remains, so every VLAN row of this device gets
            ' the same priority.
            cmd = create_paramcommand("update vstp_details_temp set bridge_priority=? where dev_num=" & intdevnum, CDbl(commands(5)))
            cmd.ExecuteNonQuery()
        ElseIf commands(4) = "hello-time" And commands(3) <> "all" Then
            If number_check(commands(3)) = True Then
                cmd = create_paramcommand("update vstp_details_temp set hello_time=? where dev_num=" & intdevnum & " and vlan_id=?", CDbl(commands(5)), CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_details_temp set hello_time=? where dev_num=" & intdevnum & " and vlan_name=?", CDbl(commands(5)), commands(3))
                cmd.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "hello-time" And commands(3) = "all" Then
            cmd = create_paramcommand("update vstp_details_temp set hello_time=? where dev_num=" & intdevnum, CDbl(commands(5)))
            cmd.ExecuteNonQuery()
        ElseIf commands(4) = "forward-delay" And commands(3) <> "all" Then
            If number_check(commands(3)) = True Then
                cmd = create_paramcommand("update vstp_details_temp set forward_delay=? where dev_num=" & intdevnum & " and vlan_id=?", CDbl(commands(5)), CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_details_temp set forward_delay=? where dev_num=" & intdevnum & " and vlan_name=?", CDbl(commands(5)), commands(3))
                cmd.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "forward-delay" And commands(3) = "all" Then
            cmd = create_paramcommand("update vstp_details_temp set forward_delay=? where dev_num=" & intdevnum, CDbl(commands(5)))
            cmd.ExecuteNonQuery()
        ElseIf commands(4) = "max-age" And commands(3) <> "all" Then
            If number_check(commands(3)) = True Then
                cmd = create_paramcommand("update vstp_details_temp set max_age=? where dev_num=" & intdevnum & " and vlan_id=?", CDbl(commands(5)), CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_details_temp set max_age=? where dev_num=" & intdevnum & " and vlan_name=?", CDbl(commands(5)), commands(3))
                cmd.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "max-age" And commands(3) = "all" Then
            cmd = create_paramcommand("update vstp_details_temp set max_age=? where dev_num=" & intdevnum, CDbl(commands(5)))
            cmd.ExecuteNonQuery()
        ElseIf commands(4) = "interface" And commands(3) <> "all" Then
            ' The interface routines read `commands(5)` to `commands(7)`, so the interface name
            ' and its setting follow the keyword "interface".
            update_vstpinterfacetable()

        ElseIf commands(4) = "interface" And commands(3) = "all" Then
            update_vstpallinterfacetable()
        End If
    End Sub


    ''' <summary>
    ''' Expects commands(5) to be the interface name, commands(6) the setting and commands(7) its
    ''' value. Only the interface's own row of the VLAN and device changes; an interface with no row
    ''' yet first gets one, copied from the VLAN's rows.
    ''' </summary>
    Private Sub update_vstpinterfacetable()
        Dim cmd As OleDbCommand
        ' The column name is one of two fixed strings, so only the VLAN value travels as a
        ' parameter.
        Dim vlancol As String = "vlan_name"
        Dim vlanval As Object = commands(3)
        If number_check(commands(3)) = True Then
            vlancol = "vlan_id"
            vlanval = CDbl(commands(3))
        End If
        ' Checks whether this interface already has its own row in the chosen VLAN on this device.
        cmd = create_paramcommand("select int_name from vstp_interfacedet_temp where " & vlancol & "=? and dev_name=? and int_name=?", vlanval, system_device, commands(5))
        Dim rowreader As OleDbDataReader = cmd.ExecuteReader()
        Dim blnrow As Boolean = rowreader.HasRows
        rowreader.Close()
        If blnrow = False Then
            ' Copies the device and VLAN columns from the VLAN's existing rows, using the new
            ' interface name. `DISTINCT` collapses rows that share those four values, such as the
            ' VLAN's base row and rows for other interfaces, into one new row. If the VLAN has no
            ' row at all, nothing is inserted and the updates below change nothing.
            cmd = create_paramcommand("insert into vstp_interfacedet_temp(dev_num,dev_name,vlan_id,vlan_name,int_name) select distinct dev_num,dev_name,vlan_id,vlan_name,? from vstp_interfacedet_temp where " & vlancol & "=? and dev_name=?", commands(5), vlanval, system_device)
            cmd.ExecuteNonQuery()
        End If

        ' `commands(7)` decides whether its own text goes into the `block` column or the `log`
        ' column. Any other action word is ignored.
        If commands(6) = "bpdu-timeout-action" Then
            If commands(7) = "block" Then
                If number_check(commands(3)) = True Then
                    ' `int_name` is set to the same value it is filtered on, so the row keeps its
                    ' identity.
                    cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_id=? and dev_name=? and int_name=?", commands(5), commands(7), CDbl(commands(3)), system_device, commands(5))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_name=? and dev_name=? and int_name=?", commands(5), commands(7), commands(3), system_device, commands(5))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf commands(7) = "log" Then
                If number_check(commands(3)) = True Then
                    cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_id=? and dev_name=? and int_name=?", commands(5), commands(7), CDbl(commands(3)), system_device, commands(5))
                    cmd.ExecuteNonQuery()
                Else
                    cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_name=? and dev_name=? and int_name=?", commands(5), commands(7), commands(3), system_device, commands(5))
                    cmd.ExecuteNonQuery()
                End If
            End If

        ElseIf commands(6) = "cost" Then
            If number_check(commands(3)) = True Then
                ' `CDbl` on `commands(7)` throws for a non-numeric cost before the update runs.
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_id=? and dev_name=? and int_name=?", commands(5), CDbl(commands(7)), CDbl(commands(3)), system_device, commands(5))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_name=? and dev_name=? and int_name=?", commands(5), CDbl(commands(7)), commands(3), system_device, commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "disable" Then
            If number_check(commands(3)) = True Then
                ' "disable" takes no value and always writes 1 to `int_status`.
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_id=? and dev_name=? and int_name=?", commands(5), CDbl(commands(3)), system_device, commands(5))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_name=? and dev_name=? and int_name=?", commands(5), commands(3), system_device, commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "edge" Then
            If number_check(commands(3)) = True Then
                ' The value bound here is `commands(6)`, so `edge` receives the word "edge" rather
                ' than a further token.
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_id=? and dev_name=? and int_name=?", commands(5), commands(6), CDbl(commands(3)), system_device, commands(5))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_name=? and dev_name=? and int_name=?", commands(5), commands(6), commands(3), system_device, commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "mode" Then
            If number_check(commands(3)) = True Then
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_id=? and dev_name=? and int_name=?", commands(5), commands(7), CDbl(commands(3)), system_device, commands(5))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_name=? and dev_name=? and int_name=?", commands(5), commands(7), commands(3), system_device, commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "no-root-port" Then
            If number_check(commands(3)) = True Then
                ' As with edge, `norootport` receives the keyword text "no-root-port" itself.
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_id=? and dev_name=? and int_name=?", commands(5), commands(6), CDbl(commands(3)), system_device, commands(5))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_name=? and dev_name=? and int_name=?", commands(5), commands(6), commands(3), system_device, commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "priority" Then
            If number_check(commands(3)) = True Then
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_id=? and dev_name=? and int_name=?", commands(5), CDbl(commands(7)), CDbl(commands(3)), system_device, commands(5))
                cmd.ExecuteNonQuery()
            Else
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_name=? and dev_name=? and int_name=?", commands(5), CDbl(commands(7)), commands(3), system_device, commands(5))
                cmd.ExecuteNonQuery()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies an interface setting across all VSTP interface rows of the device, with no VLAN
    ''' filter and no row creation. Each matching row also gets `int_name` set to `commands(5)`. For
    ''' example, rows for two interfaces in VLANs 10 and 20 would all end up carrying that one
    ''' interface name.
    ''' </summary>
    Private Sub update_vstpallinterfacetable()
        Dim cmd As OleDbCommand
        If commands(6) = "bpdu-timeout-action" Then

            If commands(7) = "block" Then
                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, block=? where dev_name=?", commands(5), commands(7), system_device)
                cmd.ExecuteNonQuery()

            ElseIf commands(7) = "log" Then

                cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, log=? where dev_name=?", commands(5), commands(7), system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "cost" Then
            cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, cost=? where dev_name=?", commands(5), CDbl(commands(7)), system_device)
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "disable" Then
            cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where dev_name=?", commands(5), system_device)
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "edge" Then
            cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, edge=? where dev_name=?", commands(5), commands(6), system_device)
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "mode" Then
            cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, mode=? where dev_name=?", commands(5), commands(7), system_device)
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "no-root-port" Then
            cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, norootport=? where dev_name=?", commands(5), commands(6), system_device)
            cmd.ExecuteNonQuery()
        ElseIf commands(6) = "priority" Then
            cmd = create_paramcommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where dev_name=?", commands(5), CDbl(commands(7)), system_device)
            cmd.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' Creates the VSTP rows for VLAN `commands(3)` of the current device, copying its id and name
    ''' from `vlan_details_temp`.
    ''' </summary>
    Private Sub insertvlandet_tovstptable()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = create_paramcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        dr = cmd.ExecuteReader()
        dr.Read()
        Dim intdevnum As Integer
        intdevnum = dr.Item(0)
        dr.Close()
        ' The VLAN is looked up by numeric id within this device, and `Read` is not checked. A
        ' missing VLAN therefore makes the `Item` calls below throw before either insert runs.
        cmd = create_paramcommand("select vlan_id,vlan_name from vlan_details_temp where dev_ref=" & intdevnum & " and vlan_id=?", CDbl(commands(3)))
        dr = cmd.ExecuteReader()
        dr.Read()

        'create a record in vstp_details_temp
        cmd = create_paramcommand("insert into vstp_details_temp(dev_num,dev_name," & "vlan_id,vlan_name) " & "values(" & intdevnum & ",?,?,?)", _
                                  system_device, dr.Item(0), dr.Item(1).ToString)
        ' `ToString` turns a null `vlan_name` into an empty string before it is stored.
        cmd.ExecuteNonQuery()

        'create a record in vstp_interfacedet_temp with vlan information
        cmd = create_paramcommand("insert into vstp_interfacedet_temp(dev_num,dev_name," & "vlan_id,vlan_name) " & "values(" & intdevnum & ",?,?,?)", _
                                  system_device, dr.Item(0), dr.Item(1).ToString)
        ' This row has no `int_name`. It is the row that `update_vstpinterfacetable` later copies
        ' when an interface is first configured on this VLAN.
        cmd.ExecuteNonQuery()
        dr.Close()

    End Sub
    Private Function find_host_ips(ByVal hostname As String) As String()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim counter As Integer = 1
        Dim anarray() As String = {""}

        cmd = create_paramcommand("SELECT dev_names.dev_name,interface_details_pmt.interface_ip FROM dev_names INNER JOIN interface_details_pmt ON dev_names.dev_num = interface_details_pmt.dev_num where dev_names.dev_name = ? ", hostname)
        dr = cmd.ExecuteReader()
        Do While dr.Read()

            If dr.Item(1) <> "UA" Then
                ' `ReDim Preserve` with upper bound `counter` grows the array by one slot while
                ' keeping the earlier entries.
                ReDim Preserve anarray(counter)
                anarray(counter) = dr.Item(1).ToString
                counter = counter + 1
            End If
        Loop

        dr.Close()
        Return anarray
    End Function
    ''' <summary>
    ''' Works like `find_host_ips` but reads full IPv6 addresses from `IPV6_Info_pmt`, joined on its
    ''' `ref` column. The result keeps the same empty placeholder at index 0.
    ''' </summary>
    Private Function find_host_ipv6ips(ByVal hostname As String) As String()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim counter As Integer = 1
        Dim anarray() As String = {""}

        cmd = create_paramcommand("SELECT dev_names.dev_name,IPV6_Info_pmt.ip_fulladd FROM dev_names INNER JOIN IPV6_Info_pmt ON dev_names.dev_num = IPV6_Info_pmt.ref where dev_names.dev_name = ? ", hostname)
        dr = cmd.ExecuteReader()
        Do While dr.Read()

            If dr.Item(1) <> "UA" Then
                ReDim Preserve anarray(counter)
                anarray(counter) = dr.Item(1).ToString
                counter = counter + 1
            End If
        Loop

        dr.Close()
        Return anarray
    End Function


    ''' <summary>
    ''' Stores a VLAN's address when `commands(6)` is "address", then writes the matching
    ''' configuration block to file in every case.
    ''' </summary>
    Private Sub updatevlan_dettable()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intdevnum As Integer
        ' The single element starts as `Nothing`. Without an "address" command it stays that way,
        ' and the file block ends up with an empty address.
        Dim arraddresswithoutmask(0) As String

        cmd = create_paramcommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", system_device)
        dr = cmd.ExecuteReader()
        dr.Read()
        intdevnum = dr.Item(0)
        dr.Close()

        If commands(6) = "address" Then
            arraddresswithoutmask = Split(commands(7), "/")
            ' `logical_interface_number` receives the same VLAN number, `commands(3)`, that
            ' selects the row.
            cmd = create_paramcommand("update vlan_details_temp set logical_interface_number = ?, address=?" & " where dev_ref=" & intdevnum & " and vlan_id=?", CDbl(commands(3)), arraddresswithoutmask(0), CDbl(commands(3)))
            cmd.ExecuteNonQuery()
        End If
        save_vlans_logicalinterfacenumber_tofile(arraddresswithoutmask(0))

    End Sub

    Private Sub save_vlans_logicalinterfacenumber_tofile(ByVal straddr As String)
        'save vlan statements to "config_stmt.txt" file
        Dim outFile As Integer = FreeFile()
        Dim anID As Integer
        Dim configstmt As String = ""
        anID = function_toretdevicenumber(system_device)

        configstmt = Space(5) & "vlan {" & vbCrLf & Space(10) & "unit " & commands(3) & "{" & vbCrLf & _
                     Space(15) & "family inet {" & vbCrLf & Space(20) & "address = " & straddr & _
                     vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"


        ' `OpenMode.Output` replaces the whole file, so only the most recent block is kept.
        FileOpen(outFile, App_path() & "\config_stmt.txt", OpenMode.Output)
        PrintLine(outFile, configstmt)
        FileClose(outFile) ' Close file.
    End Sub
    ''' <summary>
    ''' Reads "jconfig_tmp.jcf" line by line and writes the collected text back to that same file.
    ''' </summary>
    Private Sub procto_readwrite_totextfile()
        Dim sfileName As String = App_path() & "\jconfig_tmp.jcf"
        Dim sbuffer As String = ""
        Dim soutFile As String

        If File.Exists(sfileName) Then
            Dim sr As StreamReader = New StreamReader(sfileName)
            Do While sr.Peek() <> -1
                ' `ReadLine` accepts CR, LF or CRLF endings, and each line is rejoined with
                ' `vbCrLf`. The rewrite therefore normalises line endings and ends the text with a
                ' line break.
                sbuffer = sbuffer & sr.ReadLine & vbCrLf
            Loop
            sr.Close()
        End If

        soutFile = App_path() & "\jconfig_buf.jcf"
        ' When the file does not exist, nothing is read or written.
        If File.Exists(sfileName) Then
            Dim sw As StreamWriter = New StreamWriter(sfileName)
            sw.Write(sbuffer)
            sw.Close()
        End If
    End Sub

End Module
