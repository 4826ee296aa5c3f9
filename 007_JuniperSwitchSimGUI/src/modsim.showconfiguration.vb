' Builds Juniper-style configuration text for the device named in system_device from tables read
' over the shared OleDb Connection. Each builder first turns the device name into its dev_num,
' either through a LIKE query on dev_names or through function_toretdevicenumber, then reads that
' device's rows and joins indented lines made with Space(n) and vbCrLf. functo_dispbgpnegdet
' builds the protocols block from fetchrip_det, fetchospf_det (which calls
' fetchinterfacenamefor_area), the BGP group tables and the MPLS and LDP checks, then appends the
' firewall and DHCP blocks. functo_retroutingoptionsdet builds routing-options and takes its
' static section from fetch_staticroutedet. Most readers are closed before the next query runs,
' but the BGP and OSPF loops open a second reader while the first is still open.
Imports System.Data.OleDb
Partial Module modsim



    ''' <summary>
    ''' Returns a hold-time line indented 15 spaces for interface strintname1 of the current device,
    ''' or returns newline unchanged. For example, up 2000 and down 500 give "hold-time = up 2000,
    ''' down 500". Because only the up value is tested, up 0 with down 300 also returns newline
    ''' unchanged.
    ''' </summary>
    Private Function fetch_holdtime(ByVal newline As String, ByVal strintname1 As String) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader()
        ' The device name must match a dev_names row. Otherwise Read finds no row and the Item
        ' access that follows raises an exception.
        dr.Read()
        Dim intdevnum, uphold, downhold As Integer
        intdevnum = dr.Item("dev_num")
        dr.Close()
        ' Only the first matching row is used. The device number is joined into the SQL as an
        ' integer, while the interface name is bound as a parameter.
        cmd = New OleDbCommand("select up_holdtime,down_holdtime from interface_holdtime_pmt where int_name=? and dev_num=" & intdevnum, Connection)
        cmd.Parameters.AddWithValue("@int_name", If(strintname1, ""))
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ' A NULL hold value is read as 0, so a NULL up value acts like a missing row.
            uphold = IIf(IsDBNull(dr(0)), 0, dr(0))
            downhold = IIf(IsDBNull(dr(1)), 0, dr(1))
        End If
        dr.Close()
        ' uphold keeps its default of 0 when no row exists, so a missing row and an up value of 0
        ' both leave the line untouched.
        If uphold = 0 Then
            Return newline
        Else
            newline = Space(15) & "hold-time = up " & uphold & ", down " & downhold
            Return newline
        End If
    End Function


    ''' <summary>
    ''' Returns the interface name when the trimmed line's first word is "Begin" and its second word
    ''' equals column 0 of one of this device's interface_details_pmt rows. Otherwise it returns an
    ''' empty string. For example, "  Begin ge-0/0/1" splits into "Begin" and "ge-0/0/1" and returns
    ''' "ge-0/0/1" if that row exists.
    ''' </summary>
    Private Function checkfor_interfacenameinfile(ByVal newline As String) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intdevnum As Integer
        Dim strintname As String = ""
        Dim necintf As String = ""
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader()
        dr.Read()
        intdevnum = dr.Item("dev_num")
        dr.Close()
        newline = Trim(newline)
        Dim verArr() As String
        verArr = Split(newline)
        'check for interface name in  interface_details_pmt table
        cmd = New OleDbCommand("select *  from interface_details_pmt where dev_num=" & intdevnum, Connection)
        dr = cmd.ExecuteReader
        While dr.Read()
            strintname = dr.Item(0)
            ' Requires at least two words before verArr(1) is read, so a one-word line never
            ' matches.
            If UBound(verArr) > 0 Then
                If verArr(0) = "Begin" And verArr(1) = strintname Then
                    necintf = dr.Item(0)
                    ' The first matching row wins, and the rest of the rows are not read.
                    Exit While
                End If
            End If
        End While
        dr.Close()
        Return necintf
    End Function

    ''''''''''''''''''''''''''''''''''''''REPEATED ROUTINE TO RETURN ROUTING OPTIONS CONFIGURATION DETAILS 
    Private Function functo_retroutingoptionsdet() As String
        Dim intdevnum As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        ' Stays 0 when the device has no BGP row, and a 0 AS leaves out the autonomous-system
        ' line.
        Dim strautsys As Long
        Dim struarouterid As String = ""
        Dim strrouteropconfig As String = ""

        'to get the dev_num of the selected devic
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader()
        dr.Read()
        intdevnum = dr.Item("dev_num")
        dr.Close()

        'to get routing options detials
        cmd = New OleDbCommand("select * from BGP_details_pmt where dev_num=" & intdevnum, Connection)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            strautsys = dr.Item(0)
            struarouterid = dr.Item(1)
        End If
        ' An empty or missing router id is turned into the "UA" marker, so the branches below test
        ' only one value.
        If struarouterid = "" Then
            struarouterid = "UA"
        End If
        dr.Close()

        Dim strsysconfig As String
        strsysconfig = fetch_staticroutedet(intdevnum)

        ' For example, AS 65001 with router id "UA" and a static route gives "routing-options{",
        ' then "autonomous-system 65001" at 10 spaces, then the static block, then "}" at 5
        ' spaces.
        If strautsys <> 0 And struarouterid = "UA" Then
            If strsysconfig <> "" Then
                strrouteropconfig = "     routing-options{" & vbCrLf & _
                                    Space(10) + "autonomous-system " & strautsys & vbCrLf & strsysconfig & vbCrLf & _
                                           Space(5) & "}"
            Else
                strrouteropconfig = "     routing-options{" & vbCrLf & _
                                    Space(10) + "autonomous-system " & strautsys & vbCrLf & Space(5) & "}"
            End If
        ElseIf strautsys <> 0 And struarouterid <> "UA" Then
            If strsysconfig <> "" Then
                strrouteropconfig = "     routing-options{" & vbCrLf & _
                                    Space(10) + "autonomous-system " & strautsys & vbCrLf & _
                                    Space(10) + "router-id " & struarouterid & vbCrLf & strsysconfig & vbCrLf & _
                                    Space(5) & "}"
            Else
                strrouteropconfig = "     routing-options{" & vbCrLf & _
                                    Space(10) + "autonomous-system " & strautsys & vbCrLf & _
                                    Space(10) + "router-id " & struarouterid & vbCrLf & _
                                    Space(5) & "}"
            End If
        ElseIf strautsys = 0 And struarouterid <> "UA" Then
            If strsysconfig <> "" Then
                strrouteropconfig = "     routing-options{" & vbCrLf & _
                                    Space(10) + "router-id " & struarouterid & vbCrLf & strsysconfig & vbCrLf & _
                                    Space(5) & "}"
            Else
                strrouteropconfig = "     routing-options{" & vbCrLf & _
                                    Space(10) + "router-id " & struarouterid & vbCrLf & _
                                    Space(5) & "}"
            End If
        Else
            ' With no AS and no router id, the block is written only when a static route exists.
            If strsysconfig <> "" Then
                strrouteropconfig = "     routing-options{" & vbCrLf & strsysconfig & vbCrLf & _
                                    Space(5) & "}"
            End If
        End If

        Return strrouteropconfig

    End Function

    Private Function fetch_staticroutedet(ByVal intdevnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strstaticroutedet As String = ""

        Dim strdestaddr, strdestmask, strnexthopaddr As String

        cmd = New OleDbCommand("select * from static_routes_pmt where dev_num=" & intdevnum, Connection)
        dr = cmd.ExecuteReader()

        If dr.HasRows Then
            dr.Read()
            strdestaddr = dr.Item(0)
            strdestmask = dr.Item(1)
            strnexthopaddr = dr.Item(2)

            strstaticroutedet = Space(10) + "static{" & vbCrLf & _
                                Space(15) + "route " & strdestaddr & "/" & strdestmask & " next-hop " & strnexthopaddr & vbCrLf & _
                                Space(10) + "}"
        Else
            strstaticroutedet = ""
        End If
        dr.Close()
        Return strstaticroutedet
    End Function


    ''' <summary>
    ''' Builds the whole protocols block, not only BGP. The rip, ospf and bgp sections are always
    ''' written even when empty, followed by the MPLS and LDP text and the closing brace at 5
    ''' spaces. The non-empty firewall and DHCP blocks are appended after it.
    ''' </summary>
    Private Function functo_dispbgpnegdet() As String
        Dim intdev_num As Integer
        Dim strrouteopconfig As String
        Dim cmd As OleDbCommand
        Dim dr, dr1 As OleDbDataReader
        Dim strripconfig As String = ""
        Dim strospfconfig As String = ""
        Dim strmplsconfig As String = ""
        Dim strldpconfig As String = ""
        Dim lngpeeras As Long = 0


        'to get the dev_num of the selected devic
        cmd = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ?", Connection)
        cmd.Parameters.AddWithValue("@dev_name", If(system_device, ""))
        dr = cmd.ExecuteReader()
        dr.Read()
        intdev_num = dr.Item("dev_num")
        dr.Close()
        strripconfig = fetchrip_det(intdev_num)
        strospfconfig = fetchospf_det(intdev_num)
        strmplsconfig = check_mplsprotocolenabled()
        strldpconfig = check_ldpprotocolenabled()
        strrouteopconfig = Space(5) & "protocols{" & vbCrLf & _
                           Space(10) & "rip{" & vbCrLf & strripconfig & vbCrLf & _
                           Space(10) & "}" & vbCrLf & Space(10) & "ospf{" & vbCrLf & strospfconfig & vbCrLf & _
                           Space(10) & "}" & vbCrLf & Space(10) & "bgp{"
        ' Rows whose group or type is 'UA' are skipped. DISTINCT gives one group block for each
        ' group and type pair, so a group stored with two types is written twice.
        cmd = New OleDbCommand("select distinct group_name,type_name from BGP_negdetails_pmt where dev_num=" & intdev_num & " and group_name<>'UA' and type_name<>'UA'", Connection)
        dr = cmd.ExecuteReader
        While dr.Read
            strrouteopconfig = strrouteopconfig & vbCrLf & Space(15) & "group " & dr.Item(0) & "{" & vbCrLf & _
                                Space(20) & "type " & dr.Item(1)
            ' This query selects only the peers of the current group.
            cmd = New OleDbCommand("select peer_address,peer_as from BGP_negdetails_pmt where dev_num=" & intdev_num & " and group_name=?", Connection)
            ' The group name from the outer row is bound as a parameter, while the outer reader
            ' stays open for the next group.
            cmd.Parameters.AddWithValue("@group_name", dr.Item(0))
            dr1 = cmd.ExecuteReader()
            lngpeeras = 0
            While dr1.Read()
                ' lngpeeras keeps the peer AS of the previous row and is reset for each
                ' group. The first neighbor of a group puts peer-as at group level. Later
                ' neighbors with the same AS are listed bare, and a different AS gets its own
                ' neighbor block.
                If lngpeeras = 0 Then
                    strrouteopconfig = strrouteopconfig & vbCrLf & Space(20) & "peer-as " & dr1.Item(1) & vbCrLf & _
                                            Space(20) & "neighbor " & dr1.Item(0)
                ElseIf lngpeeras <> 0 Then
                    ' For example, the peers (A,100), (B,100), (C,200), (D,100) give "peer-as
                    ' 100", then "neighbor A", then "neighbor B", then "neighbor C { peer-as 200
                    ' }". D is then compared with 200, the previous row, not with the group's AS,
                    ' so it also gets its own block.
                    If dr1.Item(1) = lngpeeras Then
                        strrouteopconfig = strrouteopconfig & vbCrLf & Space(20) & "neighbor " & dr1.Item(0)
                    Else
                        strrouteopconfig = strrouteopconfig & vbCrLf & Space(20) & "neighbor " & dr1.Item(0) & " {" & vbCrLf & _
                                         Space(25) & "peer-as " & dr1.Item(1) & vbCrLf & _
                                         Space(20) & "}"
                    End If

                End If
                ' Saving the AS after every row means the comparison is always with the row just
                ' before, not with the AS written at group level.
                lngpeeras = dr1.Item(1)
            End While
            dr1.Close()

            strrouteopconfig = strrouteopconfig & vbCrLf & Space(15) & "}"
        End While
        dr.Close()
        strrouteopconfig = strrouteopconfig & vbCrLf & Space(10) & "}"

        ' The MPLS and LDP strings are always placed on their own lines, so an empty result leaves
        ' a blank line.
        strrouteopconfig = strrouteopconfig & vbCrLf & strmplsconfig & vbCrLf & strldpconfig & vbCrLf & Space(5) & "}"
        Dim strretacl, strretdhcp As String
        strretacl = functoret_acldet()
        strretdhcp = functoret_dhcpdet()

        If strretacl <> "" Then
            strrouteopconfig = strrouteopconfig & vbCrLf & strretacl
        End If
        If strretdhcp <> "" Then
            strrouteopconfig = strrouteopconfig & vbCrLf & strretdhcp
        End If

        Return strrouteopconfig
    End Function

    ''' <summary>
    ''' Uses the first DHCP_Details_temp row of the device whose subnet is not 'UA'. Columns are
    ''' taken by position: 0 pool, 1 low, 2 high, 14 maximum lease, 6 default lease, 3 name server,
    ''' 5 domain, 4 router and 15 server identifier. It returns an empty string when there is no
    ''' such row.
    ''' </summary>
    Private Function functoret_dhcpdet() As String
        Dim strretdhcp As String = ""
        Dim intdevnum As Integer
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intFNum As Integer = FreeFile()

        'to get the dev_num of the selected device
        intdevnum = function_toretdevicenumber(system_device)

        cmd = New OleDbCommand("select * from DHCP_Details_temp where ref=" & intdevnum & " and dhcp_subnet<>'UA'", Connection)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()

            ' No NULL checks are made here, so every used column must hold a value that can be
            ' joined into a string.
            strretdhcp = Space(5) & "System Services dhcp {" & vbCrLf & Space(10) & "pool " & dr(0) & " {" & vbCrLf & Space(15) & "address-range low " & dr(1) & ";" & vbCrLf & Space(15) & "address-range high " & dr(2) & ";" & vbCrLf & Space(15) & "maximum-lease-time " & dr(14) & ";" & vbCrLf & Space(15) & "default-lease-time " & dr(6) & ";" & vbCrLf & Space(15) & "name-server {" & vbCrLf & Space(20) & dr(3) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "domain-name {" & vbCrLf & Space(20) & dr(5) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "router {" & vbCrLf & Space(20) & dr(4) & ";" & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "server-identifier " & dr(15) & ";" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"

        End If
        dr.Close()
        Return strretdhcp
    End Function

    ''' <summary>
    ''' Each ACL_temp row of the device becomes one term, with the term text built by
    ''' functoret_termdetails from columns 1 to 8. Column 0 names the filter. A filter change is
    ''' found only by comparing with the previous row, so rows of one filter form one block only
    ''' when they come in a row. The query sets no order.
    ''' </summary>
    Private Function functoret_acldet() As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intdevnum As Integer
        Dim strfirewall As String = ""
        Dim strfiltername, strfrom, strsrcadd, strsrcport, strdestadd, strdestport, strprot, alwdnys As String
        Dim strtermdet As String
        Dim strprevfilter As String = ""
        Dim strptot As String = ""
        'to get the dev_num of the selected device
        intdevnum = function_toretdevicenumber(system_device)


        cmd = New OleDbCommand("select * from ACL_temp where ref=" & intdevnum, Connection)
        'to get acl and terminal name
        dr = cmd.ExecuteReader()
        While dr.Read()
            strfiltername = dr.Item(0)
            ' Columns 1 to 8 turn NULL into an empty string before they reach the term builder,
            ' but the filter name in column 0 is not checked.
            strfrom = IIf(IsDBNull(dr.Item(1)), "", dr.Item(1))
            strsrcadd = IIf(IsDBNull(dr.Item(2)), "", dr.Item(2))
            strsrcport = IIf(IsDBNull(dr.Item(3)), "", dr.Item(3))
            strdestadd = IIf(IsDBNull(dr.Item(4)), "", dr.Item(4))
            strdestport = IIf(IsDBNull(dr.Item(5)), "", dr.Item(5))
            strprot = IIf(IsDBNull(dr.Item(6)), "", dr.Item(6))
            alwdnys = IIf(IsDBNull(dr.Item(7)), "", dr.Item(7))
            strptot = IIf(IsDBNull(dr.Item(8)), "", dr.Item(8))
            ' The firewall header is written once. A filter block is closed and a new one opened
            ' whenever the filter name differs from the previous row.
            If strfirewall = "" Then
                strfirewall = Space(5) & "firewall {" & vbCrLf & Space(10) & "family inet {" & vbCrLf & Space(15) & "filter " & strfiltername & " {"
            ElseIf strfiltername <> strprevfilter Then
                strfirewall = strfirewall & vbCrLf & Space(15) & "}" & vbCrLf & Space(15) & "filter " & strfiltername & " {"
            End If
            strprevfilter = strfiltername
            strtermdet = functoret_termdetails(strfrom, strsrcadd, strsrcport, strdestadd, strdestport, strprot, alwdnys, strptot)
            strfirewall = strfirewall & vbCrLf & strtermdet
        End While
        ' Closes the last filter, the family inet block and the firewall block. A device with no
        ' ACL rows returns an empty string.
        If strfirewall <> "" Then
            strfirewall = strfirewall & vbCrLf & Space(15) & "}" & vbCrLf & Space(10) & "}" & vbCrLf & Space(5) & "}"
        End If
        dr.Close()

        Return strfirewall
    End Function


    ''' <summary>
    ''' Each area_pmt row becomes one area block. Column 0 is the id used to find its interfaces,
    ''' and column 1 is the area number that is printed. For example, the row (7, 0) with interface
    ''' ge-0/0/0 gives "area 0{", then "interface ge-0/0/0", then "}". Every block begins with
    ''' vbCrLf, so a non-empty result starts with a line break.
    ''' </summary>
    Private Function fetchospf_det(ByVal intdevnum As Integer) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim intareaid, intarea As Integer

        Dim strospfconfig, strinterfacename As String

        strospfconfig = ""
        cmd = New OleDbCommand("select * from area_pmt where dev_num=" & intdevnum, Connection)
        dr = cmd.ExecuteReader()
        While dr.Read()
            intareaid = dr.Item(0)
            intarea = dr.Item(1)
            ' This call opens its own reader while dr is still open on the area rows.
            strinterfacename = fetchinterfacenamefor_area(intareaid)
            strospfconfig = strospfconfig & vbCrLf & Space(15) & "area " & intarea & "{" & vbCrLf & _
                            strinterfacename & vbCrLf & Space(15) & "}"
        End While
        dr.Close()
        Return strospfconfig
    End Function

    ''' <summary>
    ''' Joins column 1 of every ospf_interfaces_pmt row whose ref equals the area id, writing each
    ''' as an "interface" line with a line break and 20 spaces in front. It returns an empty string
    ''' when there are no rows.
    ''' </summary>
    Private Function fetchinterfacenamefor_area(ByVal intareaind As Integer) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader


        Dim strinterfacename As String
        strinterfacename = ""
        cmd = New OleDbCommand("select * from ospf_interfaces_pmt where ref=" & intareaind, Connection)
        dr = cmd.ExecuteReader()
        While dr.Read()
            strinterfacename = strinterfacename & vbCrLf & Space(20) & "interface " & dr.Item(1)
        End While
        dr.Close()
        Return strinterfacename
    End Function

    ''' <summary>
    ''' Builds the rip body. Each gropus_pmt row gives a group with an export line from columns 1
    ''' and 2, and each neighbors_pmt row gives a neighbor block with an import line. Groups are
    ''' left open until the next group starts. All neighbors are added after the last group, so they
    ''' sit inside it. For example, the groups G1 and G2 with neighbor N give G1 closed, then G2
    ''' holding N, then a final "}".
    ''' </summary>
    Private Function fetchrip_det(ByVal intdev_num As Integer) As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader

        Dim stribgroup, stribelement, strripgroup, stripneighbor As String
        stribgroup = ""
        stribelement = ""
        strripgroup = ""
        stripneighbor = ""
        cmd = New OleDbCommand("select * from gropus_pmt where dev_num=" & intdev_num, Connection)
        dr = cmd.ExecuteReader()
        While dr.Read
            stribgroup = dr.Item(1)
            stribelement = dr(2)
            ' A group is closed only when another group follows. The last group stays open for the
            ' neighbors and for the final closing brace below.
            If strripgroup <> "" Then
                strripgroup = strripgroup & vbCrLf & Space(15) & "}" & vbCrLf
            End If
            strripgroup = strripgroup & Space(15) & "group " & stribgroup & "{" & vbCrLf & Space(20) & "export " & stribelement
        End While
        dr.Close()

        cmd = New OleDbCommand("select * from neighbors_pmt where dev_num=" & intdev_num, Connection)
        dr = cmd.ExecuteReader()
        While dr.Read()
            stribgroup = dr.Item(1)
            stribelement = dr(2)
            stripneighbor = stripneighbor & vbCrLf & Space(20) & "neighbor " & stribgroup & "{" & vbCrLf & Space(25) & "import " & stribelement & vbCrLf & Space(20) & "}"
        End While

        dr.Close()

        If strripgroup <> "" And stripneighbor <> "" Then
            strripgroup = strripgroup & vbCrLf & stripneighbor & vbCrLf & Space(15) & "}"
        ElseIf strripgroup = "" And stripneighbor <> "" Then

            strripgroup = stripneighbor & vbCrLf & Space(15) & "}"
        ElseIf strripgroup <> "" And stripneighbor = "" Then
            strripgroup = strripgroup & vbCrLf & Space(15) & "}"

        End If

        Return strripgroup
    End Function

End Module
