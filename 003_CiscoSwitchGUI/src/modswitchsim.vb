' Loads a simulated switch lab into an Access (Jet) database and prepares the per-lab tables the
' simulator works on. procto_accdatabase opens the shared Connection, which the database routines
' here all use, so it must run first. procto_loadlab drives a load. It looks up the lab's index
' and reuses a saved configuration if the lab was already completed. Otherwise it resets the
' working tables, rebuilds the variables table from config_template, reads the lab file, and then
' derives the device prompt, interface states and the eth_iplist router/neighbour pairs. The
' module-level fields hold the current lab, device and prompt state that other code reads.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Partial Module modswitchsim
    Public CommandWords(10) As String
    ''' <summary>
    ''' Root folder: the database file and the user_guiconf folder sit under it, and lab paths are
    ''' appended to it.
    ''' </summary>
    Public gstrpath As String
    Public outputdisp As Boolean
    Private routvalues(6) As String
    Public buffer1 As String
    Public moredisp As Boolean
    ''' <summary>
    ''' Hostname followed by the prompt character chosen in fetchthedevusedandind.
    ''' </summary>
    Public prompt1 As String
    Public query_rec1 As String
    Public device As String
    ''' <summary>
    ''' Set from the caller in procto_loadlab; functocheck_labattempted may replace it with the name
    ''' stored for the lab index.
    ''' </summary>
    Public lab_name As String
    ''' <summary>
    ''' Filled by network_desfromfile, with each source line followed by a newline.
    ''' </summary>
    Public net_des As String
    Public ndgmpath As String
    Public deviceused As String
    Public device_cat As String
    Public prevdev As String
    Public prevdevused As String
    Public dev_select As Boolean
    Public startpmt As Boolean
    Public ping_success As Boolean
    Private currentip_index As Integer
    Private path_intiindex As Integer
    Private source_ip As String
    Private DestinationIp1 As String
    Public showcmd As Boolean
    Public loopback_int_num As Integer
    Public pas As Integer
    Public min As Object
    Public hr As Object
    Public CommandHistory() As String
    Public conf_Rev As Integer
    Public versno As Integer
    Public userpasscheck As Boolean
    Public linepasscheck As Boolean
    Public tel_id As Integer
    Public ipaddarr() As String
    Public linepass As Boolean
    Public pass As String
    Public mnulabmanual As Boolean
    Public ctrlz As Boolean
    Public helpdisp As Boolean
    Public helpdisp1 As Boolean
    Public cont_help As Boolean
    Public cont_help1 As Boolean
    Public CommandTokens() As String
    Public cmdlevel As Integer
    Public spacedisp As Boolean
    Public telnetpass As Boolean
    Public passdisplay As Boolean
    Public passwdlen As Integer
    Public passchr() As String
    Public showdisp() As String
    Public screens As Integer
    Public int_port As String
    Public prot_used As String
    Public int_num As String
    Public ifacetype_range(15) As String
    Public int_prot_range(15) As String
    Public dest_nat As Boolean
    Public src_nat As Boolean
    Public out_glob_des As Boolean
    Private DestinationIp As String
    Private src_dev As String
    Private start_dev As String
    Private RangeStart As Integer
    Private RangeEnd As Integer
    Private ip_next As String
    Private ip_prev As String
    Private ip_current As String
    Private pvt_net_dev As String
    Public subint_num As String
    Dim objread As StreamReader
    Dim deviceinfoarr() As String
    Public current_configfile As String
    Public cmd_left As String
    Public cmd_help As String
    Public expfilepath As String
    Dim rvbles() As String
    Dim cmd As String
    Dim CommandValue As String
    Dim area_id As Integer
    Dim network_num As String
    Dim wild_mask As String
    Dim source_dev_int() As String
    Dim all_paths() As String
    Dim all_paths_ind() As String
    Private leaset_path_end As Integer
    Dim path() As String
    Dim temp_path() As String
    Dim path_exists As Boolean
    Public frm_load_labs As Boolean
    Private current_dev_int() As String
    Dim src_prot As String
    Dim rout_tabl As String
    Private in_check As Boolean
    Private in_check1 As Boolean
    Private incheckforname As Boolean
    Private out_check As Boolean
    Private out_check1 As Boolean
    Private outcheckforname As Boolean
    Private int_area_num As Integer
    Private int_area_type As String
    Private con_to_backbone As Boolean
    Private nxt_int_area_type As String
    Private nxt_con_to_backbone As Boolean
    Private nxt_int_area_num As Integer
    Private nexthop_ip As String
    Private nexthop_mask As String
    Private current_dev As String
    Private next_hop_devid As Integer
    Private def_dev As String
    Private defgateip_add As String
    Private sta_dev As String
    Private stnxthopip As String
    Private def_called_from As String
    Private ping_same As Boolean
    Public blnlabmanual As Boolean
    Public blnisfrunning As Boolean
    Public blnbutendis As Boolean
    Public gblnaddnetclose As Boolean
    Public gblnconsole As Boolean
    Public gblnopenexp As Boolean
    Public interfacetype_wizard As String
    ''' <summary>
    ''' Lab index from Lab_DemoGUIExercises; it is 0 when the lab name has no row.
    ''' </summary>
    Public gintlabind As Integer
    Public gblnlabsuccess As Boolean
    Public gintlabcomplete As Integer
    ''' <summary>
    ''' Holds the last nonzero lab index when a new lab is loaded.
    ''' </summary>
    Public gintprevlabind As Integer
    Public intlabattemptedcnt As Integer
    Private tblind(10) As Integer
    ''' <summary>
    ''' Returns True only for a dotted quad of four decimal octets, each from 0 to 255.
    ''' </summary>
    Public Function CheckValidate(ByVal strFindin As String) As Boolean
        Dim ipfilter As Regex
        Dim bvalidate As Boolean
        ipfilter = New Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")
        bvalidate = True
        If ipfilter.IsMatch(strFindin) Then
        Else
            bvalidate = False
        End If
        Return bvalidate
    End Function
    Public Sub procto_accdatabase()
        Try
            Connection = New OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & gstrpath & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=<database-password>")
            Connection.Open()
        Catch Ex As Exception
            MsgBox("Not able to open the database: " & Ex.Message, MsgBoxStyle.Critical, "Database Error")

        End Try

    End Sub
    ''' <summary>
    ''' Returns early when a saved configuration for an already completed lab exists. Otherwise it
    ''' rebuilds every working table from the lab file in a fixed order, where later steps read rows
    ''' written by earlier ones.
    ''' </summary>
    Public Sub procto_loadlab(ByVal lab_path As String, ByVal strtmplabname As String)
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim hdr_val As String
        Dim strcnfgfname As String
        lab_name = strtmplabname
        expfilepath = ""
        ' An empty path loads nothing and leaves the previous lab's tables untouched.
        If lab_path <> "" Then
            save_labcompleted()
            ' The previous index is overwritten only by a nonzero index, so a lab that was not
            ' found does not erase it.
            If gintlabind <> 0 Then
                gintprevlabind = gintlabind
            End If
            gblnopenexp = False
            gintlabcomplete = 0
            gblnlabsuccess = False
            frm_load_labs = True
            ' The index lookup uses lab_name as passed in, and the attempted-lab check uses that
            ' index.
            gintlabind = functoret_labind_forlabname()
            strcnfgfname = functocheck_labattempted()
            ' A completed lab whose saved file still exists is reopened from that file instead of
            ' the lab definition.
            If strcnfgfname <> "" Then
                lastattempted_configfile(strcnfgfname)
                Exit Sub
            End If
            ' lab_path is appended to gstrpath without a separator, so it must begin with one.
            lab_path = gstrpath & lab_path
            expfilepath = lab_path
            net_des = " "
            current_configfile = lab_path
            ' Table names must be assigned first, because delete_tblentry and delcolumn build
            ' their SQL from them.
            assign_tblnametovariable()
            delete_tblentry()
            ' The rebuilt variables table receives one row per template variable, with no device
            ' columns yet.
            query = New OleDbCommand("SELECT Config_Variable FROM config_template", Connection)
            hdr_rec = query.ExecuteReader

            Do While hdr_rec.Read
                hdr_val = hdr_rec.Item(0)
                query = New OleDbCommand("INSERT INTO " & swvblestbl & " (Config_Variable) VALUES (?)", Connection)
                query.Parameters.AddWithValue("@Config_Variable", hdr_val)
                query.ExecuteNonQuery()
            Loop
            hdr_rec.Close()
            ' The variables table was just recreated with a single column, so here delcolumn only
            ' clears the switch and frame tables.
            delcolumn()
            openfile(lab_path)
            network_desfromfile(lab_path)
            subint_fromfile(lab_path)
            spanningtreeswmacaddr_fromfile(lab_path)
            netdgm_fromfile(lab_path)
            ' This must follow the file load, because it reads the hostname row and the device
            ' table that the load fills.
            fetchthedevusedandind()
            setpc_interfacestate()
            removeswpc_frominterfacetbl()
            load_ethiplistinfo()
            add_sw_riplist()
            ' Resets the output paging state so the console starts fresh for the new lab.
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
        Else
            MsgBox("Not able to find the Lab Path", MsgBoxStyle.Critical, "Load Lab Failure")
        End If
    End Sub
    ''' <summary>
    ''' Returns a saved configuration file name only when the lab is marked successful, the stored
    ''' name is neither empty nor "NA", and the file exists. Every other case returns "".
    ''' </summary>
    Private Function functocheck_labattempted() As String
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim blnsucess As Boolean
        Dim strfname As String = ""
        Dim strfname1 As String
        ' If there is no row, blnsucess stays False, so the result is "".
        query = New OleDbCommand("select * from Lab_DemoGUIExercises where labind=" & gintlabind, Connection)
        hdr_rec = query.ExecuteReader
        If hdr_rec.HasRows Then
            hdr_rec.Read()
            blnsucess = hdr_rec.Item(4)
            ' Column 7 holds the saved file name, and a database null becomes "".
            strfname = IIf(IsDBNull(hdr_rec.Item(7)) = True, "", hdr_rec.Item(7))
            lab_name = hdr_rec.Item(1)
        End If
        hdr_rec.Close()
        If blnsucess = True Then
            If strfname <> "" And strfname <> "NA" Then
                strfname1 = strfname
                If check_configurationfile_exists(strfname) = False Then
                    strfname1 = ""
                End If
                functocheck_labattempted = strfname1
            Else
                functocheck_labattempted = ""
            End If
        Else
            functocheck_labattempted = ""
            Exit Function

        End If
    End Function
    ''' <summary>
    ''' Checks for the named file inside the user_guiconf folder under gstrpath.
    ''' </summary>
    Private Function check_configurationfile_exists(ByVal strconfigfname As String) As Boolean
        Dim strfilepath As String
        strfilepath = gstrpath & "\user_guiconf\" & strconfigfname
        If System.IO.File.Exists(strfilepath) = True Then
            check_configurationfile_exists = True
        Else
            check_configurationfile_exists = False
        End If
    End Function
    Private Function functoret_labind_forlabname() As Integer
        Dim query As OleDbCommand
        Dim hdr_rec As OleDbDataReader
        Dim labind As Integer
        query = New OleDbCommand("select labind from Lab_DemoGUIExercises where labname = ?", Connection)
        ' A Nothing lab name is sent as an empty string, which matches no row and yields 0.
        query.Parameters.AddWithValue("@labname", If(lab_name, ""))
        hdr_rec = query.ExecuteReader
        If hdr_rec.HasRows = True Then
            hdr_rec.Read()
            labind = hdr_rec.Item(0)
        End If
        hdr_rec.Close()
        functoret_labind_forlabname = labind
    End Function
    ''' <summary>
    ''' The hostname row's first device column gives both the hostname (its value) and the device
    ''' name (its column header). The device's index then selects the prompt character.
    ''' </summary>
    Public Sub fetchthedevusedandind()
        Dim query As OleDbCommand
        Dim hdr_rec As OleDbDataReader
        query = New OleDbCommand("SELECT * from " & swvblestbl & " where Config_Variable = 'hostname'  ", Connection)
        hdr_rec = query.ExecuteReader()
        ' Assumes the variables table has a hostname row; Item would fail without one.
        hdr_rec.Read()
        device = hdr_rec.Item(1)
        prevdev = device
        ' Device columns in the variables table are named after devices, so the header of column 1
        ' is the device name.
        deviceused = hdr_rec.GetName(1)
        hdr_rec.Close()
        query = New OleDbCommand("select * from device where Device_Name = ?", Connection)
        query.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
        hdr_rec = query.ExecuteReader
        If hdr_rec.HasRows Then
            hdr_rec.Read()
            ' If no device row matches, dev_used_ind keeps whatever value it had before.
            dev_used_ind = hdr_rec.Item(0)
            device_cat = hdr_rec.Item(1)
        End If
        hdr_rec.Close()
        ' Index 3 gets a colon prompt; every other index gets ">". For example, hostname "SW1"
        ' with index 1 gives "SW1>".
        If dev_used_ind = 3 Then
            prompt = ":"
            prompt1 = device & prompt
        Else
            prompt = ">"
            prompt1 = device & prompt
        End If
    End Sub
    ''' <summary>
    ''' These global names are what the delete, column-drop and join queries in this module
    ''' concatenate into their SQL.
    ''' </summary>
    Private Sub assign_tblnametovariable()
        swvblestbl = "switchvariables"
        SwitchDeviceTable = "switch_dev"
        swiptbl = "switch_ip"
        frdevtble = "frame_device"
        friptble = "frame_ip"
        frmaptble = "frame_map"
        osdevtble = "ospf_dev"
        osiptbl = "ospf_ip"
        eidevtble = "eigrp_dev"
        EigrpIpTable = "eigrp_ip"
        tbl_nat_dev = "nat_dev"
        tbl_nat_inout = "nat_inout"


    End Sub
    ''' <summary>
    ''' Empties the fixed lab tables, then drops and recreates the variables table with only
    ''' Config_Variable. The DROP requires that table to exist already.
    ''' </summary>
    Private Sub delete_tblentry()
        Dim query As OleDbCommand
        query = New OleDbCommand("DELETE * from device", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DELETE * from vlan_info", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DELETE * from mac_addr", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DELETE * from port_security", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DELETE * from int_device", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DELETE * from int_det", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DELETE * from eth_iplist", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("delete * from stp_info", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("delete * from stp_portinfo", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("delete * from pvst_info", Connection)
        query.ExecuteNonQuery()

        query = New OleDbCommand("DELETE * from sw_riplist", Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("DROP TABLE " & swvblestbl, Connection)
        query.ExecuteNonQuery()
        query = New OleDbCommand("CREATE TABLE " & swvblestbl & " (Config_Variable TEXT)", Connection)
        query.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Collects the lines after a trimmed "&lt;description&gt;" line, up to the next switch MAC,
    ''' subinterface or BGP section marker.
    ''' </summary>
    Public Sub network_desfromfile(ByVal fname As String)
        Dim strbuff As String = ""
        Dim nextlinedes As String = ""
        Dim fstream As System.IO.FileStream
        Dim objreader As System.IO.StreamReader
        net_des = ""
        If System.IO.File.Exists(fname) = True Then
            fstream = New System.IO.FileStream(fname, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            objreader = New System.IO.StreamReader((fstream))
            ' If the file has no "<description>" line, this loop consumes the whole file and
            ' net_des stays "".
            Do While objreader.Peek <> -1
                nextlinedes = objreader.ReadLine()
                nextlinedes = Trim(nextlinedes)
                If nextlinedes = "<description>" Then
                    Exit Do
                End If
            Loop
            Do While objreader.Peek <> -1
                strbuff = objreader.ReadLine()
                strbuff = Trim(strbuff)
                ' The marker line ends the description and is not included in it.
                If strbuff = "<switchmacaddress>" Or strbuff = "<subint information>" Or strbuff = "<bgp information>" Then
                    Exit Do
                Else
                    net_des = net_des & strbuff & vbNewLine
                End If
            Loop
            objreader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Removes every column of the variables table except the first (Config_Variable), then empties
    ''' the switch and frame tables.
    ''' </summary>
    Public Sub delcolumn()
        Dim cols1() As String
        Dim colcnt As Integer
        Dim i, j As Integer
        Dim query As OleDbCommand
        ' Nothing happens unless the table name was set to "switchvariables".
        If swvblestbl = "switchvariables" Then
            query = New OleDbCommand("select * from " & swvblestbl, Connection)
            Dim hdr_rec As OleDbDataReader = query.ExecuteReader

            colcnt = hdr_rec.FieldCount
            If colcnt > 1 Then
                ' Column 0 is skipped. For example, with 3 columns cols1 gets 2 slots holding the
                ' names of columns 1 and 2.
                ReDim cols1(colcnt - 2)
                For i = 1 To colcnt - 1
                    cols1(i - 1) = hdr_rec.GetName(i)
                Next
                ' The reader is closed before the ALTER statements run, so no reader is open on
                ' the table being changed.
                hdr_rec.Close()
                For j = 0 To UBound(cols1)
                    query = New OleDbCommand("ALTER TABLE " & swvblestbl & " DROP COLUMN " & cols1(j), Connection)
                    query.ExecuteNonQuery()
                Next
            End If
            hdr_rec.Close()
            query = New OleDbCommand("DELETE * from " & SwitchDeviceTable, Connection)
            query.ExecuteNonQuery()
            query = New OleDbCommand("DELETE * from " & swiptbl, Connection)
            query.ExecuteNonQuery()
            query = New OleDbCommand(" DELETE * from " & frdevtble, Connection)
            query.ExecuteNonQuery()


            query = New OleDbCommand(" DELETE * from " & friptble, Connection)
            query.ExecuteNonQuery()

            query = New OleDbCommand(" DELETE * from " & frmaptble, Connection)
            query.ExecuteNonQuery()
        End If

    End Sub
    ''' <summary>
    ''' Brings every interface of each index-3 device to up, both in the switch IP table and in
    ''' int_det.
    ''' </summary>
    Public Sub setpc_interfacestate()
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim rech As System.Data.OleDb.OleDbDataReader
        query = New OleDbCommand("select * from " & SwitchDeviceTable & " ", Connection)
        rech = query.ExecuteReader
        Dim dev_no As Integer
        Dim idevarr As Integer
        Dim dev_name As String
        Do While rech.Read()
            dev_name = rech.Item(1)
            query = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            query.Parameters.AddWithValue("@Device_Name", dev_name)
            hdr_rec = query.ExecuteReader
            If hdr_rec.HasRows Then
                hdr_rec.Read()
                idevarr = hdr_rec.Item(0)
                ' Only devices whose index in the device table is 3 are changed; the match is on
                ' the name in column 1 of the switch device table.
                If idevarr = 3 Then
                    dev_no = rech.Item(0)
                    query = New OleDbCommand("UPDATE " & swiptbl & " SET  int_status = yes where ref = " & dev_no, Connection)
                    query.ExecuteNonQuery()
                    query = New OleDbCommand("UPDATE int_det SET  shutdown = 'up' where ref = " & dev_no, Connection)
                    query.ExecuteNonQuery()
                End If
            End If
            hdr_rec.Close()
        Loop
        rech.Close()
    End Sub
    ''' <summary>
    ''' Deletes every interface and frame row of devices with index 2 or 3. The row number in column
    ''' 0 of int_device is the key shared across these tables.
    ''' </summary>
    Public Sub removeswpc_frominterfacetbl()
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim rech As System.Data.OleDb.OleDbDataReader
        query = New OleDbCommand("select * from int_device", Connection)
        rech = query.ExecuteReader
        Dim dev_no As Integer
        Dim idevcat As Integer
        Dim dev_name As String
        Do While rech.Read()
            dev_name = rech.Item(1)
            query = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            query.Parameters.AddWithValue("@Device_Name", dev_name)
            hdr_rec = query.ExecuteReader
            If hdr_rec.HasRows Then
                hdr_rec.Read()
                idevcat = hdr_rec.Item(0)
                If idevcat = 2 Or idevcat = 3 Then
                    dev_no = rech.Item(0)
                    query = New OleDbCommand("DELETE * from int_device where int_index = " & dev_no, Connection)
                    query.ExecuteNonQuery()
                    query = New OleDbCommand("DELETE * from int_det where ref = " & dev_no, Connection)
                    query.ExecuteNonQuery()
                    query = New OleDbCommand("DELETE * from " & frdevtble & " where dev_no = " & dev_no, Connection)
                    query.ExecuteNonQuery()
                    query = New OleDbCommand("DELETE * from " & friptble & " where ref = " & dev_no, Connection)
                    query.ExecuteNonQuery()
                End If
            End If
            hdr_rec.Close()
        Loop
        rech.Close()

    End Sub
    ''' <summary>
    ''' For every Ethernet interface of an index-1 device, calls ip_router_populate_new.
    ''' </summary>
    Public Sub load_ethiplistinfo()
        Dim dev_name As String
        Dim int_name As String
        Dim ipadd As String
        Dim mask As String
        Dim query As System.Data.OleDb.OleDbCommand
        Dim rech As System.Data.OleDb.OleDbDataReader
        query = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] ,[" & swiptbl & "].[mask],[" & swiptbl & "].[int_name]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        rech = query.ExecuteReader()
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim devno As Integer
        ' devno is not reset per row, so a device name missing from the device table reuses the
        ' previous row's index.
        Do While rech.Read
            dev_name = rech.Item(0)
            int_name = rech.Item(3)
            ipadd = rech.Item(1)
            mask = rech.Item(2)
            query = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            query.Parameters.AddWithValue("@Device_Name", dev_name)
            hdr_rec = query.ExecuteReader
            If hdr_rec.HasRows Then
                hdr_rec.Read()
                devno = hdr_rec.Item(0)
            End If
            hdr_rec.Close()
            ' The match is case-insensitive, and any interface name containing "ethernet" passes.
            If devno = 1 And (InStr(1, int_name, "ethernet", vbTextCompare) <> 0 Or InStr(1, int_name, "fastethernet", vbTextCompare) <> 0) Then
                ' Each call rescans the whole interface join. The existence check in
                ' insert_etheriplist_table stops repeated router entries from being added twice.
                ip_router_populate_new(ipadd, mask)
            End If
        Loop
        rech.Close()


    End Sub
    ''' <summary>
    ''' First pass: collects the device and interface names of interfaces on devices whose index is
    ''' not 1. Second pass: reads each collected interface's address and next hop, and records the
    ''' pair in eth_iplist.
    ''' </summary>
    Public Sub ip_router_populate_new(ByVal ip_add As String, ByVal mask_add As String)
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec1 As System.Data.OleDb.OleDbDataReader
        Dim rech As System.Data.OleDb.OleDbDataReader
        Dim i, j As Integer
        Dim dev(,) As String
        Dim devname As String
        Dim devno As Integer
        Dim devnamef As String
        Dim intnameconnet As String
        Dim i1 As Integer
        Dim inm As String = ""
        Dim msk As String = ""
        j = 0
        i1 = 0
        query = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[int_name],[" & swiptbl & "].[ip], [" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        rech = query.ExecuteReader
        j = 0
        i = 0
        ' The array always has one spare column past the last filled one, so j is the count of
        ' collected pairs.
        ReDim Preserve dev(1, j)
        Do While rech.Read()
            devname = rech.Item(0)
            query = New OleDbCommand("SELECT dev_index FROM device where Device_Name = ? ", Connection)
            query.Parameters.AddWithValue("@Device_Name", devname)
            hdr_rec1 = query.ExecuteReader
            If hdr_rec1.HasRows Then
                hdr_rec1.Read()
                devno = hdr_rec1.Item(0)
            End If
            hdr_rec1.Close()
            If devno <> 1 Then
                dev(0, j) = rech.Item(0)
                dev(1, j) = rech.Item(1)
                j = j + 1
                ' Only the last dimension can grow under ReDim Preserve, so pairs are stored as
                ' columns (row 0 is the device, row 1 is the interface).
                ReDim Preserve dev(1, j)

            End If
        Loop
        rech.Close()
        For i1 = 0 To j - 1
            devnamef = dev(0, i1)
            intnameconnet = dev(1, i1)
            query = New OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
            query.Parameters.AddWithValue("@Device_Name", If(devnamef, ""))
            rech = query.ExecuteReader

            If rech.HasRows Then
                rech.Read()
                devno = rech.Item(0)
            End If
            rech.Close()
            ' Index-2 devices use a device-level address and mask. Other devices use the
            ' interface's own ip and mask, read below.
            If devno = 2 Then
                inm = fetch_ipaddressfor_devind2(devnamef)
                msk = fetch_subnetmaskfor_devind2(devnamef)

            End If
            ' The pair came from this same join, so a row is expected. rech.Read is not checked
            ' before Item is used.
            query = New OleDbCommand("SELECT [" & swiptbl & "].[next_hop_devname],[" & swiptbl & "].[ip],[" & swiptbl & "].[next_hopip],[" & swiptbl & "].[next_hopmask],[" & swiptbl & "].[mask] FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref] where dev_name = ? and int_name = ? ", Connection)
            query.Parameters.AddWithValue("@dev_name", If(devnamef, ""))
            query.Parameters.AddWithValue("@int_name", If(intnameconnet, ""))
            rech = query.ExecuteReader

            rech.Read()
            Dim mnnetipadd As String
            Dim mnnetmask As String = ""
            Dim routdev As String

            mnnetipadd = rech.Item(2)
            mnnetmask = rech.Item(3)

            If devno <> 2 Then
                inm = rech.Item(1)
                msk = rech.Item(4)
            End If
            routdev = rech.Item(0)
            rech.Close()
            ' Next-hop names with no device row get index 0, so they go to the non-router insert.
            devno = find_devind_fornexthopdev(routdev)
            ' "UA" and "NA" are excluded explicitly, even if such names have index 1.
            If devno = 1 And routdev <> "UA" And routdev <> "NA" Then
                insert_etheriplist_table(mnnetipadd, inm, mnnetmask, msk)
            Else
                insert_etheriplist_table_notrouter(mnnetipadd, inm, mnnetmask, msk, routdev)
            End If


        Next


    End Sub
    ''' <summary>
    ''' Returns the device index of the named device, or 0 when it is not in the device table.
    ''' </summary>
    Private Function find_devind_fornexthopdev(ByVal next_dev_name As String) As Integer
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim devnoind As Integer = 0
        query = New OleDbCommand("SELECT dev_index FROM  device where Device_Name = ? ", Connection)
        query.Parameters.AddWithValue("@Device_Name", If(next_dev_name, ""))
        hdr_rec = query.ExecuteReader

        If hdr_rec.HasRows Then
            hdr_rec.Read()
            devnoind = hdr_rec.Item(0)
        End If
        hdr_rec.Close()
        find_devind_fornexthopdev = devnoind
    End Function
    ''' <summary>
    ''' Adds the pair (master_ip, sub_ip) only if it is new and both addresses fall in the same
    ''' network, each address masked by its own mask.
    ''' </summary>
    Private Sub insert_etheriplist_table(ByVal master_ip As String, ByVal sub_ip As String, ByVal master_mask As String, ByVal sub_mask As String)
        Dim query As System.Data.OleDb.OleDbCommand
        Dim hdr_rec As System.Data.OleDb.OleDbDataReader
        Dim i As Integer
        Dim id, sd As String
        Dim idsplit(), sdsplit() As String
        Dim msksplit(), subnetsplit() As String
        query = New OleDbCommand("SELECT * FROM  eth_iplist  ", Connection)
        hdr_rec = query.ExecuteReader
        Dim blnipexists As Boolean = False
        Dim mipa, saddr As String
        ' A linear scan of eth_iplist for an identical pair. Its result is used after the network
        ' test.
        Do While hdr_rec.Read
            mipa = hdr_rec.Item(0)
            saddr = hdr_rec.Item(1)
            If master_ip = mipa And sub_ip = saddr Then
                blnipexists = True
                Exit Do
            End If
        Loop
        hdr_rec.Close()
        ' Placeholder addresses or masks skip the whole insert.
        If master_ip <> "UA" And master_ip <> "NA" And master_ip <> "Unassigned" And master_mask <> "UA" And master_mask <> "NA" And master_mask <> "Unassigned" Then
            idsplit = Split(master_ip, ".")
            msksplit = Split(master_mask, ".")
            id = idsplit(0) And msksplit(0)
            For i = 1 To 3
                id = id & "." & (idsplit(i) And msksplit(i))
            Next

            ' An unusable sub address leaves sd empty, so it never equals a real network and
            ' nothing is inserted.
            If sub_ip <> "" And sub_mask <> "" And sub_ip <> "UA" And sub_ip <> "Unassigned" And (sub_mask <> "UA" And sub_mask <> "Unassigned") Then
                sdsplit = Split(sub_ip, ".")
                subnetsplit = Split(sub_mask, ".")
                sd = sdsplit(0) And subnetsplit(0)
                For i = 1 To 3
                    sd = sd & "." & (sdsplit(i) And subnetsplit(i))
                Next
            Else
                sd = ""
            End If
            Dim blnnetsame As Boolean
            blnnetsame = False
            If StrComp(id, sd, vbTextCompare) = 0 Then
                blnnetsame = True
            End If

            If blnipexists = False And master_ip <> "UA" And master_ip <> "NA" And sub_ip <> "UA" And sub_ip <> "NA" And blnnetsame = True Then

                query = New OleDbCommand("INSERT INTO eth_iplist (master_ip,sub_ip) VALUES (?,?)", Connection)
                query.Parameters.AddWithValue("@master_ip", If(master_ip, ""))
                query.Parameters.AddWithValue("@sub_ip", If(sub_ip, ""))
                query.ExecuteNonQuery()
            End If
        End If
    End Sub
End Module
