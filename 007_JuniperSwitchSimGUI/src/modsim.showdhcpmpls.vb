' Produces the text the simulated device console shows for show commands and for the router
' configuration view. show_cmd matches the whole command string and either calls a helper
' procedure or stores the string returned by a functoret/functo helper in cmd_status, then copies
' cmd_status to consolertftext. The DHCP, MPLS and LDP helpers query tables over the shared OleDb
' Connection. Most of them are keyed by the device number that function_toretdevicenumber looks up
' from system_device. Their output is laid out in fixed-width columns padded with Space. The
' configuration view instead reads the current device's block from a text file and rewrites it
' line by line, filling in values from the database.
Imports System.Data.OleDb
Partial Module modsim

    ''' <summary>
    ''' Matching is by exact string equality, so the order of the tests decides overlaps: "show
    ''' interfaces terse" and "show interfaces brief" are caught before the generic "show interfaces
    ''' " + commands(2) test, and the spanning-tree brief and detail forms are caught before the
    ''' commands(3) form. Where both exist, dev_used_ind picks the router output (1) or the switch
    ''' output (2), as the two configuration branches below show.
    ''' </summary>
    Private Sub show_cmd(ByVal sh_cmd As String)
        ' These first three branches do not write consolertftext here; only the inner group below
        ' copies its result to the console text.
        If sh_cmd = "show cli" And dev_used_ind = 1 Then
            cmd_status = "CLI screen length set to 60" + vbNewLine + "CLI screen width  set to 80" + vbNewLine + "CLI complete-on-space set to on"
        ElseIf sh_cmd = "show cli" And dev_used_ind = 2 Then
            procto_showcli_foswitch()
        ElseIf sh_cmd = "show cli history" Then
            procto_showcli_history()
        ElseIf sh_cmd = "show version" Or sh_cmd = "show version brief" Then
            procto_showversion_brief()
        Else
            If sh_cmd = "show ospf interface" Then
                cmd_status = functoret_show_ospfinterface()
            ElseIf sh_cmd = "show ospf3 interface" Then
                cmd_status = functoret_show_ospf3interface()
            ElseIf sh_cmd = "show ospf neighbor" Then
                cmd_status = functoret_show_ospfneighbourdet()
            ElseIf sh_cmd = "show rip neighbor" Then
                cmd_status = functoret_show_ripneighbourdet()
            ElseIf sh_cmd = "show ripng neighbor" Then
                cmd_status = functoret_show_ripneighbourdet_foripv6()
            ElseIf sh_cmd = "show interfaces terse" Then
                cmd_status = functoret_showinterface_tersedet()
            ElseIf sh_cmd = "show interfaces brief" Then
                cmd_status = functoret_interfacebrief_det()
            ElseIf sh_cmd = "show system users" Then
                cmd_status = functoret_system_usersdet()
            ElseIf sh_cmd = "show chassis environment" Then
                cmd_status = functoret_chassisenvdet()
            ElseIf sh_cmd = "show chassis hardware" Then
                cmd_status = functoret_chassishardware()
            ElseIf sh_cmd = "show chassis pic pic-slot 3 fpc-slot 1" Then
                cmd_status = functoret_chassis_picslotdet()
            ElseIf sh_cmd = "show interfaces " + commands(2) And dev_used_ind = 1 Then
                cmd_status = functoret_interfaces_det()
            ElseIf sh_cmd = "show interfaces " + commands(2) + " terse" And dev_used_ind = 1 Then
                cmd_status = functoret_interface_tersedet()
            ElseIf sh_cmd = "show ospf database" Then
                cmd_status = functoret_ospfdatabase_det()
            ElseIf sh_cmd = "show vlans" And dev_used_ind = 2 Then
                cmd_status = functoret_vlan_det()
            ElseIf sh_cmd = "show ethernet-switching interfaces" Then
                cmd_status = functoret_ethernetswitchdet()
            ElseIf sh_cmd = "show interfaces " + commands(2) And dev_used_ind = 2 Then
                cmd_status = functoret_interfaces_det_forswitch()
            ElseIf sh_cmd = "show poe interface" Then
                cmd_status = functoret_poeinterfacedet()
            ElseIf sh_cmd = "show spanning-tree interface" Or sh_cmd = "show spanning-tree interface brief" Then
                cmd_status = functoret_spanningtree_interfacebriefdet()
            ElseIf sh_cmd = "show spanning-tree interface detail" Then
                cmd_status = functoret_spanningtree_interfacedet()
            ElseIf sh_cmd = "show spanning-tree interface " + commands(3) Then
                cmd_status = functoret_spanningtree_interfacenamedet()
            ElseIf sh_cmd = "show spanning-tree interface vlan-id " + commands(4) Then
                cmd_status = functoret_spanningtree_interfacevlanid()
            ElseIf sh_cmd = "show bgp group" Then
                cmd_status = functo_retBGPgroupdet()
            ElseIf sh_cmd = "show bgp summary" Then
                cmd_status = functo_retBGPsummarydet()
            ElseIf sh_cmd = "show bgp neighbor" Then
                cmd_status = functo_retBGPneighbordet()
            ElseIf sh_cmd = "show routing-options static route" Then
                cmd_status = functo_retstaticroute_det()
            ElseIf sh_cmd = "show configuration" And dev_used_ind = 1 Then
                cmd_status = functoret_routershowconfdet()
            ElseIf sh_cmd = "show configuration" And dev_used_ind = 2 Then
                cmd_status = functoret_switchshowconfdet()
            ElseIf sh_cmd = "show mpls interface" Then
                cmd_status = functoret_mplsintdet()
            ElseIf sh_cmd = "show ldp neighbor" Then
                cmd_status = functoret_ldpneighbordet()
            ElseIf sh_cmd = "show route forwarding-table" Then
                cmd_status = functoret_forwarding_table_det()
            ElseIf sh_cmd = "show ipv6 neighbors" Then
                cmd_status = functoret_ipv6neighbordet()
            ElseIf sh_cmd = "show security nat source summary" Then
                cmd_status = functoret_sourcenatsummary()
            ElseIf sh_cmd = "show security nat static rule all" Then
                cmd_status = functoret_staticnatsummary()
            ElseIf sh_cmd = "show security nat destination summary" Then
                cmd_status = functoret_destinationnatsummary()
            ElseIf sh_cmd = "show system services dhcp binding" Then
                cmd_status = functoret_dhcpbindingdet()
            ElseIf sh_cmd = "show system services dhcp pool" Then
                cmd_status = functoret_dhcppooldet()
            ElseIf sh_cmd = "show system services dhcp client" Then
                cmd_status = functoret_dhcpclientdet()
            End If

            ' When no inner branch matches, cmd_status is not reassigned here, so consolertftext
            ' receives whatever cmd_status already held.
            consolertftext = cmd_status
        End If
    End Sub

    ''This functions gets the Dhcp Binding Details
    Private Function functoret_dhcpbindingdet() As String
        ' The first query supplies only the lease expiry, which is read from the first row
        ' matching this device by ref and shown on every line. The listed bindings come from a
        ' second query on rows whose next_hop_dev equals the device name.
        Dim cmdnego As OleDbCommand
        Dim nego_rd, nego_rd1 As OleDbDataReader
        Dim inetdevnum As Integer
        Dim strexpires As String = ""
        Dim inttmpnexttimeset, isttmpptimeset As Integer
        Dim strdisplaybinding As String = ""

        inetdevnum = function_toretdevicenumber(system_device)
        cmdnego = New OleDbCommand("select * from DHCP_Details_pmt where ref=" & inetdevnum & " and dhcp_subnet<>'UA'", Connection)
        nego_rd = cmdnego.ExecuteReader()

        If nego_rd.HasRows Then
            nego_rd.Read()
            ' Column 14 is used whenever it is non-zero; otherwise column 6 is used if it is
            ' non-zero, and "never" when both are zero. For example, (0, 3600) gives "3600" and
            ' (7200, 0) gives "7200".
            inttmpnexttimeset = CInt(nego_rd(6))
            isttmpptimeset = CInt(nego_rd(14))
            If inttmpnexttimeset = 0 And isttmpptimeset = 0 Then
                strexpires = "never"
            End If
            If inttmpnexttimeset <> 0 And isttmpptimeset <> 0 Then
                strexpires = isttmpptimeset
            End If
            If inttmpnexttimeset <> 0 And isttmpptimeset = 0 Then
                strexpires = inttmpnexttimeset
            End If
            If inttmpnexttimeset = 0 And isttmpptimeset <> 0 Then
                strexpires = isttmpptimeset
            End If

            ' Header widths are 20 and 16 characters ("Allocated Address" plus 3 spaces, "MAC
            ' Address" plus 5), matching the padding of each data row.
            strdisplaybinding = "Allocated Address" + "   " + "MAC Address" + "     " + "Binding Type" + "   " + "Lease expires at"
            cmdnego = New OleDbCommand("select ip_addr,mac_addr from DHCP_Details_pmt where ip_addr<>'UA'and next_hop_dev=?", Connection)
            cmdnego.Parameters.AddWithValue("?", If(system_device, ""))
            nego_rd1 = cmdnego.ExecuteReader()
            While nego_rd1.Read
                strdisplaybinding = strdisplaybinding & vbNewLine & nego_rd1(0) & Space(20 - Len(nego_rd1(0))) & nego_rd1(1) & Space(16 - Len(nego_rd1(1))) & "Dynamic" & Space(8) & strexpires
            End While
            nego_rd1.Close()
        End If
        ' When the first query finds no row, the binding query never runs and an empty string is
        ' returned.
        nego_rd.Close()
        Return strdisplaybinding
    End Function


    ''This functions gets the Dhcp Pool Details
    Private Function functoret_dhcppooldet() As String
        ' Shows one pool line built from the first DHCP row of this device; further rows are
        ' ignored, and the excluded address is always shown as "-".
        Dim cmdnego As OleDbCommand
        Dim nego_rd As OleDbDataReader
        Dim inetdevnum As Integer
        Dim strDisplayDhcppool As String = ""
        Dim strlowaddr, strhighaddr, strexcludeaddr As String
        Dim strpoolname As String = ""

        inetdevnum = function_toretdevicenumber(system_device)
        cmdnego = New OleDbCommand("select * from DHCP_Details_pmt where ref=" & inetdevnum & " and dhcp_subnet<>'UA'", Connection)
        nego_rd = cmdnego.ExecuteReader()
        If nego_rd.HasRows Then
            nego_rd.Read()
            strpoolname = nego_rd(0)
            strlowaddr = nego_rd(1)
            strhighaddr = nego_rd(2)
            ' Header columns are 22, 20 and 20 characters wide ("Pool Name" is 9 characters plus
            ' 13 spaces), and the data line pads each value to the same widths, so a pool named
            ' "pool1" gets 17 spaces.
            strDisplayDhcppool = "Pool Name" + Space(13) + "Low Address" + Space(9) + "High Address" + Space(8) + "Excluded Address"
            strDisplayDhcppool = strDisplayDhcppool + vbNewLine + strpoolname + Space(22 - Len(strpoolname)) + strlowaddr + Space(20 - Len(strlowaddr)) + strhighaddr + Space(20 - Len(strhighaddr)) + "-"
        End If
        nego_rd.Close()
        Return strDisplayDhcppool
    End Function

    ''This functions gets the Dhcp Client Details
    Private Function functoret_dhcpclientdet() As String
        ' This works the opposite way from the binding view: the settings row is found by
        ' next_hop_dev equal to the device name, and the client entries are listed by ref equal to
        ' the device number.
        Dim cmdnego, cmdnego1 As OleDbCommand
        Dim nego_rd, nego_rd1 As OleDbDataReader
        Dim inetdevnum, inttmpnexttimeset, isttmpptimeset As Integer
        Dim strdisplayclient As String
        strdisplayclient = ""
        inetdevnum = function_toretdevicenumber(system_device)
        cmdnego = New OleDbCommand("select * from DHCP_Details_pmt where next_hop_dev=? and dhcp_subnet<>'UA'", Connection)
        cmdnego.Parameters.AddWithValue("?", If(system_device, ""))
        nego_rd = cmdnego.ExecuteReader()
        If nego_rd.HasRows Then
            nego_rd.Read()
            Dim strdomainname, strroutername, strnameserver As String
            Dim inttmpintnum As String
            Dim straddress As String
            ' Column 15 is shown as the server identifier; when it holds "UA", the column 13
            ' value, which is also printed as Server Address, is used instead.
            inttmpintnum = nego_rd(13)
            straddress = nego_rd(15)
            If straddress = "UA" Then
                straddress = inttmpintnum
            End If

            strdomainname = nego_rd(5)
            strroutername = nego_rd(4)
            strnameserver = nego_rd(3)
            inttmpnexttimeset = nego_rd(6)
            isttmpptimeset = nego_rd(14)
            ' Every listed client gets the same lease times and DHCP options from the settings
            ' row; only the interface name, MAC and obtained address vary per row. Client Status,
            ' Vendor Identifier and Update server are fixed text.
            cmdnego1 = New OleDbCommand("select int_name,ip_addr,mac_addr from DHCP_Details_pmt where ip_addr<>'UA'and ref=" & inetdevnum, Connection)
            nego_rd1 = cmdnego1.ExecuteReader()
            While nego_rd1.Read
                strdisplayclient = strdisplayclient & "Logical Interface Name : " & nego_rd1(0) & vbNewLine & "Hardware address      :  " & nego_rd1(2) & vbNewLine & "Client Status         :  " & "bound" & vbNewLine & "Vendor Identifier     :  " & "ether" & vbNewLine & "Server Address        :  " & inttmpintnum & vbNewLine & "Address obtained      :  " & nego_rd1(1) & vbNewLine & "Update server         :  " & "enabled" & vbNewLine & "Lease Obtained at     :  " & inttmpnexttimeset & vbNewLine & "Lease Expires at      :  " & isttmpptimeset & vbNewLine & vbNewLine & "DHCP Options" & vbNewLine & Space(10) & "Name Server       : " & strnameserver & vbNewLine & Space(10) & "Server Identifier : " & straddress & vbNewLine & Space(10) & "Router            : " & strroutername & vbNewLine & Space(10) & "Domain-Name       : " & strdomainname
            End While
            nego_rd1.Close()
        End If
        nego_rd.Close()
        Return strdisplayclient
    End Function


    ''This function gets the display of the MPLS interface cmd
    Private Function functoret_mplsintdet() As String
        ' Lists the MPLS interfaces of the current device, keeping only rows whose columns 2 and 3
        ' are both true, and shows each of them as up.
        Dim strMplsdisp, strintname As String
        Dim intdevnum As Integer
        Dim nego_read As OleDbDataReader
        Dim command As OleDbCommand
        Dim blnisconfigured, blnismpls As Boolean
        ' This lookup uses LIKE, not the equality test in function_toretdevicenumber. If no device
        ' row matches, intdevnum stays 0 and the MPLS query below runs for device number 0.
        command = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name like ? ", Connection)
        command.Parameters.AddWithValue("?", If(system_device, ""))
        nego_read = command.ExecuteReader()
        If nego_read.HasRows Then
            nego_read.Read()
            intdevnum = nego_read(0)
        End If
        nego_read.Close()

        command = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum, Connection)
        nego_read = command.ExecuteReader()
        ' The header is emitted whenever any MPLS row exists for the device, even if no row passes
        ' the filter; only a device with no rows at all gets "MPLS not configured".
        If nego_read.HasRows Then
            strMplsdisp = "Interface      State  Administrative groups"
            While nego_read.Read
                strintname = nego_read(0)
                blnisconfigured = nego_read(2)
                blnismpls = nego_read(3)
                If blnisconfigured And blnismpls Then
                    ' Interface names are padded to 15 characters so the state lines up under the
                    ' State heading.
                    strMplsdisp = strMplsdisp + vbNewLine + strintname + Space(15 - Len(strintname)) + "up     <none>"
                End If
            End While
            nego_read.Close()
        Else
            nego_read.Close()
            strMplsdisp = "MPLS not configured"
        End If
        Return strMplsdisp
    End Function


    ''This is the function which fetches the ldp-neighbour details
    Private Function functoret_ldpneighbordet() As String
        ' A neighbor line is built for a local interface only when MPLS is enabled on both ends:
        ' on the local interface, and on the neighbor's interface named in column 5 of the
        ' neighbor device named in column 4.
        Dim inettmpdevnum As Integer
        Dim sel_read As OleDbDataReader
        Dim command As OleDbCommand
        Dim strneigbourip, strigpinterface, strnegmplsdevice, strengadd, strtmpintname As String
        Dim strldpneigbour, strldpreatinedetls As String
        Dim inettmpmplsdevnum As Integer
        strldpreatinedetls = ""
        strneigbourip = ""
        inettmpdevnum = function_toretdevicenumber(system_device)

        ' The header is kept only if at least one neighbor line is built; otherwise the function
        ' returns an empty string.
        strldpneigbour = "Address           Interface   Label space ID    Hold time" + vbNewLine

        command = New OleDbCommand("select * from interface_details_pmt where dev_num=" & inettmpdevnum, Connection)
        sel_read = command.ExecuteReader()

        While sel_read.Read
            strtmpintname = sel_read(0)
            ' Names containing lo0 always pass this check, so loopback rows are always considered.
            If checkmplsenabledonthedevice(inettmpdevnum, strtmpintname) Then
                strnegmplsdevice = sel_read(4)
                strneigbourip = fetch_loopbackaddressofthe_negdevice(strnegmplsdevice)
                If strneigbourip = "" Then
                    ' "UA" plus 16 spaces is 18 characters, exactly the label space column width,
                    ' so the padding below adds 0 spaces.
                    strneigbourip = "UA" & Space(16)
                End If
                strigpinterface = sel_read(5)
                strengadd = sel_read(6)
                inettmpmplsdevnum = function_toretdevicenumber(strnegmplsdevice)
                If checkmplsenabledonthedevice(inettmpmplsdevnum, strigpinterface) Then
                    ' Each line holds column 6 padded to 18, the local interface padded to 12, the
                    ' neighbor's loopback padded to 18, and "-" for hold time.
                    strldpreatinedetls = strldpreatinedetls + strengadd + Space(18 - Len(strengadd)) + strtmpintname + Space(12 - Len(strtmpintname)) + strneigbourip + Space(18 - Len(strneigbourip)) + "-" + vbNewLine
                End If
            End If
        End While
        sel_read.Close()

        If strldpreatinedetls <> "" Then
            strldpneigbour = strldpneigbour + strldpreatinedetls
        Else
            strldpneigbour = ""
        End If
        Return strldpneigbour
    End Function

    ''This function is to fetch the loop back address of the negihbouring routers
    Private Function fetch_loopbackaddressofthe_negdevice(ByVal strnxtdev As String) As String
        ' Resolves the neighbor name to a device number, then returns the interface_ip of its
        ' interface named exactly lo0. It returns an empty string when there is no such row, and
        ' the reader is closed on both paths.
        Dim command As OleDbCommand
        Dim sel_read As OleDbDataReader
        Dim inttmpdevnum As Integer
        inttmpdevnum = function_toretdevicenumber(strnxtdev)
        command = New OleDbCommand("select interface_ip from interface_details_pmt where dev_num=" & inttmpdevnum & " and interface_name ='lo0'", Connection)
        sel_read = command.ExecuteReader()
        If sel_read.HasRows Then
            sel_read.Read()
            Dim strloopaddr As String = sel_read(0)
            sel_read.Close()
            Return strloopaddr
        End If
        sel_read.Close()
        Return ""

    End Function
    ''This function is to return the device number
    Private Function function_toretdevicenumber(ByVal strtmpdevname As String) As Integer
        ' Looks up the device by exact name; a null name is searched as an empty string. With no
        ' matching row, the Integer default 0 is returned, and callers use that 0 as a device
        ' number in their own queries.
        Dim sel_read As OleDbDataReader
        Dim commond As OleDbCommand
        Dim inettmpdevnum As Integer
        commond = New OleDbCommand("select dev_names.dev_num from dev_names where dev_names.dev_name =? ", Connection)
        commond.Parameters.AddWithValue("?", If(strtmpdevname, ""))
        sel_read = commond.ExecuteReader()
        If sel_read.HasRows Then
            sel_read.Read()
            inettmpdevnum = sel_read(0)
        End If
        sel_read.Close()
        Return inettmpdevnum
    End Function


    ''This function is to see if the mpls is enabled on the device at the interface
    Private Function checkmplsenabledonthedevice(ByVal intdevnum As Integer, ByVal strtmpintname As String) As Boolean
        Dim command As OleDbCommand
        Dim sel_read As OleDbDataReader
        Dim blntmpisconfig, blntmpisdeleted, blnmplsconfig As Boolean
        ' Any name containing lo0 in any letter case, such as "lo0.0", counts as enabled without a
        ' database lookup.
        If InStr(UCase(strtmpintname), "LO0") > 0 Then
            Return True
        End If
        command = New OleDbCommand("select * from MPLS_det_pmt where dev_num=" & intdevnum & " and interface_name=?", Connection)
        command.Parameters.AddWithValue("?", If(strtmpintname, ""))
        sel_read = command.ExecuteReader()
        If sel_read.HasRows Then
            sel_read.Read()
            blntmpisconfig = sel_read(2)
            blntmpisdeleted = sel_read(3)
            blnmplsconfig = sel_read(4)
        End If
        sel_read.Close()
        ' All three flags start False, so a missing MPLS row yields False; otherwise columns 2, 3
        ' and 4 of the first matching row must all be true.
        If blntmpisconfig And blnmplsconfig And blntmpisdeleted Then
            Return True
        Else
            Return False
        End If

    End Function
    ''This fuction is to RET TO FETCH THE CONFIGURATION OF THE ROUTER
    Public Function functoret_routershowconfdet() As String
        ' Rebuilds the configuration from the file block that starts with "Begin <device>" and
        ' ends at a line exactly equal to "End". Inside the block, lines containing Begin become
        ' "name{" headers, lines containing End become "}", and plain lines are copied after
        ' database substitutions.
        Dim straddline, stripv6addr, foundipadd, strmplsfamily, strfirewallfilter As String
        Dim strtmpnewline As String = ""
        Dim straddfam As String = ""
        Dim strtmpinterfacename As String = ""
        Dim strtmpnewfamily As String = ""
        ' FreeFile gives a file number not already in use; FileClose at the end releases it.
        Dim ruter_fs As Integer = FreeFile()
        Dim configfile As String
        cmd_status = ""
        configfile = App_path() & "\jconfig_pmt.jcf"
        FileOpen(ruter_fs, configfile, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
        While Not EOF(ruter_fs)
            straddline = LineInput(ruter_fs)
            ' Blocks for other devices are skipped, and the outer loop keeps reading to the end of
            ' the file after this block is emitted.
            If straddline = "Begin " + system_device Then
                cmd_status = "version ""9.6I0"";" + vbNewLine + "global {"
                Do Until EOF(ruter_fs)
                    straddline = LineInput(ruter_fs)
                    ' A non-empty result names an interface; that name stays current for the
                    ' address, hold-time and End handling until another one is found.
                    foundipadd = checkfor_interfacenameinfile(straddline)
                    If foundipadd <> "" Then
                        strtmpinterfacename = foundipadd
                    End If
                    If straddline = "End" Then
                        straddline = Replace(straddline, "End", "}", 1, -1, CompareMethod.Text)
                        cmd_status = cmd_status + vbNewLine + straddline
                        Exit Do
                    End If
                    ' InStr returns a position, so any non-zero value counts as True; "Begin
                    ' interfaces" becomes " interfaces{".
                    If InStr(straddline, "Begin") Then
                        strtmpnewline = ""
                        straddline = Replace(straddline, "Begin", "", 1, -1, CompareMethod.Text)
                        straddline = straddline & "{"
                        If Trim(straddline) = "policy-options{" Then
                            strtmpnewline = functo_retroutingoptionsdet()
                            straddfam = functo_dispbgpnegdet()
                            strfirewallfilter = fetch_policyoptionsdet()
                            ' Routing options are placed before the header, followed by BGP text
                            ' when it is non-empty. Firewall filters are appended only when routing
                            ' options are empty.
                            If strtmpnewline <> "" Then
                                If straddfam <> "" Then
                                    straddline = strtmpnewline + vbNewLine + straddfam + vbNewLine + straddline
                                Else
                                    straddline = strtmpnewline + vbNewLine + straddline
                                End If
                            Else
                                If strtmpnewline = "" Then
                                    straddline = straddfam + vbNewLine + straddline + vbNewLine + strfirewallfilter
                                End If
                            End If
                        End If
                        cmd_status = cmd_status + vbNewLine + straddline
                    Else
                        If InStr(straddline, "End") Then
                            ' strtmpnewfamily is "address" only when an address line came before
                            ' this End with no plain line in between. Only then are the IPv6
                            ' address and the family mpls line added.
                            If strtmpnewfamily <> "" Then
                                stripv6addr = fetchipv6add(strtmpinterfacename)
                                If stripv6addr <> "" Then
                                    straddline = straddline & vbNewLine & stripv6addr
                                Else
                                    ' On every path the End text becomes "}", so the closing brace
                                    ' comes before any appended IPv6 or family mpls text.
                                    straddline = Replace(straddline, "End", "}", 1, -1, CompareMethod.Text)
                                End If
                                If mpls_familyenabledoninterface(strtmpinterfacename) Then
                                    strmplsfamily = Space(20) & "family mpls;"
                                    straddline = Replace(straddline, "End", "}", 1, -1, CompareMethod.Text)
                                    straddline = straddline & vbNewLine & strmplsfamily

                                Else
                                    straddline = Replace(straddline, "End", "}", 1, -1, CompareMethod.Text)
                                End If
                            Else
                                straddline = Replace(straddline, "End", "}", 1, -1, CompareMethod.Text)
                            End If
                            cmd_status = cmd_status + vbNewLine + straddline
                            ' The mark is cleared after every End, so it affects only one closing
                            ' line.
                            strtmpnewfamily = ""
                        Else
                            If InStr(straddline, "hold-time") > 0 Then
                                ' fetch_holdtime receives the current interface name together with
                                ' the line.
                                straddline = fetch_holdtime(straddline, strtmpinterfacename)
                            End If
                            ' Address lines are rewritten only once an interface name has been
                            ' seen; the interface's firewall filter, if it has one, goes on the
                            ' line before the address.
                            If InStr(straddline, "address") > 0 And strtmpinterfacename <> "" Then
                                straddline = checkaddress_unassigned(straddline, strtmpinterfacename)
                                strfirewallfilter = fetch_firewalllfilter_interfacedet(strtmpinterfacename)
                                If strfirewallfilter <> "" Then
                                    straddline = strfirewallfilter & vbNewLine & straddline

                                End If
                                ' Marks that the next End closes an address block; any other plain
                                ' line clears the mark.
                                strtmpnewfamily = "address"
                            Else
                                strtmpnewfamily = ""
                            End If
                            cmd_status = cmd_status + vbNewLine + straddline
                        End If
                    End If

                Loop
            End If
        End While

        FileClose(ruter_fs)
        Return cmd_status
    End Function


    ''This function checks the address if it is unassigned , then fetches the data from the database.

    Private Function checkaddress_unassigned(ByVal strnewline As String, ByVal strinttype As String) As String
        ' The line must contain "=". The text after the first "=" is trimmed, and only the value
        ' "unassigned" triggers a lookup; every other line is returned unchanged.
        Dim straddline(), straddress As String
        Dim negCmmd As OleDbCommand
        Dim neg_read As OleDbDataReader
        Dim straddmaskadd As String
        straddmaskadd = ""
        Dim intinttype As Integer = function_toretdevicenumber(system_device)
        straddline = Split(strnewline, "=")
        straddress = Trim(straddline(1))
        If straddress = "unassigned" Then
            ' Columns 1 and 3 of the matching interface row give the address and mask, and an
            ' address of "UA" leaves the line as it was.
            negCmmd = New OleDbCommand("select * from interface_details_pmt where dev_num=" & intinttype & " and interface_name=?", Connection)
            negCmmd.Parameters.AddWithValue("?", If(strinttype, ""))
            neg_read = negCmmd.ExecuteReader()
            If neg_read.HasRows Then
                neg_read.Read()
                straddress = neg_read(1)
                straddmaskadd = neg_read(3)
            End If
            neg_read.Close()
            ' When no interface row matches, straddress stays "unassigned" and the line is
            ' kept as it was.
            If straddress <> "UA" And straddress <> "unassigned" Then
                strnewline = straddline(0) & straddress & "/" & straddmaskadd

            Else
                strnewline = strnewline
            End If
        End If
        Return strnewline
    End Function

End Module
