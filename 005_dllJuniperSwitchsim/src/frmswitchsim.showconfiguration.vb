Imports System
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmswitchsim
    Inherits Form

#Region "Command show configuration"

    'This function returns the configuration details of device
    Private Function functoret_routershowconfdet() As String

        'Declaration of variables
        Dim strreadline As String 'To read a complete line from input file
        Dim strintname As String 'To hold the interface name
        Dim strintname1 As String = "" 'To hold the interface name
        Dim intfile As Integer 'To check whether the file is open or not
        Dim strfilepath As String

        'Initialize command status to null
        cmd_status = ""

        'When user command is "show configuration", device configuration file will be lying in the same folder as executable in case of Public deployment(
        'by reading all the settings form .ini file). So the path has to be given as such for Public deployment
        strfilepath = gstrpath & "\jconfig_pmt.jcf"
        intfile = FreeFile()
        'Open the router deployment file
        FileOpen(intfile, strfilepath, OpenMode.Input)
        Dim strdeviceclausefull As String 'To hold the details under full device clause
        Dim negstrins As String = "" 'To hold the negative configuration
        Dim policystr As String = "" 'To hold the policy options

        'Repeat the instructions till reading the end of input configuration file
        Do While Not EOF(intfile)
            'Read line from the router deployment file
            strreadline = LineInput(intfile)
            'When the Begin clause of the device is found, its configuration is read
            If strreadline = "Begin " & system_device Then
                ' The "global {" opened here is closed only by the "}" that replaces the device's
                ' final "End". If the file ends before that line, the output has no closing brace.
                cmd_status = "version ""9.6I0"";" & vbCrLf & "global {" 'This is added since for the begin portion of the configuration file, global{} clause has to be entered
                Do Until EOF(intfile) 'Repeat till the end of file, i.e  End clause is reached
                    strreadline = LineInput(intfile) 'Read the line from the input configuration file
                    ' This runs for every line, but it returns "" unless the line opens a known
                    ' interface, so strintname1 keeps the last interface opened and a later
                    ' hold-time line is looked up under its enclosing interface.
                    strintname = checkfor_interfacenameinfile(strreadline) 'Check for interface/me0 clause in the input configuration file
                    If strintname <> "" Then
                        strintname1 = strintname 'If interface clause is obtained, strintname1 will hold the interface name
                    End If
                    ' The exact "End" test must come before the InStr test below. That test also
                    ' matches "End", and only this branch ends the device block and stops the
                    ' read.
                    If strreadline = "End" Then 'Exit the loop when end of device configuration file is reached
                        strreadline = Replace(strreadline, "End", "}", 1, -1, CompareMethod.Text) 'End clause is replaced with closing brace
                        cmd_status = cmd_status & vbCrLf & strreadline 'Only status is returned, so cmd_status holds the status
                        Exit Do
                    ElseIf InStr(strreadline, "Begin", CompareMethod.Binary) <> 0 Then
                        strdeviceclausefull = ""
                        ' Removing the keyword keeps the leading space, so "Begin policy-options"
                        ' becomes " policy-options{". Because of that, the comparison below is
                        ' made on the trimmed line.
                        strreadline = Replace(strreadline, "Begin", "", 1, -1, CompareMethod.Text)
                        strreadline = strreadline & "{"
                        'If device details are found, network management details of the device are obtained from database
                        If Trim(strreadline) = "policy-options{" Then
                            strdeviceclausefull = functo_retroutingoptionsdet()

                            'Protocol configuration details are placed before the policy-options clause
                            negstrins = functo_dispbgpnegdet()

                            policystr = fetch_policyoptionsdet()

                            'The negstrins is added by retaining the position of the policy-options clause
                            If strdeviceclausefull <> "" Then
                                ' negstrins is never empty here because functo_dispbgpnegdet
                                ' always returns at least the protocols wrapper, so this test and
                                ' the one below always pass.
                                If negstrins <> "" Then
                                    ' The output order is routing-options, then protocols, then
                                    ' the policy-options header line, then the policy statements.
                                    strreadline = strdeviceclausefull & vbCrLf & negstrins & vbCrLf & strreadline & vbCrLf & policystr
                                End If
                            Else
                                If strdeviceclausefull = "" Then
                                    ' With no routing options, protocols is placed first, then the
                                    ' policy-options header, then the policy statements.
                                    strreadline = negstrins & vbCrLf & strreadline & vbCrLf & policystr
                                End If
                            End If
                        End If
                        cmd_status = cmd_status & vbCrLf & strreadline 'Only status is returned, so cmd_status holds the status
                    ElseIf InStr(strreadline, "End", CompareMethod.Binary) <> 0 Then
                        strreadline = Replace(strreadline, "End", "}", 1, -1, CompareMethod.Text)
                        cmd_status = cmd_status & vbCrLf & strreadline 'Only status is returned, so cmd_status holds the status
                    Else
                        If InStr(strreadline, "hold-time", CompareMethod.Binary) > 0 Then
                            ' Only lines containing "hold-time" are rewritten, so every other line
                            ' is passed through as read.
                            strreadline = fetch_holdtime(strreadline, strintname1)
                        End If
                        cmd_status = cmd_status & vbCrLf & strreadline
                    End If
                Loop
            End If
        Loop

        ' FileClose must run so the file number from FreeFile is released.
        FileClose(intfile)
        functoret_routershowconfdet = cmd_status
    End Function

    Private Function fetch_holdtime(newline As String, strintname1 As String) As String
        'This procedure fetches the hold time of an interface from a database
        Dim dbintdevnum As Integer
        Dim dbhold_times As Integer
        Dim dbhold_timed As Integer

        Dim cmd_find_devnum As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_find_devnum.Parameters.AddWithValue("@dev_name", system_device)
        Dim inrec_find_devnum As OleDbDataReader
        inrec_find_devnum = cmd_find_devnum.ExecuteReader
        ' A dev_names row must exist for system_device, because Item is read without checking what
        ' Read returned.
        inrec_find_devnum.Read()
        dbintdevnum = inrec_find_devnum.Item("dev_num")
        inrec_find_devnum.Close()

        Dim cmd_find_holdtime As New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_pmt where int_name=? and dev_num=" & dbintdevnum, con)
        ' OleDb binds parameters by position, not by name, so this value fills the single ? in the
        ' query.
        cmd_find_holdtime.Parameters.AddWithValue("@int_name", strintname1)
        Dim inrec_find_holdtime As OleDbDataReader
        inrec_find_holdtime = cmd_find_holdtime.ExecuteReader
        If inrec_find_holdtime.HasRows Then
            inrec_find_holdtime.Read()
            dbhold_times = IIf(IsDBNull(inrec_find_holdtime.Item(0)), 0, inrec_find_holdtime.Item(0))
            dbhold_timed = IIf(IsDBNull(inrec_find_holdtime.Item(1)), 0, inrec_find_holdtime.Item(1))
        End If
        inrec_find_holdtime.Close()
        ' A missing row, a null up time or an up time of 0 keeps the file's line unchanged, even
        ' if a down time is stored.
        If dbhold_times = 0 Then
            fetch_holdtime = newline
        Else
            ' Example: up 2000 and down 500 give 15 spaces followed by "hold-time = up 2000, down
            ' 500".
            newline = Space(15) & "hold-time = up " & dbhold_times & ", down " & dbhold_timed
            fetch_holdtime = newline
        End If
    End Function

    Private Function checkfor_interfacenameinfile(newline As String) As String
        'This function checks for interface name in the configuration input file and compare with the interface information defined in database. If an interface clause
        'is found in the input configuration file, the interface name is obtained
        Dim dbint As String = ""
        Dim strintname As String = ""
        Dim intdevnum As Integer
        Dim sp() As String
        Dim cmd_find_devnum As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_find_devnum.Parameters.AddWithValue("@dev_name", system_device)
        Dim inrec_find_devnum As OleDbDataReader
        inrec_find_devnum = cmd_find_devnum.ExecuteReader
        inrec_find_devnum.Read()
        intdevnum = inrec_find_devnum.Item("dev_num")
        inrec_find_devnum.Close()

        ' Trimming first keeps indentation from producing empty leading tokens. For example, "
        ' Begin ge-0/0/1" splits into "Begin" and "ge-0/0/1".
        newline = Trim(newline) 'Leading and trailing whitespaces are removed
        sp = Split(newline, " ")
        Dim cmd_portinfo As New OleDbCommand("select *  from interface_details_pmt where dev_num=" & intdevnum, con)
        Dim inrec_portinfo As OleDbDataReader
        inrec_portinfo = cmd_portinfo.ExecuteReader()
        While inrec_portinfo.Read()
            dbint = inrec_portinfo.Item(0)
            If UBound(sp) > 0 Then 'UBound returns the upper bound with respect to dimension
                ' The first token must be exactly "Begin", case-sensitive, and the second must
                ' equal the database interface name. The UBound check ensures sp(1) exists before
                ' it is read.
                If sp(0) = "Begin" And sp(1) = dbint Then 'When Begin interface clause is found, the interface name gets stored in strintname
                    strintname = inrec_portinfo.Item(0)
                    Exit While
                End If
            End If
        End While
        inrec_portinfo.Close()
        checkfor_interfacenameinfile = strintname
    End Function

    Private Function functo_retroutingoptionsdet() As String
        'This function retrieves the management details of the node from different table and display in the form of configuration
        Dim intdevnum As Integer 'To hold the device number
        Dim dbas As Long 'To hold the AS number
        Dim dbrtid As String = ""
        Dim strrout As String = ""
        Dim inrec_getdev As OleDbDataReader
        Dim strstaticrec As String

        'To get the device number from the device name, so that further action on specific device can be performed
        Dim cmd_getdev As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_getdev.Parameters.AddWithValue("@dev_name", system_device)
        inrec_getdev = cmd_getdev.ExecuteReader()
        inrec_getdev.Read()
        intdevnum = inrec_getdev.Item("dev_num")
        inrec_getdev.Close()

        Dim Getrouterback As New OleDbCommand("select * from BGP_details_pmt where dev_num=" & intdevnum, con)
        Dim inrec_getroutertype As OleDbDataReader
        inrec_getroutertype = Getrouterback.ExecuteReader
        If inrec_getroutertype.HasRows Then
            inrec_getroutertype.Read()
            ' Column 0 holds the AS number and column 1 holds the router-id.
            dbas = inrec_getroutertype.Item(0)
            dbrtid = inrec_getroutertype.Item(1)
        End If
        ' "UA" marks a missing router-id. An empty value or no BGP row is treated the same way.
        If dbrtid = "" Then
            dbrtid = "UA"
        End If
        inrec_getroutertype.Close()
        strstaticrec = fetch_staticroutedet(intdevnum)
        ' Four layouts cover AS present or absent and router-id present or absent. If both are
        ' missing and there is no static route, "" is returned and no routing-options block is
        ' emitted.
        If dbas <> 0 And dbrtid = "UA" Then
            If strstaticrec <> "" Then
                strrout = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & dbas & vbCrLf & strstaticrec & vbCrLf & Space(5) & "}"
            Else
                strrout = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & dbas & vbCrLf & Space(5) & "}"
            End If
        ElseIf dbas <> 0 And dbrtid <> "UA" Then
            If strstaticrec <> "" Then
                strrout = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & dbas & vbCrLf & Space(10) & "router-id " & dbrtid & vbCrLf & strstaticrec & vbCrLf & Space(5) & "}"
            Else
                strrout = "     routing-options{" & vbCrLf & Space(10) & "autonomous-system " & dbas & vbCrLf & Space(10) & "router-id " & dbrtid & vbCrLf & Space(5) & "}"
            End If
        ElseIf dbas = 0 And dbrtid <> "UA" Then
            If strstaticrec <> "" Then
                strrout = "     routing-options{" & vbCrLf & Space(10) & "router-id " & dbrtid & vbCrLf & strstaticrec & vbCrLf & Space(5) & "}"
            Else
                strrout = "     routing-options{" & vbCrLf & Space(10) & "router-id " & dbrtid & vbCrLf & Space(5) & "}"
            End If
        Else
            If strstaticrec <> "" Then
                strrout = "     routing-options{" & vbCrLf & strstaticrec & vbCrLf & Space(5) & "}"
            End If
        End If
        functo_retroutingoptionsdet = strrout
    End Function

    Private Function fetch_staticroutedet(intdevnum As Integer) As String
        'This function is to retrieve the static route details
        Dim strstaticroutedet As String
        Dim dbstaticr As String
        Dim dbstaticn As String
        Dim dbstaticm As String
        Dim inrec_staticrdets As OleDbDataReader
        Dim cmd_staticrdets As New OleDbCommand("select * from static_routes_pmt where dev_num=" & intdevnum, con)
        inrec_staticrdets = cmd_staticrdets.ExecuteReader
        If inrec_staticrdets.HasRows Then
            inrec_staticrdets.Read()
            dbstaticr = inrec_staticrdets.Item(0)
            dbstaticn = inrec_staticrdets.Item(1)
            dbstaticm = inrec_staticrdets.Item(2)
            strstaticroutedet = Space(10) & "static{" & vbCrLf & Space(15) & "route " & dbstaticr & "/" & dbstaticn & " next-hop " & dbstaticm & vbCrLf & Space(10) & "}"
        Else
            strstaticroutedet = ""
        End If
        inrec_staticrdets.Close()
        fetch_staticroutedet = strstaticroutedet
    End Function

    Private Function functo_dispbgpnegdet() As String
        Dim intdevnum As Integer
        Dim retnegstr As String
        Dim strripdet As String = ""
        Dim strospfdet As String = ""
        Dim dbpeeras As Long = 0

        Dim cmd_getdev As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_getdev.Parameters.AddWithValue("@dev_name", system_device)
        Dim inrec_getdev As OleDbDataReader
        inrec_getdev = cmd_getdev.ExecuteReader()
        inrec_getdev.Read()
        intdevnum = inrec_getdev.Item("dev_num")
        inrec_getdev.Close()

        strripdet = fetchrip_det(intdevnum)
        strospfdet = fetchospf_det(intdevnum)
        ' The rip and ospf blocks are always emitted, even when their bodies are empty. The bgp
        ' block is left open so group entries can be appended.
        retnegstr = Space(5) & "protocols{" & vbCrLf & Space(10) & "rip{" & vbCrLf & strripdet & vbCrLf & Space(10) & "}" & vbCrLf & Space(10) & "ospf{" & vbCrLf & strospfdet & vbCrLf & Space(10) & "}" & vbCrLf & Space(10) & "bgp{"

        ' "UA" rows are excluded, and distinct yields one block per group and type pair.
        Dim cmd_findbgpgro As New OleDbCommand("select distinct group_name,type_name from BGP_negdetails_pmt where dev_num=" & intdevnum & " and group_name<>'UA' and type_name<>'UA'", con)
        Dim inrec_findbgpgro As OleDbDataReader
        inrec_findbgpgro = cmd_findbgpgro.ExecuteReader()
        While inrec_findbgpgro.Read()

            retnegstr = retnegstr & vbCrLf & Space(15) & "group " & inrec_findbgpgro.Item(0) & "{" & vbCrLf & Space(20) & "type " & inrec_findbgpgro.Item(1)
            dbpeeras = 0
            Dim cmd_findbgppraddre As New OleDbCommand("select peer_address,peer_as from BGP_negdetails_pmt where dev_num=" & intdevnum & " and group_name=?", con)
            cmd_findbgppraddre.Parameters.AddWithValue("@group_name", inrec_findbgpgro.Item(0).ToString())
            Dim inrec_findbgppraddre As OleDbDataReader
            inrec_findbgppraddre = cmd_findbgppraddre.ExecuteReader()
            While inrec_findbgppraddre.Read()
                If dbpeeras = 0 Then
                    ' Within a group, the first peer prints peer-as at group level. Each later
                    ' peer is compared with the previous row's AS: a match prints a bare neighbor,
                    ' and a different AS gets a nested neighbor block. Example: AS 100, 100, 200
                    ' gives peer-as 100, neighbor, neighbor, then neighbor { peer-as 200 }.
                    retnegstr = retnegstr & vbCrLf & Space(20) & "peer-as " & inrec_findbgppraddre.Item(1) & vbCrLf & Space(20) & "neighbor " & inrec_findbgppraddre.Item(0)
                ElseIf dbpeeras <> 0 Then
                    If inrec_findbgppraddre.Item(1) = dbpeeras Then
                        retnegstr = retnegstr & vbCrLf & Space(20) & "neighbor " & inrec_findbgppraddre.Item(0)
                    Else
                        retnegstr = retnegstr & vbCrLf & Space(20) & "neighbor " & inrec_findbgppraddre.Item(0) & " {" & vbCrLf & Space(25) & "peer-as " & inrec_findbgppraddre.Item(1) & vbCrLf & Space(20) & "}"
                    End If

                End If
                dbpeeras = inrec_findbgppraddre.Item(1)
            End While
            inrec_findbgppraddre.Close()
            retnegstr = retnegstr & vbCrLf & Space(15) & "}"
        End While
        inrec_findbgpgro.Close()
        ' The first brace closes bgp{ and the second closes protocols{.
        retnegstr = retnegstr & vbCrLf & Space(10) & "}"
        retnegstr = retnegstr & vbCrLf & Space(5) & "}"
        functo_dispbgpnegdet = retnegstr
    End Function

    Private Function fetchospf_det(intdevnum As Integer) As String
        Dim rdbospfvalindex As Integer
        Dim intareaval As Integer
        Dim strints As String
        Dim inrec_getarea As OleDbDataReader
        Dim strospf As String = ""
        Dim cmd_getarea As New OleDbCommand("select * from area_pmt where dev_num=" & intdevnum, con)
        inrec_getarea = cmd_getarea.ExecuteReader()
        While inrec_getarea.Read()
            ' Column 0 is the key matched against ospf_interfaces_pmt.ref, and column 1 is the
            ' area number printed.
            rdbospfvalindex = inrec_getarea.Item(0)
            intareaval = inrec_getarea.Item(1)
            strints = fetchinterfacenamefor_area(rdbospfvalindex)
            strospf = strospf & vbCrLf & Space(15) & "area " & intareaval & "{" & vbCrLf & strints & vbCrLf & Space(15) & "}"
        End While
        inrec_getarea.Close()
        fetchospf_det = strospf
    End Function

    Private Function fetchinterfacenamefor_area(intareaind As Integer) As String
        Dim retstrints As String
        Dim inrec_fetchareaints As OleDbDataReader

        retstrints = ""
        Dim cmd_fetchareaints As New OleDbCommand("select * from ospf_interfaces_pmt where ref=" & intareaind, con)
        inrec_fetchareaints = cmd_fetchareaints.ExecuteReader()
        While inrec_fetchareaints.Read()
            ' Column 1 holds the interface name. Each entry starts with a line break, so the
            ' result begins with a blank line.
            retstrints = retstrints & vbCrLf & Space(20) & "interface " & inrec_fetchareaints.Item(1)
        End While
        inrec_fetchareaints.Close()
        fetchinterfacenamefor_area = retstrints
    End Function

    Private Function fetchrip_det(intdev_num As Integer) As String
        Dim rdbgropus As String = ""
        Dim rdbperrsp As String = ""
        Dim inrec_getripoutput As OleDbDataReader
        Dim inrec_getneig As OleDbDataReader
        Dim dbperrsp As String = ""
        Dim dbgropus As String = ""


        Dim cmd_getriproutput As New OleDbCommand("select * from gropus_pmt where dev_num=" & intdev_num, con)

        inrec_getripoutput = cmd_getriproutput.ExecuteReader
        While inrec_getripoutput.Read()
            ' Column 1 is the group name and column 2 is the export policy. An earlier group is
            ' closed when the next one starts; the last group's closing brace at column 15 is
            ' added after the neighbors.
            rdbgropus = inrec_getripoutput.Item(1)
            rdbperrsp = inrec_getripoutput.Item(2)
            If dbperrsp <> "" Then
                dbperrsp = dbperrsp & vbCrLf & Space(15) & "}" & vbCrLf
            End If
            dbperrsp = dbperrsp & Space(15) & "group " & rdbgropus & "{" & vbCrLf & Space(20) & "export " & rdbperrsp
        End While
        inrec_getripoutput.Close()

        Dim cmd_getnei As New OleDbCommand("select * from neighbors_pmt where dev_num=" & intdev_num, con)
        inrec_getneig = cmd_getnei.ExecuteReader()
        While inrec_getneig.Read()
            rdbgropus = inrec_getneig.Item(1)
            rdbperrsp = inrec_getneig.Item(2)
            dbgropus = dbgropus & vbCrLf & Space(20) & "neighbor " & rdbgropus & "{" & vbCrLf & Space(25) & "import " & rdbperrsp & vbCrLf & Space(20) & "}"
        End While
        inrec_getneig.Close()

        ' If there are neither groups nor neighbors, "" is returned and rip{ stays empty.
        If dbperrsp <> "" And dbgropus <> "" Then
            dbperrsp = dbperrsp & vbCrLf & dbgropus & vbCrLf & Space(15) & "}"
        ElseIf dbperrsp = "" And dbgropus <> "" Then
            dbperrsp = dbgropus & vbCrLf & Space(15) & "}"
        ElseIf dbperrsp <> "" And dbgropus = "" Then
            dbperrsp = dbperrsp & vbCrLf & Space(15) & "}"
        End If
        fetchrip_det = dbperrsp
    End Function
    Private Function fetch_policyoptionsdet() As String
        'Declaration of variables
        Dim strpolicyoptionsdet As String
        Dim dbthen As String
        Dim intdevnum As Integer
        Dim inrec_policystatement As OleDbDataReader
        Dim inrec_getdev As OleDbDataReader
        Dim inrec_actions As OleDbDataReader
        strpolicyoptionsdet = ""
        dbthen = ""

        'To get the device number from the device name, so that further action on specific device can be performed
        Dim cmd_getdev As New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", con)
        cmd_getdev.Parameters.AddWithValue("@dev_name", system_device)
        inrec_getdev = cmd_getdev.ExecuteReader()
        inrec_getdev.Read()
        intdevnum = inrec_getdev.Item("dev_num")
        inrec_getdev.Close()

        Dim cmd_getpolicystatement As New OleDbCommand("select * from from_matchconditions_pmt where dev_num=" & intdevnum, con)
        inrec_policystatement = cmd_getpolicystatement.ExecuteReader()
        While inrec_policystatement.Read()

            Dim cmd_getactions As New OleDbCommand("select * from then_actions_pmt where dev_num=" & intdevnum & " and policy_name=?", con)
            ' The value fills the only ? placeholder, which is the policy name taken from column 1
            ' of the match-condition row.
            cmd_getactions.Parameters.AddWithValue("@policy_name", inrec_policystatement.Item(1).ToString())
            inrec_actions = cmd_getactions.ExecuteReader()
            dbthen = ""
            If inrec_actions.HasRows Then
                inrec_actions.Read()
                ' Only the first action row for a policy is used, and its column 3 holds the
                ' action text.
                dbthen = Space(20) & "then{" & vbCrLf & Space(25) & inrec_actions.Item(3) & vbCrLf & Space(20) & "}"
            End If
            inrec_actions.Close()
            ' Columns 1, 2 and 3 of the match-condition row supply the policy name, term and
            ' protocol.
            strpolicyoptionsdet = strpolicyoptionsdet & vbCrLf & Space(10) & "Policy-statement " & inrec_policystatement.Item(1) & "{" & vbCrLf & Space(15) & "term " & inrec_policystatement.Item(2) & "{" & vbCrLf & Space(20) & "from{" & vbCrLf & Space(25) & "protocol " & inrec_policystatement.Item(3) & vbCrLf & Space(20) & "}" & vbCrLf & dbthen & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}"
        End While
        inrec_policystatement.Close()
        fetch_policyoptionsdet = strpolicyoptionsdet

    End Function
