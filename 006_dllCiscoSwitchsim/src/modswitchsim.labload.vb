Imports System.Data.OleDb
Imports System.Math
Imports System.IO


Partial Module modswitchsim
    ''' <summary>
    ''' Loads a lab into the switch simulator's database tables and holds the module-wide state that
    ''' the console code reads. procto_accdatabase opens the shared OleDbConnection that every query
    ''' here uses, so it must run before any lab is loaded. procto_loadlab looks up the lab index by
    ''' name. If that lab was attempted before and its saved file exists under user_conf, it hands
    ''' off to lastattempted_configfile; otherwise it rebuilds the tables from the lab file. The
    ''' saved-file path runs one reader per section: each reopens the file, scans to its marker
    ''' line, and turns one value per line into SQL inserts until a line starting with EOR. Both
    ''' paths finish by resetting the console flags.
    ''' </summary>
    Public gintprevlabind As Integer = 0
    ''' <summary>
    ''' Application root folder; it is prefixed to the database file name, to lab paths and to the
    ''' user_conf folder that holds saved configurations.
    ''' </summary>
    Public gstrpath As String
    ''' <summary>
    ''' Shared connection that every command in this module runs on; some procedures open a second
    ''' reader or run inserts while another reader is still open on it.
    ''' </summary>
    Public Connection As OleDbConnection
    ''' <summary>
    ''' Name of the one-column table of configuration variables; on both load paths it is filled
    ''' with a copy of every Config_Variable row in config_template.
    ''' </summary>
    Public swvblestbl As String
    ''' <summary>
    ''' Device and IP table names, joined in populate_ethiplisttable on dev_no = ref.
    ''' </summary>
    Public SwitchDeviceTable, swiptbl As String
    Public osdevtble As String
    Public osiptbl As String
    Public eidevtble As String
    Public EigrpIpTable As String
    Public frdevtble As String
    Public friptble As String
    Public frmaptble As String
    Public tbl_nat_dev As String
    Public tbl_nat_inout As String
    Public outputdisp As Boolean
    Public response, buffer1 As String
    Public moredisp As Boolean
    Public prompt1 As String
    Public query_rec, query_rec1 As String
    ''' <summary>
    ''' lab_name is set by the caller and may then be overwritten by the name stored in
    ''' Lab_DemoExercises; net_des holds the network description, which can span several lines.
    ''' </summary>
    Public device, prompt, lab_name, net_des As String
    Public ndgmpath As String
    Public deviceused As String
    Public dev_used_ind As Integer
    Public device_cat As String
    Public prevdev As String
    Public prevdevused As String
    Public dev_select As Boolean
    Public startpmt As Boolean
    Public ping_success As Boolean
    Dim currentip_index, path_intiindex As Integer
    Private source_ip, DestinationIp1 As String
    Public showcmd As Boolean
    Public loopback_int_num As Integer
    Public rcommand As String
    Public AmbiguousCommand As Boolean
    Public PasswordIndex As Integer
    Public min As Object, Hours As Object
    Public CommandHistory() As String
    Public conf_Rev As Integer
    Public versno As Integer
    Public userpasscheck As Boolean
    Public linepasscheck As Boolean
    Public TelnetId As Integer
    Public ipaddarr() As String
    Public linepass As Boolean
    Public pass As String
    Public mnulabmanual As Boolean
    Public CtrlZPressed As Boolean
    Public helpdisp, helpdisp1 As Boolean
    Public cont_help, cont_help1 As Boolean
    Public Commands() As String
    Public cmdlevel As Integer
    Public spacedisp As Boolean
    Public telnetpass As Boolean
    Public passdisplay As Boolean
    Public passwdlen As Integer
    Public passchr() As String
    Public showdisp() As String
    Public screens As Integer
    Public CommandFound As Boolean
    Public cmdstatus As Boolean
    Public incompcmd As Boolean
    Public interface_type As String
    Public ifacetype As String
    Public int_port As String
    Public prot_used As String
    Public int_num As String
    Public dest_nat As Boolean
    Public src_nat As Boolean
    Public out_glob_des As Boolean
    Dim rval, TimeSlot2, TimeSlot3 As Integer
    Dim DestinationIp, src_dev, start_dev As String
    Dim ip_next, ip_prev, ip_current, pvt_net_dev As String
    Public subint_num As String
    Dim objread As StreamReader
    Dim deviceinfoarr() As String
    ''' <summary>
    ''' An upper bound of 15 gives each of these arrays sixteen slots, indices 0 to 15.
    ''' </summary>
    Public ifacetype_range(15) As String
    Public int_prot_range(15) As String
    ''' <summary>
    ''' Eleven elements, indices 0 to 10.
    ''' </summary>
    Dim tblind(10) As Integer
    Public NetdgmClosed As Boolean
    Public current_configfile As String
    Public cmd_left As String
    Public cmd_help As String
    ''' <summary>
    ''' Eleven slots, indices 0 to 10.
    ''' </summary>
    Public CommandWords(10) As String
    Dim cmdtypedsplit() As String
    ''' <summary>
    ''' Image path. It is first set to the raw lab path; on the saved-configuration path
    ''' exppathfromfile may replace and shorten it.
    ''' </summary>
    Public expfilepath As String
    ''' <summary>
    ''' The procedures below declare a local String named rvbles that hides this array inside them.
    ''' </summary>
    Dim rvbles() As String
    Dim cmd As String
    Dim _commandValue As String
    Dim area_id As Integer
    Dim network_num As String
    Dim wild_mask As String
    Dim source_dev_int() As String
    Dim all_paths() As String
    Dim all_paths_ind() As String
    Dim leaset_path_end As Integer
    Dim path() As String
    Dim temp_path() As String
    Dim path_exists As Boolean
    Public frm_load_labs As Boolean
    Dim current_dev_int() As String
    Dim src_prot As String
    Dim rout_tabl As String
    Dim in_check, in_check1, incheckforname, out_check, out_check1, outcheckforname As Boolean
    Dim int_area_num As Integer
    Dim int_area_type As String
    Dim con_to_backbone As Boolean
    Dim nxt_int_area_type As String
    Dim nxt_con_to_backbone As Boolean
    Dim nxt_int_area_num As Integer
    Dim nexthop_ip, nexthop_mask As String
    Dim current_dev As String
    Dim next_hop_devid As Integer
    ''' <summary>
    ''' Seven elements, indices 0 to 6.
    ''' </summary>
    Dim routvalues(6) As String
    Dim def_dev, defgateip_add As String
    Dim sta_dev, stnxthopip As String
    Dim def_called_from As String
    Dim ping_same As Boolean
    Public strconsoleres1 As String = ""
    ''' <summary>
    ''' Index of the current lab in Lab_DemoExercises; it is 0 when the lab name is not found there.
    ''' </summary>
    Public gintlabind As Integer
    Public gblnlabsuccess As Boolean
    Public gintlabcomplete As Integer
    Public strtmpuserconsolecommands As String
    Public intlabattemptedcnt As Integer
    Public intvlan_num As Integer
    ''' <summary>
    ''' Opens the shared connection to switch_simulator_db.mdb in gstrpath. On failure only a
    ''' message box is shown, so Connection is not left open and later queries in this module fail.
    ''' </summary>
    Public Sub procto_accdatabase()
        Try
            'Open the connection variable
            Connection = New OleDb.OleDbConnection("provider=microsoft.jet.oledb.4.0;Data Source=" & gstrpath & "\switch_simulator_db.mdb;Persist Security Info=True;Jet OLEDB:Database Password=<database-password>")
            Connection.Open()

        Catch excpdb As Exception
            MsgBox(excpdb.Message, vbCritical, "Database Connection Failure")
        End Try
    End Sub
    ''' <summary>
    ''' Loads a lab given its relative path and name. An empty path shows a message and changes
    ''' nothing except lab_name. Order matters here: save_labcompleted runs before gintlabind is
    ''' replaced, the index is then looked up afresh from lab_name, and only then is the attempted
    ''' check made, because that check queries by the new index.
    ''' </summary>
    Public Sub procto_loadlab(ByVal lab_path As String, ByVal strtmplabname As String)
        Dim rvbles As String
        Dim rs11 As OleDbDataReader
        lab_name = strtmplabname
        If Not lab_path = "" Then
            save_labcompleted()
            expfilepath = ""
            ' Only a nonzero index is kept. Loading while gintlabind is 0 (the first load, or a
            ' lab whose name was not found) therefore leaves the earlier previous index in place.
            If Not gintlabind = 0 Then
                gintprevlabind = gintlabind
            End If
            ' Per-lab progress counters and console transcripts start from zero for the new lab.
            gintlabcomplete = 0
            gblnlabsuccess = False
            intlabattemptedcnt = 0
            frm_load_labs = True
            strtmpuserconsolecommands = ""
            strconsoleres1 = ""
            ' This is the raw relative path; on the saved-configuration path, exppathfromfile may
            ' replace it from the file's image_coordinates section.
            expfilepath = lab_path
            frm_load_labs = True
            ' Returns 0 when lab_name is not in Lab_DemoExercises; the attempted check then
            ' queries labind 0.
            gintlabind = functoret_labind_forlabname()
            Dim strconfiguration As String
            ' Non-empty only when the lab was attempted and its saved file exists under user_conf.
            ' In that case the saved state replaces the fresh load entirely, and nothing below
            ' runs.
            strconfiguration = functocheck_labattempted()
            If Not strconfiguration = "" Then
                lastattempted_configfile(strconfiguration)
                Exit Sub
            End If
            ' From here on is the fresh-load path: lab_path becomes absolute and is remembered as
            ' current_configfile.
            lab_path = gstrpath & lab_path
            net_des = " "
            current_configfile = lab_path
            Call assign_tblnametovariable()
            delete_tblentry()
            Dim cmdconfig As OleDbCommand = New OleDbCommand("SELECT Config_Variable FROM config_template", Connection)
            rs11 = cmdconfig.ExecuteReader()
            While rs11.Read()
                rvbles = rs11(0)

                ' A new parameterized command is built for each row, while rs11 stays open on the
                ' same connection.
                Dim cmdinsert As OleDbCommand = New OleDbCommand("INSERT INTO " & swvblestbl & " (Config_Variable) VALUES (?)", Connection)
                cmdinsert.Parameters.AddWithValue("@Config_Variable", rvbles)
                cmdinsert.ExecuteNonQuery()

            End While
            rs11.Close()
            ' The remaining loaders all read the absolute lab file path. The ethernet IP list and
            ' the RIP list are built last, after the device and interface data are in place.
            delcolumn()
            openfile(lab_path)
            network_desfromfile(lab_path)
            subint_fromfile(lab_path)
            spanningtreeswmacaddr_fromfile(lab_path)
            netdgm_fromfile(lab_path)
            fetchthedevusedandind()
            setpc_interfacestate()
            removeswpc_frominterfacetbl()
            load_ethiplistinfo()
            add_sw_riplist()
            ' Console state reset: buffered output is cleared, response is set to the literal
            ' nill, and CtrlZPressed and startpmt end True.
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
            startpmt = False
            CtrlZPressed = True
            startpmt = True
        Else
            MsgBox("Not able to find the Lab Path", vbCritical, "Load Lab Failure")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the simulator state from a saved file whose name is relative to user_conf. Each
    ''' section reader reopens the file and stops at the marker that follows its own section. This
    ''' fixes the order the file must have: &lt;description&gt;, &lt;vlan information&gt;, &lt;mac
    ''' information&gt;, &lt;port security&gt;, and intdevice, intdet, STP-Switchmac,
    ''' image_coordinates.
    ''' </summary>
    Private Sub lastattempted_configfile(ByVal strconfname As String)
        Dim rvbles As String
        Dim rs11 As OleDbDataReader
        strconfname = gstrpath & "\user_conf\" & strconfname
        If Not strconfname = "" Then
            ' Sets fixed table names, so this path works on the switch tables.
            assigntblnameto_variable()

            net_des = ""
            ' The vlan_info and mac_addr readers only append rows. Emptying the tables first keeps
            ' the previous lab's rows from surviving when a section is short or missing.
            clearthetable_entries()
            insertinto_routervariablestable()
            delcolumn()
            openfile(strconfname)
            fetchthedevusedandind()
            net_des_fromfile(strconfname)
            vlanadd_fromfile(strconfname)
            macadd_fromfile(strconfname)
            port_security_fromfile(strconfname)
            rempcswitchfrom_inttbl()
            intdev_fromfile(strconfname)
            intdet_fromfile(strconfname)
            stp_switchmacaddress(strconfname)
            exppathfromfile(strconfname)
            ' Runs after all the readers because it joins the device and IP tables and looks up
            ' device types.
            populate_ethiplisttable()
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
            startpmt = False
            CtrlZPressed = True
            startpmt = True
        End If
    End Sub

    ''' <summary>
    ''' For each IP row from the device-to-IP join, looks up the device's type from the first column
    ''' of table device by name (0 when there is no row). It passes the address and mask to
    ''' ip_router_populate_new only for type-1 devices whose interface name contains ethernet,
    ''' ignoring case. Example: FastEthernet0/1 matches, because a text-compare InStr finds ethernet
    ''' at position 5; Serial0/0 does not.
    ''' </summary>
    Private Sub populate_ethiplisttable()
        Dim rs22 As OleDbDataReader
        Dim dev_name, ipadd, networkmask, intname, int_name_DB As String
        Dim com_dev As OleDbCommand = New OleDbCommand("SELECT [" & SwitchDeviceTable & "].[dev_name], [" & swiptbl & "].[ip] ,[" & swiptbl & "].[mask],[" & swiptbl & "].[int_name]  FROM " & SwitchDeviceTable & " INNER JOIN " & swiptbl & " ON [" & SwitchDeviceTable & "].[dev_no]=[" & swiptbl & "].[ref]", Connection)
        Dim rs11 As OleDbDataReader = com_dev.ExecuteReader()
        Dim intdev_type As Integer
        Dim intcount As Integer
        While rs11.Read()
            ' Assigning these fields to String assumes none of them is DBNull.
            dev_name = rs11(0)
            intname = rs11(3)
            ipadd = rs11(1)
            networkmask = rs11(2)
            Dim com_sw_ip As OleDbCommand = New OleDbCommand("select * from device where Device_Name = ?", Connection)
            com_sw_ip.Parameters.AddWithValue("@Device_Name", dev_name)
            rs22 = com_sw_ip.ExecuteReader()
            If rs22.HasRows Then
                rs22.Read()
                intdev_type = rs22(0)
            Else
                intdev_type = 0
            End If
            rs22.Close()
            If intdev_type = 1 And (InStr(1, intname, "ethernet", CompareMethod.Text) <> 0 Or InStr(1, intname, "fastethernet", CompareMethod.Text) <> 0) Then
                ip_router_populate_new(ipadd, networkmask)
            End If
        End While
        rs11.Close()
        ' The switch RIP list is rebuilt after the ethernet list, as on the fresh-load path.
        add_sw_riplist()
    End Sub
    ''' <summary>
    ''' Takes the image path from the image_coordinates section. Every following non-blank line
    ''' overwrites expfilepath, so the last one before the first blank line or end of file wins. If
    ''' the section is absent, expfilepath keeps its value. The result is then cut to start at labs,
    ''' and then at def_switchsim, with each cut prefixed by a backslash.
    ''' </summary>
    Private Sub exppathfromfile(ByVal fname As String)
        Dim strline As String = ""
        If File.Exists(fname) Then
            Dim objfstream As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As StreamReader = New StreamReader(objfstream)
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "image_coordinates" Then
                    Do While objstreamreader.Peek <> -1
                        strline = objstreamreader.ReadLine
                        strline = Trim(strline)
                        ' A blank line ends the section and skips the rest of the file.
                        If strline = "" Then GoTo line_exit
                        expfilepath = strline
                    Loop
                End If
            End While
line_exit:
            objstreamreader.Close()
            Dim ps11 As Integer
            Dim pc12 As Integer
            ' Example: C:\app\labs\lab1\net.bmp has labs at position 8, so Mid yields
            ' labs\lab1\net.bmp and the result is \labs\lab1\net.bmp. A path containing neither
            ' substring is left unchanged.
            ps11 = InStr(expfilepath, "labs")
            pc12 = InStr(expfilepath, "def_switchsim")
            If ps11 > 0 Then
                expfilepath = Mid(expfilepath, ps11)
                expfilepath = "\" & expfilepath
            End If
            ' The search runs again on the already-cut string, so \labs\def_switchsim\x.bmp
            ' becomes \def_switchsim\x.bmp.
            pc12 = InStr(expfilepath, "def_switchsim")

            If pc12 > 0 Then
                expfilepath = Mid(expfilepath, pc12)
                expfilepath = "\" & expfilepath
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the contents of switch_macaddr with the STP-Switchmac section, using column names
    ''' and types read from the table itself. Unlike the other readers, it uses the VB file-number
    ''' API and does not trim lines, so section markers must match exactly. The table is emptied
    ''' even when the marker is missing. The Finally block closes both the reader and the file
    ''' number on any exception.
    ''' </summary>
    Private Sub stp_switchmacaddress(ByVal fname As String)
        Dim strline As String
        Dim strfldslist As String = ""
        Dim strconfigvariable As String = ""
        Dim intfilenum As Integer = FreeFile()
        FileOpen(intfilenum, fname, OpenMode.Input)
        Dim rsintdet As OleDbDataReader = Nothing
        Try
        While Not EOF(intfilenum)
            strline = LineInput(intfilenum)
            If strline = "STP-Switchmac" Then
                Exit While
            End If
        End While
        Dim cmdintdet As OleDbCommand = New OleDbCommand("select * from switch_macaddr", Connection)
        rsintdet = cmdintdet.ExecuteReader
        ' One .NET type name per column, indexed by the position of the value line within its
        ' record.
        Dim strfldtypes(rsintdet.FieldCount - 1) As String
        Dim intfldcnter As Integer
        For intfldcnter = 0 To rsintdet.FieldCount - 1
            strfldslist = strfldslist + rsintdet.GetName(intfldcnter) & ","
            strfldtypes(intfldcnter) = rsintdet.GetFieldType(intfldcnter).ToString
        Next
        ' Drops the trailing comma, so columns a, b, c become the list a,b,c.
        strfldslist = Left(strfldslist, Len(strfldslist) - 1)
        Dim intfieldstart As Integer = 0
        Dim strInsert As String
        Call New OleDbCommand("delete * from switch_macaddr", Connection).ExecuteNonQuery()
        Dim strtcic As String
        While Not EOF(intfilenum)
            strline = LineInput(intfilenum)
            If strline = "image_coordinates" Then
                Exit While
            ElseIf InStr(strline, "EOR") = 1 Then
                strconfigvariable = Left(strconfigvariable, Len(strconfigvariable) - 1)
                Call New OleDbCommand("insert into switch_macaddr(" & strfldslist & ") values(" & strconfigvariable & ")", Connection).ExecuteNonQuery()
                strconfigvariable = ""
                intfieldstart = 0
            Else
                ' Each value line is converted by configstr according to the type name of its
                ' column, such as System.String or System.Int32.
                strtcic = configstr(strline, strfldtypes(intfieldstart))
                strconfigvariable = strconfigvariable + strtcic + ","
                intfieldstart = intfieldstart + 1
            End If
        End While
        Finally
            If rsintdet IsNot Nothing Then rsintdet.Close()
            FileClose(intfilenum)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same record format as stp_switchmacaddress, for int_det, reading from the intdet
    ''' marker up to STP-Switchmac. int_det is emptied before the file check, so a missing file
    ''' leaves the table empty. The Try block makes sure the stream is closed.
    ''' </summary>
    Private Sub intdet_fromfile(ByVal fname As String)
        Dim strline As String
        Dim strfilds As String = ""
        Dim rsintdet As OleDbDataReader
        Dim strfldslist As String = ""
        Dim strconfigvariable As String = ""
        Call New OleDbCommand("delete * from int_det", Connection).ExecuteNonQuery()
        If File.Exists(fname) Then
            Dim objfstream As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As StreamReader = New StreamReader(objfstream)
            Try
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "intdet" Then
                    Exit While
                End If
            End While
            Dim cmdintdet As OleDbCommand = New OleDbCommand("select * from int_det", Connection)
            rsintdet = cmdintdet.ExecuteReader
            Dim strfldtypes(rsintdet.FieldCount - 1) As String
            Dim intfldcnter As Integer
            ' GetName and GetFieldType come from the result schema, so they return the columns
            ' even when the table is empty and Read returns False.
            rsintdet.Read()
            For intfldcnter = 0 To rsintdet.FieldCount - 1
                strfilds = rsintdet.GetName(intfldcnter)
                strfldslist = strfldslist + strfilds & ","
                strfldtypes(intfldcnter) = rsintdet.GetFieldType(intfldcnter).ToString
            Next
            ' Closed before the inserts begin, so the inserts run with no reader open on the
            ' connection.
            rsintdet.Close()
            strfldslist = Left(strfldslist, Len(strfldslist) - 1)
            Dim intfieldstart As Integer = 0
            Dim strInsert As String
            Dim strtcic As String
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "STP-Switchmac" Then
                    Exit While
                ElseIf InStr(strline, "EOR") = 1 Then
                    strconfigvariable = Left(strconfigvariable, Len(strconfigvariable) - 1)
                    Call New OleDbCommand("insert into int_det(" & strfldslist & ") values(" & strconfigvariable & ")", Connection).ExecuteNonQuery()
                    strconfigvariable = ""
                    intfieldstart = 0
                Else
                    strtcic = configstr(strline, strfldtypes(intfieldstart))
                    strconfigvariable = strconfigvariable + strtcic + ","
                    intfieldstart = intfieldstart + 1
                End If
            End While
            Finally
                objstreamreader.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same scheme for int_device: it starts after the intdevice marker, stops at intdet, and
    ''' empties the table first even if the file does not exist. If the marker is missing, the first
    ''' scan reaches end of file and no rows are inserted.
    ''' </summary>
    Private Sub intdev_fromfile(ByVal fname As String)
        Dim strline As String
        Dim strfilds As String = ""
        Dim rsintdev As OleDbDataReader
        Dim strfldslist As String = ""
        Dim strconfigvariable As String = ""
        Call New OleDbCommand("delete * from int_device", Connection).ExecuteNonQuery()
        If File.Exists(fname) Then
            Dim objfstream As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As StreamReader = New StreamReader(objfstream)
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "intdevice" Then
                    Exit While
                End If
            End While
            Dim cmdintdev As OleDbCommand = New OleDbCommand("select * from int_device", Connection)
            rsintdev = cmdintdev.ExecuteReader
            Dim strfldtypes(rsintdev.FieldCount - 1) As String
            Dim intfldcnter As Integer
            rsintdev.Read()
            For intfldcnter = 0 To rsintdev.FieldCount - 1
                strfilds = rsintdev.GetName(intfldcnter)
                strfldslist = strfldslist + strfilds & ","
                strfldtypes(intfldcnter) = rsintdev.GetFieldType(intfldcnter).ToString
            Next
            rsintdev.Close()
            strfldslist = Left(strfldslist, Len(strfldslist) - 1)
            Dim intfieldstart As Integer = 0
            Dim strInsert As String
            Dim strtcic As String
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "intdet" Then
                    Exit While
                ElseIf InStr(strline, "EOR") = 1 Then
                    strconfigvariable = Left(strconfigvariable, Len(strconfigvariable) - 1)
                    Call New OleDbCommand("insert into int_device(" & strfldslist & ") values(" & strconfigvariable & ")", Connection).ExecuteNonQuery()
                    strconfigvariable = ""
                    intfieldstart = 0
                Else
                    strtcic = configstr(strline, strfldtypes(intfieldstart))
                    strconfigvariable = strconfigvariable + strtcic + ","
                    intfieldstart = intfieldstart + 1
                End If
            End While
            objstreamreader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Appends rows to mac_addr from &lt;mac information&gt; up to &lt;port security&gt;. It does
    ''' not empty the table itself and relies on clearthetable_entries having run first.
    ''' </summary>
    Private Sub macadd_fromfile(ByVal fname As String)
        Dim strline As String
        Dim strfilds As String = ""
        Dim rsmacadd As OleDbDataReader
        Dim strfldslist As String = ""
        Dim strconfigvariable As String = ""
        If File.Exists(fname) Then
            Dim objfstream As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As StreamReader = New StreamReader(objfstream)
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "<mac information>" Then
                    Exit While
                End If
            End While
            Dim cmdmacadd As OleDbCommand = New OleDbCommand("select * from mac_addr", Connection)
            rsmacadd = cmdmacadd.ExecuteReader
            Dim strfldtypes(rsmacadd.FieldCount - 1) As String
            Dim intfldcnter As Integer
            rsmacadd.Read()
            For intfldcnter = 0 To rsmacadd.FieldCount - 1
                strfilds = rsmacadd.GetName(intfldcnter)
                strfldslist = strfldslist + strfilds & ","
                strfldtypes(intfldcnter) = rsmacadd.GetFieldType(intfldcnter).ToString
            Next
            rsmacadd.Close()
            strfldslist = Left(strfldslist, Len(strfldslist) - 1)
            Dim intfieldstart As Integer = 0
            Dim strInsert As String
            Dim strtcic As String
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "<port security>" Then
                    Exit While
                ElseIf InStr(strline, "EOR") = 1 Then
                    strconfigvariable = Left(strconfigvariable, Len(strconfigvariable) - 1)
                    Call New OleDbCommand("insert into mac_addr(" & strfldslist & ") values(" & strconfigvariable & ")", Connection).ExecuteNonQuery()
                    strconfigvariable = ""
                    intfieldstart = 0
                Else
                    strtcic = configstr(strline, strfldtypes(intfieldstart))
                    strconfigvariable = strconfigvariable + strtcic + ","
                    intfieldstart = intfieldstart + 1
                End If
            End While
            objstreamreader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Appends vlan_info rows from &lt;vlan information&gt; up to &lt;mac information&gt;, and
    ''' likewise relies on the earlier clear.
    ''' </summary>
    Private Sub vlanadd_fromfile(ByVal fname As String)
        Dim strline As String
        Dim strfilds As String = ""
        Dim rsvlanadd As OleDbDataReader
        Dim strfldslist As String = ""
        Dim strconfigvariable As String = ""
        If File.Exists(fname) Then
            Dim objfstream As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As StreamReader = New StreamReader(objfstream)
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "<vlan information>" Then
                    Exit While
                End If
            End While
            Dim cmdvlaninfo As OleDbCommand = New OleDbCommand("select * from vlan_info ", Connection)
            rsvlanadd = cmdvlaninfo.ExecuteReader
            Dim strfldtypes(rsvlanadd.FieldCount - 1) As String
            Dim intfldcnter As Integer
            rsvlanadd.Read()
            For intfldcnter = 0 To rsvlanadd.FieldCount - 1
                strfilds = rsvlanadd.GetName(intfldcnter)
                strfldslist = strfldslist + strfilds & ","
                strfldtypes(intfldcnter) = rsvlanadd.GetFieldType(intfldcnter).ToString
            Next
            rsvlanadd.Close()
            strfldslist = Left(strfldslist, Len(strfldslist) - 1)
            Dim intfieldstart As Integer = 0
            Dim strInsert As String
            Dim strtcic As String
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "<mac information>" Then
                    Exit While
                ElseIf InStr(strline, "EOR") = 1 Then
                    strconfigvariable = Left(strconfigvariable, Len(strconfigvariable) - 1)
                    Call New OleDbCommand("insert into vlan_info(" & strfldslist & ") values(" & strconfigvariable & ")", Connection).ExecuteNonQuery()
                    strconfigvariable = ""
                    intfieldstart = 0
                Else
                    strtcic = configstr(strline, strfldtypes(intfieldstart))
                    strconfigvariable = strconfigvariable + strtcic + ","
                    intfieldstart = intfieldstart + 1
                End If
            End While
            objstreamreader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Gathers the trimmed lines after &lt;description&gt; into net_des, joined with CRLF, up to
    ''' &lt;vlan information&gt;. The line right after the marker always becomes the first line,
    ''' before the stop check applies. If the marker is absent, ReadLine returns Nothing at end of
    ''' file, and Trim turns that into an empty string.
    ''' </summary>
    Private Sub net_des_fromfile(ByVal fname As String)
        Dim strline As String
        net_des = ""
        If File.Exists(fname) Then
            Dim objfstream As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim objstreamreader As StreamReader = New StreamReader(objfstream)
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "<description>" Then
                    Exit While
                End If
            End While
            strline = objstreamreader.ReadLine
            strline = Trim(strline)
            net_des = strline
            While objstreamreader.Peek <> -1
                strline = objstreamreader.ReadLine
                strline = Trim(strline)
                If strline = "<vlan information>" Then
                    Exit While
                End If
                net_des = net_des & vbCrLf & strline
            End While
            objstreamreader.Close()
        End If
    End Sub
    ''' <summary>
    ''' Recreates the variables table as a single TEXT column and refills it from config_template.
    ''' DROP TABLE raises an error when swvblestbl does not exist, so the table must already be
    ''' present; any extra columns it had are gone afterwards.
    ''' </summary>
    Private Sub insertinto_routervariablestable()
        Call New OleDbCommand("DROP TABLE " & swvblestbl, Connection).ExecuteNonQuery()

        Call New OleDbCommand("CREATE TABLE " & swvblestbl & " (Config_Variable TEXT)", Connection).ExecuteNonQuery()

        Dim rs1 As OleDbDataReader
        Dim rvbles As String
        Dim cmd2 As OleDbCommand = New OleDbCommand("SELECT Config_Variable FROM config_template  ", Connection)
        Dim cmd3 As OleDbCommand
        rs1 = cmd2.ExecuteReader()
        While rs1.Read()
            rvbles = rs1(0)
            cmd3 = New OleDbCommand("INSERT INTO " & swvblestbl & " (Config_Variable) VALUES (?)", Connection)
            cmd3.Parameters.AddWithValue("@Config_Variable", rvbles)
            cmd3.ExecuteNonQuery()

        End While
        rs1.Close()
    End Sub
    ''' <summary>
    ''' Points every table-name global at the switch tables; DeviceTable and SwitchDeviceTable both
    ''' become switch_dev.
    ''' </summary>
    Private Sub assigntblnameto_variable()
        swvblestbl = "switchvariables"
        SwitchDeviceTable = "switch_dev"
        DeviceTable = "switch_dev"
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
    ''' Empties eight tables. switch_macaddr is not among them because stp_switchmacaddress empties
    ''' it itself.
    ''' </summary>
    Private Sub clearthetable_entries()
        Call New OleDbCommand("DELETE * from device", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from vlan_info", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from mac_addr", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from port_security", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from int_device", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from int_det", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from eth_iplist", Connection).ExecuteNonQuery()
        Call New OleDbCommand("DELETE * from sw_riplist", Connection).ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Returns the saved configuration file name for the current gintlabind, or an empty string.
    ''' Columns are read by position: 4 is the attempted flag, 7 is the file name (DBNull becomes
    ''' empty), and 1 is the lab name, which overwrites lab_name. A name is returned only when the
    ''' flag is True, the name is neither empty nor NA, and the file exists under user_conf. With no
    ''' matching row, the flag stays False.
    ''' </summary>
    Private Function functocheck_labattempted() As String
        Dim strconfigratio As String
        Dim cmdcheckattemped As OleDbCommand
        Dim rsruleval As OleDbDataReader
        Dim blnattempted As Boolean
        Dim strconfname As String = ""
        cmdcheckattemped = New OleDbCommand("select * from Lab_DemoExercises where labind=" & gintlabind, Connection)
        rsruleval = cmdcheckattemped.ExecuteReader()
        If rsruleval.HasRows Then
            rsruleval.Read()
            blnattempted = rsruleval(4)
            strconfname = IIf(IsDBNull(rsruleval(7)), "", rsruleval(7))
            lab_name = rsruleval(1)
        End If
        rsruleval.Close()
        If blnattempted = True Then
            If Not strconfname = "" And Not strconfname = "NA" Then
                strconfigratio = strconfname
                Dim strconfig As String
                strconfig = strconfname
                If Not check_configurationfile_exists(strconfname) Then
                    strconfigratio = ""
                End If
            Else
                'Not attempted the lab
                strconfigratio = ""
            End If
        Else
            'Not attempted the lab
            strconfigratio = ""
        End If
        functocheck_labattempted = strconfigratio
    End Function
    Private Function check_configurationfile_exists(ByVal strconfigfname As String) As Boolean
        If File.Exists(gstrpath & "\user_conf\" & strconfigfname) Then
            check_configurationfile_exists = True
        Else
            check_configurationfile_exists = False
        End If
    End Function
    ''' <summary>
    ''' Looks up labind for lab_name with a parameterized query. With no match, intlabindd keeps its
    ''' default of 0; with several matches, the first row read is used.
    ''' </summary>
    Private Function functoret_labind_forlabname() As Integer
        Dim cmdgetint As OleDbCommand
        Dim rsgetint As OleDbDataReader
        Dim intlabindd As Integer
        cmdgetint = New OleDbCommand("select labind from Lab_DemoExercises where labname=?", Connection)
        cmdgetint.Parameters.AddWithValue("@labname", lab_name)
        rsgetint = cmdgetint.ExecuteReader
        If rsgetint.HasRows Then
            rsgetint.Read()
            intlabindd = rsgetint(0)

        End If
        rsgetint.Close()
        functoret_labind_forlabname = intlabindd
    End Function
End Module
