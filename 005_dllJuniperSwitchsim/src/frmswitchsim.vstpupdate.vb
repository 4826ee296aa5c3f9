' Turns a parsed STP, VSTP or VLAN command held in the shared commands array into rows of the
' OleDb temp tables or into a Junos-style text block for one device. The device is always the one
' named by the form's system_device field, and its dev_num is looked up in dev_names before any
' per-device query runs. The two save routines overwrite config_stmt.txt under gstrpath with a
' single brace-nested statement. update_vstptable dispatches on commands(4) and hands interface
' settings to update_vstpinterfacetable. All queries use positional OleDb "?" parameters, so each
' AddWithValue order must match the order of the "?" marks in its SQL.
Imports System.Data.OleDb
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects commands(2) to hold the STP keyword and commands(3) its value or interface name,
    ''' with commands(4) and commands(5) used only for interface settings. For example,
    ''' commands(2)="bridge-priority" and commands(3)="4096" gives five-space "protocols {",
    ''' ten-space "stp {", fifteen-space "bridge-priority = 4096", then the two closing braces at
    ''' ten and five spaces.
    ''' </summary>
    Private Sub save_stptable_dettoconffile()
        Dim filenumber As Integer
        Dim str_device_num As Integer
        Dim strsaveline As String
        filenumber = FreeFile()
        str_device_num = function_toretdevicenumber(system_device)
        ' The header opens two blocks and each branch below appends its own closing braces. If no
        ' branch matches, the file gets only these two opening lines.
        strsaveline = Space(5) & "protocols {" & vbNewLine & Space(10) & "stp {" & vbNewLine

        ' VB's And does not short-circuit, so commands(3) is read in the later ElseIf tests even
        ' when commands(2) is not "interface", and that index must exist.
        If commands(2) = "bridge-priority" Then
            strsaveline = strsaveline & Space(15) & "bridge-priority = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(2) = "forward-delay" Then
            strsaveline = strsaveline & Space(15) & "forward-delay = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(2) = "hello-time" Then
            strsaveline = strsaveline & Space(15) & "hello-time = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(2) = "max-age" Then
            strsaveline = strsaveline & Space(15) & "max-age = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(2) = "disable" Then
            ' This writes the keyword itself, "disable", as the value, with one space more of
            ' indent than the other leaf lines.
            strsaveline = strsaveline & Space(15) & " stp-status = " & commands(2) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(2) = "interface" And commands(3) <> "all" Then
            ' Interface blocks nest one level deeper, so they close three braces (at 15, 10 and 5
            ' spaces) instead of two.
            If commands(4) = "edge" Then
                strsaveline = strsaveline & Space(15) & "interface " & commands(3) & "{" & vbNewLine & Space(20) & "edge;" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            ElseIf commands(4) = "no-root-port" Then
                strsaveline = strsaveline & Space(15) & "interface " & commands(3) & "{" & vbNewLine & Space(20) & "no-root-port;" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            ElseIf commands(4) = "mode" Then
                strsaveline = strsaveline & Space(15) & "interface " & commands(3) & "{" & vbNewLine & Space(20) & "mode = " & commands(5) & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            ElseIf commands(4) = "priority" Then
                strsaveline = strsaveline & Space(15) & "interface " & commands(3) & "{" & vbNewLine & Space(20) & "priority = " & commands(5) & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            End If
        ElseIf commands(2) = "interface" And commands(3) = "all" Then
            If commands(4) = "edge" Then
                strsaveline = strsaveline & Space(15) & "interface all{" & vbNewLine & Space(20) & "edge;" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            ElseIf commands(4) = "no-root-port" Then
                strsaveline = strsaveline & Space(15) & "interface all{" & vbNewLine & Space(20) & "no-root-port;" & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            ElseIf commands(4) = "mode" Then
                strsaveline = strsaveline & Space(15) & "interface all{" & vbNewLine & Space(20) & "mode = " & commands(5) & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            ElseIf commands(4) = "priority" Then
                strsaveline = strsaveline & Space(15) & "interface all{" & vbNewLine & Space(20) & "priority = " & commands(5) & vbNewLine & Space(15) & "}" & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
            End If
        End If
        ' OpenMode.Output truncates the file, so config_stmt.txt holds only the latest statement.
        ' PrintLine adds a final newline after the closing brace.
        FileOpen(filenumber, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(filenumber, strsaveline)
        FileClose(filenumber)
    End Sub
    ''' <summary>
    ''' Matches dev_name exactly, unlike the "like" lookups further down. Only the first matching
    ''' row is read. When no row matches, the Integer keeps its default and 0 is returned.
    ''' </summary>
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        Dim strdeviceno As Integer
        Dim strsqlstmt As String
        Dim cmd, cmd1 As OleDbCommand
        Dim reader, reader1 As OleDbDataReader
        strsqlstmt = "select dev_names.dev_num from dev_names where dev_names.dev_name = ? "
        cmd = New OleDbCommand(strsqlstmt, con)
        ' A Nothing device name is sent as an empty string, so the query still runs and simply
        ' finds no row for it.
        cmd.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        reader = cmd.ExecuteReader()
        ' Without this check, Read on an empty result would leave reader(0) with no current row to
        ' read.
        If reader.HasRows = True Then
            reader.Read()
            strdeviceno = reader(0)
        End If
        reader.Close()
        ' The value came from reader(0) by implicit conversion, so a non-numeric dev_num would
        ' fail when it is assigned to the Integer.
        Return (strdeviceno)
    End Function
    ''' <summary>
    ''' Expects commands(1) to be the VLAN name, commands(2) the keyword and commands(3) its value.
    ''' For example, {"vlans","v10","vlan-id","10"} writes "vlans {", then "v10{" at ten spaces,
    ''' then "vlan-id = 10" at fifteen, then the closing braces.
    ''' </summary>
    Private Sub proctosave_vlandet_tofile()
        Dim filenumber As Integer
        Dim str_device_num As Integer
        Dim strsaveline As String = ""
        filenumber = FreeFile()
        str_device_num = function_toretdevicenumber(system_device)
        ' The vlans block is closed only inside a matching branch. An empty commands(1) or an
        ' unlisted keyword leaves just this opening line.
        strsaveline = Space(5) & "vlans {" & vbNewLine
        ' The VLAN name is written directly before "{" with no space, and each value is copied as
        ' text without quoting.
        If commands(1) <> "" And commands(2) = "vlan-id" Then
            strsaveline = strsaveline & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "vlan-id = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "primary-vlan" Then
            strsaveline = strsaveline & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "primary-vlan = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "description" Then
            strsaveline = strsaveline & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "description = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "mac-table-aging-time" Then
            strsaveline = strsaveline & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "mac-table-aging-time = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "l3-interface" Then
            strsaveline = strsaveline & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "l3-interface = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        ElseIf commands(1) <> "" And commands(2) = "vlan-range" Then
            strsaveline = strsaveline & Space(10) & commands(1) & "{" & vbNewLine & Space(15) & "vlan-range = " & commands(3) & vbNewLine & Space(10) & "}" & vbNewLine & Space(5) & "}"
        End If
        ' This writes to the same config_stmt.txt as the STP save and truncates it the same way,
        ' so whichever save ran last decides the file's contents.
        FileOpen(filenumber, gstrpath & "\config_stmt.txt", OpenMode.Output)
        PrintLine(filenumber, strsaveline)
        FileClose(filenumber)
    End Sub
    ''' <summary>
    ''' Inserts or updates one row of stp_interfacedet_temp per device and interface name, where
    ''' commands(3) is the interface and commands(4) is the setting. checkfor_intname works out its
    ''' own dev_num from system_device instead of taking intdevnum, so callers must pass the number
    ''' for that same device, or the existence test and the write look at different devices.
    ''' </summary>
    Private Sub updateallstp_interfaces(ByVal intdevnum As Integer)
        If commands(4) = "edge" Then
            ' Each setting first checks whether a row already exists, so repeating a command
            ' updates that row in place instead of adding a duplicate. A new row gets only
            ' int_name, the one setting, dev_num and dev_name.
            If checkfor_intname(commands(3)) = True Then
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update stp_interfacedet_temp set edge=? where int_name=? and dev_num=" & intdevnum, con)
                ' The edge column receives the keyword text "edge" itself, not a flag value.
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,edge,dev_num,dev_name) values(?,?," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", commands(4))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "no-root-port" Then
            If checkfor_intname(commands(3)) = True Then
                Dim cmd As OleDbCommand
                ' no-root-port is stored as the number 1 and carries no value argument. Nothing in
                ' this method sets it back.
                cmd = New OleDbCommand("update stp_interfacedet_temp set norootport= 1 where int_name=? and dev_num=" & intdevnum, con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,norootport,dev_num,dev_name) values(?," & 1 & "," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(4) = "mode" Then
            If checkfor_intname(commands(3)) = True Then
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update stp_interfacedet_temp set mode=? where int_name=? and dev_num=" & intdevnum, con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,mode,dev_num,dev_name) values(?,?," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If

        ElseIf commands(4) = "priority" Then
            If checkfor_intname(commands(3)) = True Then
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update stp_interfacedet_temp set port_priority=? where int_name=? and dev_num=" & intdevnum, con)
                ' CDbl throws if commands(5) is not numeric, and then the row is neither updated
                ' nor inserted.
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("insert into stp_interfacedet_temp(int_name,port_priority,dev_num,dev_name) values(?,?," & intdevnum & ",?)", con)
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", system_device)
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when stp_interfacedet_temp already has a row for this interface name on
    ''' system_device's device. Only row existence is tested; no column value is read.
    ''' </summary>
    Private Function checkfor_intname(ByVal intname As String) As Boolean
        Dim bnstatus As Boolean = False
        Dim intdevnum As Integer
        Dim strsqlstmt As String
        Dim cmd, cmd1 As OleDbCommand
        Dim reader, reader1 As OleDbDataReader
        ' "like" treats any wildcard characters in system_device as a pattern, and only the first
        ' matching device row is used.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        ' This requires a matching dev_names row. With none, Read returns False and reading
        ' reader(0) throws instead of returning False from the method.
        intdevnum = reader(0)
        reader.Close()
        ' dev_num is an Integer here, so concatenating it into the SQL adds only digits and a
        ' possible sign.
        cmd1 = New OleDbCommand("select * from stp_interfacedet_temp where int_name=? and dev_num=" & intdevnum, con)
        cmd1.Parameters.AddWithValue("?", intname)
        reader1 = cmd1.ExecuteReader()
        ' An existing row with any column values counts as a match.
        If reader1.HasRows = False Then
            bnstatus = False
        Else
            bnstatus = True
        End If
        reader1.Close()
        Return bnstatus
    End Function
    ''' <summary>
    ''' Applies a VSTP setting to vstp_details_temp for system_device's device. commands(4) picks
    ''' the setting, commands(3) is a VLAN id, a VLAN name or "all", and commands(5) is the new
    ''' value. Each handled case returns at once, so only one update runs per call, and an unlisted
    ''' commands(4) changes nothing.
    ''' </summary>
    Private Sub update_vstptable()
        Dim intdevnum As Integer
        Dim cmd, cmd1 As OleDbCommand
        Dim reader, reader1 As OleDbDataReader
        ' This dev_num lookup is the same "like" query as in checkfor_intname, with the same need
        ' for a matching row.
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd.Parameters.AddWithValue("?", system_device)
        reader = cmd.ExecuteReader()
        reader.Read()
        intdevnum = reader(0)
        reader.Close()
        'vstp update tables are updated
        If commands(4) = "bridge-priority" And commands(3) <> "all" Then
            'single vstp bridge-priority update query.
            If number_check(commands(3)) = True Then
                'single vstp vlanid update query.
                cmd = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=" & intdevnum & " and vlan_id=?", con)
                ' The first "?" is the new value and the second is the VLAN key, in SQL order.
                ' When number_check accepts commands(3) it is converted and matched against
                ' vlan_id; otherwise it is matched as text against vlan_name.
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                ' A name that matches no row updates nothing and raises no error.
                cmd = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=" & intdevnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If
            ' Returning here stops the later keyword blocks from being tested.
            Return
        ElseIf commands(4) = "bridge-priority" And commands(3) = "all" Then
            'all vstp bridge-priority update query.
            cmd = New OleDbCommand("update vstp_details_temp set bridge_priority=? where dev_num=" & intdevnum, con)
            ' "all" updates every VLAN row of this device, and rows of other devices are left
            ' alone.
            cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
            cmd.ExecuteNonQuery()
            Return

        End If

        'hello-time update query
        If commands(4) = "hello-time" And commands(3) <> "all" Then
            'single vstp hello-time update query.
            If number_check(commands(3)) = True Then
                'single vstp vlanid hello-time update query.
                cmd = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=" & intdevnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=" & intdevnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If
            Return
        ElseIf commands(4) = "hello-time" And commands(3) = "all" Then
            'all vstp hello-time update query.
            cmd = New OleDbCommand("update vstp_details_temp set hello_time=? where dev_num=" & intdevnum, con)
            cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
            cmd.ExecuteNonQuery()
            Return
        End If
        'forward-delay update query
        If commands(4) = "forward-delay" And commands(3) <> "all" Then
            'single vstp forward-delay update query.
            If number_check(commands(3)) = True Then
                'single vstp vlanid forward-delay update query.
                cmd = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=" & intdevnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=" & intdevnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If
            Return
        ElseIf commands(4) = "forward-delay" And commands(3) = "all" Then
            'all vstp forward-delay update query.
            cmd = New OleDbCommand("update vstp_details_temp set forward_delay=? where dev_num=" & intdevnum, con)
            cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
            cmd.ExecuteNonQuery()
            Return
        End If
        ' max-age follows the same single/all pattern as bridge-priority, hello-time and
        ' forward-delay. In every case CDbl(commands(5)) throws on non-numeric input before the
        ' query runs.
        If commands(4) = "max-age" And commands(3) <> "all" Then
            'single vstp max-age update query.
            If number_check(commands(3)) = True Then
                'single vstp vlanid max-age update query.
                cmd = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=" & intdevnum & " and vlan_id=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.ExecuteNonQuery()
            Else
                cmd = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=" & intdevnum & " and vlan_name=?", con)
                cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.ExecuteNonQuery()
            End If
            Return
        ElseIf commands(4) = "max-age" And commands(3) = "all" Then
            'all vstp max-age update query.
            cmd = New OleDbCommand("update vstp_details_temp set max_age=? where dev_num=" & intdevnum, con)
            cmd.Parameters.AddWithValue("?", CDbl(commands(5)))
            cmd.ExecuteNonQuery()
            Return
        End If
        ' Interface settings are not written to vstp_details_temp. They go to
        ' vstp_interfacedet_temp through these helpers, which read their own indexes starting at
        ' commands(5).
        If commands(4) = "interface" And commands(3) <> "all" Then
            update_vstpinterfacetable()
            Return
        ElseIf commands(4) = "interface" And commands(3) = "all" Then
            ' The "all" case is handled entirely by update_vstpallinterfacetable, so none of the
            ' per-interface code below runs for it.
            update_vstpallinterfacetable()
            Return
        End If
    End Sub
    ''' <summary>
    ''' commands(3) selects the VLAN, commands(5) is the interface name, commands(6) is the setting
    ''' and commands(7) is its value. Rows are matched by dev_name text rather than dev_num, and a
    ''' Nothing device name is sent as an empty string. Only the interface's own row changes; an
    ''' interface with no row yet first gets one, copied from the VLAN's rows.
    ''' </summary>
    Private Sub update_vstpinterfacetable()
        ' vlancol is always one of two fixed column names and is the only text concatenated into
        ' these queries; every input value is passed as a parameter.
        Dim vlancol As String = "vlan_name"
        Dim vlanval As Object = commands(3)
        If number_check(commands(3)) = True Then
            vlancol = "vlan_id"
            vlanval = CDbl(commands(3))
        End If
        ' This existence test keys on the VLAN, the device name and the interface, so the same
        ' interface can have a separate row in each VLAN.
        Dim rowcmd As New OleDbCommand("select int_name from vstp_interfacedet_temp where " & vlancol & "=? and dev_name=? and int_name=?", con)
        rowcmd.Parameters.AddWithValue("?", vlanval)
        rowcmd.Parameters.AddWithValue("?", If(system_device, ""))
        rowcmd.Parameters.AddWithValue("?", commands(5))
        Dim rowreader As OleDbDataReader = rowcmd.ExecuteReader()
        ' HasRows is saved before the reader is closed because the same connection is then used
        ' for the insert.
        Dim blnrow As Boolean = rowreader.HasRows
        rowreader.Close()
        If blnrow = False Then
            ' The new row copies dev_num, dev_name, vlan_id and vlan_name from rows the VLAN
            ' already has on this device, with commands(5) as int_name. If the VLAN has no rows
            ' there, nothing is inserted and the update below matches zero rows. DISTINCT means
            ' one row per distinct key combination; for example, rows (1,sw1,10,v10,ge-0/0/1) and
            ' (1,sw1,10,v10,ge-0/0/2) yield a single new row.
            rowcmd = New OleDbCommand("insert into vstp_interfacedet_temp(dev_num,dev_name,vlan_id,vlan_name,int_name) select distinct dev_num,dev_name,vlan_id,vlan_name,? from vstp_interfacedet_temp where " & vlancol & "=? and dev_name=?", con)
            rowcmd.Parameters.AddWithValue("?", commands(5))
            rowcmd.Parameters.AddWithValue("?", vlanval)
            rowcmd.Parameters.AddWithValue("?", If(system_device, ""))
            rowcmd.ExecuteNonQuery()
        End If
        ' Only "block" and "log" are handled. Any other action value leaves the row unchanged,
        ' although a new row may already have been inserted above.
        If commands(6) = "bpdu-timeout-action" Then
            If commands(7) = "block" Then
                If number_check(commands(3)) = True Then
                    Dim cmd As OleDbCommand
                    ' int_name is set to the value it was matched on, so the name stays the same.
                    ' The five parameters follow the SQL order: name, value, VLAN key, device
                    ' name, name.
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_id=? and dev_name=? and int_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                    cmd.Parameters.AddWithValue("?", If(system_device, ""))
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.ExecuteNonQuery()
                Else
                    Dim cmd As OleDbCommand
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, block=? where vlan_name=? and dev_name=? and int_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", If(system_device, ""))
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.ExecuteNonQuery()
                End If
            ElseIf commands(7) = "log" Then
                ' block and log are separate columns, so setting one does not clear the other.
                If number_check(commands(3)) = True Then
                    Dim cmd As OleDbCommand
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_id=? and dev_name=? and int_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                    cmd.Parameters.AddWithValue("?", If(system_device, ""))
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.ExecuteNonQuery()
                Else
                    Dim cmd As OleDbCommand
                    cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, log=? where vlan_name=? and dev_name=? and int_name=?", con)
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.Parameters.AddWithValue("?", commands(7))
                    cmd.Parameters.AddWithValue("?", commands(3))
                    cmd.Parameters.AddWithValue("?", If(system_device, ""))
                    cmd.Parameters.AddWithValue("?", commands(5))
                    cmd.ExecuteNonQuery()
                End If
            End If
        ElseIf commands(6) = "cost" Then
            ' cost and priority convert commands(7) with CDbl, so a non-numeric value throws
            ' before the update runs.
            If number_check(commands(3)) = True Then
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_id=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", CDbl(commands(7)))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, cost=? where vlan_name=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", CDbl(commands(7)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "disable" Then
            If number_check(commands(3)) = True Then
                Dim cmd As OleDbCommand
                ' disable takes no value argument and writes the constant 1 to int_status. Nothing
                ' in this method sets it back.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_id=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, int_status= 1 where vlan_name=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "edge" Then
            If number_check(commands(3)) = True Then
                Dim cmd As OleDbCommand
                ' For edge, the stored value is commands(6), the keyword "edge" itself, and
                ' commands(7) is not read.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_id=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, edge=? where vlan_name=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "mode" Then
            If number_check(commands(3)) = True Then
                Dim cmd As OleDbCommand
                ' mode stores commands(7) as text, without any check of its value.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_id=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, mode=? where vlan_name=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(7))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "no-root-port" Then
            If number_check(commands(3)) = True Then
                Dim cmd As OleDbCommand
                ' no-root-port likewise stores the keyword text from commands(6), unlike the STP
                ' table above, which stores the number 1.
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_id=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, norootport=? where vlan_name=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", commands(6))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            End If
        ElseIf commands(6) = "priority" Then
            If number_check(commands(3)) = True Then
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_id=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                ' port_priority gets a Double from commands(7), while the VLAN is matched on
                ' vlan_id when number_check accepts commands(3).
                cmd.Parameters.AddWithValue("?", CDbl(commands(7)))
                cmd.Parameters.AddWithValue("?", CDbl(commands(3)))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            Else
                Dim cmd As OleDbCommand
                cmd = New OleDbCommand("update vstp_interfacedet_temp set int_name=?, port_priority=? where vlan_name=? and dev_name=? and int_name=?", con)
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.Parameters.AddWithValue("?", CDbl(commands(7)))
                cmd.Parameters.AddWithValue("?", commands(3))
                cmd.Parameters.AddWithValue("?", If(system_device, ""))
                cmd.Parameters.AddWithValue("?", commands(5))
                cmd.ExecuteNonQuery()
            End If
        End If
    End Sub
End Class