#End Region


#Region "Command show configuration"

    'This function returns the configuration details of device
    Private Function functoret_switchshowconfdet() As String

        'Declaration of variables
        Dim strreadline As String 'To read a complete line from input file
        Dim intfile As Integer 'To check whether the file is open or not
        Dim strfilepath As String

        'initialize command status to null
        cmd_status = ""

        'When user command is "show configuration", device configuration file will be lying in the same folder as executable in case of Public deployment(
        'by reading all the settings form .ini file). So the path has to be given as such for Public deployment
        strfilepath = gstrpath & "\jconfig_pmt.jcf"
        intfile = FreeFile()
        'Open the switch deployment file
        FileOpen(intfile, strfilepath, OpenMode.Input)
        Dim vlinstr As String = "" 'To hold the vlan details
        Dim stpstr As String = "" 'To hold the STP protocol details
        Dim vstpstr As String = "" 'To hold the VSTP details
        Dim poestr As String = "" 'To hold the Poe configuration details

        'Repeat the instructions till reading the end of input configuration file
        Do While Not EOF(intfile)
            'Read line from the switch deployment file
            strreadline = LineInput(intfile)

            'When the Begin clause of the device is found, its configuration is read
            If strreadline = "Begin " & system_device Then
                cmd_status = "version ""9.6I0"";" & vbCrLf & "global {" 'This is added since for the begin portion of the configuration file, global{} clause has to be entered
                Do Until EOF(intfile) 'Repeat till the end of file, i.e  End clause is reached
                    strreadline = LineInput(intfile) 'Read the line from the input configuration file
                    ' The VLAN, STP, VSTP and PoE blocks are inserted just before the final
                    ' closing brace, so they sit inside global {.
                    If strreadline = "End" Then 'Exit the loop when end of device configuration file is reached
                        strreadline = Replace(strreadline, "End", "}", 1, -1, CompareMethod.Text) 'End clause is replaced with closing brace

                        'Cretion of VLAN details with vlan database aware
                        vlinstr = functo_retvlanconfdet()

                        'Creation of protocol stp details with available database values
                        stpstr = functoret_stpprotocoldet()

                        'Creation of protocol vstp details with available database values
                        vstpstr = functoret_vstpdet()

                        'Creation of PoE details with available database values
                        poestr = functoret_poedet()


                        'In the VLAN details are added with stp,vstp and poe clauses by same indentation
                        strreadline = vlinstr & vbCrLf & stpstr & vbCrLf & vstpstr & vbCrLf & poestr & vbCrLf & strreadline
                        'Only status is returned, so cmd_status holds the status
                        cmd_status = cmd_status & vbCrLf & strreadline
                        Exit Do
                    ElseIf InStr(strreadline, "Begin", CompareMethod.Binary) <> 0 Then
                        strreadline = Replace(strreadline, "Begin", "", 1, -1, CompareMethod.Text)
                        strreadline = strreadline & "{"
                        'if device details are found , network management details of the device are obtained from database
                        If Trim(strreadline) = "me0{" Then
                            vlinstr = functo_retvlanintdet()
                            If vlinstr <> "" Then
                                strreadline = vlinstr & vbCrLf & strreadline
                            End If
                        End If
                        'Only status is returned, so cmd_status holds the status
                        cmd_status = cmd_status & vbCrLf & strreadline
                    ElseIf InStr(strreadline, "End", CompareMethod.Binary) <> 0 Then
                        strreadline = Replace(strreadline, "End", "}", 1, -1, CompareMethod.Text)
                        cmd_status = cmd_status & vbCrLf & strreadline 'Only status is returned, so cmd_status holds the status
                    Else
                        cmd_status = cmd_status & vbCrLf & strreadline
                    End If
                Loop
            End If
        Loop

        ' FileClose releases the file number obtained from FreeFile.
        FileClose(intfile)
        functoret_switchshowconfdet = cmd_status
    End Function

#End Region

End Class
