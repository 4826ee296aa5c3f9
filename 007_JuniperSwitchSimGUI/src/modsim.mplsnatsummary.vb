' Builds the text of simulated show-command output and protocol configuration blocks for the
' device named in system_device. It reads the configuration from OleDb tables through the shared
' Connection. Each function first turns the device name into a dev_num or ref key, then walks
' per-interface or per-rule tables and pads the columns with Space to form fixed-width tables. The
' value "UA" is compared against throughout and is either skipped or replaced. The
' forwarding-table builder resets the module arrays stripaddarr and deviceinfoarr, fills
' stripaddarr, and only then calls the helper that follows it.
Imports System.Data.OleDb


Partial Module modsim


    ''' <summary>
    ''' Reports whether MPLS_det_temp already holds any row for this interface name on device
    ''' intdev_num; only the presence of rows matters, not their content. A Nothing name is sent as
    ''' an empty string, so it matches only rows whose interface_name is empty.
    ''' </summary>
    Private Function checkintnamefordevexists(ByVal strintname As String, ByVal intdev_num As Integer) As Boolean

        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader

        ' The device number is concatenated into the SQL, while the name goes through the
        ' positional ? parameter. OleDb binds parameters by position, so the parameter name is
        ' only a label.
        tmpcmd = New OleDbCommand("select * from MPLS_det_temp  where interface_name=? and dev_num=" & intdev_num, Connection)
        tmpcmd.Parameters.AddWithValue("@interface_name", If(strintname, ""))
        tmprd = tmpcmd.ExecuteReader
        Dim blexists As Boolean = tmprd.HasRows()
        tmprd.Close()
        If blexists Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Looks up the current device's number by matching system_device with LIKE, then reads the
    ''' third column of that device's MPLS_det_pmt row for the given interface as the result. If the
    ''' device is not found the number stays 0, and if the interface has no row the result is False.
    ''' </summary>
    Private Function mpls_familyenabledoninterface(ByVal strtmpintname As String) As Boolean

        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim intdevnum As Integer
        Dim blfamilyexists As Boolean

        tmpcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        tmpcmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            ' Wildcard characters in system_device can make LIKE match several devices; only the
            ' first row returned is used.
            intdevnum = tmprd.Item(0)
        End If
        tmprd.Close()
        tmpcmd = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", Connection)
        tmpcmd.Parameters.AddWithValue("@interface_name", If(strtmpintname, ""))
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            ' The column value is converted to Boolean implicitly, so a null or non-boolean value
            ' here raises a conversion error.
            blfamilyexists = tmprd.Item(2)
        End If
        tmprd.Close()
        If blfamilyexists Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Builds the mpls block of a protocols configuration. It walks every interface of the current
    ''' device in interface_details_pmt, looks each one up in MPLS_det_pmt, and collects those whose
    ''' fourth column is true. cont2 counts the interfaces seen and cont1 counts those enabled.
    ''' </summary>
    Private Function check_mplsprotocolenabled() As String
        Dim tmpcmd, tmpcmd_v2 As OleDbCommand
        Dim tmprd, tmprd_v2 As OleDbDataReader
        Dim mplsretstr As String = ""
        Dim intdevnum As Integer
        Dim blmpls As Boolean
        Dim stint As String
        ' mplsintarr always keeps one empty slot at its end: a name is written into the last slot
        ' and then the array grows by one, so UBound equals the number of names collected.
        Dim mplsintarr(0) As String
        Dim cont1, cont2 As Integer

        tmpcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        tmpcmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            intdevnum = tmprd.Item(0)
        End If
        tmprd.Close()
        tmpcmd = New OleDbCommand("select * from interface_details_pmt where dev_num=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        cont1 = 0
        cont2 = 0
        Do While tmprd.Read
            stint = tmprd.Item(0)
            ' A second command and reader are created and closed for each interface row while the
            ' outer interface reader stays open.
            tmpcmd_v2 = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", Connection)
            tmpcmd_v2.Parameters.AddWithValue("@interface_name", If(stint, ""))
            tmprd_v2 = tmpcmd_v2.ExecuteReader
            If tmprd_v2.HasRows Then
                tmprd_v2.Read()
                blmpls = tmprd_v2.Item(3)
                If blmpls Then
                    mplsintarr(UBound(mplsintarr)) = stint
                    ReDim Preserve mplsintarr(UBound(mplsintarr) + 1)
                    cont1 = cont1 + 1
                End If
            End If
            tmprd_v2.Close()
            cont2 = cont2 + 1
        Loop
        tmprd.Close()

        ' When every interface is enabled, the block collapses to "interface all;", for example 4
        ' interfaces all enabled gives cont1 = cont2 = 4. This branch is also taken when the
        ' device has no interfaces, since both counters are then 0.
        If cont1 = cont2 Then
            mplsretstr = Space(10) & "mpls{" & vbCrLf & _
                        Space(15) & "interface all;" & vbCrLf & _
                        Space(10) & "}"
        Else
            ' Example: 3 interfaces with 2 enabled leaves UBound = 2, so the loop emits slots 0
            ' and 1 and skips the empty last slot. With none enabled, UBound is 0 and the function
            ' returns an empty string.
            If UBound(mplsintarr) > 0 Then
                mplsretstr = Space(10) & "mpls{" & vbCrLf
                For cont1 = 0 To UBound(mplsintarr) - 1
                    mplsretstr = mplsretstr & _
                                Space(15) & "interface" & " " & mplsintarr(cont1) & vbCrLf
                Next
                ' Each listed line already ends in vbCrLf, so this adds an empty line before the
                ' closing brace.
                mplsretstr = mplsretstr & vbCrLf & Space(10) & "}"
            End If
        End If
        Return mplsretstr
    End Function
    ''' <summary>
    ''' Does the same walk as check_mplsprotocolenabled but emits an ldp block. The same all-or-list
    ''' rule, the spare array slot and the empty-result case apply.
    ''' </summary>
    Private Function check_ldpprotocolenabled() As String
        Dim tmpcmd, tmpcmd_v2 As OleDbCommand
        Dim tmprd, tmprd_v2 As OleDbDataReader
        Dim ldpretstr As String = ""
        Dim intdevnum As Integer
        Dim blldp As Boolean
        Dim stint As String
        Dim ldpintarr(0) As String
        Dim cont1, cont2 As Integer

        tmpcmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        tmpcmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            intdevnum = tmprd.Item(0)
        End If
        tmprd.Close()
        tmpcmd = New OleDbCommand("select * from interface_details_pmt where dev_num=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        cont1 = 0
        cont2 = 0
        Do While tmprd.Read
            stint = tmprd.Item(0)
            tmpcmd_v2 = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", Connection)
            tmpcmd_v2.Parameters.AddWithValue("@interface_name", If(stint, ""))
            tmprd_v2 = tmpcmd_v2.ExecuteReader
            If tmprd_v2.HasRows Then
                tmprd_v2.Read()
                ' Index 4 is read here where the MPLS builder reads index 3; this is the only
                ' difference in the lookup.
                blldp = tmprd_v2.Item(4)
                If blldp Then
                    ldpintarr(UBound(ldpintarr)) = stint
                    ReDim Preserve ldpintarr(UBound(ldpintarr) + 1)
                    cont1 = cont1 + 1
                End If
            End If
            tmprd_v2.Close()
            cont2 = cont2 + 1
        Loop
        tmprd.Close()

        If cont1 = cont2 Then
            ldpretstr = Space(10) & "ldp{" & vbCrLf & _
                        Space(15) & "interface all;" & vbCrLf & _
                        Space(10) & "}"
        Else
            ' Only interfaces with a true flag are listed; if none are enabled the result stays an
            ' empty string.
            If UBound(ldpintarr) > 0 Then
                ldpretstr = Space(10) & "ldp{" & vbCrLf
                For cont1 = 0 To UBound(ldpintarr) - 1
                    ldpretstr = ldpretstr & _
                                Space(15) & "interface" & " " & ldpintarr(cont1) & vbCrLf
                Next
                ldpretstr = ldpretstr & vbCrLf & Space(10) & "}"
            End If
        End If
        Return ldpretstr
    End Function

    ''' <summary>
    ''' Builds a forwarding-table display for the current device. The first pass takes each
    ''' interface with a neighbor (next_dev not "UA") and, when checkmplsenabledonthedevice accepts
    ''' it, appends the text returned by fetch_negipnetworkaddrdet. The second pass collects the
    ''' device's own network addresses into stripaddarr and then appends the output of
    ''' fetchotheripsofthe_nexthopdev.
    ''' </summary>
    Private Function functoret_forwarding_table_det() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim intdevnum As Integer
        Dim strretval As String = ""
        Dim strintname As String = ""
        Dim stnextdev As String = ""
        Dim stnextip As String = ""
        Dim stnextintname As String = ""
        Dim stripadd As String = ""
        Dim strsubnet As String = ""
        Dim strdestadd As String = ""

        ' Both module-level arrays are reset to a single empty slot on each call, so entries from
        ' a previous device are not carried over.
        ReDim stripaddarr(0)
        ReDim deviceinfoarr(0)
        intdevnum = function_toretdevicenumber(system_device)
        '''summary module
        strretval = "Destination           Type  RtRef   Next hop              Type   Index  NhRef   Netif" & vbCrLf
        tmpcmd = New OleDbCommand("select interface_name,next_dev,next_interface_name,next_interface_ip from interface_details_pmt where dev_num=" & intdevnum & " and next_dev<>'UA'", Connection)

        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            strintname = tmprd.Item(0)
            stnextdev = tmprd.Item(1)
            stnextintname = tmprd.Item(2)
            stnextip = tmprd.Item(3)
            If checkmplsenabledonthedevice(intdevnum, strintname) Then
                ' The neighbor device, the neighbor IP and the local interface name are passed on;
                ' rows rejected by the MPLS check add nothing.
                strretval = strretval & fetch_negipnetworkaddrdet(stnextdev, stnextip, strintname)
            End If
        Loop
        tmprd.Close()
        '''summary table 2nd module
        If strretval <> "" Then
            tmpcmd = New OleDbCommand("select interface_ip,interface_mask from interface_details_pmt where dev_num=" & intdevnum & " and interface_ip<>'UA'", Connection)
            tmprd = tmpcmd.ExecuteReader
            Do While tmprd.Read
                stripadd = tmprd.Item(0)
                strdestadd = tmprd.Item(1)
                ' The mask column goes through destntion_prefix_calculation before subnetanding
                ' combines it with the interface IP. Each addressed interface adds one result to
                ' stripaddarr, which, like the MPLS arrays, keeps a spare empty slot at its end.
                strdestadd = destntion_prefix_calculation(strdestadd)
                strsubnet = subnetanding(stripadd, strdestadd)
                stripaddarr(UBound(stripaddarr)) = strsubnet
                ReDim Preserve stripaddarr(UBound(stripaddarr) + 1)
            Loop
            tmprd.Close()
            ' stripaddarr is fully filled before this call, so it is complete when
            ' fetchotheripsofthe_nexthopdev runs.
            strretval = strretval & fetchotheripsofthe_nexthopdev()
        End If
        Return strretval

    End Function
    ''' <summary>
    ''' Builds an IPv6 neighbor table with one line per IPV6_Info_pmt row whose ref matches the
    ''' current device; the state columns are fixed text. The address is padded to 45 characters and
    ''' the MAC to 19, so a longer value gives Space a negative count and raises an error.
    ''' </summary>
    Private Function functoret_ipv6neighbordet() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim strsplitresults() As String
        Dim strretval As String = ""
        Dim stripadd As String = ""
        Dim strmacadd As String = ""
        Dim strintname As String = ""
        Dim stlinklocaladd As String = ""

        Dim intdevnum As Integer
        intdevnum = function_toretdevicenumber(system_device)

        strretval = "Ipv6 Address" & Space(33) & "Linklayer Address  State  Exp  Rtr  Secure  Interface"
        tmpcmd = New OleDbCommand("select int_name,ip_fulladd,link_localaddr,mac_addr from IPV6_Info_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            strintname = tmprd.Item(0)
            stripadd = tmprd.Item(1)
            stlinklocaladd = tmprd.Item(2)
            strmacadd = tmprd.Item(3)
            If stlinklocaladd <> "UA" Then
                ' Example: "fe80:0:0:0:a:b:c:d" becomes "fe80::a:b:c:d", dropping groups 1 to 3.
                ' The value needs at least eight colon-separated groups, or the indexing fails.
                strsplitresults = Split(stlinklocaladd, ":")
                stlinklocaladd = strsplitresults(0) & "::" & strsplitresults(4) & ":" & strsplitresults(5) & ":" & strsplitresults(6) & ":" & strsplitresults(7)
            End If
            strretval = strretval & vbCrLf & stripadd & Space(45 - Len(stripadd)) & strmacadd & Space(19 - Len(strmacadd)) & "Stale  -    Yes  no      " & strintname
        Loop
        tmprd.Close()
        Return strretval

    End Function
    ''' <summary>
    ''' Builds source NAT summary text. It starts with fixed port-usage lines and the pool count,
    ''' adds a pool table when sourcenatpool_pmt has rows for this device, and ends with the rule
    ''' count and the rule table from sourcenat_pmt.
    ''' </summary>
    Private Function functoret_sourcenatsummary() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim strretval As String = ""
        Dim stntotrules As Integer
        Dim stpoolname As String
        Dim stnnataddrange As String
        Dim intrtindex As Integer
        Dim stportrange As String
        Dim strtmp As String
        Dim strtotaddress As String
        'added to check rule set name in sorce summary table
        Dim stnrulename As String
        Dim stnruleset As String
        Dim strruleaction As String
        Dim stnsrcaddress As String
        Dim stndstaddress As String
        Dim blb2 As Boolean
        Dim intdevnum As Integer
        Dim intnumofpools As Integer
        'added code to retrive source nat header part at begining
        Dim sttmpmastercheckpoolname As String = ""
        Dim sttmpmastercheckrulesetname As String = ""
        Dim sttmpmasterstndstaddress As String = ""
        Dim strretmasterstr As String
        Dim strsourcenatsummary As String = ""
        Dim strretnoofpoolsstr As String = ""
        Dim strretnoofrulesstr As String = ""

        intdevnum = function_toretdevicenumber(system_device)
        tmpcmd = New OleDbCommand("select count(*) from sourcenatpool_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            ' A count(*) query without grouping returns one row, so intnumofpools is 0 when the
            ' device has no pools.
            intnumofpools = tmprd.Item(0)
        End If
        tmprd.Close()

        If intnumofpools <> 0 Then
            strretnoofpoolsstr = "pool name      address range" & Space(24) & "routing instance  PAT  total address"
            tmpcmd = New OleDbCommand("select * from sourcenatpool_pmt where ref=" & intdevnum, Connection)
            tmprd = tmpcmd.ExecuteReader

            Do While (tmprd.Read)
                stpoolname = tmprd.Item(0)
                stnnataddrange = tmprd.Item(1) & "-" & tmprd.Item(2)
                ' The start and end addresses are shown as "start-end". The total comes from
                ' calculatetotaddress, which compares only the last octets.
                strtotaddress = calculatetotaddress(tmprd.Item(1), tmprd.Item(2))

                strretnoofpoolsstr = strretnoofpoolsstr & vbCrLf & tmprd.Item(0) & Space(15 - Len(stpoolname)) & stnnataddrange & Space(37 - Len(stnnataddrange)) & "default" & Space(11) & "YES  " & strtotaddress
            Loop
            tmprd.Close()
        End If
        'code to get the no of rules
        tmpcmd = New OleDbCommand("select count(rule_name) from sourcenat_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            ' The DBNull check keeps intrtindex at 0 if the count comes back null.
            intrtindex = IIf(IsDBNull(tmprd.Item(0)), 0, tmprd.Item(0))

        End If
        tmprd.Close()

        strretnoofrulesstr = "Total Rules : " & intrtindex & vbCrLf & _
         "rule name      rule set       from           to             Action"

        tmpcmd = New OleDbCommand("select * from sourcenat_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            ' Rule columns: 0 is the rule set, 4 the rule name, 7 the action, 1 the source and 3
            ' the destination.
            stnrulename = tmprd.Item(0)
            stnruleset = tmprd.Item(4)
            strruleaction = tmprd.Item(7)
            stnsrcaddress = tmprd.Item(1)
            stndstaddress = tmprd.Item(3)
            If sttmpmastercheckrulesetname = stnrulename Then
                If stnsrcaddress = "UA" Then
                    stnsrcaddress = sttmpmastercheckpoolname
                End If
                If stndstaddress = "UA" Then
                    stndstaddress = sttmpmasterstndstaddress
                End If
            End If
            ' Each column is padded to 15 characters, so a value longer than 15 makes Space
            ' receive a negative count and raise an error.
            strretnoofrulesstr = strretnoofrulesstr & vbCrLf & stnrulename & Space(15 - Len(stnrulename)) & stnruleset & Space(15 - Len(stnruleset)) & stnsrcaddress & Space(15 - Len(stnsrcaddress)) & stndstaddress & Space(15 - Len(stndstaddress)) & strruleaction
            ' These keep the values just printed, after substitution, so a run of several "UA"
            ' rows under one key all inherit from the first filled row.
            sttmpmastercheckrulesetname = stnrulename
            sttmpmastercheckpoolname = stnsrcaddress
            sttmpmasterstndstaddress = stndstaddress
        Loop
        tmprd.Close()
        ' The pool table is inserted only when pools exist; with zero pools the text goes straight
        ' from "Total pools :0" to the rule table.
        If strretnoofpoolsstr <> "" Then
            strretmasterstr = "Total port number usage for port translation pool: 0" & vbCrLf & "Maximum port number for port translation pool: 268435456" & vbCrLf & "Total pools :" & intnumofpools & vbCrLf & strretnoofpoolsstr & vbCrLf & strretnoofrulesstr
            Return strretmasterstr
        Else
            strretmasterstr = "Total port number usage for port translation pool: 0" & vbCrLf & "Maximum port number for port translation pool: 268435456" & vbCrLf & "Total pools :" & intnumofpools & vbCrLf & strretnoofrulesstr

        End If
        Return strretmasterstr
    End Function
    ''' <summary>
    ''' Builds destination NAT summary text in the same layout as the source summary. Pool rows show
    ''' a port taken from the pool's third column and a fixed total of 1, and the rule table has a
    ''' single "from" column in place of the from and to columns.
    ''' </summary>
    Private Function functoret_destinationnatsummary() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim strretval As String = ""
        Dim stntotrules As Integer
        Dim stpoolname As String
        Dim stnnataddrange As String
        Dim intrtindex As Integer
        Dim stportrange As String
        Dim strtmp As String
        Dim intdevnum As Integer
        Dim strtotaddress As String
        'added to check rule set name in sorce summary table
        Dim stnrulename As String
        Dim stnruleset As String
        Dim strruleaction As String
        Dim stnsrcaddress As String = ""
        Dim stndstaddress As String
        Dim blb2 As Boolean
        Dim intnumofpools As Integer
        'added code to retrive source nat header part at begining
        Dim sttmpmastercheckpoolname As String = ""
        Dim sttmpmastercheckrulesetname As String = ""
        Dim strretmasterstr As String
        Dim strtmpportval As Integer
        Dim strportval As String
        Dim strdestinationnatsummary As String = ""
        Dim strretnoofpoolsstr As String = ""
        Dim strretnoofrulesstr As String = ""
        Dim stnsrcaddress_v2 As String = ""
        Dim stndstaddress_v2 As String = ""
        Dim sttmpmastercheckpoolname_v2 As String = ""

        intdevnum = function_toretdevicenumber(system_device)

        tmpcmd = New OleDbCommand("select count(*) from destnatpool_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            intnumofpools = tmprd.Item(0)
        End If
        tmprd.Close()


        If intnumofpools <> 0 Then
            strretnoofpoolsstr = "pool name      address range" & Space(24) & "routing instance  Port  total address"
            tmpcmd = New OleDbCommand("select * from destnatpool_pmt where ref=" & intdevnum, Connection)
            tmprd = tmpcmd.ExecuteReader
            Do While (tmprd.Read)
                stpoolname = tmprd.Item(0)
                stnnataddrange = tmprd.Item(1) & "-" & tmprd.Item(1)

                strtotaddress = "1"
                ' The port column is converted to Integer and back to String; a null or
                ' non-numeric value raises a conversion error.
                strtmpportval = tmprd.Item(2)
                strportval = strtmpportval
                strretnoofpoolsstr = strretnoofpoolsstr & vbCrLf & tmprd.Item(0) & Space(15 - Len(stpoolname)) & stnnataddrange & Space(37 - Len(stnnataddrange)) & "default" & Space(11) & strportval & Space(6 - Len(strportval)) & strtotaddress
            Loop
            tmprd.Close()
        End If
        tmpcmd = New OleDbCommand("select count(rule_name) from destnat_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows Then
            tmprd.Read()
            intrtindex = IIf(IsDBNull(tmprd.Item(0)), 0, tmprd.Item(0))
        End If
        tmprd.Close()

        strretnoofrulesstr = "Total Rules : " & intrtindex & vbCrLf & _
        "rule name      rule set       from           Action"
        tmpcmd = New OleDbCommand("select * from destnat_pmt where ref=" & intdevnum, Connection)
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            ' Rule columns: 0 is the rule set, 3 the rule name, 6 the action, 1 the source and 2
            ' the destination.
            stnrulename = tmprd.Item(0)
            stnruleset = tmprd.Item(3)
            strruleaction = tmprd.Item(6)
            stnsrcaddress_v2 = tmprd.Item(1)
            stndstaddress_v2 = tmprd.Item(2)
            ' Only the source is carried forward here. A "UA" source on a row whose first column
            ' matches the previous row's takes the previous row's source, after that row's own
            ' substitution.
            If sttmpmastercheckpoolname_v2 = stnrulename Then
                If stnsrcaddress_v2 = "UA" Then
                    stnsrcaddress_v2 = sttmpmastercheckpoolname
                End If
            End If
            If stnsrcaddress_v2 = "UA" And stndstaddress_v2 = "UA" Then
                stnsrcaddress = "-"
            ElseIf stnsrcaddress_v2 = "UA" And stndstaddress_v2 <> "UA" Then
                stnsrcaddress = stndstaddress_v2
            ElseIf stnsrcaddress_v2 <> "UA" And stndstaddress_v2 = "UA" Then
                stnsrcaddress = stnsrcaddress_v2
            ElseIf stnsrcaddress_v2 <> "UA" And stndstaddress_v2 <> "UA" Then
                stnsrcaddress = stndstaddress_v2
            End If
            strretnoofrulesstr = strretnoofrulesstr & vbCrLf & stnrulename & Space(15 - Len(stnrulename)) & stnruleset & Space(15 - Len(stnruleset)) & stnsrcaddress & Space(15 - Len(stnsrcaddress)) & strruleaction
            sttmpmastercheckpoolname_v2 = stnrulename
            ' This stores the possibly substituted source, not the value chosen for the "from"
            ' column.
            sttmpmastercheckpoolname = stnsrcaddress_v2
        Loop
        tmprd.Close()
        ' As in the source summary, the pool table appears only when the device has pools.
        If strretnoofpoolsstr <> "" Then
            strretmasterstr = "Total pools :" & intnumofpools & vbCrLf & strretnoofpoolsstr & vbCrLf & strretnoofrulesstr
            Return strretmasterstr
        Else
            strretmasterstr = "Total pools :" & intnumofpools & vbCrLf & strretnoofrulesstr
        End If
        Return strretmasterstr
    End Function
    ''' <summary>
    ''' Builds static NAT summary text with one block per staticnat_pmt row of the current device
    ''' whose rule_name is not "UA"; each block starts with a line break. Rule-Id and Rule position
    ''' both show the row's 1-based order in the reader, so the third row shows 3 for both. Host
    ''' routing-instance, translation hits and destination port are fixed text, and when no rows
    ''' match the result is an empty string.
    ''' </summary>
    Private Function functoret_staticnatsummary() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim intdevnum As Integer
        Dim strstaticnatsummary As String = ""
        Dim intnumofstaticnatrules As Integer

        intdevnum = function_toretdevicenumber(system_device)

        tmpcmd = New OleDbCommand("select * from staticnat_pmt where ref=" & intdevnum & " and rule_name<>'UA'", Connection)
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            strstaticnatsummary = strstaticnatsummary & vbCrLf & "Static NAT rule :  " & tmprd.Item(2) & Space(15) & "Rule-set : " & tmprd.Item(0) & vbCrLf & _
            "Description" & Space(14) & ": " & "The static nat rule " & tmprd.Item(2) & vbCrLf & _
            "Rule-Id" & Space(18) & ": " & intnumofstaticnatrules + 1 & vbCrLf & _
            "Rule position" & Space(12) & ": " & intnumofstaticnatrules + 1 & vbCrLf & _
            "From zone" & Space(16) & ": " & tmprd.Item(6) & vbCrLf & _
            "From interface" & Space(11) & ": " & tmprd.Item(1) & vbCrLf & _
            "Destination addresses" & Space(4) & ": " & tmprd.Item(3) & vbCrLf & _
            "Host addresses" & Space(11) & ": " & tmprd.Item(4) & vbCrLf & _
            "Host routing-instance" & Space(4) & ": " & "N/A" & vbCrLf & _
            "Translation hits" & Space(9) & ": " & "0" & vbCrLf & _
            "Destination port" & Space(9) & ": " & "0"
            intnumofstaticnatrules = intnumofstaticnatrules + 1

        Loop
        tmprd.Close()
        Return strstaticnatsummary
    End Function


    Private Function calculatetotaddress(ByVal stradd1 As String, ByVal stradd2 As String) As String
        Dim strarrip1() As String
        Dim strarrip2() As String

        strarrip1 = Split(stradd1, "/")
        strarrip2 = Split(stradd2, "/")


        stradd1 = strarrip1(0)
        stradd2 = strarrip2(0)

        strarrip1 = Split(stradd1, ".")
        strarrip2 = Split(stradd2, ".")

        stradd1 = strarrip1(3)
        stradd2 = strarrip2(3)

        Dim stradd As String
        stradd = CStr(CInt(stradd2) - CInt(stradd1) + 1)
        Return stradd
    End Function

End Module
