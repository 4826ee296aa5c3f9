' Runs the command-line console of a switch simulator beside a clickable network diagram, and
' grades a lab answer set when the user closes the form. Each key in txtconsole goes through
' txtconsole_KeyDown and txtconsole_KeyPress to a handler for Enter, Tab, space, "?", Backspace or
' Ctrl+C. Each handler reads the last line after cli_prompt, merges it with the current "[edit
' ...]" banner when one is set, and calls shared completion and check routines. Output is written
' by rewriting the whole box. The handlers share module-level state: prompt, cli_prompt, mode,
' cmd_banner, cmd_status, the history arrays and the flags not_bkspace, from_up, del_response and
' ping_res_display, so the order in which they set and clear these matters. Clicking the diagram
' hit-tests coordinate rows, loaded from a file into netdgm_devcoord or taken from hostnames, and
' switches the active device and prompt.
Imports System.IO

Public Class frmcliterminal

    ''' <summary>
    ''' Grading runs only when the close reason is UserClosing, which covers the window's close box
    ''' and butclose, since Close() called from code also reports UserClosing. Closes for any other
    ''' reason skip grading and leave blnisfrunning as it was.
    ''' </summary>
    Private Sub frmcliterminal_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                condto_check_usercommands()
                blnisfrunning = False
                e.Cancel = False
        End Select
    End Sub

    ''' <summary>
    ''' Checks each expected answer row for the current lab and device against the lines of
    ''' strconsoleres1, marks matched rows in the database, and records lab success only when every
    ''' row matched in this pass and every row in the table is marked.
    ''' </summary>
    Private Sub condto_check_usercommands()
        Dim cmdtext As OleDb.OleDbCommand
        Dim searesults As OleDb.OleDbDataReader
        Dim strcomtext As String
        Dim strcousyntext() As String, intsind As Integer
        Dim nosyser As Boolean
        Dim cmdO As OleDb.OleDbCommand, corrcmd As String, cliinpcmd As String
        Dim intnumser As Integer = 0, intcnt As Integer

        '   check user given commands with correct answers - Ticket: 20160131113527
        cmdtext = New OleDb.OleDbCommand("select * from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        ' Rows are filtered by gintlabind and system_device, so only the answers for the device
        ' last selected in the diagram are checked. A Nothing device is sent as an empty string,
        ' so the parameter is never null.
        cmdtext.Parameters.AddWithValue("@labind", gintlabind)
        cmdtext.Parameters.AddWithValue("@devname", If(system_device, ""))
        searesults = cmdtext.ExecuteReader
        While searesults.Read
            nosyser = False
            ' Column 3 is used twice: combined into the full expected console line, and unchanged
            ' as the corans key in the update below.
            strcomtext = searesults(3)
            corrcmd = searesults(3)

            'Migration tests - ticket: 20170321060821
            cliinpcmd = searesults(1)
            ' The expected line is "user@" + column 1 + column 6 + column 3. For example, "sw1",
            ' ">" and "show vlans" give "user@sw1>show vlans", which matches a console line
            ' "USER@SW1>show VLANS" because both sides are upper-cased before comparing.
            cliinpcmd = "user@" & cliinpcmd
            Dim strcmddevid As String = searesults(6)
            strcomtext = cliinpcmd & strcmddevid & strcomtext
            'end of ticket: 20170321060821

            strcousyntext = Split(strconsoleres1, vbCrLf)
            For intsind = 0 To UBound(strcousyntext)
                cliinpcmd = strcousyntext(intsind)
                cliinpcmd = Trim(cliinpcmd)
                If UCase(strcomtext) = UCase(cliinpcmd) Then
                    nosyser = True
                    ' Mark the Answer as given
                    cmdO = New OleDb.OleDbCommand("update LabDemoGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", Connection)
                    cmdO.Parameters.AddWithValue("@labind", gintlabind)
                    cmdO.Parameters.AddWithValue("@devname", If(system_device, ""))
                    cmdO.Parameters.AddWithValue("@corans", corrcmd)
                    cmdO.ExecuteNonQuery()
                    intnumser = intnumser + 1
                    Exit For
                End If
            Next
            ' intcnt counts every row read, matched or not. Together with intnumser it shows
            ' whether all rows matched in this pass.
            intcnt = intcnt + 1
        End While
        searesults.Close()
        '   Logic to find corr count of commandstyped and compare with user correct ans
        If nosyser And intcnt = intnumser Then
            '   save in labanswerstable
            If checkfor_corans() Then
                update_labanswerstable()
            End If
        End If
    End Sub

    '  ticket: 20160131113527
    Private Sub update_labanswerstable()
        ' Reads the labsuccess flag for this lab and device. If no row exists, lsucc keeps its
        ' default False, so gblnlabsuccess is still set and an update that touches no rows is run.
        ' If the flag is already True, gblnlabsuccess is left unchanged.
        Dim oledbcom As OleDb.OleDbCommand, olecomdr1 As OleDb.OleDbDataReader, lsucc As Boolean
        oledbcom = New OleDb.OleDbCommand("select labsuccess from Lab_DemoGUIAnswers where labind=? and devname=?", Connection)
        oledbcom.Parameters.AddWithValue("@labind", gintlabind)
        oledbcom.Parameters.AddWithValue("@devname", If(system_device, ""))
        olecomdr1 = oledbcom.ExecuteReader
        If olecomdr1.HasRows Then
            olecomdr1.Read()
            lsucc = olecomdr1(0)
        End If
        olecomdr1.Close()
        If lsucc = False Then
            gblnlabsuccess = True
            oledbcom = New OleDb.OleDbCommand("update Lab_DemoGUIAnswers set labsuccess=yes where labind=? and devname=?", Connection)
            oledbcom.Parameters.AddWithValue("@labind", gintlabind)
            oledbcom.Parameters.AddWithValue("@devname", If(system_device, ""))
            oledbcom.ExecuteNonQuery()
        End If

    End Sub

    '   ticket: 20160131113527
    Private Function checkfor_corans() As Boolean
        ' Returns True when the count of all answer rows equals the count of rows with userans =
        ' yes for this lab and device. With no rows both counts are 0, which also returns True.
        ' Nothing in this class clears userans, so marks from earlier runs still count.
        Dim olecomd As OleDb.OleDbCommand, olecomdr As OleDb.OleDbDataReader
        Dim intcnt As Integer, intnumcorans As Integer

        olecomd = New OleDb.OleDbCommand("select count(*) from LabDemoGUI_CorAnswers where labind=? and devname=?", Connection)
        olecomd.Parameters.AddWithValue("@labind", gintlabind)
        olecomd.Parameters.AddWithValue("@devname", If(system_device, ""))
        olecomdr = olecomd.ExecuteReader
        olecomdr.Read()
        ' count(*) always returns one row, so Read is not checked before index 0 is read.
        intcnt = olecomdr(0)
        olecomdr.Close()

        olecomd = New OleDb.OleDbCommand("SELECT count(*) FROM LabDemoGUI_CorAnswers where labind=? and userans = yes and devname=?", Connection)
        olecomd.Parameters.AddWithValue("@labind", gintlabind)
        olecomd.Parameters.AddWithValue("@devname", If(system_device, ""))
        olecomdr = olecomd.ExecuteReader
        olecomdr.Read()
        intnumcorans = olecomdr(0)
        olecomdr.Close()

        If intcnt = intnumcorans Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub frmcliterminal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Resets per-session console state before the first key is handled. cmd_status is the
        ' pending output text that every display routine prints and then clears.
        consolertftext = ""
        cmd_status = ""

        Dim strwel As String

        ' The welcome text replaces the whole box: selecting everything and assigning SelectedText
        ' puts the new text in place and leaves the caret after it. Every output routine in this
        ' form uses this select-all-and-replace pattern to append text.
        strwel = "          The Switch simulator is a software-based tool provided for learning purpose." & vbCrLf & vbCrLf
        strwel = strwel & Space(10) & "Select the device to be configured by clicking on the same in the network diagram provided in the left pane" & vbCrLf
        strwel = strwel & "                                  Press ""Enter"" to start"
        ' The prompt is "user@" + device + ">" or "#". For example, user_device "sw1" gives
        ' "user@sw1>". ">" pairs with mode "om" and "#" with mode "cm", and the handlers test
        ' prompt to tell which mode they are in.
        user_host = "user@" & user_device
        prompt = ">"
        cli_prompt = user_host & prompt
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = strwel
        txtconsole.TabIndex = 1
        ' Mono moves the focus on Tab unless the box accepts it; Tab is the completion key.
        txtconsole.AcceptsTab = True
        txtconsole.Focus()
        mode = "om"
        config_modified = False
        guard_band = 0
        poemanage = ""

        ' Both history arrays shrink to one slot. condfor_commandtyped1 overwrites slot 0 while
        ' not_first_cmd is False and appends after that.
        ReDim cmdhis_time(0)
        ReDim CmdHistory(0)

        ping_res_display = False
        telnet_res_display = False

        ' The diagram is loaded last, after the console state is ready, so device clicks see a
        ' complete prompt setup.
        proctoload_netdgm()
    End Sub

    ''' <summary>
    ''' Loads the diagram image and, for the coordinate-file case, imports the device click areas
    ''' into netdgm_devcoord.
    ''' </summary>
    Private Sub proctoload_netdgm()
        Dim strgrfileloc As String = "", lngdotloc As Integer
        ' lngdotloc is the position of the last ".". Mid keeps the path up to and including that
        ' dot, so "C:\labs\net.vsd" becomes "C:\labs\net.jpeg". A path with no dot gives position
        ' 0, and Mid returns "", which leaves just "jpeg".
        lngdotloc = InStrRev(ndgmpath, ".")
        If gblnopenexp Then
            strgrfileloc = Mid(ndgmpath, 1, lngdotloc)
            strgrfileloc = strgrfileloc & "jpeg"
            NetworkDiagramPicture.Load(strgrfileloc)
        Else
            ' Backslashes are turned into forward slashes before loading, so the path uses "/"
            ' separators.
            NetworkDiagramPicture.Load(Replace(ndgmpath, "\", "/"))
        End If

        ' Coordinates are imported only when gblnopenexp is False and a coordinate file path is
        ' set. When gblnopenexp is True, hit-testing reads the hostnames table instead.
        If Not gblnopenexp Then
            If strjfilepath <> "" Then
                fetchdevcoord_savetotable()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Replaces the rows of netdgm_devcoord with records read from strjfilepath. After a
    ''' "&lt;dev_coordinates&gt;" line, each value sits on its own line in table column order, a
    ''' line starting with "EOR" closes a record, and the first blank line ends the section.
    ''' </summary>
    Private Sub fetchdevcoord_savetotable()
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        Dim strlinevalues As String = ""
        Dim intfldcount As Integer, intcnt As Integer
        Dim strvalues As String = ""

        Dim strfilename As String
        Dim fstrm As FileStream, strmrdr As StreamReader
        Dim strreadline As String
        Dim lngfmtcfg As Integer

        Dim intrecpt As Integer
        Dim strrecdetails() As String
        Dim objfinalvalue As Object
        Dim lstvalues As New System.Collections.Generic.List(Of Object)
        Dim intparam As Integer

        strfilename = strjfilepath

        If System.IO.File.Exists(strfilename) Then
            fstrm = New FileStream(strfilename, FileMode.Open, FileAccess.Read)
            strmrdr = New StreamReader(fstrm)
            ' Lines up to and including the marker are skipped. If the marker is missing, the
            ' reader ends at end of file and the record loop below reads nothing.
            While strmrdr.Peek <> -1
                strreadline = strmrdr.ReadLine
                strreadline = Trim(strreadline)
                If strreadline = "<dev_coordinates>" Then
                    Exit While
                End If
            End While

            cmdtext = New OleDb.OleDbCommand("select * from netdgm_devcoord", Connection)
            cmdtext.ExecuteNonQuery()
            ' Only the column names and .NET type names are taken from the reader. These come from
            ' the result schema, so they are available even when the table has no rows.
            olecomdread = cmdtext.ExecuteReader
            olecomdread.Read()
            intfldcount = olecomdread.FieldCount - 1
            ReDim strrecdetails(intfldcount)
            For intcnt = 0 To intfldcount
                strlinevalues = strlinevalues & olecomdread.GetName(intcnt) & ","
                ' tickets: 20160509074224
                strrecdetails(intcnt) = olecomdread.GetFieldType(intcnt).ToString
            Next
            olecomdread.Close()
            ' Drops the trailing comma: "CtlType,CtlLeft," becomes "CtlType,CtlLeft".
            strlinevalues = Strings.Left(strlinevalues, Len(strlinevalues) - 1)
            intrecpt = 0
            ' Old rows are deleted after the schema is read and before any insert. This runs
            ' whenever the file exists, so a file without the marker leaves the table empty.
            cmdtext = New OleDb.OleDbCommand("delete * from netdgm_devcoord", Connection)
            cmdtext.ExecuteNonQuery()

            While strmrdr.Peek <> -1
                strreadline = strmrdr.ReadLine
                strreadline = Trim(strreadline)
                If strreadline = "" Then
                    Exit While
                End If
                ' A line counts as a record end only when "EOR" starts it (InStr = 1). Example:
                ' lines "Panel", "120", "40", "EOR" insert one row with those three values in the
                ' first three columns.
                lngfmtcfg = InStr(strreadline, "EOR")
                If lngfmtcfg = 1 Then
                    ' Removes the last comma from the placeholder list: "?,?,?," becomes "?,?,?".
                    strvalues = Strings.Left(strvalues, Len(strvalues) - 1)
                    ' The column list always names every table column, while the placeholders
                    ' match the values collected, so each record must supply exactly one line per
                    ' column.
                    cmdtext = New OleDb.OleDbCommand("insert into netdgm_devcoord(" & strlinevalues & ") values(" & strvalues & ")", Connection)
                    For intparam = 0 To lstvalues.Count - 1
                        ' OleDb binds "?" placeholders by position and ignores the parameter
                        ' names, so the AddWithValue order must follow the line order.
                        cmdtext.Parameters.AddWithValue("@p" & intparam, lstvalues(intparam))
                    Next
                    cmdtext.ExecuteNonQuery()
                    strvalues = ""
                    lstvalues.Clear()
                    ' After the insert, strvalues, lstvalues and intrecpt are reset so the next
                    ' record starts again at column 0. Values left over at the end without a
                    ' closing "EOR" line are never inserted.
                    intrecpt = 0
                Else
                    ' intrecpt pairs each line with the type of the column at the same position,
                    ' so the value is converted to that column's type.
                    objfinalvalue = tofieldvalue(strreadline, strrecdetails(intrecpt))
                    lstvalues.Add(objfinalvalue)
                    strvalues = strvalues & "?,"
                    intrecpt = intrecpt + 1
                End If
            End While
            strmrdr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Converts a text line to the column's .NET type from its name. An unresolved type name or
    ''' String returns the text as it is, an empty value for any other type becomes DBNull, and
    ''' other values are parsed with the invariant culture. For example, "120" with "System.Int32"
    ''' gives 120, and "12.5" parses the same whatever the machine's locale.
    ''' </summary>
    Private Function tofieldvalue(ByVal strvalue As String, ByVal strtypename As String) As Object
        Dim fldtype As Type = Type.GetType(strtypename)
        If fldtype Is Nothing OrElse fldtype Is GetType(String) Then
            Return strvalue
        End If
        If strvalue = "" Then
            Return DBNull.Value
        End If
        Return Convert.ChangeType(strvalue, fldtype, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Rebuilds Device from Device_def, copying column 0 to Dev_Index, column 1 to Dev_Cat and
    ''' column 2 to Device_Name. It then looks up user_device to set dev_used_ind and device_cat. If
    ''' no device matches, those two globals keep their previous values.
    ''' </summary>
    Private Sub fetch_devicedet()
        Dim ind As Integer, devid As String, devname As String
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        cmdtext = New OleDb.OleDbCommand("delete * from Device", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("select * from Device_def", Connection)
        olecomdread = cmdtext.ExecuteReader
        While olecomdread.Read
            ind = olecomdread(0)
            devname = olecomdread(2)
            devid = olecomdread(1)
            cmdtext = New OleDb.OleDbCommand("INSERT INTO device (Dev_Index,Dev_Cat,Device_Name) VALUES (?, ?, ?)", Connection)
            cmdtext.Parameters.AddWithValue("@Dev_Index", ind)
            cmdtext.Parameters.AddWithValue("@Dev_Cat", devid)
            cmdtext.Parameters.AddWithValue("@Device_Name", devname)
            cmdtext.ExecuteNonQuery()
        End While
        olecomdread.Close()

        cmdtext = New OleDb.OleDbCommand("select * from Device where Device_Name = ?", Connection)
        ' A Nothing user_device is sent as "", so the lookup matches only a device whose name is
        ' empty.
        cmdtext.Parameters.AddWithValue("@Device_Name", If(user_device, ""))
        olecomdread = cmdtext.ExecuteReader
        If olecomdread.HasRows Then
            olecomdread.Read()
            dev_used_ind = olecomdread(0)
            device_cat = olecomdread(1)
        End If
        olecomdread.Close()

    End Sub

    ''' <summary>
    ''' Copies the default configuration file, line by line, into the three working files under
    ''' gstrpath. OpenMode.Output creates or truncates each target, so any earlier contents are
    ''' lost.
    ''' </summary>
    Private Sub procto_copydeftotempandpermanent()
        Dim filenum_def, filenum_pmt, filenum_tmp, filenum_tmp1 As Integer
        Dim strline As String
        ' FreeFile returns the lowest unused file number, so each call has to come after the
        ' previous FileOpen. Calling it four times up front would hand out the same number every
        ' time.
        filenum_def = FreeFile()
        FileOpen(filenum_def, gstrpath & "\jconfig_def.jcf", OpenMode.Input)
        filenum_pmt = FreeFile()
        FileOpen(filenum_pmt, gstrpath & "\jconfig_pmt.jcf", OpenMode.Output)
        filenum_tmp = FreeFile()
        FileOpen(filenum_tmp, gstrpath & "\jconfig_tmp.jcf", OpenMode.Output)
        filenum_tmp1 = FreeFile()
        FileOpen(filenum_tmp1, gstrpath & "\jconfig_tmp1.jcf", OpenMode.Output)

        ' An empty default file leaves all three targets empty. Each line is written with
        ' PrintLine, which ends every copied line with a line break.
        Do Until EOF(filenum_def)
            strline = LineInput(filenum_def)
            PrintLine(filenum_pmt, strline)
            PrintLine(filenum_tmp, strline)
            PrintLine(filenum_tmp1, strline)
        Loop
        FileClose(filenum_def)
        FileClose(filenum_pmt)
        FileClose(filenum_tmp)
        FileClose(filenum_tmp1)
    End Sub

    ''' <summary>
    ''' Resets dev_names and both interface detail tables to their default copies and clears
    ''' hostnames. It then refills user_System_devices_map from dev_names.
    ''' </summary>
    Private Sub procto_loaddevnametableswith_defvalue()
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        cmdtext = New OleDb.OleDbCommand("DELETE * from dev_names", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("INSERT INTO dev_names SELECT * FROM dev_names_def ", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from hostnames", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("DELETE * from interface_details_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from interface_details_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("INSERT INTO interface_details_temp SELECT * FROM interface_details_def", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("INSERT INTO interface_details_pmt SELECT * FROM interface_details_def", Connection)
        cmdtext.ExecuteNonQuery()

        ' Both slots of each map row get column 1, so each name maps to itself and the mouse-click
        ' lookups return the same name. The array is written by index without a bounds check, so
        ' it must already be sized for every dev_names row.
        cmdtext = New OleDb.OleDbCommand("select * from dev_names", Connection)
        olecomdread = cmdtext.ExecuteReader
        Dim i As Integer = 0
        While olecomdread.Read
            user_System_devices_map(i, 0) = olecomdread(1)
            user_System_devices_map(i, 1) = olecomdread(1)
            i = i + 1
        End While
        olecomdread.Close()
    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Clears every configuration table. Each feature keeps a _temp and a _pmt copy, and both are
    ''' emptied so no configuration from a previous session survives.
    ''' </summary>
    Private Sub delete_table_entry()
        Dim cmdtext As OleDb.OleDbCommand

        cmdtext = New OleDb.OleDbCommand("DELETE * from static_routes_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from static_routes_temp", Connection)
        cmdtext.ExecuteNonQuery()

        '   prgm level match criteria delete query - 20160324070922

        cmdtext = New OleDb.OleDbCommand("DELETE * from from_matchconditions_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from from_matchconditions_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from to_matchconditions_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from to_matchconditions_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from then_actions_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from then_actions_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from gropus_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from gropus_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   OSPF neighbors table - Ticket: 20160512094948
        cmdtext = New OleDb.OleDbCommand("DELETE * from neighbors_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from neighbors_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   OSPF area table
        cmdtext = New OleDb.OleDbCommand("DELETE * from area_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from area_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '  OSPF interface table - Ticket: 20160513170557
        cmdtext = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from ospf_interfaces_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("DELETE * from ospf_neighbors_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '  User login table
        cmdtext = New OleDb.OleDbCommand("delete * from userlogin_info", Connection)
        cmdtext.ExecuteNonQuery()

        '  Dev model info table - ticket: 20160628035641
        cmdtext = New OleDb.OleDbCommand("delete * from devmodel_info", Connection)
        cmdtext.ExecuteNonQuery()

        '   Delete vlan commands - 20160222095834
        cmdtext = New OleDb.OleDbCommand("delete * from vlan_details_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vlan_details_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vlan_interfacedet_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vlan_interfacedet_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   PoE - Ticket: 20160301074016
        cmdtext = New OleDb.OleDbCommand("delete * from poe_intdetails_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from poe_intdetails_temp", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from poe_details_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from poe_details_temp", Connection)
        cmdtext.ExecuteNonQuery()

        '   STP
        cmdtext = New OleDb.OleDbCommand("delete * from stp_details_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from stp_details_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from stp_interfacedet_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from stp_interfacedet_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vstp_details_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vstp_details_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vstp_interfacedet_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from vstp_interfacedet_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   BGP - Ticket: 20160422094405
        cmdtext = New OleDb.OleDbCommand("delete * from BGP_details_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from BGP_details_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   BGP NEGMETRIC interface table
        cmdtext = New OleDb.OleDbCommand("delete * from BGP_negdetails_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from BGP_negdetails_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '  20160525035313 - Interface hold-time menu configs to apply in interface level
        cmdtext = New OleDb.OleDbCommand("delete * from interface_holdtime_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from interface_holdtime_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   MPLS table - Ticket: 20160603090945
        cmdtext = New OleDb.OleDbCommand("delete * from MPLS_det_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from MPLS_det_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   20160615021858 - ipv6 commands
        cmdtext = New OleDb.OleDbCommand("delete * from IPV6_Info_temp", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from IPV6_Info_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        '   ACL
        delete_acltableentries()
        delete_nattables()

    End Sub

    '   ticket: 20160209092823 & 20160211100347
    Private Sub delete_acltableentries()
        ' Empties both copies of the ACL rules and of the ACL in/out filter tables.
        Dim cmdtext As OleDb.OleDbCommand

        cmdtext = New OleDb.OleDbCommand("delete * from ACL_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from ACL_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from ACLfilterinout_pmt", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from ACLfilterinout_temp", Connection)
        cmdtext.ExecuteNonQuery()

    End Sub

    Private Sub delete_nattables()
        ' Empties the _temp and _pmt copies of the source NAT, source NAT pool, destination NAT
        ' pool, destination NAT and static NAT tables.
        Dim cmdtext As OleDb.OleDbCommand
        ' ticket: 20160317113524 & 20160414095138

        cmdtext = New OleDb.OleDbCommand("delete * from sourcenat_temp", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from sourcenat_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from sourcenatpool_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from sourcenatpool_temp", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from destnatpool_temp", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from destnatpool_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from destnat_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from destnat_pmt", Connection)
        cmdtext.ExecuteNonQuery()

        cmdtext = New OleDb.OleDbCommand("delete * from staticnat_temp", Connection)
        cmdtext.ExecuteNonQuery()
        cmdtext = New OleDb.OleDbCommand("delete * from staticnat_pmt", Connection)
        cmdtext.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Handles history recall on Up and Down by rewriting the last console line. All other keys
    ''' pass through here untouched, apart from Tab being marked handled.
    ''' </summary>
    Private Sub txtconsole_KeyDown(sender As Object, e As KeyEventArgs) Handles txtconsole.KeyDown
        Dim strarrowcmd As String
        ' Mono's RichTextBox inserts the Tab at key down; the Tab handling expects it after key press.
        If e.KeyCode = Keys.Tab Then e.Handled = True
        ' ReadOnly is cleared on every key, because procfor_keyascii8 sets it to block a Backspace
        ' at the prompt. Without this the box would stay locked after the first such Backspace.
        txtconsole.ReadOnly = False
        ' Ticket: 20160623104726
        If del_response = True Or ping_res_display = True Or telnet_res_display Then
            Return
        End If
        '   Condition for Displaying commands in cli window from start
        If InStr(txtconsole.Rtf, "\par") = 0 Then
            Return
        End If

        Dim strafterarrowcmds() As String
        ' A vbLf is appended before splitting so the current line is never the last element. For
        ' example, "...\nuser@sw1>show" splits into [..., "user@sw1>show", ""], and the element at
        ' UBound - 1 is the current line.
        strafterarrowcmds = Split(Trim(txtconsole.Text & vbLf), vbLf)

        '   Condition for Displaying Uparrow commands in cli window - ticket: 20150915083009
        '   The arrow cmds are displayed without options  - To fix this we need the command which is being typed inside the current mode         
        '   rtf is concatenating, so the command need to be splitted and taken the last part - ticket: 20160127100237
        Dim strargumentres As String

        ' Both branches take the segment before the last line end (the text is split: Mono's Rtf
        ' has no final "\par"). It is trimmed only when text follows that last line end.
        If strafterarrowcmds(UBound(strafterarrowcmds)) <> "" Then
            strargumentres = strafterarrowcmds(UBound(strafterarrowcmds) - 1)
            strargumentres = strargumentres.Trim()
        Else
            strargumentres = strafterarrowcmds(UBound(strafterarrowcmds) - 1)
        End If

        ' Up steps back through CmdHistory. from_down, when set, swallows one Up and clears
        ' itself, the same way from_up swallows the synthetic Down below.
        If e.KeyCode = Keys.Up And not_first_cmd = True Then
            If from_down = True Then
                from_down = False
                Return
            End If

            ' uparrow_cmd is kept at most one past the last entry. Example with history ["show
            ' vlans", "configure"] and uparrow_cmd 2: Up shows index 1 "configure", Up again shows
            ' 0 "show vlans", and a further Up goes to -1 and shows nothing.
            If uparrow_cmd > UBound(CmdHistory) Then
                uparrow_cmd = UBound(CmdHistory) + 1
            End If

            uparrow_cmd = uparrow_cmd - 1
            If uparrow_cmd >= 0 Then
                ' Everything except the last Len(strargumentres) characters is kept (from Text:
                ' Mono's SelectedText is empty once the text was rewritten), and the prompt and the
                ' recalled command are appended to it.
                strarrowcmd = Microsoft.VisualBasic.Left(txtconsole.Text, Len(txtconsole.Text) - Len(strargumentres))
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = strarrowcmd & cli_prompt & CmdHistory(uparrow_cmd)
            End If

            ' The Up key is not marked handled, so the box still moves the caret up a line. The
            ' queued Down and End return it to the end of the last line, and from_up makes the
            ' Down branch ignore that synthetic Down.
            SendKeys.Send("{DOWN}")
            SendKeys.Send("{END}")

            from_up = True

        ElseIf e.KeyCode = Keys.Down And not_first_cmd = True Then
            '   Condition for Displaying downarrow commands in cli window - ticket: 20160112104030

            If from_up = True Then
                from_up = False
                Return
            End If
            ' Continuing the example, after going to -1 a real Down clamps to 0 and then steps to
            ' 1, showing "configure". Another Down makes it 2, which is past UBound 1, so the line
            ' is left as it is.
            If uparrow_cmd < 0 Then
                uparrow_cmd = 0
            End If
            uparrow_cmd = uparrow_cmd + 1

            If uparrow_cmd <= UBound(CmdHistory) Then
                strarrowcmd = Microsoft.VisualBasic.Left(txtconsole.Text, Len(txtconsole.Text) - Len(strargumentres))
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = strarrowcmd & cli_prompt & CmdHistory(uparrow_cmd)
            End If
            SendKeys.Send("{END}")
        End If

    End Sub

    ''' <summary>
    ''' Dispatches typed characters by code: 13 Enter, 9 Tab, 32 space, 63 "?", 8 Backspace, and 3
    ''' Ctrl+C, which is acted on only while ping output is streaming. top_levelcmds is refilled on
    ''' every key press, so the array must have at least five slots. Two slots hold "run".
    ''' </summary>
    Private Sub txtconsole_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtconsole.KeyPress
        top_levelcmds(0) = "edit"
        top_levelcmds(1) = "set"
        top_levelcmds(2) = "top"
        top_levelcmds(3) = "run"
        top_levelcmds(4) = "run"

        ' Nothing is handled before the console has a line break, which matches the guard in
        ' txtconsole_KeyDown.
        If InStr(txtconsole.Rtf, "\par") = 0 Then
            Return
        End If

        Dim eAsciiChar As Integer
        eAsciiChar = Convert.ToInt32(e.KeyChar)

        If eAsciiChar = 13 And (ping_res_display = False And telnet_res_display = False) Then
            ' Mono's RichTextBox adds the newline after this event (Windows' at key down); it is
            ' put in here, as the line reading below expects, and the key's own newline is dropped.
            txtconsole.SelectedText = vbLf
            e.Handled = True
            ' procfor_keyascii13 reads the entered command from the line before the newline
            ' inserted here.
            procfor_keyascii13()

        ElseIf (eAsciiChar = 9 Or eAsciiChar = 32) And (ping_res_display = False And telnet_res_display = False) Then
            ' The same routine serves Tab and space. intkey decides whether the completion is
            ' added with or without a trailing space.
            procfor_keyascii9and32(eAsciiChar)
            ' A successful Tab completion queues a Backspace, which is processed after this append
            ' and removes this tab character again.
            If eAsciiChar = 9 Then txtconsole.AppendText(vbTab)

        ElseIf eAsciiChar = 63 And (ping_res_display = False And telnet_res_display = False) Then
            procfor_keyascii63()

        ElseIf eAsciiChar = 8 And not_bkspace = False And (ping_res_display = False And telnet_res_display = False) Then
            ' Backspaces typed by the user go through the prompt guard.
            procfor_keyascii8()
        ElseIf eAsciiChar = 8 And not_bkspace = True And (ping_res_display = False And telnet_res_display = False) Then
            ' A Backspace queued by this form's own code, which sets not_bkspace before sending
            ' it, is consumed here by clearing the flag instead of running the prompt guard.
            not_bkspace = False

        ElseIf eAsciiChar = 3 And ping_res_display = True Then
            procfor_keyascii3()
        End If

    End Sub


    '   Enter Code under this condition: ticket: 20160228110727 
    Private Sub procfor_keyascii9and32(ByVal intkey As Integer)
        ' Completes the last word of the current line on Tab or space. It strips the prompt, folds
        ' in the banner path in configuration mode, rewrites "... to x" forms, and then asks
        ' command_complete or the exit/quit/load rules for the completion. Only the characters the
        ' user has not typed yet are appended. An ambiguous result beeps and reprints the line
        ' with help.
        Dim strafterpath1() As String, strafterpath2() As String
        Dim strpathuparrow As String
        Dim i As Integer, cntstr As Integer
        Dim strpathhelp As String = "", strfirstpathhelp As String = ""
        Dim strtmphelp() As String, strhelpcomtext As String, strpromhlptext As String
        Dim strbanhelptext As String = ""
        Dim strafterhelpcmd() As String, strfirsthp As String
        Dim strcmdtomsghlp As String = "", strafterhlpcmdstr() As String

        '   20160603090943 - mpls commands
        Dim strbeforeto_arr() As String, strbeforeto As String
        Dim stragafterto_arr() As String, strafterto As String

        '   Rtf is taking multiple strings

        strafterpath1 = Split(txtconsole.Text & vbLf, vbLf)
        ' The vbLf appended before splitting makes the element at UBound - 1 the current line,
        ' whether or not the text already ends with a line break.
        strpathuparrow = strafterpath1(UBound(strafterpath1) - 1)
        strpathuparrow = strpathuparrow.Trim()

        ' in rtf, both edit and "cm>" is added. We need to take the command out

        If InStr(strpathuparrow, cli_prompt) <> 0 Then
            ' The prompt is assumed to start the line. For example, "user@sw1#set vl" with prompt
            ' "user@sw1#" leaves "set vl". A line without the prompt anywhere gives "", and the
            ' routine returns without completing.
            strfirstpathhelp = Strings.Right(strpathuparrow, Len(strpathuparrow) - Len(cli_prompt))
        Else
            strfirstpathhelp = ""
        End If
        strfirstpathhelp = Trim(strfirstpathhelp)

        ' Added for ticket: 20151110134528
        strfirstpathhelp = Trim_spaces(strfirstpathhelp)

        ' strpathhelp keeps the user's own words, without the banner merge. It is used later to
        ' find the partial word and to redisplay the line.
        strpathhelp = strfirstpathhelp

        '   if strfirstpathhelp is empty - do nothing
        If strfirstpathhelp = "" Then
            Return
        End If

        '   Adjusting the user given path with respective to the cmd_banner.

        strafterhelpcmd = Split(strfirstpathhelp, " ")

        strhelpcomtext = ""

        '   This adjust procedure will not hold good if the path is not correct.
        '   Check the user given path is in proper syntax - Ticket: 201601220613

        strafterhlpcmdstr = Split(strfirstpathhelp, " ")
        strfirsthp = ""
        If UBound(strafterhlpcmdstr) >= 0 Then
            strfirsthp = (strafterhlpcmdstr(0))
        End If
        ' Cmd_Fill_Level1 signals failure with the texts "Command Not Found" and "Ambigiuos
        ' Command" (spelled that way), and every check in this form compares against those exact
        ' strings.
        If (Cmd_Fill_Level1(strfirsthp) <> "Command Not Found" And Cmd_Fill_Level1(strfirsthp) <> "Ambigiuos Command") Then

            If UBound(strafterhlpcmdstr) >= 0 And cmd_banner <> "[edit]" Then
                If prompt = "#" Then
                    ' The first and last characters of the banner are dropped and then its first
                    ' word. For example, "[edit interfaces ge-0/0/0]" gives "interfaces ge-0/0/0",
                    ' and typed "set unit" becomes "set interfaces ge-0/0/0 unit". cmd_banner
                    ' needs at least two characters here.
                    strpromhlptext = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
                    strpromhlptext = Strings.Right(strpromhlptext, Len(strpromhlptext) - 1)
                    strtmphelp = Split(strpromhlptext)
                    If UBound(strtmphelp) > 0 Then
                        strbanhelptext = strtmphelp(1)
                        For i = 2 To UBound(strtmphelp)
                            strbanhelptext = strbanhelptext & " " & strtmphelp(i)
                        Next
                    End If

                    If UBound(strafterhelpcmd) >= 0 Then
                        If strbanhelptext <> "" Then
                            strfirstpathhelp = strbanhelptext
                            For i = 1 To UBound(strafterhelpcmd)
                                strfirstpathhelp = strfirstpathhelp & " " & strafterhelpcmd(i)
                            Next
                        Else
                            strfirstpathhelp = strafterhelpcmd(1)
                            For i = 2 To UBound(strafterhelpcmd)
                                strfirstpathhelp = strfirstpathhelp & " " & strafterhelpcmd(i)
                            Next

                        End If
                    End If
                    ' The first typed word goes back in front of the merged path, so the
                    ' completion routines always see a full path starting at a top-level command.
                    strfirstpathhelp = strafterhelpcmd(0) & " " & strfirstpathhelp

                End If
            End If

            '   --------------------- Above code - 20151110134528


            ' 20160425162918
            If InStr(strfirstpathhelp & " ", " to ") <> 0 Then
                ' When the path holds the word "to" and its second word is not "security", a
                ' single word after "to" is joined to the words before "to" minus the last two.
                ' For example, "set a b c to d" becomes "set a d".
                strafterpath2 = Split(strfirstpathhelp, " ")
                If strafterpath2(1) <> "security" Then

                    strafterhelpcmd = Split(strfirstpathhelp & " ", " to ")
                    strbeforeto = strafterhelpcmd(0)
                    strbeforeto = Trim(strbeforeto)
                    strbeforeto_arr = Split(strbeforeto, " ")

                    strafterto = strafterhelpcmd(1)
                    strafterto = Trim(strafterto)
                    stragafterto_arr = Split(strafterto, " ")
                    If UBound(stragafterto_arr) = 0 Then
                        For i = UBound(strbeforeto_arr) - 2 To 0 Step -1
                            strafterto = strbeforeto_arr(i) & " " & strafterto
                        Next
                        strfirstpathhelp = strafterto
                    End If
                End If
            End If

            ' strcmdtomsghlp is the last piece of strafterhelpcmd, which after a "to" rewrite is
            ' the text after "to". It is compared with the completion below so that nothing is
            ' appended when the word is already complete.
            strcmdtomsghlp = strafterhelpcmd(UBound(strafterhelpcmd))

            ' --------------------- Ticket: 20160425162918
            '   Single command is not showing correct option in case of 'to'

            If prompt = "#" Then
                ' mode is derived from the prompt again here, because the completion routines read
                ' mode rather than prompt.
                mode = "cm"
            Else
                mode = "om"
            End If

            ' modified for ticket: 20160425162918
            Dim blntopcmd As Boolean
            blntopcmd = False

            cntstr = UBound(top_levelcmds)

            ' The top-level match ignores case (vbTextCompare), so "SET" counts as "set".
            For i = 0 To cntstr
                If StrComp(strafterhelpcmd(0), top_levelcmds(i), vbTextCompare) = 0 Then
                    blntopcmd = True
                    Exit For
                End If
            Next

            ' command_complete runs for top-level commands, for any operational-prompt line, and
            ' for a single word. exit, quit and load followed by exactly one word use the fixed
            ' prefix rules. Everything else in configuration mode is reported as not found.
            If strhelpcomtext = "" And (blntopcmd = True Or prompt <> "#" Or UBound(strafterhelpcmd) = 0) Then
                strhelpcomtext = command_complete(strfirstpathhelp, strpathhelp)
            ElseIf (strafterhelpcmd(0) = "exit" Or strafterhelpcmd(0) = "quit" Or strafterhelpcmd(0) = "load") And (UBound(strafterhelpcmd) = 1) Then
                ' InStr(full, typed) = 1 means the typed word is a prefix of the full one. For
                ' example, "conf" completes to "configuration-mode" and "ov" to "override".
                If InStr("configuration-mode", strafterhelpcmd(1)) = 1 Then
                    strhelpcomtext = "configuration-mode"
                ElseIf InStr("override", strafterhelpcmd(1)) = 1 Then
                    strhelpcomtext = "override"
                Else
                    strhelpcomtext = "Command Not Found"
                End If
            Else
                strhelpcomtext = "Command Not Found"
            End If
        Else
            If cmd_status = "" Then
                If strhelpcomtext = "" Then
                    ' When the first word is unknown or ambiguous, its own Cmd_Fill_Level1 result
                    ' becomes the answer, but only while no other status is pending.
                    strhelpcomtext = Cmd_Fill_Level1(strfirsthp)
                End If
            End If
        End If

        ' Only the missing suffix is appended. For example, a typed last word "sh" with completion
        ' "show" gives Right("show", 4 - 2) = "ow".
        If intkey = 9 Then
            If strhelpcomtext <> "Command Not Found" And strhelpcomtext <> "Ambigiuos Command" And strhelpcomtext <> "Identifier" And strcmdtomsghlp <> strhelpcomtext Then
                strafterpath2 = Split(strpathhelp, " ")
                strcmdtomsghlp = strafterpath2(UBound(strafterpath2))
                If Len(strcmdtomsghlp) <= Len(strhelpcomtext) Then
                    strhelpcomtext = Strings.Right(strhelpcomtext, Len(strhelpcomtext) - Len(strcmdtomsghlp))
                End If
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = txtconsole.Text & strhelpcomtext
                '20160330101021 - ticket
                not_bkspace = True
                ' not_bkspace makes txtconsole_KeyPress swallow this Backspace instead of running
                ' the prompt guard. The End keeps the caret after the completed text.
                SendKeys.Send("{BACKSPACE}")
                SendKeys.Send("{END}")

            End If

        ElseIf intkey = 32 Then
            ' Space follows the same suffix rule as Tab but also needs a non-empty completion, and
            ' it adds a trailing space.
            If strhelpcomtext <> "Command Not Found" And strhelpcomtext <> "Ambigiuos Command" And strhelpcomtext <> "Identifier" And strcmdtomsghlp <> strhelpcomtext And strhelpcomtext <> "" Then
                strafterpath2 = Split(strpathhelp, " ")
                strcmdtomsghlp = strafterpath2(UBound(strafterpath2))
                If Len(strcmdtomsghlp) <= Len(strhelpcomtext) Then
                    strhelpcomtext = Strings.Right(strhelpcomtext, Len(strhelpcomtext) - Len(strcmdtomsghlp))
                End If
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                txtconsole.SelectedText = txtconsole.Text & strhelpcomtext & " "
            End If
        End If

        ' An ambiguous word beeps 500 times and then reprints the line under a help block built by
        ' Help_CmdMiddle. The typed path goes back after the prompt so the user can keep editing
        ' it.
        If strhelpcomtext = "Ambigiuos Command" Then
            For i = 1 To 500
                Beep()
            Next
            cmd_status = ""
            Help_CmdMiddle(strfirstpathhelp, strpathhelp)
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                ' cmd_status is cleared before Help_CmdMiddle, so only the text it leaves there is
                ' printed after the message. It is cleared again afterwards so the next display
                ' does not repeat it.
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & vbCrLf & "Ambigiuos Command" & cmd_status & vbCrLf & cli_prompt & strpathhelp
            Else
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & vbCrLf & "Ambigiuos Command" & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt & strpathhelp
            End If
            '20160330101021 - ticket
            not_bkspace = True
            SendKeys.Send("{BACKSPACE}")
            SendKeys.Send("{END}")

            cmd_status = ""
        End If
    End Sub

    ''' <summary>
    ''' Locks the box when the current line is no longer than the prompt, so the Backspace that
    ''' follows this event cannot delete prompt characters. The next KeyDown unlocks it.
    ''' </summary>
    Private Sub procfor_keyascii8()
        '   condition for backspace key before prompt
        Dim strlast() As String, strline As String
        strlast = Split(txtconsole.Text & vbLf, vbLf)

        If strlast(UBound(strlast)) <> "" Then
            strline = strlast(UBound(strlast) - 1)
        Else
            strline = strlast(UBound(strlast) - 1)
        End If

        ' Example: with prompt "user@sw1>" (9 characters), the line "user@sw1>" is locked, while
        ' "user@sw1>s" (10 characters) may lose its last character.
        If Len(strline) <= Len(cli_prompt) Then
            txtconsole.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+C during ping output stops the timer, drops the pending reply and destination, and
    ''' prints a fresh prompt on a new line.
    ''' </summary>
    Private Sub procfor_keyascii3()
        tmrPingDisplay.Enabled = False
        ping_res_display = False
        cmd_status = ""
        DestinationIp = ""
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
    End Sub

    ''' <summary>
    ''' Runs the command on the line just entered. It records the command in history, then sends it
    ''' to the configuration checks when the prompt is "#". At the "&gt;" prompt it handles quit and
    ''' configure itself. Finally it prints cmd_status and the next prompt.
    ''' </summary>
    Private Sub procfor_keyascii13()
        Dim struseraftercmd() As String
        Dim stress As String = ""
        Dim cmdto_exitfrom As OleDb.OleDbCommand
        Dim j As Integer


        consolertftext = txtconsole.Rtf
        ' txtconsole_KeyPress has already put a vbLf at the caret, and another is appended before
        ' the split. For example, "...\nuser@sw1>show\n" + "\n" splits into [..., "user@sw1>show",
        ' "", ""], so the entered line is at UBound - 2.
        struseraftercmd = Split(Trim(txtconsole.Text & vbLf), vbLf)

        Dim strfortm As String
        strfortm = struseraftercmd(UBound(struseraftercmd) - 2)

        strfortm = Trim_spaces(strfortm)

        ' While a delete confirmation is pending, the line is read as the yes/no answer instead of
        ' a new command.
        If Not del_response Then
            stress = condfor_delresponsefalse(strfortm)
        Else
            stress = condfor_delresponsetrue(strfortm)
        End If

        ' Empty results are not stored, so pressing Enter on a bare prompt leaves history and the
        ' recall position unchanged.
        If stress <> "" Then
            condfor_commandtyped1(stress)
        End If

        '   If prompt is hash try to execute commands in edit mode
        If prompt = "#" Then
            condfor_promptis_hash(stress)
        Else
            '   This is needed for telnet session in any edit path. Bcz I am not able to 
            '   trac the prompt
            mode = "om"
            '   ticket: 20160125050601
            If stress <> "" Then
                ' statementpath_check fills commands. The words are joined up to the first empty
                ' slot, so stress becomes the normalized command.
                If statementpath_check(stress) Then
                    stress = commands(0)
                    For j = 1 To UBound(commands)
                        If commands(j) = "" Then
                            Exit For
                        Else
                            stress = stress & " " & commands(j)
                        End If
                    Next
                    stress = Trim(stress)
                    ' In a telnet session, quit returns to the device the session started from,
                    ' restores the ">" prompt and removes that device's login row. Outside a
                    ' session, quit replaces the whole console with a bare prompt.
                    If stress = "quit" Then
                        If telnet_session = True Then
                            telnet_session = False
                            user_device = tel_from_use_dev
                            system_device = tel_from_sys_dev
                            '   text to restore the user_host
                            user_host = "user@" & user_device
                            prompt = ">"
                            cli_prompt = user_host & prompt
                            cmd_status = "Connection closed."
                            cmdto_exitfrom = New OleDb.OleDbCommand("delete from userlogin_info where user_name=?", Connection)
                            cmdto_exitfrom.Parameters.AddWithValue("@user_name", If(tel_from_sys_dev, ""))
                            cmdto_exitfrom.ExecuteNonQuery()
                        Else
                            ' A Backspace sent before the End took the prompt's ">" on Mono.
                            txtconsole.Text = cli_prompt
                            SendKeys.Send("{END}")
                            Return
                        End If
                    ElseIf StrComp(stress, "configure", vbTextCompare) = 0 And prompt = ">" Then
                        '   ticket: 20170502122920 - condition to enter into configuration mode
                        prompt = "#"
                        cli_prompt = user_host & prompt
                        mode = "cm"
                        cmd_status = "Entering into Configuration Mode"
                        cmd_banner = "[edit]"
                        txtconsole.SelectionStart = 0
                        txtconsole.SelectionLength = Len(txtconsole.Text)
                        txtconsole.SelectedText = txtconsole.Text & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                        cmd_status = ""
                        '20160330101021 - ticket
                        not_bkspace = True
                        SendKeys.Send("{END}")
                        ' The configure branch prints its own output, so it returns before
                        ' proctodisp_resintextbox, which would otherwise print the prompt a second
                        ' time.
                        Return
                    End If
                End If
            End If
        End If
        ' Every other path ends here, so the status, banner and prompt are printed once per Enter.
        proctodisp_resintextbox(stress)
    End Sub

    ''' <summary>
    ''' Adds the command and its time to the parallel history arrays and puts uparrow_cmd one past
    ''' the newest entry. For example, after a third command UBound is 2 and uparrow_cmd is 3, so
    ''' the next Up shows index 2.
    ''' </summary>
    Private Sub condfor_commandtyped1(ByVal command_typed As String)
        'time each command is typed
        If not_first_cmd = False Then
            ReDim cmdhis_time(0)
            cmdhis_time(0) = DateTime.Now

            ReDim CmdHistory(0)
            CmdHistory(0) = command_typed
            uparrow_cmd = 1
            not_first_cmd = True
        Else
            ReDim Preserve cmdhis_time(UBound(cmdhis_time) + 1)
            cmdhis_time(UBound(cmdhis_time)) = DateTime.Now

            ReDim Preserve CmdHistory(UBound(CmdHistory) + 1)
            CmdHistory(UBound(CmdHistory)) = command_typed
            uparrow_cmd = UBound(CmdHistory) + 1
        End If

    End Sub

    ''' <summary>
    ''' Prints the result of the command. When ping or telnet output is pending, it starts
    ''' tmrPingDisplay, which streams the rest, and prints the current status with no prompt.
    ''' </summary>
    Private Sub proctodisp_resintextbox(ByVal command_typed)

        If ping_res_display = False And telnet_res_display = False Then
            condfor_pingandtelnetdisplay_false(command_typed)
        Else
            tmrPingDisplay.Enabled = True
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            txtconsole.SelectedText = txtconsole.Text & cmd_status
            '20160330101021 - ticket 
            SendKeys.Send("{END}")
        End If
    End Sub


    ''' <summary>
    ''' Chooses the output layout. "delete" prints only the status and sets del_response, so the
    ''' next Enter is read as the answer. "yes" or "no" with a banner prints the banner and prompt.
    ''' Any other status is printed with the banner and prompt and then cleared. With no status,
    ''' only the banner and prompt are printed.
    ''' </summary>
    Private Sub condfor_pingandtelnetdisplay_false(ByVal command_typed As String)
        ' ADDED FOR TIcket: 201511041337582
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        If cmd_status <> "" Then
            If cmd_banner = "" Then
                If command_typed = "delete" Then
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
                    '   For Ticket 20160623101558 and 20160928064525
                    del_response = True
                Else
                    ' Without a banner, the status starts on a new line and the prompt follows it
                    ' on its own line.
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cli_prompt
                End If
            Else
                If command_typed = "delete" Then
                    del_response = True
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
                ElseIf command_typed = "yes" Or command_typed = "no" Then
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                Else
                    '   condition for Ambigous command in command mode  - Ticket: 20160929101648
                    txtconsole.SelectedText = txtconsole.Text & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt
                End If
            End If
            cmd_status = ""
        Else
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & cli_prompt
            Else
                txtconsole.SelectedText = txtconsole.Text & cmd_banner & vbCrLf & cli_prompt
            End If
        End If
        '20160330101021 - ticket
        not_bkspace = True
        SendKeys.Send("{END}")

    End Sub

    '   Enter Code under this condition: ticket: 20160203111347 
    Private Sub procfor_keyascii63()
        ' Shows "?" help for the current line. A pending delete confirmation lists yes/no.
        ' Otherwise the line is normalized as in procfor_keyascii9and32 and, depending on whether
        ' it ends in a space, either next-word or partial-word help is asked for. Fixed fallback
        ' texts are used when the helpers leave cmd_status empty. The line is then reprinted under
        ' the help, and the "?" is removed with a Backspace.
        Dim strafterq() As String, strline As String, strseppath As String
        Dim intmidspce As Integer, lenbefq As Integer, lenaftq As Integer
        Dim strprompthquesfirst As String, strpromhlptext As String, strhelpcomtext1 As String
        Dim strtmphelp() As String, strcmdtypedfromhelp As String, strhelpcomtext As String = ""
        Dim blnsplonce As Boolean, blnfrmmidmssg As Boolean
        Dim strbeforeto_arr() As String, strbeforeto As String
        Dim stragafterto_arr() As String, strafterto As String
        Dim i As Integer

        If del_response = True Then
            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "no       Don't delete everything under this level" & vbCrLf & "yes      Delete everything under this level" & vbCrLf & "Delete everything under this level? [yes, no] (no)"
            txtconsole.SelectionStart = 0
            txtconsole.SelectionLength = Len(txtconsole.Text)
            If cmd_banner = "" Then
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
            Else
                txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status
            End If
        Else

            'condition to check command space question mark

            strafterq = Split(txtconsole.Text & vbLf, vbLf)


            ' The current line is the element at UBound - 1, as in the Tab handler.
            strline = strafterq(UBound(strafterq) - 1)

            If InStr(strline, cli_prompt) <> 0 Then
                ' Cutting from the prompt's position drops any text before it on the line.
                intmidspce = InStr(strline, cli_prompt)
                strline = Mid(strline, intmidspce)
                strprompthquesfirst = Strings.Right(strline, Len(strline) - Len(cli_prompt))
            Else
                strprompthquesfirst = ""
            End If

            ' lenaftq is the position of the last space and lenbefq the line length, both taken
            ' before trimming. They are equal only when the line ends in a space. For example,
            ' "set " gives 4 and 4 (next-word help), while "set vl" gives 4 and 6 (help for a
            ' partial word).
            lenaftq = InStrRev(strprompthquesfirst, " ")
            lenbefq = Len(strprompthquesfirst)
            strprompthquesfirst = Trim_spaces(strprompthquesfirst)
            strprompthquesfirst = LTrim(strprompthquesfirst)
            ' ticket: 20160928064525
            strseppath = strprompthquesfirst
            '  end of ticket: 20160928064525



            cmd_typed_split = Split(strprompthquesfirst, " ")
            'Ticket:20160920050801
            strhelpcomtext1 = ""
            '   Ticket:20160920050801 - For some cases cmd_typed_split returning single value 
            '   in that V/s prompt returning error. So added condition to check the value is empty
            If UBound(cmd_typed_split) >= 0 Then
                strhelpcomtext1 = cmd_typed_split(0)
            End If


            ' VB's And binds tighter than Or, so the test reads (first word known and not
            ' ambiguous) Or (only one word), which lets a single unknown word reach the helpers
            ' too.
            If Cmd_Fill_Level1(strhelpcomtext1) <> "Command Not Found" And Cmd_Fill_Level1(strhelpcomtext1) <> "Ambigiuos Command" Or (UBound(cmd_typed_split) = 0) Then

                strhelpcomtext1 = Cmd_Fill_Level1(strhelpcomtext1)
                cmd_typed_split(0) = strhelpcomtext1

                '   Enhancing the code to take care of cmd_banner
                '   Adjusting the user given path with respective to the cmd_banner.
                '   This adjust procedure will not hold good if the path is not correct.
                '   Check the user given path is in proper syntax - Ticket: 20160122061325

                If UBound(cmd_typed_split) >= 0 And cmd_banner <> "[edit]" And strprompthquesfirst <> "" Then
                    ' Same banner merge as the Tab handler. For example, banner "[edit
                    ' interfaces]" with typed "set ge-0/0/0" gives "set interfaces ge-0/0/0".
                    If prompt = "#" Then
                        strpromhlptext = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
                        strpromhlptext = Strings.Right(strpromhlptext, Len(strpromhlptext) - 1)
                        strtmphelp = Split(strpromhlptext)
                        If UBound(strtmphelp) > 0 Then
                            strhelpcomtext = strtmphelp(1)
                            For i = 2 To UBound(strtmphelp)
                                strhelpcomtext = strhelpcomtext & " " & strtmphelp(i)
                            Next
                        End If

                        If UBound(cmd_typed_split) >= 0 Then
                            If strhelpcomtext <> "" Then
                                strprompthquesfirst = strhelpcomtext
                                For i = 1 To UBound(cmd_typed_split)
                                    strprompthquesfirst = strprompthquesfirst & " " & cmd_typed_split(i)
                                Next
                            Else
                                strprompthquesfirst = cmd_typed_split(1)
                                For i = 2 To UBound(cmd_typed_split)
                                    strprompthquesfirst = strprompthquesfirst & " " & cmd_typed_split(i)
                                Next
                            End If
                        End If

                        strprompthquesfirst = cmd_typed_split(0) & " " & strprompthquesfirst
                        strcmdtypedfromhelp = cmd_typed_split(UBound(cmd_typed_split))


                    End If
                End If

                ' 20160425162918
                If InStr(strprompthquesfirst & " ", " to ") <> 0 Then
                    ' A non-empty part after "to" is handled as in the Tab handler. A line ending
                    ' in "to" drops "to" and the two words before it, so "set a b c to" becomes
                    ' "set a" and later shows "to" as the completion.
                    strafterq = Split(strprompthquesfirst, " ")
                    If strafterq(1) <> "security" Then
                        cmd_typed_split = Split(strprompthquesfirst & " ", " to ")
                        strbeforeto = cmd_typed_split(0)
                        strbeforeto = Trim(strbeforeto)
                        strbeforeto_arr = Split(strbeforeto, " ")
                        strafterto = cmd_typed_split(1)
                        strafterto = Trim(strafterto)
                        stragafterto_arr = Split(strafterto, " ")
                        If strafterto <> "" Then
                            For i = UBound(strbeforeto_arr) - 2 To 0 Step -1
                                strafterto = strbeforeto_arr(i) & " " & strafterto
                            Next
                            strprompthquesfirst = strafterto
                        Else
                            'ticket: 20160929105629 - removed " to " from the help text
                            blnsplonce = True
                            strafterto = strbeforeto_arr(0)
                            For i = 1 To UBound(strbeforeto_arr) - 2
                                strafterto = strafterto & " " & strbeforeto_arr(i)
                            Next
                            strprompthquesfirst = strafterto
                            'end of ticket: 20160929105629 
                        End If
                    End If
                End If
                ' -------- End of ticket: 20160425162918 ---------------- 

                'ticket:20160920050801

                If strprompthquesfirst = "" Then
                    ' An empty line lists the commands available at the prompt.
                    Help_CmdLinePrompt()

                ElseIf lenaftq = lenbefq Then
                    '   consider only the commands and do not consider the arguments
                    '   Ticket:20160813143624 comparing only the first argument
                    If cmd_typed_split(0) = "edit" Or cmd_typed_split(0) = "set" Or cmd_typed_split(0) = "top" Or cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Or prompt <> "#" Then
                        '    ticket: 20170427084249

                        help_CmdComplete(strprompthquesfirst, strseppath)

                    ElseIf cmd_typed_split(0) = "run" And UBound(cmd_typed_split) = 0 Then
                        mode = "om"
                        Help_CmdLinePrompt()
                        mode = "cm"
                    ElseIf cmd_typed_split(0) = "run" Then
                        mode = "om"
                        ' Only the first "run", matched without regard to case, is removed, so
                        ' "run show version" is looked up as "show version".
                        strprompthquesfirst = Replace(strprompthquesfirst, "run", "", 1, 1, vbTextCompare)
                        '  ticket: 20160308074656
                        strprompthquesfirst = LTrim(strprompthquesfirst)

                        help_CmdComplete(strprompthquesfirst, strseppath)

                        mode = "cm"
                    End If

                    ' A space goes back on the line to be shown, so the reprinted line keeps the
                    ' trailing space the user typed.
                    strprompthquesfirst = strseppath
                    strseppath = strseppath & " "

                Else
                    '   consider only the commands and do not consider the arguments
                    blnfrmmidmssg = True
                    ' Without a trailing space the last word is partial, so Help_CmdMiddle lists
                    ' what it could complete to. blnfrmmidmssg records this path for the "to" rule
                    ' below.
                    If cmd_typed_split(0) = "edit" Or cmd_typed_split(0) = "set" Or cmd_typed_split(0) = "top" Or cmd_typed_split(0) = "rename" Or cmd_typed_split(0) = "annotate" Or prompt <> "#" Or UBound(cmd_typed_split) = 0 Then
                        Help_CmdMiddle(strprompthquesfirst, strseppath)
                    ElseIf cmd_typed_split(0) = "run" And UBound(cmd_typed_split) = 0 Then
                        mode = "om"
                        Help_CmdLinePrompt()
                        mode = "cm"
                    ElseIf cmd_typed_split(0) = "run" Then
                        mode = "om"
                        strprompthquesfirst = Replace(strprompthquesfirst, "run", "", 1, 1, vbTextCompare)
                        '  ticket: 20160308074656
                        strprompthquesfirst = LTrim(strprompthquesfirst)

                        help_CmdComplete(strprompthquesfirst, strseppath)

                        mode = "cm"
                    End If
                End If

                ' Fallback texts when the helpers found nothing. exit or quit alone suggest
                ' "configuration-mode", load alone suggests "override", and commands that take no
                ' argument suggest "<Carriage Return>". A prefix of "save" on its own suggests
                ' "<File Name>".
                If cmd_status = "" Then
                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "Commands Not Available"

                    If (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit") And UBound(cmd_typed_split) = 0 Then
                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "configuration-mode"
                        '  ticket: 20160823070111
                    ElseIf cmd_typed_split(0) = "load" And UBound(cmd_typed_split) = 0 Then
                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "override"
                        '   ticket: 20160823070111
                    ElseIf UBound(cmd_typed_split) >= 0 Then
                        If cmd_typed_split(0) = "commit" Or cmd_typed_split(0) = "delete" Or cmd_typed_split(0) = "rollback" Or cmd_typed_split(0) = "show" Or cmd_typed_split(0) = "up" Or (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit") Then
                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                        ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 0 Then
                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                        ElseIf UBound(cmd_typed_split) > 0 Then
                            ' Precedence again: a second word that is a prefix of
                            ' "configuration-mode" always gives "<Carriage Return>", while
                            ' "override" needs three words. For example, "load override f" gives
                            ' "<Carriage Return>" and "load override" gives "<File Name>".
                            If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 2 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                            ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                            ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                            End If
                        End If
                    End If
                End If

                ' A line ending in "to" answered through partial-word help shows the single
                ' completion "to" in place of any other text.
                If blnsplonce = True And blnfrmmidmssg = True Then
                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "to"
                    blnsplonce = False
                    blnfrmmidmssg = False
                End If

                ' The help block is printed under the typed line, then the banner if one is set,
                ' then the prompt with the typed path, so the user can keep typing.
                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                If cmd_banner = "" Then
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cli_prompt & strseppath
                Else
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt & strseppath
                End If
                '20160330101021 - ticket 
            Else
                ' This condition is when the path itself ia not available. e.g ? on the line itself
                If strprompthquesfirst = "" Then
                    ' This branch handles a first word that is unknown or ambiguous on a line of
                    ' more than one word. It uses the same fallback texts but no helpers except
                    ' the empty-line prompt help.
                    Help_CmdLinePrompt()
                ElseIf cmd_status = "" Then
                    If lenaftq = lenbefq Then
                        strseppath = strseppath & " "
                    End If

                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "Commands Not Available"

                    If (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit") And UBound(cmd_typed_split) = 0 Then
                        cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "configuration-mode"
                    ElseIf UBound(cmd_typed_split) >= 0 Then
                        If cmd_typed_split(0) = "commit" Or cmd_typed_split(0) = "delete" Or cmd_typed_split(0) = "rollback" Or cmd_typed_split(0) = "show" Or cmd_typed_split(0) = "up" Or (cmd_typed_split(0) = "exit" Or cmd_typed_split(0) = "quit") Then
                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                        ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 0 Then
                            cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                        ElseIf UBound(cmd_typed_split) > 0 Then
                            If InStr("configuration-mode", cmd_typed_split(1)) = 1 Or InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 2 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                            ElseIf InStr("override", cmd_typed_split(1)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<File Name>"
                            ElseIf InStr("save", cmd_typed_split(0)) = 1 And UBound(cmd_typed_split) = 1 Then
                                cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "<Carriage Return>"
                            End If
                        End If
                    End If
                End If

                If blnsplonce = True And blnfrmmidmssg = True Then
                    cmd_status = vbCrLf & "Possible completions:" & vbCrLf & "to"
                    blnsplonce = False
                    blnfrmmidmssg = False
                End If

                txtconsole.SelectionStart = 0
                txtconsole.SelectionLength = Len(txtconsole.Text)
                If cmd_banner = "" Then
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cli_prompt & strseppath
                Else
                    txtconsole.SelectedText = txtconsole.Text & vbCrLf & cmd_status & vbCrLf & cmd_banner & vbCrLf & cli_prompt & strseppath
                End If
            End If
        End If
        cmd_status = ""

        '20160330101021 - ticket 
        not_bkspace = True
        ' The "?" character is inserted after this handler returns. The queued Backspace removes
        ' it, and not_bkspace keeps the prompt guard from acting on that Backspace.
        SendKeys.Send("{BACKSPACE}")
    End Sub

    ''' <summary>
    ''' Picks the device under a click. With gblnopenexp False it tests the Panel rows of
    ''' netdgm_devcoord; otherwise it tests the hostnames rows with a fixed box. The first hit wins
    ''' and goes to procto_seldev_andexit.
    ''' </summary>
    Private Sub picnetdgm_MouseDown(sender As Object, e As MouseEventArgs) Handles NetworkDiagramPicture.MouseDown
        Dim mousex, mousey As Single
        Dim strsysdev As String
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        mousex = e.X
        mousey = e.Y

        If Not gblnopenexp Then
            cmdtext = New OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", Connection)
            olecomdread = cmdtext.ExecuteReader
            Dim locX, locY, sizeX, sizeY As Single, i As Integer
            While olecomdread.Read
                locX = olecomdread("CtlLeft")
                locY = olecomdread("CtlTop")
                sizeY = olecomdread("CtlHeight")
                sizeX = olecomdread("CtlWidth")
                ' Bounds are inclusive on both sides. For example, a panel with left 100, top 40,
                ' width 60 and height 30 accepts x from 100 to 160 and y from 40 to 70.
                If mousex >= locX And mousex <= locX + sizeX Then
                    If mousey >= locY And mousey <= locY + sizeY Then
                        '   ticket: 20160311114334
                        strsysdev = olecomdread(6)
                        ' The device name from column 6 is passed through the map from column 0 to
                        ' column 1. A name not found in the map is passed on unchanged.
                        For i = 0 To UBound(user_System_devices_map)
                            If user_System_devices_map(i, 0) = strsysdev Then
                                strsysdev = user_System_devices_map(i, 1)
                                Exit For
                            End If
                        Next
                        procto_seldev_andexit(strsysdev)
                        Exit While
                    End If
                End If
                ' Rows that miss reset the cursor to the default, which keeps the arrow cursor
                ' after the MouseMove hand while the click is tested.
                NetworkDiagramPicture.Cursor = Cursors.Default
            End While
            olecomdread.Close()
        Else
            check_thecoordinatesin_hostnamestable(mousex, mousey)
        End If

    End Sub

    '   Introducing LABDemoGUI and using gblnopenexp current values and reading values from hostnames table - ticket: 20160323073938
    Private Sub check_thecoordinatesin_hostnamestable(ByVal clickx As Single, ByVal clicky As Single)
        ' Hit-tests hostnames rows, using columns 2 and 3 as the top-left corner and a fixed 50 by
        ' 50 box. For example, a corner at (200, 80) accepts clicks from 200 to 250 and from 80 to
        ' 130. Column 1 holds the device name.
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        cmdtext = New OleDb.OleDbCommand("select * from hostnames", Connection)
        olecomdread = cmdtext.ExecuteReader
        Dim locX, locY, sizeX, sizeY As Single, i As Integer
        Dim strsysdev As String
        While olecomdread.Read

            locX = olecomdread(2)
            locY = olecomdread(3)
            sizeX = 50
            sizeY = 50

            If clickx >= locX And clickx <= locX + sizeX Then
                If clicky >= locY And clicky <= locY + sizeY Then
                    strsysdev = olecomdread(1)
                    For i = 0 To UBound(user_System_devices_map)
                        If user_System_devices_map(i, 0) = strsysdev Then
                            strsysdev = user_System_devices_map(i, 1)
                            Exit For
                        End If
                    Next
                    procto_seldev_andexit(strsysdev)
                    Exit While
                End If
            End If

        End While

        olecomdread.Close()

    End Sub

    ''' <summary>
    ''' Makes sel_dev the active device. It loads the device's index and category, finds the
    ''' matching system_device through a reverse map lookup, resets the console to the operational
    ''' prompt with no banner and no telnet session, and prints the new prompt.
    ''' </summary>
    Private Sub procto_seldev_andexit(ByVal sel_dev As String)
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        Dim i As Integer
        user_device = sel_dev
        cmdtext = New OleDb.OleDbCommand("select * from Device where Device_Name = ?", Connection)
        cmdtext.Parameters.AddWithValue("@Device_Name", If(user_device, ""))
        olecomdread = cmdtext.ExecuteReader
        If olecomdread.HasRows Then
            olecomdread.Read()
            ' If no Device row matches, dev_used_ind and device_cat keep the previous device's
            ' values.
            dev_used_ind = olecomdread(0)
            device_cat = olecomdread(1)
        End If
        olecomdread.Close()

        'selecting sysdevice based on useruserdevice

        For i = 0 To UBound(user_System_devices_map)
            ' The search matches column 1 and returns column 0. If nothing matches, system_device
            ' is left as before, and the answer grading on close still uses it.
            If user_System_devices_map(i, 1) = user_device Then
                system_device = user_System_devices_map(i, 0)
                Exit For
            End If
        Next


        'text to restore the user_host
        user_host = "user@" & user_device
        prompt = ">"
        mode = "om"
        cmd_banner = ""
        telnet_session = False
        '   Restoring the user prompt
        cli_prompt = user_host & prompt
        ' The new prompt goes on its own line after the existing text, and the focus returns to
        ' the console so typing can continue at once.
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        txtconsole.SelectedText = txtconsole.Text & vbCrLf & cli_prompt
        txtconsole.Focus()
    End Sub

    ''' <summary>
    ''' Caches the hand cursor so it is created once and reused on every hover.
    ''' </summary>
    Private handcursor As Cursor

    ''' <summary>
    ''' Builds the cursor from the embedded Hand resource bytes on first use and returns the same
    ''' instance afterwards.
    ''' </summary>
    Private Function gethandcursor() As Cursor
        If handcursor Is Nothing Then
            Using ms As New System.IO.MemoryStream(My.Resources.Hand)
                handcursor = New Cursor(ms)
            End Using
        End If
        Return handcursor
    End Function

    '   changing the cursor on the devices icon alone in network diagram - ticket: 20150901122545
    Private Sub picnetdgm_MouseMove(sender As Object, e As MouseEventArgs) Handles NetworkDiagramPicture.MouseMove
        ' Shows the hand cursor while the pointer is over a device area, using the same regions as
        ' picnetdgm_MouseDown. The coordinate query runs again on every mouse move.
        Dim mousex, mousey As Single
        mousex = e.X
        mousey = e.Y

        If Not gblnopenexp Then
            Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
            cmdtext = New OleDb.OleDbCommand("select * from netdgm_devcoord where CtlType='Panel'", Connection)
            olecomdread = cmdtext.ExecuteReader
            Dim locX, locY, sizeX, sizeY As Single
            While olecomdread.Read

                locX = olecomdread("CtlLeft")
                locY = olecomdread("CtlTop")
                sizeY = olecomdread("CtlHeight")
                sizeX = olecomdread("CtlWidth")

                If mousex >= locX And mousex <= locX + sizeX Then
                    If mousey >= locY And mousey <= locY + sizeY Then
                        NetworkDiagramPicture.Cursor = gethandcursor()
                        Exit While
                    End If
                End If
                ' Each row that misses sets the default cursor before the next row is tried. A hit
                ' sets the hand and leaves the loop, so the hand stays. With no rows at all, the
                ' cursor keeps its last value.
                NetworkDiagramPicture.Cursor = Cursors.Default
            End While

            olecomdread.Close()
        Else
            check_thecoordinatesin_devicenamestable_inmousemove(mousex, mousey)
        End If

    End Sub

    '   Introducing LABDemoGUI and using gblnopenexp current values and reading values from hostnames table - ticket: 20160323073938
    Private Sub check_thecoordinatesin_devicenamestable_inmousemove(ByVal clickx As Single, ByVal clicky As Single)
        ' Same fixed 50 by 50 boxes as check_thecoordinatesin_hostnamestable, used here only to
        ' switch between the hand and default cursors.
        Dim cmdtext As OleDb.OleDbCommand, olecomdread As OleDb.OleDbDataReader
        cmdtext = New OleDb.OleDbCommand("select * from hostnames", Connection)
        olecomdread = cmdtext.ExecuteReader
        Dim locX, locY, sizeX, sizeY As Single
        While olecomdread.Read


            locX = olecomdread(2)
            locY = olecomdread(3)
            sizeX = 50
            sizeY = 50

            If clickx >= locX And clickx <= locX + sizeX Then
                If clicky >= locY And clicky <= locY + sizeY Then
                    NetworkDiagramPicture.Cursor = gethandcursor()
                    Exit While
                End If
            End If
            NetworkDiagramPicture.Cursor = Cursors.Default
        End While

        olecomdread.Close()
    End Sub

    ''' <summary>
    ''' Streams simulated output one step per tick. When tel_dot_num is 1, ping prints one fixed
    ''' reply and counts down, and the next tick stops the timer and prints the prompt. Telnet
    ''' prints "." each tick until tel_dot_num reaches tel_dot_max, then opens the session and
    ''' prints the connected line. For example, 0 and 3 give three dots and then "Connected to ...".
    ''' </summary>
    Private Sub tmrPingDisplay_Tick(sender As Object, e As EventArgs) Handles tmrPingDisplay.Tick
        If ping_res_display = True Then
            If tel_dot_num = 1 Then
                cmd_status = "64 bytes from " & DestinationIp & " :  icmp_seq=0 ttl=253 time=1.028 ms"
                tel_dot_num = tel_dot_num - 1
            Else
                tmrPingDisplay.Enabled = False
                tmrPingDisplay.Enabled = False
                ping_res_display = False
                cmd_status = ""
                DestinationIp = ""
                cmd_status = cli_prompt
            End If
        ElseIf telnet_res_display = True Then
            ' The dots are appended without line breaks, so they form one row such as "...".
            If tel_dot_num < tel_dot_max Then
                cmd_status = "."
                tel_dot_num = tel_dot_num + 1
            Else
                telnet_session = True
                tmrPingDisplay.Enabled = False
                cmd_status = "Connected to " & user_device & "." & vbCrLf & cli_prompt
                telnet_res_display = False
            End If
        End If

        ' The whole text is read through a select-all and then written back with the new output
        ' appended, so the caret ends after the new text.
        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)
        Dim strcontexbox As String = txtconsole.SelectedText

        txtconsole.SelectionStart = 0
        txtconsole.SelectionLength = Len(txtconsole.Text)

        ' telnet_res_display is already False on the final telnet tick, so the connected message
        ' starts a new line and cmd_status is cleared like any other finished output.
        If telnet_res_display = True Then
            txtconsole.SelectedText = strcontexbox & cmd_status
        Else
            txtconsole.SelectedText = strcontexbox & vbCrLf & cmd_status
            cmd_status = ""
        End If
    End Sub


    ''' <summary>
    ''' Runs a configuration-mode command. The first word is checked by configmode_topcheck, and the
    ''' command is sent to its check routine by commands(0), which that earlier processing is
    ''' expected to have filled. Unsupported commands set an error status only when no status is
    ''' pending.
    ''' </summary>
    Private Sub condfor_promptis_hash(ByVal command_typed As String)
        Dim strlast() As String
        strlast = Split(command_typed, " ")

        If UBound(strlast) >= 0 Then

            ' Ticket:20160926133543  - Condition for checking config mode commnad supported is done under this function
            If configmode_topcheck(strlast(0)) Then

                ' The case values are exact and case-sensitive, so a commands(0) value outside
                ' this list falls through and leaves cmd_status as the checks set it.
                Select Case commands(0)
                    Case "edit"
                        edit_check1(command_typed)
                    Case "set"
                        set_check(command_typed)
                    Case "top"
                        top_check1(command_typed)
                    Case "run"
                        run_check(command_typed)
                        ' Added for Ticket:20151019102435
                    Case "commit"
                        commit_check(command_typed)
                    Case "delete"
                        delete_check(command_typed)
                    Case "rollback"
                        roolback_check(command_typed)
                    Case "save"
                        save_check(command_typed)
                    Case "load"
                        load_check(command_typed)
                    Case "rename"
                        rename_check(command_typed)
                    Case "annotate"
                        annotate_check(command_typed)
                    Case "show"
                        show_check(command_typed)
                    Case "exit", "quit"
                        exit_quit_check(command_typed)
                    Case "up"
                        up_check(command_typed)
                End Select
            Else
                ' "configure" typed at the "#" prompt gets a mode-specific message instead of the
                ' generic one.
                If command_typed = "configure" And cmd_status = "" Then
                    cmd_status = "Command not supported in this mode"
                ElseIf cmd_status = "" Then
                    cmd_status = "Command not Supported"
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Handles "edit" in configuration mode. The arguments are joined to the path held in the
    ''' current banner. If statementpath_check accepts the result, the banner becomes "[edit" plus
    ''' every non-empty commands slot among the first ten, plus "]". If it fails, the saved banner
    ''' is restored only when up_config is set.
    ''' </summary>
    Private Sub edit_check1(ByVal cmd_typed As String)
        Dim strtopcmd As String, strtopcmdarr() As String, intsplarr As Integer
        Dim strbantopcmd1 As String, strbantopcmdarr01() As String, strbantopcmd01 As String = ""
        Dim i As Integer

        strtopcmd = ""
        cmd_response = ""
        ' Strips the brackets and the first word "edit" from the banner. cmd_banner must have at
        ' least two characters, because Left and Right are given the length minus one. For
        ' example, "[edit]" gives an empty path.
        strbantopcmd1 = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
        strbantopcmd1 = Strings.Right(strbantopcmd1, Len(strbantopcmd1) - 1)
        strbantopcmdarr01 = Split(strbantopcmd1, " ")

        If UBound(strbantopcmdarr01) > 0 Then

            strbantopcmd01 = strbantopcmdarr01(1)
            For i = 2 To UBound(strbantopcmdarr01)
                strbantopcmd01 = strbantopcmd01 & " " & strbantopcmdarr01(i)
            Next
        End If


        '   if cmd_banner is containing margin commands, then removing them to avoid erreneous command args
        '   Ticket: 20160114102742

        ' Banner top command is appended with edit command argument
        strtopcmdarr = Split(cmd_typed, " ")
        ' Example: with banner "[edit interfaces]", typing "edit ge-0/0/0" becomes "interfaces
        ' ge-0/0/0". With banner "[edit]", only the typed arguments remain.
        If UBound(strtopcmdarr) > 0 Then

            If strbantopcmd01 <> "" Then
                cmd_typed = strbantopcmd01
                For intsplarr = 1 To UBound(strtopcmdarr)
                    cmd_typed = cmd_typed & " " & strtopcmdarr(intsplarr)
                Next

            Else
                cmd_typed = strtopcmdarr(1)
                ' end of ticket: 20160114102742
                For intsplarr = 2 To UBound(strtopcmdarr)
                    cmd_typed = cmd_typed & " " & strtopcmdarr(intsplarr)
                Next
            End If

        End If
        ' "edit " is put back in front, so statementpath_check always receives a path starting
        ' with edit.
        cmd_typed = "edit " & cmd_typed

        '   When the edit command is top edit  . eg: edit security policies'
        '   The mode is changed to "cm" to check the commands after the top edit 
        '   Eg: edit security policies from-zone trust /to-zone untrust from?
        '   security is recognized only when the above mode is "cm"
        mode = "cm"
        ' The mode has to be "cm" before the check, so configuration-only words after edit are
        ' recognized. commands needs at least ten slots for the banner loop.
        If statementpath_check(cmd_typed) Then
            cmd_banner = "[edit"

            For i = 0 To 9
                If commands(i) <> "" Then
                    cmd_banner = cmd_banner & " " & commands(i)
                End If
            Next
            cmd_banner = cmd_banner & "]"
        Else
            ' up_config together with cmd_banner_backup lets a rejected path return to the banner
            ' saved before the change. The flag is cleared so the backup is used only once.
            If up_config = True Then
                cmd_banner = cmd_banner_backup
                up_config = False
            End If
        End If

    End Sub


    '   Displaying Error Command Not Supported in level [edit] while top-edit command is typed in [edit security policies from-zone trust / to-zone untrust ethernet switch] path - ticket: 20160203112037
    Private Sub top_check1(ByVal cmd_typed As String)
        ' Handles "top". A bare "top" resets the banner to "[edit]". "top edit ..." and "top set
        ' ..." drop "top" and treat the rest as an absolute path. Only edit changes the banner,
        ' and it is rebuilt from commands without the current banner path.
        Dim strtopcmdtpdarr() As String
        strtopcmdtpdarr = Split(cmd_typed, " ")
        Dim i As Integer
        ' A single word returns before the banner text is taken apart, and not_bkspace makes the
        ' next Backspace reaching txtconsole_KeyPress clear the flag instead of running the prompt
        ' guard.
        If UBound(strtopcmdtpdarr) = 0 Then
            cmd_banner = "[edit]"
            not_bkspace = True
            Exit Sub
        End If

        Dim strtopcmd As String, strtopcmdarr() As String, intsplarr As Integer

        Dim strbantopcmd1 As String, strbantopcmdarr01() As String, strbantopcmd01 As String
        strtopcmd = ""
        cmd_response = ""
        strbantopcmd1 = Strings.Left(cmd_banner, Len(cmd_banner) - 1)
        strbantopcmd1 = Strings.Right(strbantopcmd1, Len(strbantopcmd1) - 1)
        strbantopcmdarr01 = Split(strbantopcmd1, " ")

        If UBound(strbantopcmdarr01) > 0 Then

            strbantopcmd01 = strbantopcmdarr01(1)
            For i = 2 To UBound(strbantopcmdarr01)
                strbantopcmd01 = strbantopcmd01 & " " & strbantopcmdarr01(i)
            Next
        End If


        '   if cmd_banner is containing margin commands, then removing them to avoid erreneous command args
        '   Ticket: 20160114102742

        ' Banner top command is appended with edit command argument
        strtopcmdarr = Split(cmd_typed, " ")
        If UBound(strtopcmdarr) > 0 Then

            ' Eg: top set security - passing second argument alone to the top function
            If UBound(strtopcmdarr) > 1 Then
                ' For example, "top edit vlans v10" becomes "edit vlans v10". A second word other
                ' than edit or set leaves the command as typed, including "top".
                If strtopcmdarr(1) = "edit" Or strtopcmdarr(1) = "set" Then
                    cmd_typed = strtopcmdarr(1)
                    For intsplarr = 2 To UBound(strtopcmdarr)
                        cmd_typed = cmd_typed & " " & strtopcmdarr(intsplarr)
                    Next
                End If
            End If

        End If

        ' VB's And evaluates both sides, so statementpath_check runs for every top command with
        ' arguments and fills commands. The banner only changes when the second word is "edit".
        mode = "cm"
        '   added for the ticket: 20160823070111
        If statementpath_check(cmd_typed) And strtopcmdarr(1) = "edit" Then

            cmd_banner = "[edit"
            For i = 0 To 9
                If commands(i) <> "" Then
                    cmd_banner = cmd_banner & " " & commands(i)
                End If
            Next
            cmd_banner = cmd_banner & "]"
        End If

    End Sub

End Class
